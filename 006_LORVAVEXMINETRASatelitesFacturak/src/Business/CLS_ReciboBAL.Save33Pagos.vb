' Reads a CFDI 3.3 payment complement file and stores its payments and their child records through
' CLS_ComplementosPagosBAL. The XML text is read, has its addenda removed and is passed through
' ConservarPagos before a DataSet infers tables from it. The same file is also loaded as a cfdv3_3
' Comprobante, used only for the issuer or receiver RFC. Each Pago row is inserted first, and the
' key returned by Insert2 becomes the OperacionId of its related documents and tax totals. The key
' from Insert4 becomes the OperacionId of the retentions and transfers under those totals, and
' child rows find their parents through the Pago_Id, Impuestos_Id, Retenciones_Id and Traslados_Id
' columns that DataSet inference adds for nested elements.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' id becomes the OperacionId of each payment for issued files and its ComprobanteId when
    ''' BookName is given. For received files, IdOperation takes the OperacionId role instead.
    ''' Is_eFact_ReceivedCFD is passed unchanged to every insert call.
    ''' </summary>
    Public Function Save3_3Pagos(ByVal FileName As String, ByVal id As Integer, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False, Optional ByVal BookName As String = "", Optional ByVal IdOperation As Integer = 0) As String


        Dim cfComp As New CLS_ComplementosPagosInfo
        Dim cfp As New CLS_Pago
        ' Every insert in this method goes through this one instance, which shares this object's
        ' ConnectionString.
        Dim cfpDAL As New CLS_ComplementosPagosBAL With {
            .ConnectionString = ConnectionString
        }
        ' ancp holds the key returned by Insert2 for the current payment, and anrt holds the key
        ' returned by Insert4 for the current tax totals row; child records use these to point at
        ' their parent.
        Dim ancp As Integer = 0
        Dim anrt As Integer = 0
        Dim oComp As New CLS_ComprobanteInfo
        Dim oListPagos As New List(Of CLS_Pago)
        ' Created once, outside the payment loop, so every Pago row fills and inserts this same
        ' instance. A field whose column is absent keeps whatever the previous row set.
        Dim objPayT As New CLS_Pago
        Dim objRelateT As New CLS_DoctoRelacionado

        Dim objListRelateT As New List(Of CLS_DoctoRelacionado)
        ' The raw XML text goes into CFDXML so the addenda removal and ConservarPagos below can
        ' work on oComp before parsing.
        oComp.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)

        ''Remove
        Dim objBalAddenda As New CLS_AddendaBAL
        ' The removal must run before the StringReader below, because the DataSet is built from
        ' CFDXML as it stands after both of these calls.
        objBalAddenda.RemoveAddendaNode(oComp)

        Dim objConserva As New CLS_IoXMLBAL
        objConserva.ConservarPagos(oComp)

        ' ReadXml with no schema infers one table per repeating or complex element. Nested
        ' elements get linking columns named Parent_Id, which the loops below compare as strings.
        Dim objstringR As New IO.StringReader(oComp.CFDXML)
        Dim ds3 As New DataSet
        ds3.ReadXml(objstringR)

        ' Parsed from the file on disk, not from the modified CFDXML, so the Emisor and Receptor
        ' values come from the file as read.
        Dim comp33Obj As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)


        If ds3 IsNot Nothing Then

            If ds3.Tables.Contains("Pago") Then
                If ds3.Tables("Pago").Rows.Count > 0 Then
                    For Each oRowPay As DataRow In ds3.Tables("Pago").Rows

                        ' Columns.Contains returns a Boolean, and its string form "True" or
                        ' "False" is converted back to Boolean for the If. The test therefore acts
                        ' as a plain column-exists check, and the same pattern is used for every
                        ' field below.
                        If ds3.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                            objPayT.FechaPago = oRowPay("FechaPago").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                            objPayT.FormaDePagoP = oRowPay("FormaDePagoP").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                            objPayT.MonedaP = oRowPay("MonedaP").ToString
                        End If


                        ' This second assignment overwrites the one above. An empty FormaDePagoP
                        ' becomes 0 before it is assigned to the property.
                        If ds3.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                            objPayT.FormaDePagoP = IIf(oRowPay("FormaDePagoP").ToString = "", 0, oRowPay("FormaDePagoP").ToString)
                        End If

                        If ds3.Tables("Pago").Columns.Contains("Monto").ToString Then
                            ' IIf evaluates both branches and returns Object. An empty Monto
                            ' yields 0, and a value such as "1500.00" is passed as a string for
                            ' the property's type to convert.
                            objPayT.Monto = IIf(oRowPay("Monto").ToString = "", 0, oRowPay("Monto").ToString)
                        End If

                        If ds3.Tables("Pago").Columns.Contains("NumOperacion").ToString Then
                            objPayT.NumOperacion = oRowPay("NumOperacion").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then
                            objPayT.RfcEmisorCtaOrd = oRowPay("RfcEmisorCtaOrd").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then
                            objPayT.NomBancoOrdExt = oRowPay("NomBancoOrdExt").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then
                            objPayT.CtaOrdenante = oRowPay("CtaOrdenante").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then
                            objPayT.RfcEmisorCtaBen = oRowPay("RfcEmisorCtaBen").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then
                            objPayT.CtaBeneficiario = oRowPay("CtaBeneficiario").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then
                            objPayT.TipoCadPago = oRowPay("TipoCadPago").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("CertPago").ToString Then
                            objPayT.CertPago = oRowPay("CertPago").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("CadPago").ToString Then
                            objPayT.CadPago = oRowPay("CadPago").ToString
                        End If

                        If ds3.Tables("Pago").Columns.Contains("SelloPago").ToString Then
                            objPayT.SelloPago = oRowPay("SelloPago").ToString
                        End If

                        ' These are the issued-file defaults; the block below replaces both for
                        ' received files.
                        objPayT.OperacionId = id
                        objPayT.RFC = comp33Obj.Emisor.Rfc


                        ' CfdDirection is a member of this class, not a parameter. When it is
                        ' Received, the payment is keyed by the receiver RFC and by IdOperation
                        ' instead of id.
                        If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.Received Then
                            objPayT.RFC = comp33Obj.Receptor.Rfc
                            objPayT.OperacionId = IdOperation
                        End If


                        ' The book lookup only happens when a name is given. Otherwise
                        ' ComprobanteId and ComprobanteBookId are not set here and keep the
                        ' instance's current values.
                        If BookName <> "" Then
                            Dim cnfBloq As New CLS_Conf_Bloq
                            cnfBloq.ConnectionString = Me.ConnectionString
                            Dim BookId As Integer = cnfBloq.GetBookId(BookName)
                            objPayT.ComprobanteId = id
                            objPayT.ComprobanteBookId = BookId
                        End If

                        ' The payment must be inserted before its children, because ancp is the
                        ' parent key given to every DoctoRelacionado and Impuestos row of this
                        ' payment.
                        ancp = cfpDAL.Insert2(objPayT, Is_eFact_ReceivedCFD)

                        ''DoctoRelacionado
                        If ds3.Tables.Contains("DoctoRelacionado") Then
                            If ds3.Tables("DoctoRelacionado").Rows.Count > 0 Then
                                For Each rowDoctoR As DataRow In ds3.Tables("DoctoRelacionado").Rows
                                    ' A related document belongs to this payment when both rows
                                    ' carry the same inferred Pago_Id. For example, the second
                                    ' Pago element gets Pago_Id 1, and only DoctoRelacionado rows
                                    ' with Pago_Id 1 are stored under it.
                                    If rowDoctoR("Pago_Id").ToString = oRowPay("Pago_Id").ToString Then
                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                            objRelateT.IdDocumento = rowDoctoR("IdDocumento").ToString
                                        End If


                                        ' Serie is the only related-document field cleared first,
                                        ' so a missing Serie column yields an empty string rather
                                        ' than the value from an earlier document.
                                        objRelateT.Serie = String.Empty
                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                            objRelateT.Serie = rowDoctoR("Serie").ToString
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                            objRelateT.Folio = rowDoctoR("Folio").ToString
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                            objRelateT.MonedaDR = rowDoctoR("MonedaDR").ToString
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString Then
                                            ' The raw cell value is passed here, not its string. A
                                            ' DBNull cell gives "" from ToString and so becomes 0.
                                            objRelateT.TipoCambioDR = IIf(rowDoctoR("TipoCambioDR").ToString = "", 0, rowDoctoR("TipoCambioDR"))
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString Then
                                            objRelateT.MetodoDePagoDR = rowDoctoR("MetodoDePagoDR").ToString
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                            objRelateT.NumParcialidad = rowDoctoR("NumParcialidad").ToString
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                            ' Each of the three balance amounts maps an empty
                                            ' string to 0. The string branch is evaluated as well,
                                            ' because IIf evaluates both arguments.
                                            objRelateT.ImpSaldoAnt = IIf(rowDoctoR("ImpSaldoAnt").ToString = "", 0, rowDoctoR("ImpSaldoAnt").ToString)
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                            objRelateT.ImpPagado = IIf(rowDoctoR("ImpPagado").ToString = "", 0, rowDoctoR("ImpPagado").ToString)
                                        End If

                                        If ds3.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                            objRelateT.ImpSaldoInsoluto = IIf(rowDoctoR("ImpSaldoInsoluto").ToString = "", 0, rowDoctoR("ImpSaldoInsoluto").ToString)
                                        End If

                                        ' objRelateT is one instance reused for all related
                                        ' documents of all payments. Only its fields, updated
                                        ' before each call, distinguish one Insert3 from the next.
                                        objRelateT.OperacionId = ancp

                                        cfpDAL.Insert3(objRelateT, Is_eFact_ReceivedCFD)

                                    End If
                                Next
                            End If
                        End If

                        ''Impuestos
                        If ds3.Tables.Contains("Impuestos") Then
                            If ds3.Tables("Impuestos").Rows.Count > 0 Then
                                ' Created once per payment, so all Impuestos rows matched to this
                                ' payment share one instance.
                                Dim objTotalesT As New CLS_Impuestos
                                For Each rowImpT As DataRow In ds3.Tables("Impuestos").Rows
                                    ' An Impuestos row is stored for this payment only when its
                                    ' Pago_Id matches. Impuestos elements elsewhere in the XML do
                                    ' not match any Pago_Id here and are skipped.
                                    If rowImpT("Pago_Id").ToString = oRowPay("Pago_Id").ToString Then
                                        If ds3.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then
                                            objTotalesT.TotalImpuestosRetenidos = IIf(rowImpT("TotalImpuestosRetenidos").ToString = "", 0, rowImpT("TotalImpuestosRetenidos").ToString)
                                        End If

                                        If ds3.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then
                                            objTotalesT.TotalImpuestosTrasladados = IIf(rowImpT("TotalImpuestosTrasladados").ToString = "", 0, rowImpT("TotalImpuestosTrasladados").ToString)
                                        End If

                                        objTotalesT.OperacionId = ancp
                                        ' Insert4 must return before the retention and transfer
                                        ' loops, which need anrt as their parent key.
                                        anrt = cfpDAL.Insert4(objTotalesT, Is_eFact_ReceivedCFD)

                                        ''Retenciones

                                        If ds3.Tables.Contains("Retenciones") Then
                                            If ds3.Tables("Retenciones").Rows.Count > 0 Then
                                                For Each rowRTR As DataRow In ds3.Tables("Retenciones").Rows
                                                    ' Retentions are reached in two hops. A Retenciones
                                                    ' row matches this Impuestos row by Impuestos_Id,
                                                    ' then Retencion rows match that Retenciones row by
                                                    ' Retenciones_Id. For example, Impuestos_Id 0 leads
                                                    ' to Retenciones_Id 0, and each Retencion row with
                                                    ' Retenciones_Id 0 is inserted.
                                                    If rowRTR("Impuestos_Id").ToString = rowImpT("Impuestos_Id").ToString Then
                                                        If ds3.Tables.Contains("Retencion") Then
                                                            If ds3.Tables("Retencion").Rows.Count > 0 Then
                                                                ' One instance per matching Retenciones row;
                                                                ' Impuesto and Importe are overwritten before each
                                                                ' Insert5.
                                                                Dim objRetencion As New CLS_Retencion
                                                                For Each rowR As DataRow In ds3.Tables("Retencion").Rows
                                                                    If rowR("Retenciones_Id").ToString = rowRTR("Retenciones_Id").ToString Then
                                                                        If ds3.Tables("Retencion").Columns.Contains("Impuesto").ToString Then
                                                                            objRetencion.Impuesto = rowR("Impuesto").ToString
                                                                        End If

                                                                        If ds3.Tables("Retencion").Columns.Contains("Importe").ToString Then
                                                                            objRetencion.Importe = IIf(rowR("Importe").ToString = "", 0, rowR("Importe").ToString)
                                                                        End If

                                                                        ' Each retention is tied to the tax totals row just
                                                                        ' inserted, not to the payment directly.
                                                                        objRetencion.OperacionId = anrt
                                                                        cfpDAL.Insert5(objRetencion, Is_eFact_ReceivedCFD)
                                                                    End If
                                                                Next
                                                            End If
                                                        End If


                                                    End If
                                                Next
                                            End If
                                        End If


                                        ''Traslados
                                        If ds3.Tables.Contains("Traslados") Then
                                            If ds3.Tables("Traslados").Rows.Count > 0 Then
                                                For Each rowTRS As DataRow In ds3.Tables("Traslados").Rows
                                                    ' Transfers follow the same two-hop match as
                                                    ' retentions. Traslados matches the Impuestos row by
                                                    ' Impuestos_Id, then Traslado rows match by
                                                    ' Traslados_Id.
                                                    If rowTRS("Impuestos_Id").ToString = rowImpT("Impuestos_Id").ToString Then
                                                        If ds3.Tables.Contains("Traslado") Then
                                                            If ds3.Tables("Traslado").Rows.Count > 0 Then
                                                                Dim objTrasladosT As New CLS_Traslado
                                                                For Each rowT As DataRow In ds3.Tables("Traslado").Rows
                                                                    If rowT("Traslados_Id").ToString = rowTRS("Traslados_Id").ToString Then
                                                                        If ds3.Tables("Traslado").Columns.Contains("Impuesto").ToString Then
                                                                            objTrasladosT.Impuesto = rowT("Impuesto").ToString
                                                                        End If

                                                                        If ds3.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then
                                                                            objTrasladosT.TipoFactor = rowT("TipoFactor").ToString
                                                                        End If

                                                                        If ds3.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then
                                                                            ' An empty TasaOCuota or Importe is stored as 0;
                                                                            ' other values are passed as strings for the
                                                                            ' property type to convert.
                                                                            objTrasladosT.TasaOCuota = IIf(rowT("TasaOCuota").ToString = "", 0, rowT("TasaOCuota").ToString)
                                                                        End If

                                                                        If ds3.Tables("Traslado").Columns.Contains("Importe").ToString Then
                                                                            objTrasladosT.Importe = IIf(rowT("Importe").ToString = "", 0, rowT("Importe").ToString)
                                                                        End If

                                                                        objTrasladosT.OperacionId = anrt
                                                                        ' Insert6 receives anrt as the parent key, so
                                                                        ' transfers, like retentions, hang off the tax
                                                                        ' totals row of this payment.
                                                                        cfpDAL.Insert6(objTrasladosT, Is_eFact_ReceivedCFD)
                                                                    End If
                                                                Next
                                                            End If
                                                        End If


                                                    End If
                                                Next
                                            End If
                                        End If


                                    End If
                                Next
                            End If
                        End If

                    Next
                End If
            End If
        End If

        ' The method's work is the database inserts made above, and the function hands Nothing
        ' back to the caller.
        Return Nothing
    End Function
End Class
End Namespace
