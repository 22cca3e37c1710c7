' Sends pre-invoice emails for the check-marked rows of the fixed-invoice grid, and refreshes the
' stored answers to renewal questions. Each mail goes either to the operation's receiver or to
' addresses the user types in, which start from the sales executive's address. SendEmail loads a
' series, the fixed-invoice book, the SMTP configuration and an email template once. Then, for
' each selected row, it fills the template with an HTML concept table from GetConceptosHtml and,
' in client mode under one specific configuration, with question buttons from GetPreguntasHtml.
' Each row also gets a PDF from GetPrefacturaPDF through Crystal Reports, attached when the file
' exists and deleted after sending. Both ribbon handlers use the bEnableEvents flag to block
' re-entry; for the client-email button, SendEmail's Finally block is what sets it back to True.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Text
Imports System.IO
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.EstuderEntities.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports DevExpress.XtraEditors
Imports LORVAVEX.PROCNASA.Forms.Generic
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CFD40.EntityObjects
Imports DevExpress.XtraEditors.Repository

Namespace Forms
Partial Public Class xFEC840111

    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Runs the whole send for every check-marked grid row. istForClient picks the recipient source
    ''' (the operation's receiver or executive-chosen addresses) and turns on the confirmation
    ''' prompt, the question buttons and the "Sin Respuesta" marking. Any exception is rethrown
    ''' wrapped. The Finally block always clears the selection and sets bEnableEvents back to True,
    ''' which the client-email handler relies on.
    ''' </summary>
    Public Sub SendEmail(istForClient As Boolean)
        Try
            ' The guard needs only a focused row, but the rows processed come from
            ' CheckMarkGridSelection. With nothing check-marked, the loop below runs zero times
            ' and no mail is sent.
            If FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex() >= 0 Then

                'Pedir Confirmación
                If istForClient Then
                    ' Only client mode asks for confirmation up front; in executive mode each row
                    ' is confirmed through the address dialog instead.
                    If MessageBox.Show("¿Desea enviar las pre-facturas seleccionadas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                SetProgramMessage("Cargando la configuración de la operación...")
                Dim _CLS_OperacionBAL As New CLS_OperacionBAL
                Dim _CLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim _CLS_SerieBAL As New CLS_SerieBAL
                ' These settings are loaded once, before the loop, and reused for every row. The
                ' series with id 1 gets its BookId overwritten with the fixed-invoice book's id,
                ' so GetOperacion reads operations through that book.
                Dim _serie As CLS_SerieInfo = _CLS_SerieBAL.GetSerie(1)
                Dim _bookbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim _book As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = _bookbal.GetBook("eFact_FacturasFijas")
                Dim _headerTableName As String = _book.HeaderTableName
                Dim _bookId As Integer = _book.Id
                _serie.BookId = _bookId
                ' The receipt type follows the series' operation type and is stamped on each
                ' operation inside the loop.
                Dim _tipoComprobante As CLS_TipoComprobanteInfo = _CLS_TipoComprobanteBAL.GetTipoComprobante(_serie.OperationType)
                SetProgramMessage("Cargando la configuración general...")
                Dim _CLS_ClientConfiguration As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                ' Supplies the SMTP server, port, login, password and SSL flag used for every
                ' message in this run.
                Dim _CLS_EstuderConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = _CLS_ClientConfiguration.GetConfig
                SetProgramMessage("Cargando la plantilla de correo...")
                Dim _email As CLS_EmailTemplate = New CLS_EmailTemplate
                Dim _CLS_EmailTemplate As CLS_EmailTemplateInfo = _email.GetEmailTemplate("RenovacionDeLicencia")
                ' The raw template body is kept because Body is overwritten for each row. Each
                ' iteration substitutes into this untouched copy, so the @TablaDeConceptos and
                ' @BotonesDePreguntas placeholders are present again for the next operation.
                Dim plantillaBody As String = _CLS_EmailTemplate.Body

                For i_selected As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                    ' The num_doc value of the selected row is the operation id used to load the
                    ' operation, to label the address dialog and, through GetPrefacturaPDF, to
                    ' build the PDF.
                    Dim OperacionId As Integer = CheckMarkGridSelection.GetSelectedRow(i_selected)("num_doc")
                    Dim _M_OperacionInfo As CLS_OperacionInfo = _CLS_OperacionBAL.GetOperacion(_serie, OperacionId)
                    _M_OperacionInfo.TipoComprobante = _tipoComprobante
                    _M_OperacionInfo.Serie = _serie
                    Me.Cursor = Cursors.WaitCursor
                    Dim strConceptosHtml As String = GetConceptosHtml(_M_OperacionInfo)

                    Dim preguntasHtml As String = ""
                    ' Question buttons are added only for client mails, and only when both
                    ' CONFIG.LicenseSerial and CONFIG.ProjectName equal the literals here.
                    ' Otherwise the @BotonesDePreguntas placeholder is replaced by an empty
                    ' string.
                    If istForClient AndAlso (CONFIG.LicenseSerial = "LORVAVEX-1111-1111-1111" AndAlso CONFIG.ProjectName = "LORVAVEX TECNOLOGIA [AZURE]") Then
                        preguntasHtml = GetPreguntasHtml(_M_OperacionInfo.Id, False)
                    End If

                    'Reemplazar las variables
                    _CLS_EmailTemplate.Body = plantillaBody.Replace("@TablaDeConceptos", strConceptosHtml)
                    _CLS_EmailTemplate.Body = _CLS_EmailTemplate.Body.Replace("@BotonesDePreguntas", preguntasHtml)

                    SetProgramMessage("Generando archivo PDF de pre-factura...")
                    Dim attachmentFile As String() = New String() {}
                    ' ReDim Preserve on the empty array gives it one slot (upper bound 0), which
                    ' is filled with the PDF path when the file exists.
                    ReDim Preserve attachmentFile(attachmentFile.Length)
                    ' The name carries a timestamp to the second, under a Temp folder of the
                    ' current directory; the file is removed once the row's mail has gone out.
                    Dim preFacturaPDFFile As String = Path.Combine(Environment.CurrentDirectory, $"Temp\Prefactura{Format(Now, "yyyyMMddHHmmss")}.pdf")
                    ' GetPrefacturaPDF can return without writing a file: there are no series, the
                    ' series prompt is cancelled, the series template differs, or there is no report
                    ' data. The File.Exists check below is the only sign of success. It also shows a
                    ' series prompt once for every selected row.
                    GetPrefacturaPDF(preFacturaPDFFile, OperacionId)
                    ' When no PDF appeared, answering No stops this row and all remaining rows.
                    ' Answering Yes sends the mail with attachmentFile set to Nothing, so no
                    ' attachment is passed.
                    If Not File.Exists(preFacturaPDFFile) Then
                        If MessageBox.Show("No se pudo generar el PDF de la pre-factura. ¿Desea continuar?, si continua no se agregara la pre-factura al correo.", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                        attachmentFile = Nothing
                    Else
                        attachmentFile(attachmentFile.Length - 1) = preFacturaPDFFile
                    End If
                    'Cargando correos
                    SetProgramMessage("Cargando correos...")
                    Dim correo As String = String.Empty
                    Dim correos() As String
                    If istForClient Then
                        correo = _M_OperacionInfo.Receptor.Email
                    Else
                        'Cargar el correo del ejecutivo
                        Dim cveEjecutivo As String = CheckMarkGridSelection.GetSelectedRow(i_selected)("quienvende").ToString()
                        Dim _ejecutivoBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = _bookbal.GetBook("Ejecutivo Ventas")
                        ' Reads the executive's address by the quienvende key from the header
                        ' table of the "Ejecutivo Ventas" book. Single quotes in the key are
                        ' doubled so the value stays within the SQL string literal. The result
                        ' only pre-fills the dialog below.
                        Dim correoEjecutivo As String = SqlHelper.ExecuteScalar($"SELECT Email FROM {_ejecutivoBook.HeaderTableName} WHERE cveEjecutivo = '{cveEjecutivo.Replace("'", "''")}'", CONFIG.SystemConnectionString)

                        Using emailForm As New xFrmSimpleMemoEditor
                            emailForm.StartPosition = FormStartPosition.CenterScreen
                            emailForm.Text = "Ingresar Emails"
                            emailForm.InstructionsLabelControl.Text = $"Ingrese los correos separedos por (;) a donde se enviara la Pre-Factura con ID {OperacionId}."
                            emailForm.LabelControl.Text = "Emails:"
                            emailForm.MemoEdit1.Text = correoEjecutivo

                            ' Cancelling, or confirming an empty or blank text, leaves SendEmail
                            ' at once, so this row and every later selected row are not sent; the
                            ' Finally block still clears the selection.
                            If emailForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso (Not String.IsNullOrEmpty(emailForm.MemoEdit1.Text.Trim())) Then
                                correo = emailForm.MemoEdit1.Text.Trim()
                            Else
                                Exit Sub
                            End If
                        End Using
                    End If
                    ' Splits on semicolons without trimming, so "a; b" yields "a" and " b". In
                    ' client mode the single receiver address gives a one-element array.
                    correos = correo.Split(";"c)
                    'Enviando Correo
                    SetProgramMessage("Enviando correo...")
                    ' The SMTP login doubles as the sender address, alongside the template's
                    ' DisplayName and Subject; the body is the per-row text built above.
                    CLS_Email.SendEmailMessage(_CLS_EstuderConfigurationInfo.SmtpServer,
                                           _CLS_EstuderConfigurationInfo.SmtpPort,
                                           _CLS_EstuderConfigurationInfo.SmtpLogin,
                                           _CLS_EstuderConfigurationInfo.SmtpPass,
                                           _CLS_EstuderConfigurationInfo.SmtpLogin,
                                           _CLS_EmailTemplate.DisplayName, correos,
                                           _CLS_EmailTemplate.Subject,
                                           _CLS_EmailTemplate.Body, True, True, attachmentFile, _CLS_EstuderConfigurationInfo.SmtpSSL
                                           )
                    Me.Cursor = Cursors.Default
                    'assigning value as Sin Respuesta 
                    If istForClient Then TryCast(CheckMarkGridSelection.GetSelectedRow(i_selected), DataRowView)("Respuesta") = "Sin Respuesta"
                    ' One confirmation box is shown for each row sent.
                    MessageBox.Show("Correo enviado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If File.Exists(preFacturaPDFFile) Then File.Delete(preFacturaPDFFile)
                Next

            Else
                MessageBox.Show("Debe seleccionar una pre-factura para enviar.")
            End If
        Catch ex As Exception
            ' Wrapping keeps the original message and stack trace as text in a plain Exception;
            ' callers see only this combined message, not the original exception type.
            Throw New Exception(String.Format("SendEmail: {0}, StackTrace: {1}", ex.Message, ex.StackTrace))
        Finally
            CheckMarkGridSelection.ClearSelection()
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Function GetConceptosHtml(ByVal m_OperacionInfo As CLS_OperacionInfo) As String

        Dim strbHtml As StringBuilder = Nothing
        Try
            Dim tableBorder As String = "border: 2px solid black;"
            strbHtml = New StringBuilder()
            strbHtml.AppendLine("<br><br><br><hr>")
            strbHtml.AppendLine("<table style='width: 100%; border-collapse:collapse;'>")
            ' The first nine columns share one col group; the tenth, Importe, gets a left border
            ' that sets the amounts apart.
            strbHtml.AppendLine("<colgroup><col span='9'><col span='1' style='border-left: 2px solid black;'></colgroup>")
            strbHtml.AppendLine("<thead style='text-align: center; font-weight: bold; padding: 10px 0; background-color: #64bd64;'><tr>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Cantidad</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Medida</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Cve. Unidad</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Clave</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Cve. ProdServ</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Descripción</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Valor Unitario</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>IVA</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Cve. IVA</td>")
            strbHtml.AppendLine($"<td style='{tableBorder}'>Importe</td>")
            strbHtml.AppendLine("</tr></thead>")

            strbHtml.AppendLine("<tbody>")
            ' One table row per detail line; an operation with no details yields only the header
            ' and the footer.
            For Each item As CLS_OperacionDetalleInfo In m_OperacionInfo.Detalle
                strbHtml.AppendLine("<tr>")
                strbHtml.AppendLine($"<td style='text-align: center;'>{item.Cantidad.ToString()}</td>")
                ' Medida and Cve. IVA are fixed texts in every row, not values taken from the
                ' detail line.
                strbHtml.AppendLine($"<td style='text-align: center;'>N/A</td>")
                strbHtml.AppendLine($"<td style='text-align: center;'>{item.ClaveUnidad.ToString()}</td>")
                strbHtml.AppendLine($"<td style='text-align: center;'>{item.Identificacion.ToString()}</td>")
                strbHtml.AppendLine($"<td style='text-align: center;'>{item.ClaveProdServ.ToString()}</td>")
                strbHtml.AppendLine($"<td style='text-align: center;'>{item.Descripcion.ToString()}</td>")
                ' Amounts go through Convert.ToDecimal and the "#,##0.00" pattern, so 1234.5
                ' becomes "1,234.50", with group and decimal separators from the current culture.
                strbHtml.AppendLine($"<td style='text-align: right;'>$ {Convert.ToDecimal(item.ValorUnitario).ToString("#,##0.00")}</td>")
                strbHtml.AppendLine($"<td style='text-align: right;'>$ {Convert.ToDecimal(item.IvaImporte).ToString("#,##0.00")}</td>")
                strbHtml.AppendLine($"<td style='text-align: center;'>002</td>")
                strbHtml.AppendLine($"<td style='text-align: right;'>$ {Convert.ToDecimal(item.Importe).ToString("#,##0.00")}</td>")
                strbHtml.AppendLine("</tr>")
            Next

            strbHtml.AppendLine("</tbody>")
            strbHtml.AppendLine("<tfoot style='border-top: solid black;'>")
            ' Each footer row has eight blank cells, then a label cell and a value cell, matching
            ' the ten header columns (8 + 1 + 1).
            strbHtml.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>SubTotal:</td> <td  style='text-align: right;'>$ {m_OperacionInfo.Subtotal.ToString("#,##0.00")}</td> </tr>")
            strbHtml.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>Retención IVA:</td> <td  style='text-align: right;'>$ {m_OperacionInfo.IvaRetenido.ToString("#,##0.00")}</td> </tr>")
            strbHtml.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>IVA:</td> <td  style='text-align: right;'>$ {m_OperacionInfo.TotalIva.ToString("#,##0.00")}</td> </tr>")
            strbHtml.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>TOTAL:</td> <td  style='text-align: right;'>$ {m_OperacionInfo.TotalImporte.ToString("#,##0.00")}</td> </tr>")
            strbHtml.AppendLine("</tfoot>")

            strbHtml.AppendLine("</table><br><br>")
        Catch ex As Exception
            Throw New Exception($"GetConceptosHtml:{ex.Message}")
        End Try

        Return strbHtml.ToString
    End Function

    ''' <summary>
    ''' Returns an HTML fragment that starts with "&lt;tr&gt; &lt;td&gt;", so it belongs inside a
    ''' table row of the template; with no questions for the operation it returns an empty string.
    ''' Each question renders as a bold line. When the question has answers, a row of coloured
    ''' answer buttons follows, linking back through LinkResponse.
    ''' </summary>
    Public Function GetPreguntasHtml(ByVal operationId As Integer, ByVal isTest As Boolean) As String
        Try
            Dim _CLS_PreguntasRenovacionBAL As New CLS_PreguntasRenovacionBAL
            ' Base URL that every answer link begins with.
            Dim respuestaLink As String = _CLS_PreguntasRenovacionBAL.LinkResponse
            Dim stringBuilder As String = ""
            Dim _preguntas = _CLS_PreguntasRenovacionBAL.GetPreguntas(operationId)
            If _preguntas.Count > 0 Then
                Dim tableHtml As New StringBuilder
                stringBuilder &= "<tr> <td>"
                stringBuilder &= "<hr><div>"
                stringBuilder &= "<table style='width: 100%;'>"
                ' Questions without answer rows still get their heading line but no button row.
                For Each row As CLS_PreguntasRenovacionDAL.CLS_PreguntasRenovacionInfo In _preguntas
                    stringBuilder &= "<tr>"
                    stringBuilder &= "<td style='color: black;font-weight: 700;font-size: 18px;'>"
                    ' &#191; and &#63; are the numeric entities for ¿ and ?, which wrap each
                    ' question.
                    stringBuilder &= "<span>&#191;"
                    ' Question and answer texts pass through ReemplazarCaracteresEspeciales, so
                    ' accented letters and ñ are emitted as named HTML entities.
                    stringBuilder &= ReemplazarCaracteresEspeciales(row.Pregunta)
                    stringBuilder &= "&#63;</span>"
                    stringBuilder &= "</td>"
                    stringBuilder &= "</tr>"

                    If row.Respuestas.Rows.Count > 0 Then

                        stringBuilder &= "<tr>"
                        stringBuilder &= "<td>"

                        'Table of answers
                        stringBuilder &= "<table style='font-weight: 600;text-align: center;height: 40px;width: 100%;' cellpadding='0' cellspacing='0'>"

                        stringBuilder &= "<tr>"
                        ' One cell 30% wide per answer. Each cell holds a small table: a thin
                        ' strip coloured by ColorCabecera above a cell coloured by ColorFondo.
                        For Each rowAnswer As DataRow In row.Respuestas.Rows
                            stringBuilder &= "<td style ='width: 30%;'>"
                            stringBuilder &= "<table style='width: 100%;text-align: center;height: 50px;' cellpadding='1' cellspacing='1'>"
                            stringBuilder &= "<tr>"

                            stringBuilder &= $"<td style='background: {rowAnswer("ColorCabecera")};height: 7px;'></td>"
                            stringBuilder &= "</tr>"

                            stringBuilder &= "<tr>"
                            ' The link is LinkResponse followed by the encrypted ticket folio,
                            ' question folio and answer text, joined with "&". The answer text is
                            ' encrypted raw for the link but entity-converted for display.
                            stringBuilder &= $"<td style='background: {rowAnswer("ColorFondo")};width: 25%;opacity: 0.4'><a target='_black' style='text-decoration: none;color: {rowAnswer("colorText")};font-size: 18px;' href='{respuestaLink + CLS_Encryption.Encrypt(row.FolioTicket) + "&" + CLS_Encryption.Encrypt(row.FolioPregunta) + "&" + CLS_Encryption.Encrypt(rowAnswer("Respuesta").ToString())}'><span>{ReemplazarCaracteresEspeciales(rowAnswer("Respuesta").ToString())}</span></a></td>"
                            stringBuilder &= "</tr>"

                            stringBuilder &= "</table>"
                            stringBuilder &= "</td>"
                        Next
                        stringBuilder &= "</tr>"
                        'End of the Table Record
                        stringBuilder &= "</table>"
                        'end of the TD in charge of the answers
                        stringBuilder &= "</td>"
                        stringBuilder &= "</tr>"
                    End If
                Next
                stringBuilder &= "</table></div>"
                stringBuilder &= "</td> </tr>"
            End If
            Return stringBuilder
        Catch ex As Exception
            Throw New Exception($"EmailTicketc:{ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Replaces the five accented vowels and ñ, in lower and upper case, with their named HTML
    ''' entities, and leaves every other character as is; for example "Renovación" becomes
    ''' "Renovaci&amp;oacute;n". A Nothing argument fails on the first Replace and is rethrown under
    ''' this method's name.
    ''' </summary>
    Public Function ReemplazarCaracteresEspeciales(ByVal Texto As String) As String
        Try
            Texto = Texto.Replace("á", "&aacute;")
            Texto = Texto.Replace("é", "&eacute;")
            Texto = Texto.Replace("í", "&iacute;")
            Texto = Texto.Replace("ó", "&oacute;")
            Texto = Texto.Replace("ú", "&uacute;")
            Texto = Texto.Replace("ñ", "&ntilde;")
            Texto = Texto.Replace("Á", "&Aacute;")
            Texto = Texto.Replace("É", "&Eacute;")
            Texto = Texto.Replace("Í", "&Iacute;")
            Texto = Texto.Replace("Ó", "&Oacute;")
            Texto = Texto.Replace("Ú", "&Uacute;")
            Texto = Texto.Replace("Ñ", "&Ntilde;")

            Return Texto

        Catch ex As Exception
            Throw New Exception($"ReemplazarCaracteresEspeciales: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Renders the operation as a pre-invoice PDF at fileName through a Crystal Reports template,
    ''' after asking the user to pick a series. In several cases it returns without writing
    ''' anything, so its caller checks for the file afterwards.
    ''' </summary>
    Private Sub GetPrefacturaPDF(ByVal fileName As Object, ByVal OperacionId As Integer)
        Try
            Dim _CLS_OperacionBAL As New CLS_OperacionBAL
            Dim _CLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL

            'Obteniendo las series
            Dim _CLS_SerieBAL As New CLS_SerieBAL
            Dim Series As List(Of CLS_SerieInfo) = _CLS_SerieBAL.GetSeries()

            ' With no series at all the method does nothing and shows no message.
            If Series IsNot Nothing AndAlso Series.Count > 0 Then
                Dim SerieId As Integer
                Using serieForm As New xFrmSimpleLookUpSelector
                    serieForm.Text = "Serie"
                    serieForm.InstructionsLabelControl.Text = "Seleccione una serie, para la pre-factura."
                    serieForm.LabelControl.Text = "Serie:"
                    serieForm.LookUpEdit.Properties.DataSource = Series
                    serieForm.LookUpEdit.Properties.DisplayMember = "Serie"
                    serieForm.LookUpEdit.Properties.ValueMember = "Id"
                    serieForm.LookUpEdit.Properties.Columns.Add(New LookUpColumnInfo("Serie"))
                    serieForm.StartPosition = FormStartPosition.CenterScreen

                    ' Cancelling, or leaving the lookup empty, returns without producing a file.
                    If serieForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso serieForm.LookUpEdit.EditValue IsNot Nothing Then
                        SerieId = CInt(serieForm.LookUpEdit.EditValue)
                    Else
                        Exit Sub
                    End If
                End Using

                Dim _serie As CLS_SerieInfo = _CLS_SerieBAL.GetSerie(SerieId)

                Dim _bookbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                ' The chosen series' own book is used only to compare templates with the
                ' fixed-invoice book; the operation is then read through the fixed-invoice book.
                Dim _book As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = _bookbal.GetBook(_serie.BookId)
                Dim _bookFijas As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = _bookbal.GetBook("eFact_FacturasFijas")

                ' As the message states, the chosen series must share the fixed-invoice book's
                ' template; otherwise no PDF is made.
                If _book.TemplateId <> _bookFijas.TemplateId Then
                    MessageBox.Show("Debe seleccionar otra serie debido a que la serie que seleccionó no tiene la misma plantilla que las facturas fijas.")
                    Exit Sub
                End If

                Dim _headerTableName As String = _bookFijas.HeaderTableName
                Dim _bookId As Integer = _bookFijas.Id
                ' Overwriting BookId makes GetOperacion read from the fixed-invoice book while
                ' keeping the chosen series' other settings, such as the operation type used on
                ' the next line.
                _serie.BookId = _bookId
                Dim _tipoComprobante As CLS_TipoComprobanteInfo = _CLS_TipoComprobanteBAL.GetTipoComprobante(_serie.OperationType)

                Dim _M_OperacionInfo As CLS_OperacionInfo = _CLS_OperacionBAL.GetOperacion(_serie, OperacionId)
                ' The invoice date is set to the current moment before a comprobante is built from
                ' the operation.
                _M_OperacionInfo.InvoiceDate = Now
                _M_OperacionInfo.TipoComprobante = _tipoComprobante
                _M_OperacionInfo.Serie = _serie

                ' The comprobante built here serves as report input: both the print rule and the
                ' report data set are derived from it.
                Dim _ComprobanteInfo As CLS_ComprobanteInfo = _CLS_OperacionBAL.GetFakeComprobante(_M_OperacionInfo, Nothing)
                Dim _CLS_ComprobanteBAL As New CLS_ComprobanteBAL
                Dim _CLS_PrintTemplateInfo As CLS_PrintTemplateInfo = _CLS_ComprobanteBAL.GetComprobantePrintRule(_ComprobanteInfo)
                Dim _dataSet As DataSet = _CLS_ComprobanteBAL.GetReportDataSource(_ComprobanteInfo, _serie)

                If _dataSet IsNot Nothing AndAlso _dataSet.Tables.Count > 0 Then
                    'reportes
                    Dim _DiskOpt As CrystalDecisions.Shared.DiskFileDestinationOptions

                    Dim _Templatefile As String
                    ' A print template from GetComprobantePrintRule takes precedence; without one,
                    ' the RPT name is looked up from the comprobante. Either name is appended
                    ' directly to TempDirectory.
                    If _CLS_PrintTemplateInfo IsNot Nothing Then
                        Dim _CLS_ReportBAL As New CLS_PrintTemplateBAL

                        _Templatefile = gSystemConfig.TempDirectory & _CLS_ReportBAL.LookForRPTPublished(_CLS_PrintTemplateInfo)
                    Else
                        _Templatefile = gSystemConfig.TempDirectory & _CLS_ComprobanteBAL.LookForRPTPublished(_ComprobanteInfo)
                    End If

                    ' The directory is created if missing, before the RPT is loaded from that
                    ' path.
                    If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                        IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If

                    ' Using disposes the ReportDocument after export, releasing the loaded report
                    ' even when Load or Export throws.
                    Using _CryDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                    SetProgramMessage("Cargando el archivo RPT...")
                    _CryDoc.Load(_Templatefile)
                    SetProgramMessage("Estableciendo el origen de datos...")
                    _CryDoc.SetDataSource(_dataSet)
                    SetProgramMessage("Estableciendo la imagen de QRCode...")
                    ' The QR code parameters are set after the data source and before the export.
                    _CLS_ComprobanteBAL.LoadQRCodeParameters(_CryDoc, _ComprobanteInfo)

                    With _CryDoc
                        _DiskOpt = New CrystalDecisions.Shared.DiskFileDestinationOptions
                        ' fileName arrives as Object and is assigned to DiskFileName as given; the
                        ' export targets a disk file in PDF format.
                        _DiskOpt.DiskFileName = fileName
                        .ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                        .ExportOptions.FormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                        .ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                        .ExportOptions.DestinationOptions = _DiskOpt
                        .Export()
                    End With
                    End Using

                Else
                    ' A missing or table-less data set shows this message and produces no file.
                    MessageBox.Show("No fue posible obtener el origen de datos del reporte para generar el PDF.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Throw New Exception($"GetPrefacturaPDF: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the Respuesta column of each check-marked row with the stored answer for its
    ''' operation. bEnableEvents blocks re-entry while it runs. Errors are shown in a message box
    ''' instead of propagating, and the selection is cleared afterwards.
    ''' </summary>
    Private Sub ActualizarRespuestaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ActualizarRespuestaBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Actualizando Respuesta...")
                ' Lets the status message paint before the lookups start.
                Application.DoEvents()
                If FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex() >= 0 Then
                    Dim _CLS_PreguntasRenovacionBAL As New CLS_PreguntasRenovacionBAL
                    For i_selected As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                        Dim OperacionId As Integer = CheckMarkGridSelection.GetSelectedRow(i_selected)("num_doc")
                        Dim Respuesta As String = _CLS_PreguntasRenovacionBAL.GetRespuestaPregunta(OperacionId)
                        ' The answer is written into the grid's data row, replacing the "Sin
                        ' Respuesta" value set by SendEmail.
                        TryCast(CheckMarkGridSelection.GetSelectedRow(i_selected), DataRowView)("Respuesta") = Respuesta
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show($"ActualizarRespuestaBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                CheckMarkGridSelection.ClearSelection()
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends client mails for the check-marked rows. The flag is set False here and set True again
    ''' only by SendEmail's Finally block. Exceptions from SendEmail, already wrapped there, are
    ''' shown in a message box.
    ''' </summary>
    Private Sub EmailClienteBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EmailClienteBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SendEmail(True)
            Catch ex As Exception
                MessageBox.Show($"EmailClienteBarButtonItem_ItemClick: {ex.Message}")
            End Try
        End If
    End Sub


End Class
End Namespace
