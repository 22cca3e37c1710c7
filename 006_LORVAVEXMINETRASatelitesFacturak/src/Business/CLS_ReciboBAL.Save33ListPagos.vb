' Saves receipt data parsed from CFDI XML through two routines, each of which loads the XML into
' an untyped DataSet and walks its inferred tables. Save3_3_List pairs each supplied NominaEntity
' with a row of the Nomina table. For each pair it sets totals on the shared Comprobante, builds a
' book dataset and saves it, inside the class's Transaction when one is set. Save3_3Pagos inserts
' each Pago row, then its related documents, tax totals and their withholding and transfer lines.
' Each inserted parent's returned id becomes the OperacionId of its children. Results come back
' mostly through ByRef arguments or database rows, not the return value.
#Region "Imports"

Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.MINETRA.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Core.Security
Imports CFDLib.Entities.Complementos.Nomina12
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.Enums
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

#End Region

Namespace Business

    Partial Public Class CLS_ReciboBAL

#Region "Metodos"

        ''' <summary>
        ''' Returns a ClaveNomina only on the version 1.1 path. On the 1.2 path every saved entry's
        ''' clave is appended to ListCveNomina and the function returns Nothing. versionNomina
        ''' reports which path ran last. Comprobante is changed in place and reused for every entry.
        ''' </summary>
        Public Function Save3_3_List(FileName As String, Nominas As List(Of NominaEntity), Comprobante As cfdv3_3.Comprobante, ByRef ListCveNomina As List(Of String), ByRef versionNomina As String, UUID As String) As String

            ' With an empty or null FileName nothing is read or saved, and the caller's ByRef
            ' lists stay untouched.
            If Not String.IsNullOrEmpty(FileName) Then
                ' id counts the entries saved so far on the 1.2 path. It is both the Nomina row
                ' whose Version is read and the numeric suffix added to the UUID.
                Dim id As Integer = 0
                ' Keeps the caller's UUID so each suffix is built from the original value rather
                ' than from an already suffixed one.
                Dim uuidReal As String = UUID
                Dim ds As New DataSet
                ' ReadXml infers tables from the file's elements, so the "Nomina" table exists
                ' only if the XML contains such elements.
                ds.ReadXml(FileName)

                For Each nomina As NominaEntity In Nominas
                    ' If the XML has no Nomina rows or no Version column, the entry is skipped
                    ' silently and nothing is saved for it.
                    If Not ds Is Nothing AndAlso ds.Tables.Contains("Nomina") AndAlso ds.Tables("Nomina").Rows.Count > 0 AndAlso ds.Tables("Nomina").Columns.Contains("Version") Then
                        ' Any Version other than exactly "1.2", including a blank one, falls
                        ' through to the 1.1 branch.
                        If ds.Tables("Nomina").Rows(id)("Version").ToString = "1.2" Then
                            versionNomina = "1.2"
                            ' The first saved entry keeps the plain UUID and later ones get a
                            ' suffix. For example, with UUID "X" the second entry uses "X1" and
                            ' the third "X2", so each stored record gets a distinct identifier.
                            If id > 0 Then
                                UUID = String.Format("{0}{1}", uuidReal, id)
                            End If

                            ' Totals come from the entity, not the XML. With TotalPercepciones
                            ' 1000, TotalOtrosPagos 200 and TotalDeducciones 150, Total is 1050
                            ' and SubTotal is 1200.
                            Comprobante.Total = nomina.TotalPercepciones + nomina.TotalOtrosPagos - nomina.TotalDeducciones
                            Comprobante.SubTotal = nomina.TotalPercepciones + nomina.TotalOtrosPagos
                            ' Must run after the totals are set, because the builder receives the
                            ' same Comprobante object that was just updated.
                            Dim nom As CLS_BookDataset = Me.GetNomina12BookDataSet3_3_List(FileName, nomina, Comprobante, UUID)
                            ' A null or header-less dataset is not saved, and id is not advanced.
                            ' The next entry therefore reads the same Nomina row and gets the same
                            ' UUID suffix.
                            If nom IsNot Nothing AndAlso nom.HeaderTable.Rows.Count > 0 Then
                                ' Uses the class-level Transaction when the caller has opened one,
                                ' so these saves commit or roll back together with the caller's
                                ' other work.
                                If Transaction Is Nothing Then
                                    nom.Update()
                                    id = id + 1
                                Else
                                    nom.Update(Transaction)
                                    id = id + 1
                                End If
                                ' The clave is read from the first header row after Update, so it
                                ' reflects whatever the save wrote back into that row.
                                ListCveNomina.Add(nom.HeaderTable.Rows(0)(Me.FieldName.ClaveNomina))
                            End If
                        Else
                            ' This branch returns on the first successful save, so later entries
                            ' in Nominas are not processed. It is also not given the current
                            ' entity, only the file, Comprobante and UUID.
                            versionNomina = "1.1"
                            Dim nom As CLS_BookDataset = Me.GetNominaBookDataSet3_3(FileName, Comprobante, UUID)
                            If nom IsNot Nothing AndAlso nom.HeaderTable.Rows.Count > 0 Then
                                If Transaction Is Nothing Then
                                    nom.Update()
                                Else
                                    nom.Update(Transaction)
                                End If
                                Return nom.HeaderTable.Rows(0)(Me.FieldName.ClaveNomina)
                            End If
                        End If
                    End If
                Next
            End If
            ' Reached when FileName is empty, when no entry matched or saved, or after all 1.2
            ' entries were saved.
            Return Nothing

        End Function

        ''' <summary>
        ''' FileName holds either a path or the XML text itself, depending on esArchivo. id is
        ''' stored as OperacionId on every inserted Pago. The function always returns Nothing, and
        ''' its effect is the rows written through CLS_ComplementosPagosBAL.
        ''' </summary>
        Public Function Save3_3Pagos(FileName As String, id As Integer, ConexionDataBase As String, esArchivo As Boolean) As String

            Dim lcl_maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            lcl_maestra.ConnectionString = ConexionDataBase
            Dim cpInfo As New CLS_ComplementosPagosInfo
            Dim pInfo As New CLS_Pago
            Dim pBAL As New CLS_ComplementosPagosBAL
            ' pId holds the key returned by Insert2 for the current Pago, and pImpuestosId the key
            ' returned by Insert4 for the current Impuestos row. Child inserts use these keys to
            ' link back to their parent.
            Dim pId As Integer = 0
            Dim pImpuestosId As Integer = 0
            Dim cInfo As New CLS_ComprobanteInfo
            Dim ListpInfo As New List(Of CLS_Pago)
            Dim pInfo2 As New CLS_Pago
            Dim doctoRel As New CLS_DoctoRelacionado
            Dim listDoRe As New List(Of CLS_DoctoRelacionado)
            ' Both branches leave the raw XML text in cInfo.CFDXML, which the later steps read and
            ' modify.
            If esArchivo Then
                cInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
            Else
                cInfo.CFDXML = FileName
            End If
            Dim bal As New CLS_AddendaBAL
            ' The addenda node is removed from the XML before parsing, so its elements never
            ' become DataSet tables.
            bal.RemoveAddendaNode(cInfo)
            Dim iBal As New CLS_IoXMLBAL
            ' Runs on the XML text before it is parsed, so whatever it changes in cInfo.CFDXML is
            ' what the DataSet sees.
            iBal.ConservarPagos(cInfo)
            Dim stringReader As New StringReader(cInfo.CFDXML)
            Dim dataset As New DataSet
            ' For nested elements ReadXml creates generated key columns such as Pago_Id,
            ' Impuestos_Id, Retenciones_Id and Traslados_Id. The loops below match on these
            ' columns to find each row's children.
            dataset.ReadXml(stringReader)

            ' Without Pago rows nothing is inserted at all, including related documents and taxes.
            If Not dataset Is Nothing AndAlso dataset.Tables.Contains("Pago") AndAlso dataset.Tables("Pago").Rows.Count > 0 Then
                For Each Pagos As DataRow In dataset.Tables("Pago").Rows
                    If dataset.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                        pInfo2.FechaPago = Pagos("FechaPago").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                        pInfo2.FormaDePagoP = Pagos("FormaDePagoP").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                        pInfo2.MonedaP = Pagos("MonedaP").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                        ' Blank numeric attributes become 0 here and in the other IIf lines. This
                        ' keeps an empty string from reaching a numeric property.
                        pInfo2.FormaDePagoP = IIf(Pagos("FormaDePagoP").ToString = "", 0, Pagos("FormaDePagoP").ToString)
                    End If
                    If dataset.Tables("Pago").Columns.Contains("Monto").ToString Then
                        pInfo2.Monto = IIf(Pagos("Monto").ToString = "", 0, Pagos("Monto").ToString)
                    End If

                    If dataset.Tables("Pago").Columns.Contains("NumOperacion").ToString Then
                        pInfo2.NumOperacion = Pagos("NumOperacion").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then
                        pInfo2.RfcEmisorCtaOrd = Pagos("RfcEmisorCtaOrd").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then
                        pInfo2.NomBancoOrdExt = Pagos("NomBancoOrdExt").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then
                        pInfo2.CtaOrdenante = Pagos("CtaOrdenante").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then
                        pInfo2.RfcEmisorCtaBen = Pagos("RfcEmisorCtaBen").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then
                        pInfo2.CtaBeneficiario = Pagos("CtaBeneficiario").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then
                        pInfo2.TipoCadPago = Pagos("TipoCadPago").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("CertPago").ToString Then
                        pInfo2.CertPago = Pagos("CertPago").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("CadPago").ToString Then
                        pInfo2.CadPago = Pagos("CadPago").ToString
                    End If
                    If dataset.Tables("Pago").Columns.Contains("SelloPago").ToString Then
                        pInfo2.SelloPago = Pagos("SelloPago").ToString
                    End If
                    ' Each Pago is tied to the caller's id. The issuer RFC is taken from the first
                    ' Emisor row, so every Pago in the document gets the same RFC.
                    pInfo2.OperacionId = id
                    pInfo2.RFC = dataset.Tables("Emisor").Rows(0)("Rfc")
                    ' The key returned here parents every DoctoRelacionado and Impuestos row
                    ' inserted for this Pago.
                    pId = pBAL.Insert2(pInfo2, ConexionDataBase)

                    If Not dataset Is Nothing AndAlso dataset.Tables.Contains("DoctoRelacionado") AndAlso dataset.Tables("DoctoRelacionado").Rows.Count > 0 Then
                        For Each CNomina As DataRow In dataset.Tables("DoctoRelacionado").Rows
                            ' Only related-document rows nested under the current Pago are saved.
                            ' Comparing the generated Pago_Id values as strings does this.
                            If CNomina("Pago_Id").ToString = Pagos("Pago_Id").ToString Then
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                    doctoRel.IdDocumento = CNomina("IdDocumento").ToString
                                End If
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                    doctoRel.Serie = CNomina("Serie").ToString
                                End If
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                    doctoRel.Folio = CNomina("Folio").ToString
                                End If

                                If dataset.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                    doctoRel.MonedaDR = CNomina("MonedaDR").ToString
                                End If
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString Then
                                    ' TipoCambioDR keeps the raw cell value when present, while
                                    ' the other amounts pass the cell's string form.
                                    doctoRel.TipoCambioDR = IIf(CNomina("TipoCambioDR").ToString = "", 0, CNomina("TipoCambioDR"))
                                End If
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString Then
                                    doctoRel.MetodoDePagoDR = CNomina("MetodoDePagoDR").ToString
                                End If


                                If dataset.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                    doctoRel.NumParcialidad = CNomina("NumParcialidad").ToString
                                End If
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                    doctoRel.ImpSaldoAnt = IIf(CNomina("ImpSaldoAnt").ToString = "", 0, CNomina("ImpSaldoAnt").ToString)
                                End If
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                    doctoRel.ImpPagado = IIf(CNomina("ImpPagado").ToString = "", 0, CNomina("ImpPagado").ToString)
                                End If
                                If dataset.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                    doctoRel.ImpSaldoInsoluto = IIf(CNomina("ImpSaldoInsoluto").ToString = "", 0, CNomina("ImpSaldoInsoluto").ToString)
                                End If
                                ' Links the related document to the Pago just inserted, through
                                ' that Pago's key.
                                doctoRel.OperacionId = pId
                                pBAL.Insert3(doctoRel, ConexionDataBase)
                            End If
                        Next
                    End If

                    If Not dataset Is Nothing AndAlso dataset.Tables.Contains("Impuestos") AndAlso dataset.Tables("Impuestos").Rows.Count > 0 Then
                        ' One CLS_Impuestos object is filled and inserted once per matching
                        ' Impuestos row under the current Pago.
                        Dim imp As New CLS_Impuestos
                        For Each Impuestos As DataRow In dataset.Tables("Impuestos").Rows
                            If Impuestos("Pago_Id").ToString = Pagos("Pago_Id").ToString Then
                                If dataset.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then
                                    imp.TotalImpuestosRetenidos = IIf(Impuestos("TotalImpuestosRetenidos").ToString = "", 0, Impuestos("TotalImpuestosRetenidos").ToString)
                                End If
                                If dataset.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then
                                    imp.TotalImpuestosTrasladados = IIf(Impuestos("TotalImpuestosTrasladados").ToString = "", 0, Impuestos("TotalImpuestosTrasladados").ToString)
                                End If
                                imp.OperacionId = pId
                                ' The returned key becomes the parent of every Retencion and
                                ' Traslado row found under this Impuestos row.
                                pImpuestosId = pBAL.Insert4(imp, ConexionDataBase)

                                If Not dataset Is Nothing AndAlso dataset.Tables.Contains("Retenciones") AndAlso dataset.Tables("Retenciones").Rows.Count > 0 Then
                                    For Each Retenciones As DataRow In dataset.Tables("Retenciones").Rows
                                        ' Retenciones is only a container element. Its generated
                                        ' Retenciones_Id is the link used to find the Retencion
                                        ' rows that belong to this Impuestos row.
                                        If Retenciones("Impuestos_Id").ToString = Impuestos("Impuestos_Id").ToString Then
                                            If Not dataset Is Nothing AndAlso dataset.Tables.Contains("Retencion") AndAlso dataset.Tables("Retencion").Rows.Count > 0 Then
                                                Dim ret As New CLS_Retencion
                                                For Each Retencion As DataRow In dataset.Tables("Retencion").Rows
                                                    ' Only withholding lines under the current
                                                    ' Retenciones container are inserted.
                                                    If Retencion("Retenciones_Id").ToString = Retenciones("Retenciones_Id").ToString Then
                                                        If dataset.Tables("Retencion").Columns.Contains("Impuesto").ToString Then
                                                            ret.Impuesto = Retencion("Impuesto").ToString
                                                        End If
                                                        If dataset.Tables("Retencion").Columns.Contains("Importe").ToString Then
                                                            ret.Importe = IIf(Retencion("Importe").ToString = "", 0, Retencion("Importe").ToString)
                                                        End If
                                                        ' Withholding lines attach to the Impuestos row's
                                                        ' key, not to the Pago's key.
                                                        ret.OperacionId = pImpuestosId
                                                        pBAL.Insert5(ret, ConexionDataBase)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                                If Not dataset Is Nothing AndAlso dataset.Tables.Contains("Traslados") AndAlso dataset.Tables("Traslados").Rows.Count > 0 Then
                                    For Each Traslados As DataRow In dataset.Tables("Traslados").Rows
                                        ' Works the same way as the Retenciones branch: Traslados
                                        ' links Impuestos to its Traslado rows through the
                                        ' generated Traslados_Id.
                                        If Traslados("Impuestos_Id").ToString = Impuestos("Impuestos_Id").ToString Then
                                            If Not dataset Is Nothing AndAlso dataset.Tables.Contains("Traslado") AndAlso dataset.Tables("Traslado").Rows.Count > 0 Then
                                                Dim ret As New CLS_Traslado
                                                For Each Traslado As DataRow In dataset.Tables("Traslado").Rows
                                                    ' Only transfer lines under the current Traslados
                                                    ' container are inserted, each with its tax, factor
                                                    ' type, rate and amount.
                                                    If Traslado("Traslados_Id").ToString = Traslados("Traslados_Id").ToString Then
                                                        If dataset.Tables("Traslado").Columns.Contains("Impuesto").ToString Then
                                                            ret.Impuesto = Traslado("Impuesto").ToString
                                                        End If
                                                        If dataset.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then
                                                            ret.TipoFactor = Traslado("TipoFactor").ToString
                                                        End If
                                                        If dataset.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then
                                                            ret.TasaOCuota = IIf(Traslado("TasaOCuota").ToString = "", 0, Traslado("TasaOCuota").ToString)
                                                        End If
                                                        If dataset.Tables("Traslado").Columns.Contains("Importe").ToString Then
                                                            ret.Importe = IIf(Traslado("Importe").ToString = "", 0, Traslado("Importe").ToString)
                                                        End If
                                                        ' Transfer lines also attach to the current
                                                        ' Impuestos row's key, alongside any withholding
                                                        ' lines.
                                                        ret.OperacionId = pImpuestosId
                                                        pBAL.Insert6(ret, ConexionDataBase)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            ' Nothing is returned even after a successful import. Callers must check the inserted
            ' rows rather than the result.
            Return Nothing

        End Function

#End Region

    End Class

End Namespace
