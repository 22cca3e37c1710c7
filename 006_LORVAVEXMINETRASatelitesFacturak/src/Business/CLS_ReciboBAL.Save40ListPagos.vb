' Stores a CFDI payment complement and payroll receipts into the database. Save4_0Pagos reads the
' XML, strips the addenda and hands it to CLS_IoXMLBAL.ConservarPagos, then loads it into a
' DataSet whose inferred tables are joined through their generated *_Id columns. It writes the
' totals, then each payment with its related documents, taxes, withholdings and transfers, and
' passes each key returned by an insert down to the child rows. Save4_0_List walks a list of
' payroll entities against the Nomina rows of an XML file and saves one book dataset per entity.
' Saves use the class's Transaction member when it is set.
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports CFDLib.Entities.Complementos.Nomina12
Imports CFDLib.Entities.Complementos.ValesDespensa
Imports CFDLib.Helpers
Imports CFDLibSerializer.Entities.Cfd40
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Library
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.PresentationLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Library
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Returns Nothing on every path, so callers get no result from it; its effect is the database
    ''' rows written through CLS_TotalesPagoBAL and CLS_ComplementosPagosBAL. When esArchivo is
    ''' False, FileName is treated as the XML text itself, not as a path.
    ''' </summary>
    Public Function Save4_0Pagos(ByVal FileName As String, ByVal id As Integer, ByVal ConexionDataBase As String, esArchivo As Boolean) As String

        ' Created and given the connection string but not otherwise used in this method.
        Dim mcls_maestradatalayer As New CLS_MAESTRA
        mcls_maestradatalayer.ConnectionString = ConexionDataBase

        Dim mClsComplementosPagosInfo As New CLS_ComplementosPagosInfo
        Dim mClsPagos As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago
        Dim mClsComplementosPagosBAL As New CLS_ComplementosPagosBAL
        ' lngid holds the key returned for the current payment and lngidi the key returned for the
        ' current tax group; the child inserts below use these as their OperacionId.
        Dim lngid As Integer = 0
        Dim lngidi As Integer = 0
        Dim mobjComprobante As New CLS_ComprobanteInfo
        Dim ComplementoPago As New List(Of CLS_Pago)

        ' One payment object and one related-document object are reused across all loop
        ' iterations, so each row overwrites the values the previous row left.
        Dim objPago As New CLS_Pago
        Dim objDocumentoRel As New CLS_DoctoRelacionado
        Dim objListDocumentoRel As New List(Of CLS_DoctoRelacionado)

        If esArchivo = True Then
            mobjComprobante.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
        Else
            mobjComprobante.CFDXML = FileName
        End If

        Dim mClsAddendaBAL As New CLS_AddendaBAL
        ' The addenda is removed from CFDXML before parsing, so its elements never become tables
        ' in the DataSet.
        mClsAddendaBAL.RemoveAddendaNode(mobjComprobante)

        Dim mClsIoxmlBAL As New CLS_IoXMLBAL
        ' Runs before ReadXml, so the table names used below depend on the XML this call leaves in
        ' CFDXML.
        mClsIoxmlBAL.ConservarPagos(mobjComprobante)

        Dim rdr As New StringReader(mobjComprobante.CFDXML)
        Dim ds As New DataSet()
        ' ReadXml infers one table per repeated or nested element and adds generated parent/child
        ' key columns such as Pago_Id, Impuestos_Id, Retenciones_Id and Traslados_Id; every join
        ' further down relies on those columns.
        ds.ReadXml(rdr)


        '----------------------------------------------------------
        'Totales Complementos Pagos
        '----------------------------------------------------------
        Dim mClsTotalesPagoInfo As CLS_TotalesPagoInfo
        ' Only the first Totales row is read, and the totals are saved before any payment row.
        If ds IsNot Nothing AndAlso ds.Tables.Contains("Totales") AndAlso ds.Tables("Totales").Rows.Count > 0 Then
            mClsTotalesPagoInfo = New CLS_TotalesPagoInfo

            Dim mClsTotalesPagoBAL As New CLS_TotalesPagoBAL
            mClsTotalesPagoBAL.ConnectionString = ConexionDataBase


            ' Columns.Contains returns a Boolean, ToString turns it into "True" or "False", and If
            ' converts that text back, so the block runs only when the column exists.
            If ds.Tables("Totales").Columns.Contains("TotalRetencionesIVA").ToString Then
                mClsTotalesPagoInfo.TotalRetencionesIVA = ds.Tables("Totales").Rows(0)("TotalRetencionesIVA").ToString
            End If
            If ds.Tables("Totales").Columns.Contains("TotalRetencionesISR").ToString Then
                mClsTotalesPagoInfo.TotalRetencionesISR = ds.Tables("Totales").Rows(0)("TotalRetencionesISR").ToString
            End If
            If ds.Tables("Totales").Columns.Contains("TotalRetencionesIEPS").ToString Then
                mClsTotalesPagoInfo.TotalRetencionesIEPS = ds.Tables("Totales").Rows(0)("TotalRetencionesIEPS").ToString
            End If


            If ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA16").ToString Then
                mClsTotalesPagoInfo.TotalTrasladosBaseIVA16 = ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA16").ToString
            End If

            If ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA8").ToString Then
                mClsTotalesPagoInfo.TotalTrasladosBaseIVA8 = ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA8").ToString
            End If

            If ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA0").ToString Then
                mClsTotalesPagoInfo.TotalTrasladosBaseIVA0 = ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA0").ToString
            End If


            If ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVAExento").ToString Then
                mClsTotalesPagoInfo.TotalTrasladosBaseIVAExento = ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVAExento").ToString
            End If

            If ds.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA16").ToString Then
                mClsTotalesPagoInfo.TotalTrasladosImpuestoIVA16 = ds.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA16").ToString
            End If
            If ds.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA8").ToString Then
                mClsTotalesPagoInfo.TotalTrasladosImpuestoIVA8 = ds.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA8").ToString
            End If
            If ds.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA0").ToString Then
                mClsTotalesPagoInfo.TotalTrasladosImpuestoIVA0 = ds.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA0").ToString
            End If

            If ds.Tables("Totales").Columns.Contains("MontoTotalPagos").ToString Then
                mClsTotalesPagoInfo.MontoTotalPagos = ds.Tables("Totales").Rows(0)("MontoTotalPagos").ToString
            End If


            ' The totals are tied to the caller's operation id, which is the same id later given
            ' to each payment row.
            mClsTotalesPagoInfo.OperacionId = id
            mClsTotalesPagoBAL.Save(mClsTotalesPagoInfo)
        End If


        ' Each Pago row yields one payment insert followed by the inserts for its children, so a
        ' payment's key exists before any child row that needs it.
        If ds IsNot Nothing AndAlso ds.Tables.Contains("Pago") AndAlso ds.Tables("Pago").Rows.Count > 0 Then
            Dim mClsImpuestosInf As CLS_Impuestos


            Dim mClsRetencionInfo As CLS_Retencion
            Dim mClsTrasladoInfo As CLS_Traslado

            For Each rowPagos As DataRow In ds.Tables("Pago").Rows
                '--------------------------------------------------------------- Complementos de Pagos
                If ds.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                    objPago.FechaPago = rowPagos("FechaPago").ToString
                End If
                If ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                    objPago.FormaDePagoP = rowPagos("FormaDePagoP").ToString
                End If
                If ds.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                    objPago.MonedaP = rowPagos("MonedaP").ToString
                End If


                ' This second assignment overrides the one above: an empty FormaDePagoP becomes 0
                ' instead of an empty string.
                If ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then objPago.FormaDePagoP = IIf(rowPagos("FormaDePagoP").ToString = "", 0, rowPagos("FormaDePagoP").ToString)


                ' An empty Monto is stored as 0; any other text is passed to the Monto property
                ' unchanged.
                If ds.Tables("Pago").Columns.Contains("Monto").ToString Then objPago.Monto = IIf(rowPagos("Monto").ToString = "", 0, rowPagos("Monto").ToString)
                If ds.Tables("Pago").Columns.Contains("NumOperacion").ToString Then objPago.NumOperacion = rowPagos("NumOperacion").ToString
                If ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then objPago.RfcEmisorCtaOrd = rowPagos("RfcEmisorCtaOrd").ToString
                If ds.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then objPago.NomBancoOrdExt = rowPagos("NomBancoOrdExt").ToString

                If ds.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then objPago.CtaOrdenante = rowPagos("CtaOrdenante").ToString
                If ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then objPago.RfcEmisorCtaBen = rowPagos("RfcEmisorCtaBen").ToString
                If ds.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then objPago.CtaBeneficiario = rowPagos("CtaBeneficiario").ToString
                If ds.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then objPago.TipoCadPago = rowPagos("TipoCadPago").ToString
                If ds.Tables("Pago").Columns.Contains("CertPago").ToString Then objPago.CertPago = rowPagos("CertPago").ToString
                If ds.Tables("Pago").Columns.Contains("CadPago").ToString Then objPago.CadPago = rowPagos("CadPago").ToString
                If ds.Tables("Pago").Columns.Contains("SelloPago").ToString Then objPago.SelloPago = rowPagos("SelloPago").ToString




                objPago.OperacionId = id
                ' Reads the first Emisor row, so the XML must contain an Emisor element with an
                ' Rfc attribute, or this line fails for every payment.
                objPago.RFC = ds.Tables("Emisor").Rows(0)("Rfc")
                ' Insert2 returns the new payment's key, which links the related documents and tax
                ' groups saved below.
                lngid = mClsComplementosPagosBAL.Insert2(objPago, ConexionDataBase)

                ' The DoctoRelacionado table is scanned in full for every payment, and rows are
                ' kept only when their Pago_Id text matches the current payment's Pago_Id.
                If ds IsNot Nothing AndAlso ds.Tables.Contains("DoctoRelacionado") AndAlso ds.Tables("DoctoRelacionado").Rows.Count > 0 Then
                    For Each rowDoctoRelacionado As DataRow In ds.Tables("DoctoRelacionado").Rows
                        If rowDoctoRelacionado("Pago_Id").ToString = rowPagos("Pago_Id").ToString Then
                            If ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                objDocumentoRel.IdDocumento = rowDoctoRelacionado("IdDocumento").ToString
                            End If
                            If ds.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                objDocumentoRel.Serie = rowDoctoRelacionado("Serie").ToString
                            End If
                            If ds.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                objDocumentoRel.Folio = rowDoctoRelacionado("Folio").ToString
                            End If


                            If ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                objDocumentoRel.MonedaDR = rowDoctoRelacionado("MonedaDR").ToString
                            End If
                            If ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                objDocumentoRel.NumParcialidad = rowDoctoRelacionado("NumParcialidad").ToString
                            End If

                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                ' The three amounts follow the same rule: empty text becomes 0.
                                ' For example, ImpSaldoAnt "" with ImpPagado "500.00" saves 0 and
                                ' "500.00".
                                objDocumentoRel.ImpSaldoAnt = IIf(rowDoctoRelacionado("ImpSaldoAnt").ToString = "", 0, rowDoctoRelacionado("ImpSaldoAnt").ToString)
                            End If

                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                objDocumentoRel.ImpPagado = IIf(rowDoctoRelacionado("ImpPagado").ToString = "", 0, rowDoctoRelacionado("ImpPagado").ToString)
                            End If
                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                objDocumentoRel.ImpSaldoInsoluto = IIf(rowDoctoRelacionado("ImpSaldoInsoluto").ToString = "", 0, rowDoctoRelacionado("ImpSaldoInsoluto").ToString)
                            End If
                            If ds.Tables("DoctoRelacionado").Columns.Contains("ObjetoImpDR").ToString Then
                                objDocumentoRel.ObjetoImpDR = IIf(rowDoctoRelacionado("ObjetoImpDR").ToString = "", 0, rowDoctoRelacionado("ObjetoImpDR"))
                            End If
                            If ds.Tables("DoctoRelacionado").Columns.Contains("EquivalenciaDR").ToString Then
                                objDocumentoRel.EquivalenciaDR = IIf(rowDoctoRelacionado("EquivalenciaDR").ToString = "", 0, rowDoctoRelacionado("EquivalenciaDR"))
                            End If

                            ' The related document hangs off the payment key from Insert2, not off
                            ' the caller's id.
                            objDocumentoRel.OperacionId = lngid
                            mClsComplementosPagosBAL.Insert3(objDocumentoRel, ConexionDataBase)

                        End If
                    Next
                End If

                ' A new tax object is created per payment, but the matching rows below refill that
                ' one instance, and each match is inserted separately through Insert4.
                If ds IsNot Nothing AndAlso ds.Tables.Contains("Impuestos") AndAlso ds.Tables("Impuestos").Rows.Count > 0 Then
                    mClsImpuestosInf = New CLS_Impuestos

                    ' The Pago_Id match keeps only tax groups nested under the current payment.
                    ' The table must have a Pago_Id column, or the row lookup throws.
                    For Each row As DataRow In ds.Tables("Impuestos").Rows
                        'validar de que Comprobante venga la relacion con el Pago ID
                        If row("Pago_Id").ToString = rowPagos("Pago_Id").ToString Then

                            If ds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then
                                mClsImpuestosInf.TotalImpuestosRetenidos = IIf(row("TotalImpuestosRetenidos").ToString = "", 0, row("TotalImpuestosRetenidos").ToString)
                            End If
                            If ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then
                                mClsImpuestosInf.TotalImpuestosTrasladados = IIf(row("TotalImpuestosTrasladados").ToString = "", 0, row("TotalImpuestosTrasladados").ToString)
                            End If
                            mClsImpuestosInf.OperacionId = lngid
                            ' Insert4 returns the tax group's key, which becomes the OperacionId
                            ' of each withholding and transfer saved under this group.
                            lngidi = mClsComplementosPagosBAL.Insert4(mClsImpuestosInf, ConexionDataBase)


                            '--------------------------------------------------------
                            'Relacion de Iimpuestos a Retenciones
                            '--------------------------------------------------------
                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Retenciones") AndAlso ds.Tables("Retenciones").Rows.Count > 0 Then
                                ' Two levels of matching are used: Retenciones rows are matched to
                                ' the tax group by Impuestos_Id, then Retencion rows are matched
                                ' to each container by Retenciones_Id.
                                For Each row1 As DataRow In ds.Tables("Retenciones").Rows
                                    If row1("Impuestos_Id").ToString = row("Impuestos_Id").ToString Then
                                        '--------------------------------------------------------'
                                        'Nodo de retenciones
                                        '------------------------------------------------------'
                                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Retencion") AndAlso ds.Tables("Retencion").Rows.Count > 0 Then
                                            ' One CLS_Retencion instance per container is refilled
                                            ' for each matching Retencion row and inserted each
                                            ' time.
                                            mClsRetencionInfo = New CLS_Retencion
                                            For Each rowRetencion As DataRow In ds.Tables("Retencion").Rows
                                                If rowRetencion("Retenciones_Id").ToString = row1("Retenciones_Id").ToString Then

                                                    If ds.Tables("Retencion").Columns.Contains("Impuesto").ToString Then
                                                        mClsRetencionInfo.Impuesto = rowRetencion("Impuesto").ToString
                                                    End If
                                                    If ds.Tables("Retencion").Columns.Contains("Importe").ToString Then
                                                        mClsRetencionInfo.Importe = IIf(rowRetencion("Importe").ToString = "", 0, rowRetencion("Importe").ToString)
                                                    End If
                                                    ' Withholdings are linked to the tax group key from
                                                    ' Insert4, not to the payment key.
                                                    mClsRetencionInfo.OperacionId = lngidi
                                                    mClsComplementosPagosBAL.Insert5(mClsRetencionInfo, ConexionDataBase)



                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If

                            '-------------------------------------------------------'
                            'Relacion de Iimpuestos a Traslados
                            '--------------------------------------------------------
                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslados") AndAlso ds.Tables("Traslados").Rows.Count > 0 Then
                                ' Mirrors the withholding path: Traslados rows are matched to the
                                ' tax group by Impuestos_Id, then Traslado rows to the container
                                ' by Traslados_Id.
                                For Each row1 As DataRow In ds.Tables("Traslados").Rows
                                    If row1("Impuestos_Id").ToString = row("Impuestos_Id").ToString Then
                                        '--------------------------------------------------------'
                                        'Nodo de traslados
                                        '------------------------------------------------------'
                                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslado") AndAlso ds.Tables("Traslado").Rows.Count > 0 Then
                                            mClsTrasladoInfo = New CLS_Traslado
                                            For Each rowTraslado As DataRow In ds.Tables("Traslado").Rows
                                                If rowTraslado("Traslados_Id").ToString = row1("Traslados_Id").ToString Then


                                                    If ds.Tables("Traslado").Columns.Contains("Impuesto").ToString Then
                                                        mClsTrasladoInfo.Impuesto = rowTraslado("Impuesto").ToString
                                                    End If
                                                    If ds.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then
                                                        mClsTrasladoInfo.TipoFactor = rowTraslado("TipoFactor").ToString
                                                    End If
                                                    If ds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then
                                                        ' An empty TasaOCuota or Importe is stored as 0, so
                                                        ' an exempt transfer without a rate is saved with
                                                        ' rate 0.
                                                        mClsTrasladoInfo.TasaOCuota = IIf(rowTraslado("TasaOCuota").ToString = "", 0, rowTraslado("TasaOCuota").ToString)
                                                    End If
                                                    If ds.Tables("Traslado").Columns.Contains("Importe").ToString Then
                                                        mClsTrasladoInfo.Importe = IIf(rowTraslado("Importe").ToString = "", 0, rowTraslado("Importe").ToString)
                                                    End If

                                                    ' Each matching Traslado row is inserted under the
                                                    ' same tax group key, lngidi.
                                                    mClsTrasladoInfo.OperacionId = lngidi
                                                    mClsComplementosPagosBAL.Insert6(mClsTrasladoInfo, ConexionDataBase)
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

        ' Only reached after all inserts; the method has no other return point.
        Return Nothing
    End Function


    ''' <summary>
    ''' FileName must be a path here, because it is passed to DataSet.ReadXml. The payroll keys are
    ''' returned through ListCveNomina for version 1.2, or as the return value for the other
    ''' version. Comprobante is modified for each entity.
    ''' </summary>
    Public Function Save4_0_List(ByVal FileName As String, ByVal Nominas As List(Of NominaEntity),
                            ByVal Comprobante As Comprobante, ByRef ListCveNomina As List(Of String), ByRef versionNomina As String,
                            ByVal UUID As String) As String
        ' With an empty FileName nothing is read or saved, and the method returns Nothing.
        If Not String.IsNullOrEmpty(FileName) Then
            Dim indexNomina As Integer = 0
            Dim iUuid = UUID
            Dim clsds As New System.Data.DataSet
            ' The file is parsed once, and the Nomina table's rows are then indexed by indexNomina
            ' while the entity list is walked.
            clsds.ReadXml(FileName)

            ' Entities are paired with Nomina rows by position: the n-th entity that is saved
            ' reads row n. The table must have at least as many rows as entities that reach this
            ' point, or Rows(indexNomina) throws.
            For Each item As NominaEntity In Nominas
                If clsds IsNot Nothing AndAlso clsds.Tables.Contains("Nomina") AndAlso clsds.Tables("Nomina").Rows.Count > 0 Then
                    If clsds.Tables("Nomina").Columns.Contains("Version") Then
                        ' The version is read from the row at the current index, so each entity is
                        ' handled by the branch its own row selects.
                        Dim clealVersion = clsds.Tables("Nomina").Rows(indexNomina)("Version").ToString
                        If clealVersion = "1.2" Then
                            versionNomina = "1.2"
                            ' The first receipt keeps the original UUID, and later ones get the
                            ' original plus their index. For example, base "ABC" gives "ABC", then
                            ' "ABC1", "ABC2". iUuid keeps the suffixes from piling up.
                            If indexNomina > 0 Then
                                UUID = String.Format("{0}{1}", iUuid, indexNomina)
                            End If


                            ' Total = percepciones + otros pagos − deducciones. For example, 10000
                            ' + 500 − 1500 = 9000, while SubTotal is 10500. Both values are
                            ' written into the shared Comprobante before its book dataset is
                            ' built.
                            Comprobante.Total = item.TotalPercepciones + item.TotalOtrosPagos - item.TotalDeducciones
                            Comprobante.SubTotal = item.TotalPercepciones + item.TotalOtrosPagos

                            ' Nothing is saved when the builder returns Nothing or an empty
                            ' header, and indexNomina is then not advanced, so the next entity
                            ' reads the same Nomina row again.
                            Dim BOOK_DATASET As CLS_BookDataset = GetNomina12BookDataSet4_0_List(FileName, item, Comprobante, UUID)
                            If BOOK_DATASET IsNot Nothing AndAlso BOOK_DATASET.HeaderTable.Rows.Count > 0 Then
                                ' Uses the class's Transaction when one is set, so the saves can
                                ' join a caller's transaction; otherwise each dataset commits on
                                ' its own.
                                If Transaction Is Nothing Then
                                    BOOK_DATASET.Update()
                                    indexNomina += 1
                                Else
                                    BOOK_DATASET.Update(Transaction)
                                    indexNomina += 1
                                End If
                                ' Collects the ClaveNomina of each saved receipt in entity order.
                                ' This list, not the return value, is how version 1.2 results
                                ' reach the caller.
                                ListCveNomina.Add(BOOK_DATASET.HeaderTable.Rows(0)(FieldName.ClaveNomina))
                            End If
                        Else
                            ' Any version text other than "1.2" is reported as "1.1" and built
                            ' from the whole file, without the entity or the UUID suffix.
                            versionNomina = "1.1"
                            Dim BOOK_DATASET As CLS_BookDataset = GetNominaBookDataSet4_0(FileName, Comprobante, UUID)
                            If BOOK_DATASET IsNot Nothing AndAlso BOOK_DATASET.HeaderTable.Rows.Count > 0 Then
                                If Transaction Is Nothing Then
                                    BOOK_DATASET.Update()
                                Else
                                    BOOK_DATASET.Update(Transaction)
                                End If

                                ' Returns after the first saved receipt of this kind, so the
                                ' remaining entities are not processed.
                                Return BOOK_DATASET.HeaderTable.Rows(0)(FieldName.ClaveNomina)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Reached when FileName is empty, the Nomina table or its Version column is missing, every
        ' entity took the 1.2 path, or no non-1.2 dataset produced a header row.
        Return Nothing
    End Function


End Class
End Namespace
