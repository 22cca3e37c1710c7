' Reads payment-complement data out of a CFDI XML string and manages the related payment records,
' files and reports. GetListPagosFromXML strips the addenda, lets CLS_IoXMLBAL.ConservarPagos work
' on the XML, loads the result into a DataSet and rebuilds the payment tree by matching the *_Id
' key columns that DataSet.ReadXml infers for nested elements. SuprimirPago and ExportToXML2 both
' fetch the stored comprobante by document number and date, and branch on whether it carries a
' UUID. Lookups and deletions go through the shared _RecepcionPagosDAO field, which SuprimirPago
' replaces with a fresh instance. RepSubFacPagos registers, or reuses, a report definition with
' two prompts.
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ServiceModel
Imports System.Xml.XPath
Imports System.Linq
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Sistema.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Facturacion


Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL



        ''' <summary>
        ''' Returns one CLS_Pago per Pago element, each with its related documents and taxes
        ''' attached. The argument is wrapped in a CLS_ComprobanteInfo and passed through
        ''' RemoveAddendaNode and ConservarPagos, and the CFDXML read back from that wrapper is what
        ''' gets parsed. Child rows are found by scanning whole tables for matching parent ids, so
        ''' the work grows with the number of payments times the number of documents. An XML without
        ''' Pago elements yields an empty list.
        ''' </summary>
        Public Function GetListPagosFromXML(CFDIXML As String) As List(Of EntityObjects.Complementos.CLS_Pago)
            Dim obj As New CLS_ComplementosPagosInfo
            Dim objre As New Entity.CLS_Pago
            Dim objB As New CLS_ComplementosPagosBAL
            Dim idSubcunjunto As Integer = 0
            Dim BookId As Integer = 0
            Dim Comprobante As New CLS_ComprobanteInfo
            Dim Docs As List(Of EntityObjects.Complementos.CLS_Pago) = New List(Of EntityObjects.Complementos.CLS_Pago)
            Dim itm As New EntityObjects.Complementos.CLS_Pago
            Dim itmD As New EntityObjects.Complementos.CLS_DoctoRelacionado
            Dim Doctos As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
            Dim Imp As New List(Of EntityObjects.Complementos.CLS_Impuestos)
            Dim Imps As New List(Of EntityObjects.Complementos.CLS_Retencion)
            Dim Trc As New List(Of EntityObjects.Complementos.CLS_Traslado)
            Comprobante.CFDXML = CFDIXML
            Dim objAddBal As New CLS_AddendaBAL
            ' Order matters: both calls run on the same Comprobante object before its CFDXML is
            ' read into the StringReader below, so whatever text they leave there is what gets
            ' parsed.
            objAddBal.RemoveAddendaNode(Comprobante)
            Dim IOBal As New CLS_IoXMLBAL
            IOBal.ConservarPagos(Comprobante)


            Dim stresultado As New System.IO.StringReader(Comprobante.CFDXML)
            Dim dataSet As New DataSet


            ' ReadXml infers one table per repeated element name and links nested elements by
            ' adding a column named after the parent table plus _Id. For example, two Pago
            ' elements get Pago_Id 0 and 1, and a DoctoRelacionado inside the second carries
            ' Pago_Id 1. All the joins below rely on these inferred columns. Malformed XML makes
            ' this call throw.
            dataSet.ReadXml(stresultado)

            ' dataSet was created with New, so this test always passes and the list is always
            ' returned, even when it is empty.
            If Not dataSet Is Nothing Then

                If dataSet.Tables.Contains("Pago") Then
                    If dataSet.Tables("Pago").Rows.Count > 0 Then

                        ' A fresh CLS_Pago is built for every Pago row. An attribute that is
                        ' absent from the whole XML has no column, and each Columns.Contains check
                        ' keeps that field at its default instead of throwing. The Boolean result
                        ' is turned into the text True or False and converted back to Boolean by
                        ' the If, so each test behaves like Contains itself.
                        For Each PagoRow As DataRow In dataSet.Tables("Pago").Rows
                            itm = New EntityObjects.Complementos.CLS_Pago
                            If dataSet.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                                itm.FechaPago = PagoRow("FechaPago").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                                itm.FormaDePagoP = PagoRow("FormaDePagoP").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                                itm.MonedaP = PagoRow("MonedaP").ToString
                            End If
                            ' This second assignment overrides the one above: an empty
                            ' FormaDePagoP becomes 0 instead of an empty string, and any other
                            ' value is kept as text.
                            If dataSet.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                                itm.FormaDePagoP = IIf(PagoRow("FormaDePagoP").ToString = "", 0, PagoRow("FormaDePagoP").ToString)
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("Monto").ToString Then
                                ' IIf evaluates both branches before choosing, which does no harm
                                ' here because both are plain ToString calls. Monto="" yields 0,
                                ' while Monto="1500.00" is passed on as text for the property's
                                ' own conversion.
                                itm.Monto = IIf(PagoRow("Monto").ToString = "", 0, PagoRow("Monto").ToString)
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("NumOperacion").ToString Then
                                itm.NumOperacion = PagoRow("NumOperacion").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then
                                itm.RfcEmisorCtaOrd = PagoRow("RfcEmisorCtaOrd").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then
                                itm.NomBancoOrdExt = PagoRow("NomBancoOrdExt").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then
                                itm.CtaOrdenante = PagoRow("CtaOrdenante").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then
                                itm.RfcEmisorCtaBen = PagoRow("RfcEmisorCtaBen").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then
                                itm.CtaBeneficiario = PagoRow("CtaBeneficiario").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then
                                itm.TipoCadPago = PagoRow("TipoCadPago").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("CertPago").ToString Then
                                itm.CertPago = PagoRow("CertPago").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("CadPago").ToString Then
                                itm.CadPago = PagoRow("CadPago").ToString
                            End If
                            If dataSet.Tables("Pago").Columns.Contains("SelloPago").ToString Then
                                itm.SelloPago = PagoRow("SelloPago").ToString
                            End If
                            ' Every payment gets the RFC from the first Emisor row, so the XML
                            ' must contain an Emisor element. With none, Tables("Emisor") is
                            ' Nothing and this line throws.
                            itm.RFC = dataSet.Tables("Emisor").Rows(0)("Rfc")

                            ' Always true, as above, so the document and tax sections below run
                            ' for every payment.
                            If Not dataSet Is Nothing Then

                                If dataSet.Tables.Contains("DoctoRelacionado") Then
                                    If dataSet.Tables("DoctoRelacionado").Rows.Count > 0 Then
                                        ' A new list per payment keeps one payment's documents
                                        ' from leaking into the next. The list is assigned only
                                        ' when at least one row matched, so a payment without
                                        ' documents keeps its default Documentos.
                                        Doctos = New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
                                        For Each DoctosRow As DataRow In dataSet.Tables("DoctoRelacionado").Rows
                                            ' Comparing the Pago_Id values as text ties each
                                            ' DoctoRelacionado to the Pago element it was nested
                                            ' in, as in the Pago_Id example above.
                                            If DoctosRow("Pago_Id").ToString = PagoRow("Pago_Id").ToString Then
                                                itmD = New EntityObjects.Complementos.CLS_DoctoRelacionado
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                                    itmD.IdDocumento = DoctosRow("IdDocumento").ToString
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                                    itmD.Serie = DoctosRow("Serie").ToString
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                                    itmD.Folio = DoctosRow("Folio").ToString
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                                    itmD.MonedaDR = DoctosRow("MonedaDR").ToString
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString Then
                                                    ' Unlike the other amount fields, a non-empty
                                                    ' TipoCambioDR is passed as the raw cell value
                                                    ' rather than as text; an empty one becomes 0.
                                                    itmD.TipoCambioDR = IIf(DoctosRow("TipoCambioDR").ToString = "", 0, DoctosRow("TipoCambioDR"))
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString Then
                                                    itmD.MetodoDePagoDR = DoctosRow("MetodoDePagoDR").ToString
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                                    itmD.NumParcialidad = DoctosRow("NumParcialidad").ToString
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                                    itmD.ImpSaldoAnt = IIf(DoctosRow("ImpSaldoAnt").ToString = "", (0), DoctosRow("ImpSaldoAnt").ToString)
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                                    itmD.ImpPagado = IIf(DoctosRow("ImpPagado").ToString = "", (0), DoctosRow("ImpPagado").ToString)
                                                End If
                                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                                    itmD.ImpSaldoInsoluto = IIf(DoctosRow("ImpSaldoInsoluto").ToString = "", (0), DoctosRow("ImpSaldoInsoluto").ToString)
                                                End If
                                                Doctos.Add(itmD)
                                            End If
                                        Next
                                        If Doctos.Count > 0 Then
                                            itm.Documentos = Doctos
                                        End If
                                    End If
                                End If


                                If dataSet.Tables.Contains("Impuestos") Then
                                    If dataSet.Tables("Impuestos").Rows.Count > 0 Then
                                        ' Same per-payment reset as for documents. Each Impuestos
                                        ' row whose Pago_Id matches becomes one CLS_Impuestos.
                                        Imp = New List(Of EntityObjects.Complementos.CLS_Impuestos)
                                        For Each ImpRow As DataRow In dataSet.Tables("Impuestos").Rows
                                            If ImpRow("Pago_Id").ToString = PagoRow("Pago_Id").ToString Then

                                                Dim ImpuestosRow As New EntityObjects.Complementos.CLS_Impuestos

                                                If dataSet.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then
                                                    ImpuestosRow.TotalImpuestosRetenidos = IIf(ImpRow("TotalImpuestosRetenidos").ToString = "", 0, ImpRow("TotalImpuestosRetenidos").ToString)
                                                End If
                                                If dataSet.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then
                                                    ImpuestosRow.TotalImpuestosTrasladados = IIf(ImpRow("TotalImpuestosTrasladados").ToString = "", 0, ImpRow("TotalImpuestosTrasladados").ToString)
                                                End If

                                                If Not dataSet Is Nothing Then
                                                    ' Retenciones is the wrapper element and Retencion
                                                    ' the item, so the join goes two levels deep.
                                                    ' Impuestos_Id picks the wrappers under this
                                                    ' Impuestos, then Retenciones_Id picks their items.
                                                    ' Example: Impuestos_Id 0 owns Retenciones_Id 0, and
                                                    ' that wrapper's two Retencion rows become two
                                                    ' CLS_Retencion entries.
                                                    If dataSet.Tables.Contains("Retenciones") Then
                                                        If dataSet.Tables("Retenciones").Rows.Count > 0 Then
                                                            ' Reset for each Impuestos row, so withholdings from
                                                            ' one tax block are not carried into another; the
                                                            ' list is attached only when it is non-empty.
                                                            Imps = New List(Of EntityObjects.Complementos.CLS_Retencion)
                                                            For Each RetRow As DataRow In dataSet.Tables("Retenciones").Rows
                                                                If RetRow("Impuestos_Id").ToString = ImpRow("Impuestos_Id").ToString Then
                                                                    If Not dataSet Is Nothing Then
                                                                        If dataSet.Tables.Contains("Retencion") Then
                                                                            If dataSet.Tables("Retencion").Rows.Count > 0 Then

                                                                                For Each retRow_Propiedad As DataRow In dataSet.Tables("Retencion").Rows
                                                                                    If retRow_Propiedad("Retenciones_Id").ToString = RetRow("Retenciones_Id").ToString Then

                                                                                        Dim Retencion As New EntityObjects.Complementos.CLS_Retencion

                                                                                        If dataSet.Tables("Retencion").Columns.Contains("Impuesto").ToString Then
                                                                                            Retencion.Impuesto = retRow_Propiedad("Impuesto").ToString
                                                                                        End If
                                                                                        If dataSet.Tables("Retencion").Columns.Contains("Importe").ToString Then
                                                                                            ' An empty Importe becomes 0; any other value goes
                                                                                            ' through as text.
                                                                                            Retencion.Importe = IIf(retRow_Propiedad("Importe").ToString = "", 0, retRow_Propiedad("Importe").ToString)
                                                                                        End If
                                                                                        Imps.Add(Retencion)
                                                                                    End If
                                                                                Next

                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If

                                                            Next
                                                            If Imps.Count > 0 Then
                                                                ImpuestosRow.Retenciones = Imps
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                If Not dataSet Is Nothing Then
                                                    ' Transfers follow the same two-level join as
                                                    ' withholdings: Impuestos_Id picks the Traslados
                                                    ' wrappers, and Traslados_Id picks their Traslado
                                                    ' items.
                                                    If dataSet.Tables.Contains("Traslados") Then
                                                        If dataSet.Tables("Traslados").Rows.Count > 0 Then
                                                            ' Reset for each Impuestos row, and attached below
                                                            ' only when at least one Traslado matched.
                                                            Trc = New List(Of EntityObjects.Complementos.CLS_Traslado)
                                                            For Each RetRow As DataRow In dataSet.Tables("Traslados").Rows
                                                                If RetRow("Impuestos_Id").ToString = ImpRow("Impuestos_Id").ToString Then
                                                                    If Not dataSet Is Nothing Then
                                                                        If dataSet.Tables.Contains("Traslado") Then
                                                                            If dataSet.Tables("Traslado").Rows.Count > 0 Then

                                                                                For Each trcRow_Propiedad As DataRow In dataSet.Tables("Traslado").Rows
                                                                                    If trcRow_Propiedad("Traslados_Id").ToString = RetRow("Traslados_Id").ToString Then

                                                                                        Dim Traslado As New EntityObjects.Complementos.CLS_Traslado

                                                                                        If dataSet.Tables("Traslado").Columns.Contains("Impuesto").ToString Then
                                                                                            Traslado.Impuesto = trcRow_Propiedad("Impuesto").ToString
                                                                                        End If
                                                                                        If dataSet.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then
                                                                                            Traslado.TipoFactor = trcRow_Propiedad("TipoFactor").ToString
                                                                                        End If
                                                                                        If dataSet.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then
                                                                                            ' Empty TasaOCuota and Importe values become 0;
                                                                                            ' other values go through as text.
                                                                                            Traslado.TasaOCuota = IIf(trcRow_Propiedad("TasaOCuota").ToString = "", 0, trcRow_Propiedad("TasaOCuota").ToString)
                                                                                        End If
                                                                                        If dataSet.Tables("Traslado").Columns.Contains("Importe").ToString Then
                                                                                            Traslado.Importe = IIf(trcRow_Propiedad("Importe").ToString = "", 0, trcRow_Propiedad("Importe").ToString)
                                                                                        End If
                                                                                        Trc.Add(Traslado)
                                                                                    End If
                                                                                Next

                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If

                                                            Next
                                                            If Trc.Count > 0 Then
                                                                ImpuestosRow.Traslados = Trc
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ' Each matching Impuestos row is added even when it
                                                ' has neither withholdings nor transfers.
                                                Imp.Add(ImpuestosRow)
                                            End If
                                        Next
                                        If Imp.Count > 0 Then
                                            itm.Impuestos = Imp
                                        End If

                                    End If


                                End If


                            End If

                            ' The payment is added even when no documents or taxes matched it.
                            Docs.Add(itm)
                        Next

                    End If

                End If

                Return Docs

            End If
        End Function
        ''' <summary>
        ''' Returns whatever id the DAO finds for this document number and book. SuprimirPago uses
        ''' it as the complement id to delete.
        ''' </summary>
        Public Function GetComplementoByNumDocP(ByVal NumDoc As Integer, BookId As Integer) As Integer
            Return _RecepcionPagosDAO.GetComplementoByNumDocP(NumDoc, BookId)
        End Function

        ''' <summary>
        ''' Writes the stored XML of a comprobante to folder and returns only the file name, not the
        ''' full path. Returns an empty string when no XML is stored or no UUID is present, so only
        ''' comprobantes that have a UUID are exported. No return type is declared, so the result is
        ''' typed as Object.
        ''' </summary>
        Function ExportToXML2(ByVal folio As Integer, folder As String, FechaAlta As DateTime)
            Dim odescomp As New CLS_ComprobanteInfo
            Dim cbal As New CLS_ComprobanteBAL

            ' Lookup is by document number and registration date, the same key that SuprimirPago
            ' uses.
            odescomp = cbal.GetComprobanteByNum_DocFecha(folio, FechaAlta)
            If String.IsNullOrEmpty(odescomp.CFDXML) Then
                Return String.Empty
            Else
                If String.IsNullOrEmpty(odescomp.UUID) Then
                    Return String.Empty
                Else
                    Dim xmlOut As New XmlDocument
                    ' LoadXml parses the whole text and throws on malformed XML before any file is
                    ' written.
                    xmlOut.LoadXml(odescomp.CFDXML)

                    Dim stresultado As New System.IO.StringReader(odescomp.CFDXML)
                    Dim dataSet As New DataSet
                    dataSet.ReadXml(stresultado)

                    ' The base name is produced by GetComprobanteOutputFileName; only the .xml
                    ' extension is added here, and that name is also the return value.
                    Dim _File_XML_ As String = $"{cbal.GetComprobanteOutputFileName(odescomp)}.xml"

                    Dim fullPath As String = Path.Combine(folder, _File_XML_)

                    ' XmlDocument.Save creates or overwrites the file at fullPath. The folder must
                    ' already exist, or Save throws.
                    xmlOut.Save(fullPath)

                    Return _File_XML_
                End If
            End If
        End Function

        ''' <summary>
        ''' Deletes a payment complement only when its comprobante has no UUID. Pregunta controls
        ''' only the success and failure message boxes; the refusal message for a stamped payment is
        ''' always shown. Returns the DAO's deleted count, or 0 when the delete is refused or
        ''' nothing was deleted.
        ''' </summary>
        Public Overridable Function SuprimirPago(ByVal idPAG As Integer, ByVal Pregunta As Boolean, ByVal FechaALta As Date) As Integer
            ' Replaces the shared DAO field, so later calls on this instance, including
            ' GetComplementoByNumDocP below, use this new object.
            _RecepcionPagosDAO = New CLS_RecepcionPagosDAO
            Dim comInfo As New CLS_ComprobanteInfo
            Dim cBal As New CLS_ComprobanteBAL
            ' Same number-and-date lookup as ExportToXML2. A UUID here is treated as a stamped
            ' payment and blocks the delete.
            comInfo = cBal.GetComprobanteByNum_DocFecha(idPAG, FechaALta)
            If Not String.IsNullOrEmpty(comInfo.UUID) Then
                MessageBox.Show($"Solo se pueden suprimir los pagos que no estan timbrados.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return 0
            Else
                If Not String.IsNullOrEmpty(comInfo.UUID) Then
                    Return 0
                End If
            End If

            ' The book id comes from the fetched comprobante, so the complement is looked up in
            ' that comprobante's own book.
            Dim ComplementoPAgoId = GetComplementoByNumDocP(idPAG, comInfo.ComprobanteBookId)

            Dim Suprimidos = _RecepcionPagosDAO.SuprimirPago(ComplementoPAgoId)
            ' When nothing is deleted, the function reaches End Function without a Return. Visual
            ' Basic then returns the Integer default 0, the same value as a refusal.
            If Suprimidos > 0 Then
                If Pregunta = True Then MessageBox.Show("Se ha suprimido el pago correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return Suprimidos
            Else
                If Pregunta = True Then MessageBox.Show("Error al suprimir el pago", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If


        End Function

        ''' <summary>
        ''' Returns the DAO's list unchanged; no filtering happens here.
        ''' </summary>
        Public Function GetComplementoByNumDocMulti(ByVal Num_Doc As Integer, ByVal BookID As Integer) As List(Of EntityObjects.Complementos.CLS_Pago)
            Return _RecepcionPagosDAO.GetComplementoByNumDocmMulti(Num_Doc, BookID)
        End Function

        ''' <summary>
        ''' Makes sure a report definition named Fact_Pagos-Subconjunto exists with a SQL call
        ''' taking a year and a month, and returns its id. An existing id above 0 always wins.
        ''' Otherwise the id comes from Save, and it stays 0 when ActualizarPorChk is False.
        ''' Example: a found report with Id 42 returns 42, while a new definition that Save stores
        ''' as 57 returns 57.
        ''' </summary>
        Public Overridable Function RepSubFacPagos() As Int32
            Dim IdReg As Integer = 0

            ' Called before the definition is built; its result is not used here.
            _RecepcionPagosDAO.GetStoredProcedureFactPAG()

            ' The two parameter names must stay identical to the FilterName values of the two
            ' questions built below.
            Dim SQLCommand As String = "EXEC SP_RPT_FACTURAS_PAGO @AN_ACT,@MES"
            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportName As String = "Fact_Pagos-Subconjunto"
            Dim rInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(ReportName)

            ' A missing report, or one with an id of 0 or less, is replaced by a blank definition
            ' that is filled in below.
            If rInfo Is Nothing OrElse rInfo.Id <= 0 Then rInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            With rInfo
                ' Name, description, type and SQL are set on every call, including on an existing
                ' report, but they reach storage only through Save below.
                .Name = ReportName
                .Description = "Obtiene las Facturas con Pagos del Mes"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.CRYSTAL_REPORT
                .SQLStatement = SQLCommand

                Dim Questions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                Dim rAN_ACT As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                Dim rMes As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

                ' Both prompts are mandatory text fields compared with =. Each is bound to a help
                ' list: years here, months below.
                With rAN_ACT
                    .FilterName = "@AN_ACT"
                    .FilterPrompt = "AÑO"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL.GetHelp_Anios
                    .Obligatorio = True
                End With
                Questions.Add(rAN_ACT)

                With rMes
                    .FilterName = "@MES"
                    .FilterPrompt = "MES"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses
                    .Obligatorio = True
                End With
                Questions.Add(rMes)

                ' Save receives the definition and both questions together, and only when
                ' ActualizarPorChk is set on the report object.
                If .ActualizarPorChk Then
                    IdReg = reportBal.Save(rInfo, Questions)
                End If

                If (Not .Id <= 0) Then
                    IdReg = .Id
                Else
                    IdReg = IdReg
                End If
            End With

            Return IdReg
        End Function
        ''' <summary>
        ''' Year and month are passed as strings straight to the DAO, and its DataTable is returned
        ''' as is.
        ''' </summary>
        Public Overridable Function GetRepSubPagosAnt(ByVal Anio As String, ByVal Mes As String) As DataTable
            Return _RecepcionPagosDAO.GetStoredProcedurePagAnt(Anio, Mes)

        End Function
        ''' <summary>
        ''' Same inputs and result shape as GetRepSubPagosAnt, but through the DAO's RECPAG variant.
        ''' </summary>
        Public Overridable Function GetRepSubPagosAntRECPAG(ByVal Anio As String, ByVal Mes As String) As DataTable
            Return _RecepcionPagosDAO.GetStoredProcedurePagAntRECPAG(Anio, Mes)

        End Function


    End Class

End Namespace
