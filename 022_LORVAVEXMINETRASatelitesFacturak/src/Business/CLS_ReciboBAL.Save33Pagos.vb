' Imports a CFDI 3.3 file's payment complement into the database as a tree of parent and child
' records. The XML text is read and passed through addenda and payment-preserving steps, then
' loaded into a DataSet, whose inferred tables hold Pago, DoctoRelacionado, Impuestos,
' Retenciones/Retencion and Traslados/Traslado rows. Each Pago row is inserted first. The key
' returned by that insert becomes the OperacionId of its related documents and tax totals. The key
' of each tax total in turn becomes the OperacionId of its withheld and transferred taxes, so
' parents must always be inserted before their children.
Imports System.Data.SqlClient
Imports LORVAVEX.DATA.MINETRA.Generico
Imports LORVAVEX.DATA.MINETRA.Interfaces
Imports LORVAVEX.BUSINESS.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.SupportBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.WebService
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects


Namespace Business
Partial Public Class CLS_ReciboBAL

    Public Function Save3_3Pagos(ByVal FileName As String, ByVal id As Integer, Optional Is_eFact_ReceivedCFD As Boolean = False, Optional BookName As String = "") As String

        Dim DoctoRelacionado As New CLS_ComplementosPagosInfo
        Dim Pago As New CLS_Pago
        ' Every insert below goes through this one object, so all records use the same
        ' ConnectionString.
        Dim DAL As New CLS_ComplementosPagosBAL With {.ConnectionString = ConnectionString}

        ' Holds the key returned by the current Pago insert. It is reused as the parent key for
        ' that payment's documents and tax totals.
        Dim PagoId As Integer = 0
        Dim ImpuestosId As Integer = 0
        Dim CFD As New CLS_ComprobanteInfo
        Dim DoctoRelacionadoL As New List(Of CLS_Pago)
        Dim Pagos As New CLS_Pago
        Dim doc As New CLS_DoctoRelacionado
        Dim docL As New List(Of CLS_DoctoRelacionado)

        ' The raw XML text is kept in CFD.CFDXML, which is what the DataSet is later built from.
        CFD.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)

        Dim bal As New CLS_AddendaBAL
        ' Both this call and ConservarPagos receive CFD before its CFDXML is parsed, so any change
        ' they make to that text shapes the tables below.
        bal.RemoveAddendaNode(CFD)

        Dim ioBAL As New CLS_IoXMLBAL
        ioBAL.ConservarPagos(CFD)
        ' Cargar xml en el DataSet
        Dim strXMLReader As New IO.StringReader(CFD.CFDXML)
        Dim ds As New DataSet
        ' ReadXml infers one table per nested element and adds <Parent>_Id columns that link child
        ' rows to their parent row. The Pago_Id, Impuestos_Id, Retenciones_Id and Traslados_Id
        ' comparisons below rely on those columns.
        ds.ReadXml(strXMLReader)

        ' Loaded from the file on disk rather than from the processed text, and used here only for
        ' the issuer RFC stored on each payment.
        Dim objXML As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(FileName)
        ' A file with no Pago elements, or with an empty Pago table, inserts nothing.
        If ds IsNot Nothing AndAlso ds.Tables.Contains("Pago") AndAlso ds.Tables("Pago").Rows.Count > 0 Then

            For Each dr As DataRow In ds.Tables("Pago").Rows

                ' Columns.Contains yields a Boolean whose ToString gives "True" or "False", and If
                ' converts that back, so each line only tests whether the column exists. When a
                ' column is absent, the assignment is skipped and the single Pagos object keeps
                ' the value it had from an earlier row.
                If ds.Tables("Pago").Columns.Contains("FechaPago").ToString Then Pagos.FechaPago = dr("FechaPago").ToString
                If ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then Pagos.FormaDePagoP = dr("FormaDePagoP").ToString
                If ds.Tables("Pago").Columns.Contains("MonedaP").ToString Then Pagos.MonedaP = dr("MonedaP").ToString
                ' Overwrites the value set two lines above, mapping an empty FormaDePagoP to 0.
                ' IIf evaluates both branches before choosing.
                If ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then Pagos.FormaDePagoP = IIf(dr("FormaDePagoP").ToString = "", 0, dr("FormaDePagoP").ToString)
                ' An empty Monto becomes 0. Otherwise the text is handed to the property and
                ' converted implicitly.
                If ds.Tables("Pago").Columns.Contains("Monto").ToString Then Pagos.Monto = IIf(dr("Monto").ToString = "", 0, dr("Monto").ToString)
                If ds.Tables("Pago").Columns.Contains("NumOperacion").ToString Then Pagos.NumOperacion = dr("NumOperacion").ToString
                If ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then Pagos.RfcEmisorCtaOrd = dr("RfcEmisorCtaOrd").ToString
                If ds.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then Pagos.NomBancoOrdExt = dr("NomBancoOrdExt").ToString
                If ds.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then Pagos.CtaOrdenante = dr("CtaOrdenante").ToString
                If ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then Pagos.RfcEmisorCtaBen = dr("RfcEmisorCtaBen").ToString
                If ds.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then Pagos.CtaBeneficiario = dr("CtaBeneficiario").ToString
                If ds.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then Pagos.TipoCadPago = dr("TipoCadPago").ToString
                If ds.Tables("Pago").Columns.Contains("CertPago").ToString Then Pagos.CertPago = dr("CertPago").ToString
                If ds.Tables("Pago").Columns.Contains("CadPago").ToString Then Pagos.CadPago = dr("CadPago").ToString
                If ds.Tables("Pago").Columns.Contains("SelloPago").ToString Then Pagos.SelloPago = dr("SelloPago").ToString
                ' Every payment row carries the same caller-supplied id plus the issuer RFC from
                ' objXML.
                Pagos.OperacionId = id
                Pagos.RFC = objXML.Emisor.Rfc
                ' The book id is looked up again for each Pago row, and only when a BookName is
                ' given. With no BookName, ComprobanteId and ComprobanteBookId are left untouched.
                If BookName <> "" Then
                    Dim BookDal As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                    Dim BookId As Integer = BookDal.GetBookId(BookName)
                    Pagos.ComprobanteId = id
                    Pagos.ComprobanteBookId = BookId
                End If
                ' The key returned here becomes the OperacionId of this payment's related
                ' documents and tax totals.
                PagoId = DAL.Insert2(Pagos, Is_eFact_ReceivedCFD)
                If ds IsNot Nothing AndAlso ds.Tables.Contains("DoctoRelacionado") AndAlso ds.Tables("DoctoRelacionado").Rows.Count > 0 Then
                    For Each docrow As DataRow In ds.Tables("DoctoRelacionado").Rows
                        ' Matches child rows by the generated Pago_Id. For example, the second
                        ' <Pago> gets Pago_Id 1, so only DoctoRelacionado rows whose Pago_Id is 1
                        ' are inserted under its PagoId.
                        If docrow("Pago_Id").ToString = dr("Pago_Id").ToString Then
                            ' The same doc instance is refilled and inserted for every matching
                            ' row, across all payments.
                            If ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then doc.IdDocumento = docrow("IdDocumento").ToString
                            If ds.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then doc.Serie = docrow("Serie").ToString
                            If ds.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then doc.Folio = docrow("Folio").ToString
                            If ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then doc.MonedaDR = docrow("MonedaDR").ToString
                            ' Unlike the other amounts, a non-empty TipoCambioDR is passed as the
                            ' raw cell value rather than its text.
                            If ds.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString Then doc.TipoCambioDR = IIf(docrow("TipoCambioDR").ToString = "", 0, docrow("TipoCambioDR"))
                            If ds.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString Then doc.MetodoDePagoDR = docrow("MetodoDePagoDR").ToString
                            If ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then doc.NumParcialidad = docrow("NumParcialidad").ToString
                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then doc.ImpSaldoAnt = IIf(docrow("ImpSaldoAnt").ToString = "", 0, docrow("ImpSaldoAnt").ToString)
                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then doc.ImpPagado = IIf(docrow("ImpPagado").ToString = "", 0, docrow("ImpPagado").ToString)
                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then doc.ImpSaldoInsoluto = IIf(docrow("ImpSaldoInsoluto").ToString = "", 0, docrow("ImpSaldoInsoluto").ToString)
                            ' Ties the document to the payment just inserted.
                            doc.OperacionId = PagoId
                            DAL.Insert3(doc, Is_eFact_ReceivedCFD)
                        End If
                    Next
                End If
                If ds IsNot Nothing AndAlso ds.Tables.Contains("Impuestos") AndAlso ds.Tables("Impuestos").Rows.Count > 0 Then
                    ' A new Imp is created per payment but reused across that payment's matching
                    ' Impuestos rows.
                    Dim Imp As New CLS_Impuestos
                    For Each Improw As DataRow In ds.Tables("Impuestos").Rows


                        If Improw("Pago_Id").ToString = dr("Pago_Id").ToString Then


                            If ds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then Imp.TotalImpuestosRetenidos = IIf(Improw("TotalImpuestosRetenidos").ToString = "", 0, Improw("TotalImpuestosRetenidos").ToString)
                            If ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then Imp.TotalImpuestosTrasladados = IIf(Improw("TotalImpuestosTrasladados").ToString = "", 0, Improw("TotalImpuestosTrasladados").ToString)
                            Imp.OperacionId = PagoId
                            ' This key links the Retencion and Traslado rows inserted below to
                            ' this tax total.
                            ImpuestosId = DAL.Insert4(Imp, Is_eFact_ReceivedCFD)


                            ' Uses a two-level match. A Retenciones row belongs to this tax total
                            ' by Impuestos_Id, and each Retencion row belongs to that container by
                            ' Retenciones_Id. For example, Impuestos_Id 0 → Retenciones_Id 0 →
                            ' every Retencion whose Retenciones_Id is 0.
                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Retenciones") AndAlso ds.Tables("Retenciones").Rows.Count > 0 Then
                                For Each retrow As DataRow In ds.Tables("Retenciones").Rows
                                    If retrow("Impuestos_Id").ToString = Improw("Impuestos_Id").ToString Then
                                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Retencion") AndAlso ds.Tables("Retencion").Rows.Count > 0 Then
                                            ' One CLS_Retencion is created per matching container
                                            ' and refilled for each of its Retencion rows.
                                            Dim ret As New CLS_Retencion
                                            For Each retrowP As DataRow In ds.Tables("Retencion").Rows
                                                If retrowP("Retenciones_Id").ToString = retrow("Retenciones_Id").ToString Then
                                                    If ds.Tables("Retencion").Columns.Contains("Impuesto").ToString Then ret.Impuesto = retrowP("Impuesto").ToString
                                                    If ds.Tables("Retencion").Columns.Contains("Importe").ToString Then ret.Importe = IIf(retrowP("Importe").ToString = "", 0, retrowP("Importe").ToString)
                                                    ' The withheld tax hangs off the tax total, not off
                                                    ' the payment.
                                                    ret.OperacionId = ImpuestosId
                                                    DAL.Insert5(ret, Is_eFact_ReceivedCFD)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If


                            ' Mirrors the Retenciones walk: Traslados rows are matched by
                            ' Impuestos_Id, then Traslado rows by Traslados_Id.
                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslados") AndAlso ds.Tables("Traslados").Rows.Count > 0 Then
                                For Each traslarow As DataRow In ds.Tables("Traslados").Rows
                                    If traslarow("Impuestos_Id").ToString = Improw("Impuestos_Id").ToString Then
                                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslado") AndAlso ds.Tables("Traslado").Rows.Count > 0 Then
                                            Dim tra As New CLS_Traslado
                                            For Each trasrow As DataRow In ds.Tables("Traslado").Rows
                                                If trasrow("Traslados_Id").ToString = traslarow("Traslados_Id").ToString Then
                                                    If ds.Tables("Traslado").Columns.Contains("Impuesto").ToString Then tra.Impuesto = trasrow("Impuesto").ToString
                                                    If ds.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then tra.TipoFactor = trasrow("TipoFactor").ToString
                                                    ' An empty TasaOCuota or Importe becomes 0.
                                                    ' Non-empty text is passed on for implicit
                                                    ' conversion.
                                                    If ds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then tra.TasaOCuota = IIf(trasrow("TasaOCuota").ToString = "", 0, trasrow("TasaOCuota").ToString)
                                                    If ds.Tables("Traslado").Columns.Contains("Importe").ToString Then tra.Importe = IIf(trasrow("Importe").ToString = "", 0, trasrow("Importe").ToString)
                                                    ' Like the withheld taxes, each transferred tax is
                                                    ' keyed to the tax total just inserted.
                                                    tra.OperacionId = ImpuestosId
                                                    DAL.Insert6(tra, Is_eFact_ReceivedCFD)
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


    End Function

End Class
End Namespace
