' Lists print templates in a grid and lets the user check some of them. It then uploads each
' checked template's file through the Facturak service proxy and saves a local request record for
' each upload. On first activation the form builds one table from electronic voucher types and
' print templates, then attaches a check-mark selection helper to the grid. The send button
' validates the e-mail and comment fields, loops over the checked rows, skips any row the service
' already has a request for, and shows a summary built from the counts. bEnableEvents blocks both
' handlers from running again while work is in progress.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak

Public Class xFEC530120

#Region "Imports DevExpress.XtraGrid.Views.Grid.ViewInfo"


    ''' <summary>
    ''' Created in the Activated handler once the grid has its data; the send handler reads its
    ''' selected count and selected rows.
    ''' </summary>
    Private TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection

    Private Sub xFEC530120_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' bStart makes the load run only on the first activation, not every time the form regains
        ' focus.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Name
                Try
                    LoadDatasource()
                    ' Built after LoadDatasource so the helper wraps a bound view. LoadDatasource
                    ' catches its own errors, so this line still runs when loading fails.
                    TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(GridView1)
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC530120_Activated: {0}", ex.Message))
                Finally
                    ' Clears the status text that LoadDatasource set and restores events and the
                    ' cursor, whether or not loading failed.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try

            End If
        End If
    End Sub
