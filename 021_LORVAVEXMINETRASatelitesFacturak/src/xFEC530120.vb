''' <summary>
''' Shows print templates in a check-mark grid and sends the checked ones, together with an email
''' address and a comment, through a service proxy. The first activation builds the grid data and
''' attaches the check-mark selection helper to GridView1. The send button validates the form, then
''' loops over the checked rows. It uploads only rows the service does not already hold and saves a
''' local request record for each upload. The shared bEnableEvents flag is cleared while either
''' handler runs, so events raised during that time skip their work.
''' </summary>
Public Class xFEC530120
    Inherits WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Stays Nothing until the first activation has loaded the grid; the send handler reads the
    ''' checked rows from it.
    ''' </summary>
    Private TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection

    Private Sub xFEC530120_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' bStart is cleared before loading, so later activations, such as returning to the form,
        ' do not rebuild the grid or create a second selection helper.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                Try
                    ' LoadDatasource catches its own errors, so the selection helper is still
                    ' attached to GridView1 even when loading fails.
                    LoadDatasource()
                    TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(GridView1)
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC530120_Activated: {0}", ex.Message))
                Finally
                    ' Clears the status text that LoadDatasource set while loading.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub SendFileSimpleButton_Click(sender As Object, e As EventArgs) Handles SendFileSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim facturak As New BusinessLayer.CLS_FacturakServiceProxy()
                ' The proxy chooses its active service from its own configured value before any
                ' call is made.
                facturak.ActiveService = facturak.FacturakServiceActive
                If FormIsValid() Then
                    Dim clave As String
                    Dim nombre As String
                    Dim rfc As String
                    Dim nombreRpt As String
                    Dim correo As String
                    Dim coments As String
                    Dim rptData() As Byte
                    Dim idprogram As String
                    Dim idsec As Integer
                    Dim totNew = 0
                    Dim totOld = 0

                    Dim companiaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                    Dim companiaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo()
                    companiaInfo = companiaBAL.GetCompaniaInfo()

                    Dim prodData = CType(New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LocalLicense, LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LocalLicense).GetEntityObject

                    ' Serial, project id, RFC, email and comment are the same for every row. Only
                    ' the report name, file bytes, ProgramSec and IdSec come from each checked
                    ' row.
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        clave = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial
                        nombre = CStr(prodData.ProjectId)
                        rfc = companiaInfo.Rfc
                        nombreRpt = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("ReportName"))
                        correo = eMailTextEdit.Text
                        coments = CommentMemoEdit.Text
                        rptData = TempGridCheckMarksSelection.GetSelectedRow(i)("FileData")
                        idprogram = TempGridCheckMarksSelection.GetSelectedRow(i)("ProgramSec")
                        idsec = TempGridCheckMarksSelection.GetSelectedRow(i)("IdSec")

                        ' A request is keyed by ProgramSec, IdSec and RFC. Rows already known to
                        ' the service are counted in totOld and are not uploaded again.
                        If Not facturak.ExistRequest(idprogram, idsec, rfc) Then
                            ' The upload response, converted to text, becomes the local request
                            ' id. It is saved with status 0 plus the row's Operacion and num_doc,
                            ' so it can be traced back to its grid row.
                            Dim response = facturak.UploadRPTFile(clave, nombre, rfc, nombreRpt, correo, coments, rptData, idprogram, CStr(idsec))

                            Dim requestTemplate = New EntityObjects.CLS_RequestTemplateInfo
                            Dim requestTemplateBAL = New BusinessLayer.CLS_RequestTemplateBAL
                            requestTemplate.idRequest = CStr(response)
                            requestTemplate.name = nombreRpt
                            requestTemplate.status = 0
                            requestTemplate.type = TempGridCheckMarksSelection.GetSelectedRow(i)("Operacion")
                            requestTemplate.idOperacion = TempGridCheckMarksSelection.GetSelectedRow(i)("num_doc")

                            requestTemplateBAL.Save(requestTemplate)
                            totNew += 1
                        Else
                            totOld += 1
                        End If
                    Next

                    Dim mensaje As String = String.Empty

                    ' Example: with three rows checked and one already sent, totNew is 2 and
                    ' totOld is 1, so the mixed message reports 2 sent and 1 sent before.
                    If totNew = 0 AndAlso totOld = 0 Then
                        mensaje = "No se seleccionaron plantillas de impresión para enviar."
                    ElseIf totOld = 0 Then
                        mensaje = "Plantillas de impresión enviadas correctamente."
                    ElseIf totNew = 0 Then
                        mensaje = "Todas las plantillas seleccionadas ya fueron enviadas con anterioridad."
                    Else
                        mensaje = String.Format("Plantillas enviadas correctamente: {0}; sin embargo {1} ya fueron enviadas con anterioridad.", totNew, totOld)
                    End If

                    MessageBox.Show(mensaje, "Información")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SendFileSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: email present, email well formed, then comment present. The first
    ''' failure shows its message, moves focus to the field and returns False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(eMailTextEdit.Text) Then
                MessageBox.Show("Debe poner un correo electrónico.")
                eMailTextEdit.Focus()
                Return False
            End If

            If Not PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(eMailTextEdit.Text) Then
                MessageBox.Show("Debe poner un correo electrónico con la estructura correcta.")
                eMailTextEdit.Focus()
                Return False
            End If

            If String.IsNullOrEmpty(CommentMemoEdit.Text) Then
                MessageBox.Show("Debe escribir un comentario para indicar que modificación se debe realizar.")
                CommentMemoEdit.Focus()
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds one table from the receipt-type reports and the print templates, then binds it to the
    ''' grid.
    ''' </summary>
    Private Sub LoadDatasource()
        Try
            SetProgramMessage("Obteniendo las addendas configuradas...")
            Dim printTemplateBAL = New CLS_PrintTemplateBAL
            Dim tipoComprobanteBAL = New CLS_TipoComprobanteBAL
            Dim dt = New DataTable
            Dim dtReportTypes = tipoComprobanteBAL.GetTiposComprobanteWithReportTable
            Dim dtTypePrintings = printTemplateBAL.GetPrintTemplatesWithReportTable

            ' Copying keeps the receipt-type table's columns and rows, so template rows can be
            ' added with the same schema. The Operacion value marks each row's source: "1" for
            ' receipt types and "2" for templates.
            dt = dtReportTypes.Copy
            dt.Columns.Add("Operacion")

            For Each row As DataRow In dt.Rows
                row("Operacion") = "1"
            Next

            For Each rowTemplate As DataRow In dtTypePrintings.Rows
                Dim nRow As DataRow
                nRow = dt.NewRow

                nRow("NUM_DOC") = rowTemplate("Num_Doc")
                nRow("CVE_BLOQ") = rowTemplate("CVE_BLOQ")
                ' A template row shows as "ProgramSec - TemplateName", and its IDSEC is taken from
                ' its NUM_DOC.
                nRow("TypeDescription") = String.Format("{0} - {1}", rowTemplate("ProgramSec"), rowTemplate("TemplateName"))
                nRow("ReportName") = rowTemplate("ReportName")
                nRow("ReportType") = rowTemplate("ReportType")
                nRow("FILEDATA") = rowTemplate("FILEDATA")
                nRow("Operacion") = "2"
                nRow("IDSEC") = rowTemplate("NUM_DOC")
                nRow("ProgramSec") = rowTemplate("ProgramSec")

                dt.Rows.Add(nRow)
            Next

            ' The grid binds to the table's default view, so only rows whose ReportType is 'Rpt'
            ' are shown and can be checked. The other rows stay in dt.
            dt.DefaultView.RowFilter = "ReportType = 'Rpt'"

            FacturakTemplatesGridControl.DataSource = dt

        Catch ex As Exception
            ' Errors are shown and swallowed here, which leaves the grid without a new data
            ' source.
            MessageBox.Show(String.Format("LoadDatasource: {0}", ex.Message))
        End Try
    End Sub
End Class
