' Saves payroll and payment data read from CFDI 3.3 XML. Save3_3_List pairs each payroll entity
' with a row of the XML's Nomina table and saves one book data set per entry. Save3_3Pagos loads
' the payments complement and inserts it level by level. Both parse with DataSet.ReadXml, which
' turns each element name into a table and links nested elements to their parent through generated
' "<Parent>_Id" columns. In Save3_3Pagos the key returned by each insert becomes the OperacionId
' of the rows inserted beneath it, so a pago must be stored before its documents and taxes, and a
' tax total before its retentions and transfers.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3

Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Results come back mainly through the ByRef arguments: keys of saved 1.2 payrolls go into
        ''' ListCveNomina, and versionNomina holds the version of the last row checked. A string is
        ''' returned only by the 1.1 path; otherwise the result is Nothing.
        ''' </summary>
        Public Function Save3_3_List(ByVal FileName As String, ByVal Nominas As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity), ByVal Comprobante As Comprobante, ByRef ListCveNomina As List(Of String), ByRef versionNomina As String, UUID As String) As String
            ' An empty or null FileName skips all work, so neither ListCveNomina nor versionNomina
            ' is touched.
            If Not String.IsNullOrEmpty(FileName) Then
                ' ptr is the index of the Nomina table row paired with the current entity in
                ' Nominas, so the list order must match the order of the Nomina elements in the
                ' file.
                Dim ptr = 0
                ' The caller's UUID is kept here so that each suffix is added to the base value
                ' and not to an already suffixed one.
                Dim UUIDTemp As String = UUID

                ' ReadXml loads the file from disk, so the path must point to readable XML.
                Dim dsTemp = New DataSet()
                dsTemp.ReadXml(FileName)

                For Each Nomina In Nominas
                    ' With no Nomina table, no Version column or no rows, each entity is skipped
                    ' and nothing is saved.
                    If dsTemp IsNot Nothing AndAlso dsTemp.Tables.Contains("Nomina") AndAlso dsTemp.Tables("Nomina").Rows.Count > 0 Then
                        If dsTemp.Tables("Nomina").Columns.Contains("Version") Then
                            ' The version is read from row ptr and not from the entity, so one
                            ' file can mix entries as long as rows and entities line up.
                            If dsTemp.Tables("Nomina").Rows(ptr)("Version").ToString() = "1.2" Then
                                versionNomina = "1.2"
                                ' The first payroll keeps the UUID as given, and later ones get
                                ' the pointer appended: with UUIDTemp "X", the entries use "X",
                                ' "X1", "X2". The parameter is ByVal, so the caller never sees
                                ' these values.
                                If ptr > 0 Then
                                    UUID = String.Format("{0}{1}", UUIDTemp, ptr)
                                End If

                                ' The shared Comprobante is overwritten for each entity before its
                                ' data set is built. For example, percepciones 1000, otros pagos
                                ' 200 and deducciones 150 give Total 1050 and SubTotal 1200.
                                Comprobante.Total = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos - Nomina.TotalDeducciones
                                Comprobante.SubTotal = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos
                                ' The book data set is built from the file, this entity, the
                                ' recalculated Comprobante and the possibly suffixed UUID.
                                Dim Nomina12BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = Me.GetNomina12BookDataSet3_3_List(FileName, Nomina, Comprobante, UUID)
                                If Nomina12BookDataSet IsNot Nothing AndAlso Nomina12BookDataSet.HeaderTable.Rows.Count > 0 Then
                                    ' When the class's Transaction member is set, the save joins
                                    ' that transaction; otherwise Update runs on its own.
                                    If Transaction Is Nothing Then
                                        Nomina12BookDataSet.Update()
                                        ' ptr advances only after a data set is actually saved, so
                                        ' an entity whose data set is empty or Nothing leaves the
                                        ' same row paired with the next entity.
                                        ptr += 1
                                    Else
                                        Nomina12BookDataSet.Update(Transaction)
                                        ptr += 1
                                    End If
                                    ' ListCveNomina must already exist, because Add on Nothing
                                    ' throws; each saved 1.2 payroll appends the ClaveNomina from
                                    ' its header row.
                                    ListCveNomina.Add(CType(Nomina12BookDataSet.HeaderTable.Rows(0)(Me.FieldName.ClaveNomina), String))
                                End If
                            Else
                                ' Any Version other than "1.2" is handled as a 1.1 payroll. This
                                ' branch uses neither the entity nor ptr.
                                versionNomina = "1.1"
                                Dim NominaBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = Me.GetNominaBookDataSet3_3(FileName, Comprobante, UUID)
                                If NominaBookDataSet IsNot Nothing AndAlso NominaBookDataSet.HeaderTable.Rows.Count > 0 Then
                                    If Transaction Is Nothing Then
                                        NominaBookDataSet.Update()
                                    Else
                                        NominaBookDataSet.Update(Transaction)
                                    End If
                                    ' The first 1.1 payroll saved ends the method, and any
                                    ' remaining entities are not processed.
                                    Return CType(NominaBookDataSet.HeaderTable.Rows(0)(Me.FieldName.ClaveNomina), String)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Reached after the 1.2 path, an empty FileName, or when no 1.1 data set had header
            ' rows.
            Return Nothing
        End Function

        ''' <summary>
        ''' Stores the payments complement in the database at ConexionDataBase. Inserts run Pago,
        ''' then DoctoRelacionado, then Impuestos, then Retencion and Traslado, and the result is
        ''' always Nothing.
        ''' </summary>
        Public Function Save3_3Pagos(ByVal FileName As String, ByVal id As Integer, ByVal ConexionDataBase As String, ByVal esArchivo As Boolean) As String
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConexionDataBase}
            Dim pagos As New CLS_ComplementosPagosInfo
            Dim p As New CLS_Pago
            Dim bal As New CLS_ComplementosPagosBAL
            Dim pagoId As Integer = 0
            Dim impuestoId As Integer = 0
            Dim Comprobante As New CLS_ComprobanteInfo
            Dim ListPago As New List(Of CLS_Pago)
            Dim pago As New CLS_Pago
            Dim doctoRelacionado As New CLS_DoctoRelacionado
            Dim lstDoctoRealcionado As New List(Of CLS_DoctoRelacionado)
            ' esArchivo chooses how FileName is read: True means it is a path whose text is read,
            ' False means it already holds the XML text.
            If esArchivo Then
                Comprobante.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
            Else
                Comprobante.CFDXML = FileName
            End If

            Dim AddendaBAL As New CLS_AddendaBAL
            ' The addenda node is removed and the comprobante is passed through ConservarPagos
            ' before parsing, so the DataSet sees the XML as these calls leave it.
            AddendaBAL.RemoveAddendaNode(Comprobante)
            Dim IoXMLBAL As New CLS_IoXMLBAL
            IoXMLBAL.ConservarPagos(Comprobante)
            Dim reader As New StringReader(Comprobante.CFDXML)
            Dim ds As New DataSet
            ' Reading from a StringReader parses the in-memory text rather than a file, with the
            ' same table inference as ReadXml on a path.
            ds.ReadXml(reader)
            ' Without a Pago table or with no Pago rows, nothing is inserted.
            If ds IsNot Nothing AndAlso ds.Tables.Contains("Pago") AndAlso ds.Tables("Pago").Rows.Count > 0 Then
                ' The same pago object is reused for every row. Columns are shared by every row of
                ' a table, so each row overwrites the same set of properties.
                For Each pagoRow As DataRow In ds.Tables("Pago").Rows
                    ' Columns.Contains returns a Boolean; converting it to "True" or "False" and
                    ' back with CBool gives the same value, so each test just checks the column
                    ' exists.
                    If CBool(ds.Tables("Pago").Columns.Contains("FechaPago").ToString) = True Then
                        pago.FechaPago = pagoRow("FechaPago").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString) = True Then
                        pago.FormaDePagoP = pagoRow("FormaDePagoP").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("MonedaP").ToString) = True Then
                        pago.MonedaP = pagoRow("MonedaP").ToString
                    End If
                    ' FormaDePagoP is assigned a second time, and this assignment wins: an empty
                    ' value is stored as 0 and any other value as its text.
                    If CBool(ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString) = True Then
                        pago.FormaDePagoP = IIf(pagoRow("FormaDePagoP").ToString = "", 0, pagoRow("FormaDePagoP").ToString)
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("Monto").ToString) = True Then
                        ' An empty Monto becomes 0; any other text goes through IIf as an Object
                        ' and is converted on assignment to the property's type.
                        pago.Monto = IIf(pagoRow("Monto").ToString = "", 0, pagoRow("Monto").ToString)
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("NumOperacion").ToString) = True Then
                        pago.NumOperacion = pagoRow("NumOperacion").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString) = True Then
                        pago.RfcEmisorCtaOrd = pagoRow("RfcEmisorCtaOrd").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString) = True Then
                        pago.NomBancoOrdExt = pagoRow("NomBancoOrdExt").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("CtaOrdenante").ToString) = True Then
                        pago.CtaOrdenante = pagoRow("CtaOrdenante").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString) = True Then
                        pago.RfcEmisorCtaBen = pagoRow("RfcEmisorCtaBen").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString) = True Then
                        pago.CtaBeneficiario = pagoRow("CtaBeneficiario").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("TipoCadPago").ToString) = True Then
                        pago.TipoCadPago = pagoRow("TipoCadPago").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("CertPago").ToString) = True Then
                        pago.CertPago = pagoRow("CertPago").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("CadPago").ToString) = True Then
                        pago.CadPago = pagoRow("CadPago").ToString
                    End If
                    If CBool(ds.Tables("Pago").Columns.Contains("SelloPago").ToString) = True Then
                        pago.SelloPago = pagoRow("SelloPago").ToString
                    End If
                    ' Each pago is tagged with the caller's operation id and the issuer RFC. The
                    ' RFC comes from the first Emisor row, so the XML must contain an Emisor
                    ' element with an Rfc attribute.
                    pago.OperacionId = id
                    pago.RFC = CStr(ds.Tables("Emisor").Rows(0)("Rfc"))
                    ' The key returned by Insert2 is the parent key for this pago's related
                    ' documents and tax totals below.
                    pagoId = bal.Insert2(pago, ConexionDataBase)
                    If ds IsNot Nothing AndAlso ds.Tables.Contains("DoctoRelacionado") AndAlso ds.Tables("DoctoRelacionado").Rows.Count > 0 Then
                        For Each doctoRow As DataRow In ds.Tables("DoctoRelacionado").Rows
                            ' Pago_Id is the link column generated by ReadXml for nesting, so only
                            ' documents nested inside the current Pago element match; the rest of
                            ' the table is skipped for this pago.
                            If doctoRow("Pago_Id").ToString = pagoRow("Pago_Id").ToString Then

                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString) = True Then
                                    doctoRelacionado.IdDocumento = doctoRow("IdDocumento").ToString
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString) = True Then
                                    doctoRelacionado.Serie = doctoRow("Serie").ToString
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString) = True Then
                                    doctoRelacionado.Folio = doctoRow("Folio").ToString
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString) = True Then
                                    doctoRelacionado.MonedaDR = doctoRow("MonedaDR").ToString
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString) = True Then
                                    ' An empty exchange rate becomes 0; otherwise the raw cell
                                    ' value is passed on, not its text as with the other amounts.
                                    doctoRelacionado.TipoCambioDR = IIf(doctoRow("TipoCambioDR").ToString = "", 0, doctoRow("TipoCambioDR"))
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString) = True Then
                                    doctoRelacionado.MetodoDePagoDR = doctoRow("MetodoDePagoDR").ToString
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString) = True Then
                                    doctoRelacionado.NumParcialidad = doctoRow("NumParcialidad").ToString
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString) = True Then
                                    doctoRelacionado.ImpSaldoAnt = IIf(doctoRow("ImpSaldoAnt").ToString = "", 0, doctoRow("ImpSaldoAnt").ToString)
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString) = True Then
                                    doctoRelacionado.ImpPagado = IIf(doctoRow("ImpPagado").ToString = "", 0, doctoRow("ImpPagado").ToString)
                                End If
                                If CBool(ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString) = True Then
                                    doctoRelacionado.ImpSaldoInsoluto = IIf(doctoRow("ImpSaldoInsoluto").ToString = "", 0, doctoRow("ImpSaldoInsoluto").ToString)
                                End If

                                ' Each related document is tied to the just-inserted pago through
                                ' pagoId and then inserted; the object is reused, so every
                                ' matching row overwrites it before Insert3.
                                doctoRelacionado.OperacionId = pagoId
                                bal.Insert3(doctoRelacionado, ConexionDataBase)

                            End If

                        Next

                    End If

                    ' Impuestos rows are filtered by Pago_Id, so rows not nested under the current
                    ' pago are skipped.
                    If ds IsNot Nothing AndAlso ds.Tables.Contains("Impuestos") AndAlso ds.Tables("Impuestos").Rows.Count > 0 Then
                        Dim impuestos As New CLS_Impuestos
                        For Each impuesto As DataRow In ds.Tables("Impuestos").Rows
                            If impuesto("Pago_Id").ToString = pagoRow("Pago_Id").ToString Then

                                If CBool(ds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString) = True Then
                                    impuestos.TotalImpuestosRetenidos = IIf(impuesto("TotalImpuestosRetenidos").ToString = "", 0, impuesto("TotalImpuestosRetenidos").ToString)
                                End If
                                If CBool(ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString) = True Then
                                    impuestos.TotalImpuestosTrasladados = IIf(impuesto("TotalImpuestosTrasladados").ToString = "", 0, impuesto("TotalImpuestosTrasladados").ToString)
                                End If
                                ' Insert4 stores the tax totals under the pago and returns
                                ' impuestoId, the parent key for the retention and transfer rows
                                ' inserted next.
                                impuestos.OperacionId = pagoId
                                impuestoId = bal.Insert4(impuestos, ConexionDataBase)
                                If ds IsNot Nothing AndAlso ds.Tables.Contains("Retenciones") AndAlso ds.Tables("Retenciones").Rows.Count > 0 Then
                                    For Each retenciones As DataRow In ds.Tables("Retenciones").Rows
                                        ' Retenciones is the container element, matched to the
                                        ' current tax row through Impuestos_Id; its Retencion
                                        ' children are then matched through Retenciones_Id, giving
                                        ' a two-step walk down the nesting.
                                        If retenciones("Impuestos_Id").ToString = impuesto("Impuestos_Id").ToString Then
                                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Retencion") AndAlso ds.Tables("Retencion").Rows.Count > 0 Then
                                                Dim retencion As New CLS_Retencion
                                                For Each ret As DataRow In ds.Tables("Retencion").Rows
                                                    If ret("Retenciones_Id").ToString = retenciones("Retenciones_Id").ToString Then
                                                        If CBool(ds.Tables("Retencion").Columns.Contains("Impuesto").ToString) = True Then
                                                            retencion.Impuesto = ret("Impuesto").ToString
                                                        End If
                                                        If CBool(ds.Tables("Retencion").Columns.Contains("Importe").ToString) = True Then
                                                            retencion.Importe = IIf(ret("Importe").ToString = "", 0, ret("Importe").ToString)
                                                        End If
                                                        ' Every Retencion found under this tax total is
                                                        ' stored with impuestoId as its parent and inserted
                                                        ' before the next row is read.
                                                        retencion.OperacionId = impuestoId
                                                        bal.Insert5(retencion, ConexionDataBase)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                                If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslados") AndAlso ds.Tables("Traslados").Rows.Count > 0 Then
                                    For Each traslados As DataRow In ds.Tables("Traslados").Rows
                                        ' Traslados are walked the same way as the retentions: the
                                        ' container matches through Impuestos_Id, and each
                                        ' Traslado matches its container through Traslados_Id.
                                        If traslados("Impuestos_Id").ToString = impuesto("Impuestos_Id").ToString Then
                                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslado") AndAlso ds.Tables("Traslado").Rows.Count > 0 Then
                                                Dim traslado As New CLS_Traslado
                                                For Each tras As DataRow In ds.Tables("Traslado").Rows
                                                    If tras("Traslados_Id").ToString = traslados("Traslados_Id").ToString Then
                                                        If CBool(ds.Tables("Traslado").Columns.Contains("Impuesto").ToString) = True Then
                                                            traslado.Impuesto = tras("Impuesto").ToString
                                                        End If
                                                        If CBool(ds.Tables("Traslado").Columns.Contains("TipoFactor").ToString) = True Then
                                                            traslado.TipoFactor = tras("TipoFactor").ToString
                                                        End If
                                                        If CBool(ds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString) = True Then
                                                            ' Empty TasaOCuota and Importe values are stored as
                                                            ' 0, the same rule used for the payment amounts.
                                                            traslado.TasaOCuota = IIf(tras("TasaOCuota").ToString = "", 0, tras("TasaOCuota").ToString)
                                                        End If
                                                        If CBool(ds.Tables("Traslado").Columns.Contains("Importe").ToString) = True Then
                                                            traslado.Importe = IIf(tras("Importe").ToString = "", 0, tras("Importe").ToString)
                                                        End If
                                                        ' Each transfer is linked to the same tax total as
                                                        ' the retentions, then inserted with Insert6.
                                                        traslado.OperacionId = impuestoId
                                                        bal.Insert6(traslado, ConexionDataBase)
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

            ' Nothing is returned whether or not any rows were inserted, so callers cannot tell
            ' from the result whether the complement was stored.
            Return Nothing
        End Function

    End Class
End Namespace