#End Region
    Private Sub SendFileSimpleButton_Click(sender As Object, e As EventArgs) Handles SendFileSimpleButton.Click
        '// Primer envio de archivo _rpt a la base de datos de soporte
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim svcSatelite As New BusinessLayer.CLS_FacturakServiceProxy
                ' The active service is chosen before any proxy call in the loop.
                svcSatelite.ActiveService = svcSatelite.FacturakServiceActive()
                ' When validation fails, nothing is sent and no summary appears, though the
                ' finally block still re-enables events.
                If FormIsValid() Then

                    Dim xSerial As String
                    Dim xLicense As String
                    Dim xRFC As String
                    Dim xAddendaName As String
                    Dim xEmail As String
                    Dim xComment As String
                    Dim xFileData As Byte()
                    Dim xProgramSec As String
                    Dim xIdSec As Integer
                    ' i counts uploaded rows and j counts rows skipped because a request already
                    ' exists.
                    Dim i As Integer = 0
                    Dim j As Integer = 0
                    '// Buscar el nombre de la compañia de la base de datos local
                    Dim companyBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                    Dim companyInfo As New eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                    companyInfo = companyBAL.GetCompaniaInfo()

                    '// Buscar en el serial radicado el proyecto Id
                    Dim chk_netBL As New Chk_Net.BusinessLayer.CLS_LocalLicense
                    Dim licenseInfo As CHK_NET.EntityObjects.CLS_LocalLicenseInfo = chk_netBL.GetEntityObject()

                    Dim msg As String

                    ' Serial, license project, RFC, e-mail and comment are the same on every pass;
                    ' only the template fields come from the selected row.
                    For rowIndex As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        xSerial = EVRERA.GLOBAL.CONFIG.LicenseSerial
                        xLicense = licenseInfo.ProjectId
                        xRFC = companyInfo.Rfc
                        xAddendaName = TryCast(TempGridCheckMarksSelection.GetSelectedRow(rowIndex), DataRowView)("ReportName")

                        xEmail = eMailTextEdit.Text
                        xComment = CommentMemoEdit.Text
                        xFileData = CType(TempGridCheckMarksSelection.GetSelectedRow(rowIndex)("FileData"), Byte())
                        xProgramSec = TempGridCheckMarksSelection.GetSelectedRow(rowIndex)("ProgramSec")
                        xIdSec = TempGridCheckMarksSelection.GetSelectedRow(rowIndex)("IdSec")
                        ' The duplicate check uses ProgramSec, IdSec and RFC. A match skips both
                        ' the upload and the local save.
                        If Not svcSatelite.ExistRequest(xProgramSec, xIdSec, xRFC) Then
                            Dim idRequest As Integer = svcSatelite.UploadRPTFile(xSerial, xLicense, xRFC, xAddendaName, xEmail, xComment, xFileData, xProgramSec, xIdSec)

                            'Proceso para guardar localmente el folio de solicitud, para el control de ventas.
                            Dim addendaRequestInfo As New EntityObjects.CLS_RequestTemplateInfo
                            Dim addendaRequestBAL As New BusinessLayer.CLS_RequestTemplateBAL

                            ' The id returned by the upload is stored with status 0, plus the
                            ' row's Operacion and num_doc, so the local record points back to the
                            ' grid row it came from.
                            addendaRequestInfo.idRequest = idRequest
                            addendaRequestInfo.name = xAddendaName
                            addendaRequestInfo.status = 0
                            addendaRequestInfo.type = CType(TempGridCheckMarksSelection.GetSelectedRow(rowIndex)("Operacion"), String)
                            addendaRequestInfo.idOperacion = CType(TempGridCheckMarksSelection.GetSelectedRow(rowIndex)("num_doc"), Integer)

                            addendaRequestBAL.Save(addendaRequestInfo)

                            i += 1
                        Else
                            j += 1
                        End If
                    Next
                    msg = String.Empty
                    ' With nothing checked the loop never runs and both counts stay 0. Example: 3
                    ' checked, 2 uploaded and 1 already sent gives i=2, j=1, which selects the
                    ' mixed message.
                    If i = 0 AndAlso j = 0 Then
                        msg = "No se seleccionaron plantillas de impresión para enviar."
                    ElseIf j = 0 Then
                        msg = "Plantillas de impresión enviadas correctamente."
                    Else

                        If i = 0 Then
                            msg = "Todas las plantillas seleccionadas ya fueron enviadas con anterioridad."
                        Else
                            msg = $"Plantillas enviadas correctamente: {i}; sin embargo {j} ya fueron enviadas con anterioridad."
                        End If

                    End If

                    MessageBox.Show(msg, "Información")

                End If
            Catch ex As Exception
                MessageBox.Show($"SendFileSimpleButton_Click: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

  ''' <summary>
  ''' The checks run in order, and the first one that fails shows a message and focuses its field.
  ''' If an exception occurs, the function ends without a Return and so yields False.
  ''' </summary>
  Private Function FormIsValid() As Boolean
    Try
      If String.IsNullOrEmpty(eMailTextEdit.Text) Then
        MessageBox.Show("Debe poner un correo electrónico.")
        eMailTextEdit.Focus()
        Return False
      End If
      ' Format checking only happens after the empty check has passed.
      If Not EVRERA.BusinessLayer.CLS_Email.IsValidEmailAddress(eMailTextEdit.Text) Then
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
      MessageBox.Show($"FormIsValid: {ex.Message}")
    End Try
  End Function

#Region "Custom Functions"
    ''' <summary>
    ''' Builds a single grid table: voucher types marked with Operacion "1", followed by print
    ''' templates marked "2".
    ''' </summary>
    Private Sub LoadDatasource()
        Try
      SetProgramMessage("Obteniendo las addendas configuradas...")
            Dim baseAddenda As New CLS_PrintTemplateBAL
      Dim typesAddenda As New CLS_TipoComprobanteBAL
            Dim dt As New DataTable
      Dim dtTypes As DataTable
      Dim dtAddendas As DataTable


      '// Se cargan todos los tipos de comprobantes electrónicos
      dtTypes = typesAddenda.GetTiposComprobanteWithReportTable()

      '// Se cargan todas las plantillas de impresión existentes y de la versión internacional
      dtAddendas = baseAddenda.GetPrintTemplatesWithReportTable()

      '// Se hace una copia de la tabla de tipos de comprobantes
      dt = dtTypes.Copy()
      ' The Operacion column exists only on this copy; the send handler reads it back as the
      ' request type.
      dt.Columns.Add("Operacion")

      '// Los tipos de comprobantes se marcan con la operación "1"
      For Each myRowTypes As DataRow In dt.Rows
                myRowTypes("Operacion") = "1"
            Next

      '// Se agregan las plantillas de impresión con la operación "2"
      For Each xRow As DataRow In dtAddendas.Rows
        Dim drAddenda As DataRow = dt.NewRow()
        drAddenda("NUM_DOC") = xRow("Num_Doc")
        drAddenda("CVE_BLOQ") = xRow("CVE_BLOQ")
        ' Template rows display their ProgramSec, a hyphen, then the template name.
        drAddenda("TypeDescription") = $"{xRow("ProgramSec")} - {xRow("TemplateName")}"
        drAddenda("ReportName") = xRow("ReportName")
        drAddenda("ReportType") = xRow("ReportType")
        drAddenda("FILEDATA") = xRow("FILEDATA")
        drAddenda("Operacion") = "2"
        ' For template rows IDSEC takes the document number, so the duplicate check is keyed on
        ' it.
        drAddenda("IDSEC") = xRow("NUM_DOC")
        drAddenda("ProgramSec") = xRow("ProgramSec")

        dt.Rows.Add(drAddenda)
      Next

      '// Se muestran los resultados
      dt.DefaultView.RowFilter = "ReportType = 'Rpt'"
      FacturakTemplatesGridControl.DataSource = dt
        Catch ex As Exception
            ' The error is shown and not rethrown, so the caller goes on to create the selection
            ' helper anyway.
            MessageBox.Show($"LoadDatasource: {ex.Message}")
        End Try
  End Sub

#End Region


End Class
