' Sends pre-invoices by email and keeps track of the customer's answers to renewal questions, from
' the checked rows of the fixed-invoice grid. SendEmail loops over the checked rows. For each one
' it builds an HTML body from a named template, using GetConceptosHtml and, for client mail,
' GetPreguntasHtml. It also exports a PDF through GetPrefacturaPDF, attaches it and deletes it
' after sending. Both toolbar handlers use the shared bEnableEvents flag to block re-entry, and
' both clear the check-mark selection when they finish. The answer-refresh handler writes each
' answer back into the grid's "Respuesta" column, which SendEmail sets to "Sin Respuesta" when it
' sends to a client.
Option Explicit On
Imports System.Text
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports LORVAVEX.MINETRA.eFacturas.BusinessLayer
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI
Imports System.Windows.Forms
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.eFacturas.DataAccessLayer
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Controls

Namespace Forms
Partial Class xFEC840111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


#Region "Email"

    ''' <summary>
    ''' Sends one email per checked row. With istForClient True it asks for confirmation and mails
    ''' the receptor stored on the operation. With False it looks up the seller's email and lets the
    ''' user edit the recipients. A Return anywhere inside the loop stops processing of all
    ''' remaining checked rows, but the Finally block still clears the selection and re-enables
    ''' events.
    ''' </summary>
    Public Sub SendEmail(ByVal istForClient As Boolean)
        Try
            Dim respuesta As DialogResult

            ' A focused row is only the gate. The rows actually sent are the checked rows in
            ' CheckMarkGridSelection, so a focused grid with nothing checked sends nothing.
            If FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex() >= 0 Then


                ' Only client mail asks for confirmation first; mail to the seller goes straight
                ' to the recipient editor for each row.
                If (istForClient) Then

                    respuesta = MessageBox.Show("¿Desea enviar las pre-facturas seleccionadas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If (respuesta = DialogResult.No) Then
                        Return
                    End If


                End If


                ' The series, book, document type, SMTP settings and email template are loaded
                ' once, before the loop. They are then reused for every checked row.
                SetProgramMessage("Cargando la configuración de la operación...")
                Dim m_OperationBal As New CLS_OperacionBAL
                Dim m_TipoComprobanteBal As New CLS_TipoComprobanteBAL
                Dim m_SerieBal As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                ' Series 1 supplies the operation type. Its BookId is replaced by the
                ' fixed-invoice book's id two lines below, so GetOperacion reads documents from
                ' that book.
                Dim m_SerieInfo As Satelites.Facturak.EntityObjects.CLS_SerieInfo = m_SerieBal.GetSerie(1)
                Dim m_BookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim m_BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = m_BookBal.GetBook("eFact_FacturasFijas")
                Dim m_HeaderTableName As [String] = m_BookInfo.HeaderTableName
                Dim m_BookId As Int32 = m_BookInfo.Id
                m_SerieInfo.BookId = m_BookId

                ' The document type comes from the series' operation type and is attached to every
                ' operation loaded in the loop.
                Dim m_TipoComprobanteInfo As CLS_TipoComprobanteInfo = m_TipoComprobanteBal.GetTipoComprobante(m_SerieInfo.OperationType)


                SetProgramMessage("Cargando la configuración general...")
                Dim m_ClientConfigBal As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                Dim m_EstuderConfigInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = m_ClientConfigBal.GetConfig()

                SetProgramMessage("Cargando la plantilla de correo...")
                Dim m_EmailTemplateBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
                ' The original template body is saved in m_strBodyTemplate. Each loop pass
                ' rebuilds Body from that copy, so a row's placeholders are never filled with the
                ' previous row's tables.
                Dim m_EmailTemplateInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = m_EmailTemplateBal.GetEmailTemplate("RenovacionDeLicencia")
                Dim m_strBodyTemplate As String = m_EmailTemplateInfo.Body

                For i = 0 To CheckMarkGridSelection.SelectedCount - 1
                    ' The "num_doc" value of the checked row is the document number used both to
                    ' load the operation and to export its PDF.
                    Dim m_intNumDoc As Integer = CheckMarkGridSelection.GetSelectedRow(i)("num_doc")
                    Dim m_OperacionInfo As CLS_OperacionInfo = m_OperationBal.GetOperacion(m_SerieInfo, m_intNumDoc)
                    m_OperacionInfo.TipoComprobante = m_TipoComprobanteInfo
                    m_OperacionInfo.Serie = m_SerieInfo

                    ' The wait cursor stays on while the HTML, the PDF and the message are
                    ' produced. It goes back to the default after sending, or in the Finally
                    ' block.
                    Me.Cursor = Cursors.WaitCursor


                    Dim m_strConceptos As String = GetConceptosHtml(m_OperacionInfo)
                    Dim preguntas As String = ""


                    ' Question buttons are added only to client mail, and only when the global
                    ' license serial and project name equal the fixed values below. Otherwise the
                    ' placeholder is replaced with an empty string.
                    If (istForClient) Then
                        If (PROCNASA.GLOBAL.CONFIG.LicenseSerial = "LORVAVEX-1111-1111-1111" AndAlso PROCNASA.GLOBAL.CONFIG.ProjectName = "LORVAVEX TECNOLOGIA [AZURE]") Then
                            preguntas = GetPreguntasHtml(m_OperacionInfo.Id, False)
                        End If
                    End If


                    ' The template must contain the literal markers @TablaDeConceptos and
                    ' @BotonesDePreguntas. A marker missing from the template simply leaves that
                    ' block out.
                    m_EmailTemplateInfo.Body = m_strBodyTemplate.Replace("@TablaDeConceptos", m_strConceptos)
                    m_EmailTemplateInfo.Body = m_EmailTemplateInfo.Body.Replace("@BotonesDePreguntas", preguntas)

                    SetProgramMessage("Generando archivo PDF de pre-factura...")
                    ' The array starts empty, with bound -1, and is grown by one slot. For
                    ' example, Length 0 becomes upper bound 0, which is a single element that is
                    ' filled with the PDF path when the export succeeds.
                    Dim m_DataFiles(-1) As String
                    ReDim Preserve m_DataFiles(m_DataFiles.Length)
                    ' The name carries a timestamp down to the second, for example
                    ' PrefacturaYYYYMMDDhhmmss.pdf, under the Temp folder of the current working
                    ' directory.
                    Dim strExporTempFileName As [String] = Path.Combine(Environment.CurrentDirectory, String.Format("Temp\Prefactura{0}.pdf", Format(Now, "yyyyMMddHHmmss")))
                    ' GetPrefacturaPDF can return without writing a file (no series, a cancelled
                    ' series prompt, a template mismatch, or no report data), so the File.Exists
                    ' check below is how that is detected.
                    GetPrefacturaPDF(strExporTempFileName, m_intNumDoc)
                    ' The file's existence is checked because GetPrefacturaPDF can return without
                    ' writing the file.
                    If (File.Exists(strExporTempFileName)) Then
                        m_DataFiles(m_DataFiles.Length - 1) = strExporTempFileName
                    Else

                        ' Answering No aborts the whole remaining batch. Answering Yes clears the
                        ' attachment array, so this row's mail goes out without the PDF.
                        respuesta = MessageBox.Show("No se pudo generar el PDF de la pre-factura. ¿Desea continuar?, si continua no se agregara la pre-factura al correo.", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                        If (respuesta = DialogResult.No) Then
                            Return
                        End If
                        m_DataFiles = Nothing
                    End If


                    SetProgramMessage("Cargando correos...")
                    Dim m_StrEmails As String = String.Empty

                    ' Client mail goes to the email stored on the operation's receptor. Seller
                    ' mail reads the seller key from the row's "quienvende" column.
                    If (istForClient) Then
                        m_StrEmails = m_OperacionInfo.Receptor.Email
                    Else
                        Dim m_ClaveEJecutivo As String = CheckMarkGridSelection.GetSelectedRow(i)("quienvende").ToString()
                        Dim m_BookInfoEjecutivos As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = m_BookBal.GetBook("Ejecutivo Ventas")
                        ' Single quotes in the key are doubled so the value stays inside the SQL
                        ' string literal. The table comes from the header table of the "Ejecutivo
                        ' Ventas" book.
                        Dim m_StrSqlCommandEmailEje As String = String.Format("SELECT Email " &
                                          "FROM {0} WHERE cveEjecutivo = '{1}'", m_BookInfoEjecutivos.HeaderTableName, m_ClaveEJecutivo.Replace("'", "''"))
                        Dim m_StrEmailEjecutivo As String = CStr(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(m_StrSqlCommandEmailEje, PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                        Using m_FrmGeneralEmailEditor As New PROCNASA.Forms.Generic.xFrmSimpleMemoEditor
                            m_FrmGeneralEmailEditor.StartPosition = FormStartPosition.CenterScreen
                            m_FrmGeneralEmailEditor.Text = "Ingresar Emails"
                            m_FrmGeneralEmailEditor.InstructionsLabelControl.Text = String.Format("Ingrese los correos separedos por (;) a donde se enviara la Pre-Factura con ID {0}.", m_intNumDoc)
                            m_FrmGeneralEmailEditor.LabelControl.Text = "Emails:"
                            ' The seller's email found in the database is pre-filled and can be
                            ' edited. Cancelling the editor, or leaving it blank after trimming,
                            ' returns and stops the batch.
                            m_FrmGeneralEmailEditor.MemoEdit1.Text = m_StrEmailEjecutivo
                            If m_FrmGeneralEmailEditor.ShowDialog(Me) = DialogResult.OK AndAlso Not String.IsNullOrEmpty(m_FrmGeneralEmailEditor.MemoEdit1.Text.Trim()) Then
                                m_StrEmails = m_FrmGeneralEmailEditor.MemoEdit1.Text.Trim()
                            Else
                                Return
                            End If
                        End Using
                    End If


                    Dim m_StrTo As String() = m_StrEmails.Split(";"c)

                    SetProgramMessage("Enviando correo...")
                    ' The SMTP login is passed both as the account and as the sender address. The
                    ' display name, subject and the body just filled in come from the template.
                    Dim intResp As Integer = PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(m_EstuderConfigInfo.SmtpServer, m_EstuderConfigInfo.SmtpPort, m_EstuderConfigInfo.SmtpLogin, m_EstuderConfigInfo.SmtpPass, m_EstuderConfigInfo.SmtpLogin, m_EmailTemplateInfo.DisplayName, m_StrTo, m_EmailTemplateInfo.Subject, m_EmailTemplateInfo.Body, True, True, m_DataFiles, m_EstuderConfigInfo.SmtpSSL)


                    Me.Cursor = Cursors.Default
                    If (istForClient) Then
                        ' A client send marks the row "Sin Respuesta" in the grid's data row. The
                        ' answer-refresh handler later overwrites this value with the stored
                        ' answer.
                        Dim drv As DataRowView = TryCast(CheckMarkGridSelection.GetSelectedRow(i), DataRowView)
                        drv("Respuesta") = "Sin Respuesta"
                    End If
                    MessageBox.Show("Correo enviado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' The temporary PDF is deleted after each successful send, so one file per row
                    ' does not pile up in Temp.
                    If File.Exists(strExporTempFileName) Then
                        File.Delete(strExporTempFileName)
                    End If
                Next


            Else
                MessageBox.Show("Debe seleccionar una pre-factura para enviar.")
            End If
        Catch ex As Exception
            ' The error is rethrown with the method name and its stack trace folded into the
            ' message. The caller shows only Message, so that text is all the user sees.
            Throw New Exception(String.Format("SendEmail: {0}, StackTrace: {1}", ex.Message, ex.StackTrace))
        Finally
            ' Clearing the selection and resetting bEnableEvents here undoes what the click
            ' handler set. This runs even after an early Return or an error.
            CheckMarkGridSelection.ClearSelection()
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try


    End Sub

    ''' <summary>
    ''' Builds the HTML concept table for one operation. There is a header of ten columns, one row
    ''' per detail line, and a footer with subtotal, withheld VAT, VAT and total.
    ''' </summary>
    Private Function GetConceptosHtml(ByVal m_OperacionInfo As CLS_OperacionInfo) As String
        Dim sb As StringBuilder = Nothing
        Try
            Dim border As String = "border: 2px solid black;"

            sb = New StringBuilder()
            sb.AppendLine("<br><br><br><hr>")
            sb.AppendLine("<table style='width: 100%; border-collapse:collapse;'>")
            ' The first nine columns are grouped without a border, and the tenth (Importe) gets a
            ' left border that separates the amounts column.
            sb.AppendLine("<colgroup><col span='9'><col span='1' style='border-left: 2px solid black;'></colgroup>")
            sb.AppendLine("<thead style='text-align: center; font-weight: bold; padding: 10px 0; background-color: #64bd64;'><tr>")
            sb.AppendLine(String.Format("<td style='{0}'>Cantidad</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Medida</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Cve. Unidad</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Clave</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Cve. ProdServ</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Descripción</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Valor Unitario</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>IVA</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Cve. IVA</td>", border))
            sb.AppendLine(String.Format("<td style='{0}'>Importe</td>", border))
            sb.AppendLine("</tr></thead>")

            sb.AppendLine("<tbody>")
            ' An operation with no detail lines still produces the header and the totals footer,
            ' with an empty body.
            For Each det As CLS_OperacionDetalleInfo In m_OperacionInfo.Detalle
                sb.AppendLine("<tr>")

                sb.AppendLine($"<td style='text-align: center;'>{ det.Cantidad.ToString()}</td>")
                ' The measure column is always "N/A", and the VAT key column further down is
                ' always the literal "002".
                sb.AppendLine($"<td style='text-align: center;'>{"N/A"}</td>")
                sb.AppendLine($"<td style='text-align: center;'>{ det.ClaveUnidad.ToString()}</td>")
                sb.AppendLine($"<td style='text-align: center;'>{det.Identificacion.ToString()}</td>")
                sb.AppendLine($"<td style='text-align: center;'>{det.ClaveProdServ.ToString()}</td>")
                sb.AppendLine($"<td style='text-align: center;'>{det.Descripcion.ToString()}</td>")
                ' Money values use the "#,##0.00" pattern. For example, 1234.5 renders as "$
                ' 1,234.50", with separators taken from the current culture.
                sb.AppendLine($"<td style='text-align: right;'>$ {Convert.ToDecimal(det.ValorUnitario).ToString("#,##0.00")}</td>")
                sb.AppendLine($"<td style='text-align: right;'>$ {Convert.ToDecimal(det.IvaImporte).ToString("#,##0.00")}</td>")
                sb.AppendLine($"<td style='text-align: center;'>{"002"}</td>")
                sb.AppendLine($"<td style='text-align: right;'>$ {Convert.ToDecimal(det.Importe).ToString("#,##0.00")}</td>")

                sb.AppendLine("</tr>")
            Next
            sb.AppendLine("</tbody>")
            sb.AppendLine("<tfoot style='border-top: solid black;'>")
            ' Each footer row fills ten cells: an empty cell spanning 8 columns, a label cell and
            ' the amount cell. This keeps the amounts aligned under Importe.
            sb.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>SubTotal:</td> <td  style='text-align: right;'>$ {Convert.ToDecimal(m_OperacionInfo.Subtotal).ToString("#,##0.00")}</td> </tr>")
            sb.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>Retención IVA:</td> <td  style='text-align: right;'>$ {Convert.ToDecimal(m_OperacionInfo.IvaRetenido).ToString("#,##0.00")}</td> </tr>")
            sb.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>IVA:</td> <td  style='text-align: right;'>$ {Convert.ToDecimal(m_OperacionInfo.TotalIva).ToString("#,##0.00")}</td> </tr>")
            sb.AppendLine($"<tr> <td colspan='8'></td> <td  style='font-weight: bold;'>TOTAL:</td> <td  style='text-align: right;'>$ {Convert.ToDecimal(m_OperacionInfo.TotalImporte).ToString("#,##0.00")}</td> </tr>")
            sb.AppendLine("</tfoot>")
            sb.AppendLine("</table><br><br>")


        Catch ex As Exception
            Throw New Exception($"GetConceptosHtml:{ex.Message}")
        End Try

        ' Any failure while building throws, so a partly built StringBuilder is never returned.
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds the renewal-question block for an operation as HTML. Each question is a bold line,
    ''' and its answers are coloured link buttons side by side. The result is an empty string when
    ''' the operation has no questions.
    ''' </summary>
    Public Function GetPreguntasHtml(ByVal operationId As Integer, ByVal isTest As Boolean) As String
        Try
            Dim PreguntasRenovacionBAL As New Satelites.Facturak.BusinessLayer.CLS_PreguntasRenovacionBAL()
            ' linkResponse is the base URL that every answer link starts with. The encrypted
            ' identifiers are appended directly after it.
            Dim linkResponse As String = PreguntasRenovacionBAL.LinkResponse
            Dim string_builder As Text.StringBuilder = Nothing

            Dim m_Preguntas As String = ""

            Dim preguntas As List(Of CLS_PreguntasRenovacionDAL.CLS_PreguntasRenovacionInfo) = PreguntasRenovacionBAL.GetPreguntas(operationId)

            If preguntas.Count > 0 Then
                string_builder = New Text.StringBuilder

                Dim style As String = "padding: 16px 32px; text-align: center; font-size: 16px; margin: 4px 2px; cursor: pointer; border-radius: 8px; width: 180px; height: 50px;"

                ' The fragment opens with a table row and cell, so it has to be placed inside a
                ' table element of the email template.
                m_Preguntas += "<tr> <td>"


                m_Preguntas += "<hr><div>"
                m_Preguntas += "<table style='width: 100%;'>"


                For Each pregunta As CLS_PreguntasRenovacionDAL.CLS_PreguntasRenovacionInfo In preguntas

                    m_Preguntas += "<tr>"
                    m_Preguntas += "<td style='color: black;font-weight: 700;font-size: 18px;'>"

                    ' &#191; and &#63; are the opening and closing question marks, written as
                    ' numeric entities so they survive any mail encoding.
                    m_Preguntas += "<span>&#191;"
                    ' The question text has its accented vowels and ñ turned into entities before
                    ' it is placed in the span.
                    m_Preguntas += ReemplazarCaracteresEspeciales(pregunta.Pregunta)
                    m_Preguntas += "&#63;</span>"
                    m_Preguntas += "</td>"
                    m_Preguntas += "</tr>"

                    ' A question with no answer rows is still shown, but it gets no button row.
                    If (pregunta.Respuestas.Rows.Count > 0) Then
                        m_Preguntas += "<tr>"
                        m_Preguntas += "<td>"

                        m_Preguntas += "<table style='font-weight: 600;text-align: center;height: 40px;width: 100%;' cellpadding='0' cellspacing='0'>"
                        m_Preguntas += "<tr>"

                        ' Each answer becomes a cell about 30% wide. The cell holds a thin strip
                        ' in the row's ColorCabecera, above a box in ColorFondo containing the
                        ' link in colorText.
                        For Each resp As DataRow In pregunta.Respuestas.Rows

                            m_Preguntas += "<td style ='width: 30%;'>"

                            m_Preguntas += "<table style='width: 100%;text-align: center;height: 50px;' cellpadding='1' cellspacing='1'>"
                            m_Preguntas += "<tr>"
                            m_Preguntas += $"<td style='background: {resp("ColorCabecera")};height: 7px;'></td>"
                            m_Preguntas += "</tr>"
                            m_Preguntas += "<tr>"
                            ' The link is linkResponse, followed by the encrypted ticket folio,
                            ' the encrypted question folio and the encrypted answer text, joined
                            ' with "&". The visible label is the unencrypted answer with accents
                            ' turned into entities.
                            m_Preguntas += $"<td style='background: {resp("ColorFondo")};width: 25%;opacity: 0.4'><a target='_black' style='text-decoration: none;color: {resp("colorText")};font-size: 18px;' href='{linkResponse}{LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(pregunta.FolioTicket)}&{LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(pregunta.FolioPregunta)}&{LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(resp("Respuesta").ToString())}'><span>{ReemplazarCaracteresEspeciales(resp("Respuesta").ToString())}</span></a></td>"
                            m_Preguntas += "</tr>"
                            m_Preguntas += "</table>"

                            m_Preguntas += "</td>"

                        Next


                        m_Preguntas += "</tr>"
                        m_Preguntas += "</table>"
                        m_Preguntas += "</td>"
                        m_Preguntas += "</tr>"

                    End If

                Next

                ' These closing tags pair with the "<tr> <td>", "<hr><div>" and inner table opened
                ' before the loop. They are written only when at least one question exists.
                m_Preguntas += "</table></div>"
                m_Preguntas += "</td> </tr>"

            End If

            Return m_Preguntas
        Catch ex As Exception
            Throw New Exception($"EmailTicketc:{ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Replaces the lowercase and uppercase accented vowels and ñ/Ñ with named HTML entities and
    ''' leaves every other character unchanged. For example, "Año" becomes "A&amp;ntilde;o". A
    ''' Nothing argument fails on the first Replace, and that error is rethrown with this method's
    ''' name.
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
    ''' Asks staff for a serie, then exports the pre-invoice of document intNum_Doc to fileName as
    ''' PDF. A null or empty series list, a cancelled series prompt, the mismatch message or missing
    ''' report data all end without writing the file.
    ''' </summary>
    Private Sub GetPrefacturaPDF(ByVal fileName, ByVal intNum_Doc As Integer)
        Try
            Dim m_OperationBal As New CLS_OperacionBAL
            Dim m_TipoComprobanteBal As New CLS_TipoComprobanteBAL
            Dim m_SerieBal As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL

            ' With no series list, or an empty one, the method ends silently without a file.
            ' SendEmail then notices that the file is missing.
            Dim lstSeries As List(Of CLS_SerieInfo) = m_SerieBal.GetSeries()

            If lstSeries IsNot Nothing Then
                If lstSeries.Count > 0 Then
                    Dim serieId As Integer

                    Using lookUpSerie As New PROCNASA.Forms.Generic.xFrmSimpleLookUpSelector
                        lookUpSerie.Text = "Serie"
                        lookUpSerie.InstructionsLabelControl.Text = "Seleccione una serie, para la pre-factura."
                        lookUpSerie.LabelControl.Text = "Serie:"

                        ' The picker lists series by their "Serie" text and returns the series
                        ' "Id" as EditValue.
                        lookUpSerie.LookUpEdit.Properties.DataSource = lstSeries
                        lookUpSerie.LookUpEdit.Properties.DisplayMember = "Serie"
                        lookUpSerie.LookUpEdit.Properties.ValueMember = "Id"

                        lookUpSerie.LookUpEdit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Serie"))

                        lookUpSerie.StartPosition = FormStartPosition.CenterScreen

                        ' Cancelling, or confirming with nothing selected, exits without
                        ' exporting.
                        If lookUpSerie.ShowDialog(Me) = DialogResult.OK AndAlso lookUpSerie.LookUpEdit.EditValue IsNot Nothing Then
                            serieId = CInt(lookUpSerie.LookUpEdit.EditValue)
                        Else
                            Exit Sub
                        End If

                    End Using

                    Dim m_SerieInfo As Satelites.Facturak.EntityObjects.CLS_SerieInfo = m_SerieBal.GetSerie(serieId)

                    Dim m_BookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    ' The chosen series' own book is compared with the fixed-invoice book. They
                    ' must share a print template, or the user is told to pick another series and
                    ' nothing is exported.
                    Dim m_BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = m_BookBal.GetBook(m_SerieInfo.BookId)

                    Dim m_BookInfoFactura As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = m_BookBal.GetBook("eFact_FacturasFijas")
                    If Not m_BookInfo.TemplateId = m_BookInfoFactura.TemplateId Then
                        MessageBox.Show("Debe seleccionar otra serie debido a que la serie que seleccionó no tiene la misma plantilla que las facturas fijas.")
                        Return
                    End If

                    Dim m_HeaderTableName As [String] = m_BookInfoFactura.HeaderTableName
                    Dim m_BookId As Int32 = m_BookInfoFactura.Id
                    ' After the template check, the series is pointed at the fixed-invoice book,
                    ' so the operation for intNum_Doc is read from that book while the chosen
                    ' series supplies numbering and type.
                    m_SerieInfo.BookId = m_BookId

                    Dim m_TipoComprobanteInfo As CLS_TipoComprobanteInfo = m_TipoComprobanteBal.GetTipoComprobante(m_SerieInfo.OperationType)
                    Dim m_OperacionInfo As CLS_OperacionInfo = m_OperationBal.GetOperacion(m_SerieInfo, intNum_Doc)
                    ' The invoice date is set to the current moment before the comprobante is
                    ' built, so the preview carries today's date.
                    m_OperacionInfo.InvoiceDate = Now
                    m_OperacionInfo.TipoComprobante = m_TipoComprobanteInfo
                    m_OperacionInfo.Serie = m_SerieInfo

                    ' A provisional comprobante is built from the operation. It feeds both the
                    ' print-rule lookup and the report data source.
                    Dim m_ComprobanteInfo As CLS_ComprobanteInfo = m_OperationBal.GetFakeComprobante(m_OperacionInfo, Nothing)

                    Dim m_ComprobanteBal As New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL

                    Dim m_PrintRuleInfo As CLS_PrintTemplateInfo = m_ComprobanteBal.GetComprobantePrintRule(m_ComprobanteInfo)

                    Dim m_DataSet As DataSet = m_ComprobanteBal.GetReportDataSource(m_ComprobanteInfo, m_SerieInfo)

                    If m_DataSet IsNot Nothing AndAlso m_DataSet.Tables.Count > 0 Then

                        Dim strRPTFullFileName As String

                        ' A matching print rule selects its published RPT. Otherwise the
                        ' comprobante's own published RPT is used, and either name is appended to
                        ' the configured temp directory.
                        If m_PrintRuleInfo IsNot Nothing Then
                            Dim m_PrintTemplateBal As New CLS_PrintTemplateBAL
                            strRPTFullFileName = gSystemConfig.TempDirectory & m_PrintTemplateBal.LookForRPTPublished(m_PrintRuleInfo)
                        Else
                            strRPTFullFileName = gSystemConfig.TempDirectory & m_ComprobanteBal.LookForRPTPublished(m_ComprobanteInfo)
                        End If

                        ' The temp directory is created if it is missing, before the report is
                        ' loaded from it.
                        If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                            System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                        End If

                        ' The Using block disposes the report engine once the export is finished
                        ' or fails.
                        Using m_ReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                        SetProgramMessage("Cargando el archivo RPT...")
                        m_ReportDocument.Load(strRPTFullFileName)
                        SetProgramMessage("Estableciendo el origen de datos...")
                        m_ReportDocument.SetDataSource(m_DataSet)

                        SetProgramMessage("Estableciendo la imagen de QRCode...")
                        ' QR code parameters are set on the loaded report for this comprobante,
                        ' after its data source is attached.
                        m_ComprobanteBal.LoadQRCodeParameters(m_ReportDocument, m_ComprobanteInfo)

                        Dim m_CurrentDiskFileDestinationOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions With {
                     .DiskFileName = fileName
}


                        ' The export goes to disk as PDF at the exact path SendEmail passed in,
                        ' and SendEmail then checks that the file exists.
                        With m_ReportDocument
                            .ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                            .ExportOptions.FormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                            .ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat

                            .ExportOptions.DestinationOptions = m_CurrentDiskFileDestinationOptions
                            .Export()
                        End With
                        End Using
                    Else
                        ' An empty or missing data set is reported to the user, and no file is
                        ' written.
                        MessageBox.Show("No fue posible obtener el origen de datos del reporte para generar el PDF.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetPrefacturaPDF: {0}", ex.Message))
        End Try
    End Sub

#End Region

#Region "Actualizar Respuesta "

    ''' <summary>
    ''' Refreshes the "Respuesta" column of every checked row with the answer stored for its
    ''' document. bEnableEvents keeps a second click from running while this one is in progress.
    ''' </summary>
    Private Sub ActualizarRespuestaBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ActualizarRespuestaBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                SetProgramMessage("Actualizando Respuesta...")
                ' DoEvents lets the status message and the wait cursor repaint before the lookups
                ' begin.
                System.Windows.Forms.Application.DoEvents()

                If FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex() >= 0 Then
                    Dim PreguntasRenovacionBAL As New Satelites.Facturak.BusinessLayer.CLS_PreguntasRenovacionBAL

                    For i = 0 To CheckMarkGridSelection.SelectedCount - 1
                        Dim m_intNumDoc As Integer = CheckMarkGridSelection.GetSelectedRow(i)("num_doc")

                        ' The answer is looked up by document number and written into the row's
                        ' data through its DataRowView.
                        Dim respuesta As String = PreguntasRenovacionBAL.GetRespuestaPregunta(m_intNumDoc)
                        Dim drv As DataRowView = TryCast(CheckMarkGridSelection.GetSelectedRow(i), DataRowView)
                        drv("Respuesta") = respuesta

                    Next
                End If
            Catch ex As Exception
                ' Errors are shown to the user here instead of being rethrown, so the Finally
                ' block still resets the grid and the flag.
                MessageBox.Show($"ActualizarRespuestaBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Finally
                ' The selection is cleared even after an error, so the next action starts with no
                ' rows checked.
                CheckMarkGridSelection.ClearSelection()
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Starts a client send for the checked rows. The flag is set False here and set back to True
    ''' by the Finally block in SendEmail.
    ''' </summary>
    Private Sub EmailClienteBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EmailClienteBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SendEmail(True)
            Catch ex As Exception
                ' SendEmail has already wrapped the error with its name and stack trace, and this
                ' adds the handler's name in front.
                MessageBox.Show($"EmailClienteBarButtonItem_ItemClick: {ex.Message}")
            End Try

        End If
    End Sub

#End Region

End Class
End Namespace
