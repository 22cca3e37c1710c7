' Turns the payment complement of a CFDI XML into payment entities, and wraps the data-access
' object for payment lookup, deletion, XML export and monthly payment reports. GetListPagosFromXML
' strips the addenda, keeps the payment section, then reads the XML into a DataSet and rebuilds
' each payment with its related documents, tax totals, withholdings and transfers. It matches
' child rows to parent rows through the "_Id" key columns that DataSet.ReadXml adds for nested
' elements. SuprimirPago reuses GetComplementoByNumDocP to turn a document number into the
' complement id before deleting. The other members mostly forward to _RecepcionPagosDAO, which
' must be set before they are called.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports CLS_DoctoRelacionado = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado
Imports CLS_Impuestos = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Impuestos
Imports CLS_Retencion = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Retencion
Imports CLS_Traslado = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Traslado
Imports System.io
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports System.Windows.Forms

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' Returns one CLS_Pago per row of the "Pago" table. It returns an empty list when the XML
        ''' has no payment nodes. Child collections are set on a payment only when at least one
        ''' matching child row exists, so callers see Nothing rather than an empty list when a
        ''' payment has no documents or taxes.
        ''' </summary>
        Public Function GetListPagosFromXML(ByVal CFDIXML As String) As List(Of EntityObjects.Complementos.CLS_Pago)
            Dim Pago2 As New Entity.CLS_ComplementosPagosInfo
            Dim Pago As New Entity.CLS_Pago
            Dim PagoBAL As New Business.CLS_ComplementosPagosBAL
            Dim banti As String = ""
            Dim filters As String = ""
            Dim Comp As New CLS_ComprobanteInfo
            Dim listPagos As New List(Of EntityObjects.Complementos.CLS_Pago)

            Dim objPAgo As New EntityObjects.Complementos.CLS_Pago
            Dim objDoctoRe As New CLS_DoctoRelacionado
            Dim listDoctoRe As New List(Of CLS_DoctoRelacionado)
            Dim ListImpuestos As New List(Of CLS_Impuestos)
            Dim ListRetencion As New List(Of CLS_Retencion)
            Dim ListTraslado As New List(Of CLS_Traslado)

            ' Comp carries the XML through both preprocessing calls, which work on Comp.CFDXML.
            ' The DataSet below is read from the result, not from the CFDIXML argument.
            Comp.CFDXML = CFDIXML
            Dim AddendaBAL As New CLS_AddendaBAL
            ' Runs before ConservarPagos, so the addenda's elements never become tables in the
            ' DataSet.
            AddendaBAL.RemoveAddendaNode(Comp)

            Dim IoXMLBAL As New CLS_IoXMLBAL
            IoXMLBAL.ConservarPagos(Comp)

            Dim stringXmlReader As New StringReader(Comp.CFDXML)
            Dim dataSet As New DataSet
            ' ReadXml infers one table per repeated element and links nested elements to their
            ' parent through generated columns such as Pago_Id and Impuestos_Id, which every join
            ' below relies on.
            dataSet.ReadXml(stringXmlReader)
            If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains("Pago") AndAlso dataSet.Tables("Pago").Rows.Count > 0 Then
                For Each nodo As DataRow In dataSet.Tables("Pago").Rows

                    ' Each payment gets a fresh instance. Without it, every list entry would point
                    ' at the same object and end up holding the last row's values.
                    objPAgo = New EntityObjects.Complementos.CLS_Pago
                    ' Each field is copied only when its column exists, because ReadXml creates a
                    ' column only for attributes that appear in at least one element.
                    If dataSet.Tables("Pago").Columns.Contains("FechaPago").ToString Then objPAgo.FechaPago = nodo("FechaPago").ToString
                    If dataSet.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then objPAgo.FormaDePagoP = nodo("FormaDePagoP").ToString
                    If dataSet.Tables("Pago").Columns.Contains("MonedaP").ToString Then objPAgo.MonedaP = nodo("MonedaP").ToString

                    ' Overwrites the FormaDePagoP value set three lines above, so an empty
                    ' attribute ends as 0 instead of an empty string.
                    If dataSet.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then objPAgo.FormaDePagoP = IIf(nodo("FormaDePagoP").ToString() = "", 0, nodo("FormaDePagoP").ToString())
                    ' IIf maps an empty Monto to 0; any other text is converted to the property's
                    ' type on assignment. For example, "" gives 0 and "1500.00" gives 1500.
                    If dataSet.Tables("Pago").Columns.Contains("Monto").ToString Then objPAgo.Monto = IIf(nodo("Monto").ToString() = "", 0, nodo("Monto").ToString())

                    If dataSet.Tables("Pago").Columns.Contains("NumOperacion").ToString Then objPAgo.NumOperacion = nodo("NumOperacion").ToString
                    If dataSet.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then objPAgo.RfcEmisorCtaOrd = nodo("RfcEmisorCtaOrd").ToString
                    If dataSet.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then objPAgo.NomBancoOrdExt = nodo("NomBancoOrdExt").ToString
                    If dataSet.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then objPAgo.CtaOrdenante = nodo("CtaOrdenante").ToString
                    If dataSet.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then objPAgo.RfcEmisorCtaBen = nodo("RfcEmisorCtaBen").ToString
                    If dataSet.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then objPAgo.CtaBeneficiario = nodo("CtaBeneficiario").ToString
                    If dataSet.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then objPAgo.TipoCadPago = nodo("TipoCadPago").ToString
                    If dataSet.Tables("Pago").Columns.Contains("CertPago").ToString Then objPAgo.CertPago = nodo("CertPago").ToString
                    If dataSet.Tables("Pago").Columns.Contains("CadPago").ToString Then objPAgo.CadPago = nodo("CadPago").ToString
                    If dataSet.Tables("Pago").Columns.Contains("SelloPago").ToString Then objPAgo.SelloPago = nodo("SelloPago").ToString

                    ' Every payment takes the issuer RFC from the first row of the "Emisor" table.
                    ' The XML must still contain an Emisor element after preprocessing, or this
                    ' index throws.
                    objPAgo.RFC = dataSet.Tables("Emisor").Rows(0)("Rfc")
                    If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains("DoctoRelacionado") AndAlso dataSet.Tables("DoctoRelacionado").Rows.Count > 0 Then
                        ' A new list for each payment keeps documents from being shared between
                        ' payments.
                        listDoctoRe = New List(Of CLS_DoctoRelacionado)
                        For Each nodoDR As DataRow In dataSet.Tables("DoctoRelacionado").Rows
                            ' Joins on the generated Pago_Id. With payments 0 and 1 and
                            ' DoctoRelacionado rows tagged 0, 0 and 1, the first payment gets two
                            ' documents and the second gets one.
                            If nodoDR("Pago_Id").ToString = nodo("Pago_Id").ToString Then

                                objDoctoRe = New CLS_DoctoRelacionado
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then objDoctoRe.IdDocumento = nodoDR("IdDocumento").ToString
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then objDoctoRe.Serie = nodoDR("Serie").ToString
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then objDoctoRe.Folio = nodoDR("Folio").ToString
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then objDoctoRe.MonedaDR = nodoDR("MonedaDR").ToString

                                ' Unlike the other amounts, a non-empty TipoCambioDR is assigned
                                ' as the raw cell value rather than its string form.
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString Then objDoctoRe.TipoCambioDR = IIf(nodoDR("TipoCambioDR").ToString() = "", 0, nodoDR("TipoCambioDR"))
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString Then objDoctoRe.MetodoDePagoDR = nodoDR("MetodoDePagoDR").ToString
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then objDoctoRe.NumParcialidad = nodoDR("NumParcialidad").ToString
                                ' ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto follow the same
                                ' rule: empty becomes 0, otherwise the text is converted by the
                                ' property.
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then objDoctoRe.ImpSaldoAnt = IIf(nodoDR("ImpSaldoAnt").ToString() = "", 0, nodoDR("ImpSaldoAnt").ToString())
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then objDoctoRe.ImpPagado = IIf(nodoDR("ImpPagado").ToString() = "", 0, nodoDR("ImpPagado").ToString())
                                If dataSet.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then objDoctoRe.ImpSaldoInsoluto = IIf(nodoDR("ImpSaldoInsoluto").ToString() = "", 0, nodoDR("ImpSaldoInsoluto").ToString())

                                listDoctoRe.Add(objDoctoRe)
                            End If
                        Next
                        If listDoctoRe.Count > 0 Then
                            objPAgo.Documentos = listDoctoRe
                        End If
                    End If

                    ' The taxes node is matched to the current payment by Pago_Id, the same way as
                    ' the related documents.
                    If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains("Impuestos") AndAlso dataSet.Tables("Impuestos").Rows.Count > 0 Then
                        ListImpuestos = New List(Of CLS_Impuestos)
                        For Each nodoImpuesto As DataRow In dataSet.Tables("Impuestos").Rows

                            ' Only tax rows whose Pago_Id equals the current payment's are built,
                            ' so a payment with no tax node is left without Impuestos.
                            If nodoImpuesto("Pago_Id").ToString = nodo("Pago_Id").ToString Then
                                Dim Impuesto As New CLS_Impuestos
                                If dataSet.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then Impuesto.TotalImpuestosRetenidos = IIf(nodoImpuesto("TotalImpuestosRetenidos").ToString() = "", 0, nodoImpuesto("TotalImpuestosRetenidos").ToString())

                                If dataSet.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then Impuesto.TotalImpuestosTrasladados = IIf(nodoImpuesto("TotalImpuestosTrasladados").ToString() = "", 0, nodoImpuesto("TotalImpuestosTrasladados").ToString())


                                ' Withholdings take two joins: Retenciones to the tax node through
                                ' Impuestos_Id, then each Retencion to its Retenciones parent
                                ' through Retenciones_Id.
                                If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains("Retenciones") AndAlso dataSet.Tables("Retenciones").Rows.Count > 0 Then
                                    ' Re-created for each tax node, so withholdings of one node
                                    ' never leak into another.
                                    ListRetencion = New List(Of CLS_Retencion)
                                    For Each nodoRetenciones As DataRow In dataSet.Tables("Retenciones").Rows
                                        If nodoRetenciones("Impuestos_Id").ToString = nodoImpuesto("Impuestos_Id").ToString Then
                                            If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains("Retencion") AndAlso dataSet.Tables("Retencion").Rows.Count > 0 Then
                                                For Each nodoRetencion As DataRow In dataSet.Tables("Retencion").Rows
                                                    ' With a Retenciones row whose Retenciones_Id is 0,
                                                    ' only the Retencion rows tagged 0 are added, even
                                                    ' when other tax nodes have Retencion rows too.
                                                    If nodoRetencion("Retenciones_Id").ToString = nodoRetenciones("Retenciones_Id").ToString Then
                                                        Dim Retencion As New CLS_Retencion

                                                        If dataSet.Tables("Retencion").Columns.Contains("Impuesto").ToString Then Retencion.Impuesto = nodoRetencion("Impuesto").ToString
                                                        ' An empty Importe becomes 0, the same as the other
                                                        ' amounts.
                                                        If dataSet.Tables("Retencion").Columns.Contains("Importe").ToString Then Retencion.Importe = IIf(nodoRetencion("Importe").ToString() = "", 0, nodoRetencion("Importe").ToString())


                                                        ListRetencion.Add(Retencion)
                                                    End If

                                                Next
                                            End If
                                        End If
                                    Next

                                    If ListRetencion.Count > 0 Then
                                        Impuesto.Retenciones = ListRetencion
                                    End If
                                End If
                                ' Transfers use the same two-step join as withholdings: Traslados
                                ' through Impuestos_Id, then Traslado through Traslados_Id.
                                If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains("Traslados") AndAlso dataSet.Tables("Traslados").Rows.Count > 0 Then
                                    ListTraslado = New List(Of CLS_Traslado)
                                    For Each nodoTraslados As DataRow In dataSet.Tables("Traslados").Rows
                                        If nodoTraslados("Impuestos_Id").ToString = nodoImpuesto("Impuestos_Id").ToString Then
                                            If dataSet IsNot Nothing AndAlso dataSet.Tables.Contains("Traslado") AndAlso dataSet.Tables("Traslado").Rows.Count > 0 Then
                                                For Each nodoTraslado As DataRow In dataSet.Tables("Traslado").Rows
                                                    If nodoTraslado("Traslados_Id").ToString = nodoTraslados("Traslados_Id").ToString Then
                                                        Dim Traslado As New CLS_Traslado

                                                        If dataSet.Tables("Traslado").Columns.Contains("Impuesto").ToString Then Traslado.Impuesto = nodoTraslado("Impuesto").ToString
                                                        If dataSet.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then Traslado.TipoFactor = nodoTraslado("TipoFactor").ToString
                                                        ' TasaOCuota and Importe become 0 when empty;
                                                        ' Impuesto and TipoFactor are copied as text.
                                                        If dataSet.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then Traslado.TasaOCuota = IIf(nodoTraslado("TasaOCuota").ToString() = "", 0, nodoTraslado("TasaOCuota").ToString())
                                                        If dataSet.Tables("Traslado").Columns.Contains("Importe").ToString Then Traslado.Importe = IIf(nodoTraslado("Importe").ToString() = "", 0, nodoTraslado("Importe").ToString())


                                                        ListTraslado.Add(Traslado)
                                                    End If

                                                Next
                                            End If
                                        End If
                                    Next
                                    If ListTraslado.Count > 0 Then
                                        Impuesto.Traslados = ListTraslado
                                    End If

                                End If
                                ' The tax node is added even when it has no withholdings or
                                ' transfers, as long as it belongs to this payment.
                                ListImpuestos.Add(Impuesto)
                            End If
                        Next

                        If ListImpuestos.Count > 0 Then objPAgo.Impuestos = ListImpuestos


                    End If
                    ' The payment is added whether or not any child rows matched it.
                    listPagos.Add(objPAgo)
                Next
            End If
            Return listPagos
        End Function

        ''' <summary>
        ''' Returns the complement id that the data layer finds for a document number within a book.
        ''' SuprimirPago passes this id to the delete.
        ''' </summary>
        Function GetComplementoByNumDocP(ByVal NumDoc As Integer, ByVal BookId As Integer) As Integer
            Return _RecepcionPagosDAO.GetComplementoByNumDocP(NumDoc, BookId)
        End Function
        ''' <summary>
        ''' Writes a stamped comprobante's XML to a folder and returns only the file name, not the
        ''' full path. It returns an empty string when the comprobante has no XML or no UUID, so no
        ''' file is written for unstamped documents.
        ''' </summary>
        Function ExportToXML2(ByVal folio As Integer, ByVal folder As String, ByVal FechaAlta As Date) As Object
            Dim compInfo As New CLS_ComprobanteInfo
            Dim comprobanteBAL As New CLS_ComprobanteBAL


            compInfo = comprobanteBAL.GetComprobanteByNum_DocFecha(folio, FechaAlta)
            If String.IsNullOrEmpty(compInfo.CFDXML) Then
                Return ""
            End If
            If String.IsNullOrEmpty(compInfo.UUID) Then
                Return ""
            End If
            Dim xmlDoc As New XmlDocument
            ' LoadXml parses the stored XML, so a malformed CFDI throws here before any file is
            ' created.
            xmlDoc.LoadXml(compInfo.CFDXML)

            Dim stringXmlReader As New StringReader(compInfo.CFDXML)
            Dim dataSet As New DataSet
            dataSet.ReadXml(stringXmlReader)

            ' The name comes from CLS_ComprobanteBAL.GetComprobanteOutputFileName with ".xml"
            ' appended. Saving to the same folder twice overwrites the earlier file.
            Dim outputFileName = String.Format("{0}.xml", comprobanteBAL.GetComprobanteOutputFileName(compInfo))
            Dim outputFileNameFullPath = Path.Combine(folder, outputFileName)
            xmlDoc.Save(outputFileNameFullPath)

            Return outputFileName
        End Function
        ''' <summary>
        ''' Deletes an unstamped payment and returns the data layer's result, which is above 0 on
        ''' success. It returns 0 when the payment is stamped. Pregunta only decides whether dialogs
        ''' are shown; when it is False the method runs silently, and the caller must check the
        ''' return value.
        ''' </summary>
        Public Overridable Function SuprimirPago(ByVal idPAG As Integer, ByVal Pregunta As Boolean, ByVal FechaALta As Date) As Integer
            ' A new DAO instance replaces any existing one. Later calls to the other members of
            ' this class then use this instance.
            _RecepcionPagosDAO = New DataLayer.Complementos.CLS_RecepcionPagosDAO
            Dim ResultadoPago As Integer
            Dim Comp As New CLS_ComprobanteInfo
            Dim CompBAL As New CLS_ComprobanteBAL

            Comp = CompBAL.GetComprobanteByNum_DocFecha(idPAG, FechaALta)


            ' A non-empty UUID means the payment is stamped. The user is told that only unstamped
            ' payments can be deleted, and nothing is removed.
            If Not String.IsNullOrEmpty(Comp.UUID) Then
                MessageBox.Show(String.Format("Solo se pueden suprimir los pagos que no estan timbrados.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return 0
            End If
            If Not String.IsNullOrEmpty(Comp.UUID) Then
                Return 0
            End If


            ' Looks up the document by its number inside the comprobante's own book, so the same
            ' number in another book is not touched.
            Dim DocId = GetComplementoByNumDocP(idPAG, Comp.ComprobanteBookId)

            ResultadoPago = _RecepcionPagosDAO.SuprimirPago(DocId)

            ' The success message appears only when rows were affected and Pregunta is True. A
            ' zero result with Pregunta True shows the error message instead.
            If ResultadoPago > 0 AndAlso Pregunta <> False Then
                MessageBox.Show("Se ha suprimido el pago correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ElseIf Pregunta Then
                MessageBox.Show("Error al suprimir el pago", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
            Return ResultadoPago
        End Function

        ''' <summary>
        ''' Returns the payment complements that the data layer finds for a document number and
        ''' book; the list can hold several payments.
        ''' </summary>
        Public Function GetComplementoByNumDocMulti(ByVal Num_Doc As Integer, ByVal BookID As Integer) As List(Of EntityObjects.Complementos.CLS_Pago)
            Return _RecepcionPagosDAO.GetComplementoByNumDocmMulti(Num_Doc, BookID)
        End Function

        ''' <summary>
        ''' The payments already recorded on an operation (OperacionId), each with its related
        ''' documents and taxes; an empty list when there are none.
        ''' </summary>
        Public Function GetPreviousPagos(ByVal OperationId As Integer) As List(Of EntityObjects.Complementos.CLS_Pago)
            Return _RecepcionPagosDAO.GetComplementoByOperationId2(OperationId)
        End Function


        ''' <summary>
        ''' Makes sure the report definition "Fact_Pagos-Subconjunto" exists and returns its id. The
        ''' report runs SP_RPT_FACTURAS_PAGO with two required text filters, year and month, each
        ''' filled from a help list.
        ''' </summary>
        Public Overridable Function RepSubFacPagos() As Integer
            Dim BookId As Integer = 0
            Dim Sql As String
            ' The DAO call comes before the report definition, which only stores the EXEC
            ' statement for SP_RPT_FACTURAS_PAGO.
            _RecepcionPagosDAO.GetStoredProcedureFactPAG()
            Sql = "EXEC SP_RPT_FACTURAS_PAGO @AN_ACT,@MES"
            Dim ReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportName = "Fact_Pagos-Subconjunto"
            Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim ReportQuestionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportInfo = ReportBal.GetReport(ReportName)
            ' Reuses the stored report when one with this name has a positive Id; otherwise it
            ' builds a new definition, which is saved below only if ActualizarPorChk is set.
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            With ReportInfo
                .Name = ReportName
                .Description = "Obtiene las Facturas con Pagos del Mes"
                .ReportType = 1
                .SQLStatement = Sql

                Dim ListReportQuestions As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                Dim FilterAN_ACT As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                Dim FilterMES_Fin As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

                ' Filter names must match the @AN_ACT and @MES parameters in the SQL statement,
                ' which the report fills from the user's answers.
                FilterAN_ACT.FilterName = "@AN_ACT"
                FilterAN_ACT.FilterPrompt = "AÑO"
                FilterAN_ACT.FieldType = "TEXTO"
                FilterAN_ACT.CompareOperator = "="

                ' The year filter's help list comes from CLS_AniosBAL and the month filter's from
                ' CLS_MesesBAL, so users choose values instead of typing them.
                FilterAN_ACT.HelpId = CLS_AniosBAL.GetHelp_Anios()
                FilterAN_ACT.Obligatorio = True
                ListReportQuestions.Add(FilterAN_ACT)

                FilterMES_Fin.FilterName = "@MES"
                FilterMES_Fin.FilterPrompt = "MES"
                FilterMES_Fin.FieldType = "TEXTO"
                FilterMES_Fin.CompareOperator = "="
                FilterMES_Fin.HelpId = CoreFoundation.eBOOK.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses()
                FilterMES_Fin.Obligatorio = True
                ListReportQuestions.Add(FilterMES_Fin)
                ' Saves the definition and its questions only when ActualizarPorChk is True;
                ' otherwise BookId stays 0 unless an existing Id replaces it below.
                If .ActualizarPorChk Then BookId = ReportBal.Save(ReportInfo, ListReportQuestions)

            End With

            ' An existing positive Id wins over Save's return value. For example, a stored report
            ' with Id 12 returns 12; a new report that was not saved returns 0.
            If ReportInfo.Id > 0 Then
                BookId = ReportInfo.Id
            Else
                BookId = BookId
            End If
            ReportInfo = Nothing
            Return BookId
        End Function


        ''' <summary>
        ''' Returns as a DataTable the data layer's result for the given year and month, which are
        ''' passed on unchanged as text.
        ''' </summary>
        Public Overridable Function GetRepSubPagosAnt(ByVal Anio As String, ByVal Mes As String) As DataTable

            Return _RecepcionPagosDAO.GetStoredProcedurePagAnt(Anio, Mes)
        End Function

        ''' <summary>
        ''' Same year and month inputs as GetRepSubPagosAnt, but calls the DAO's RECPAG variant.
        ''' </summary>
        Public Overridable Function GetRepSubPagosAntRECPAG(ByVal Anio As String, ByVal Mes As String) As DataTable

            Return _RecepcionPagosDAO.GetStoredProcedurePagAntRECPAG(Anio, Mes)
        End Function

    End Class

End Namespace
