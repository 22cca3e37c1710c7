' A dialog that publishes a Crystal Reports .rpt file as the report layout of the receipt type
' passed to its constructor. The browse button fills the file-name box through an open-file
' dialog. The publish button then fetches the attachment record for that type, uploads the chosen
' file into it, and saves the type's layout. The flag lContinua blocks either handler from
' starting while the other runs, and each handler restores it in its Finally block.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraEditors.Controls

Public Class xFEC530110

    Dim m_FileAttach As CLS_FileAttachInfo
    Dim m_TipoBAL As CLS_TipoComprobanteBAL
    Dim m_TipoInfo As CLS_TipoComprobanteInfo

    ''' <summary>
    ''' Set to False while a handler runs, so a second click during the upload or the dialog is
    ''' ignored.
    ''' </summary>
    Dim lContinua As Boolean = True

    Public Sub New(TipoInfo As CLS_TipoComprobanteInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_TipoInfo = TipoInfo

    End Sub

    ''' <summary>
    ''' Activated fires each time the form regains focus, so the description is filled again from
    ''' the stored type.
    ''' </summary>
    Private Sub xFEC530110_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If m_TipoInfo IsNot Nothing Then
            txtTypeDescription.Text = m_TipoInfo.Descripcion
        End If
    End Sub

    Private Sub btneBrowseFile_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles etxtFileName.ButtonClick
        If lContinua Then
            Try
                lContinua = False
                Cursor = Cursors.WaitCursor
                Call ShowDialogBrowseFile()
            Catch ex As Exception
                MessageBox.Show("btnBrowse_Click: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
                lContinua = True
            End Try
        End If
    End Sub

    Private Sub btnPublicar_Click(sender As Object, e As EventArgs) Handles btnPublicar.Click
        If lContinua Then
            Try

                If etxtFileName.Text.Trim <> String.Empty Then

                    lContinua = False

                    Cursor = Cursors.WaitCursor
                    lblMessage.Text = "Publicando archivo de Crystal Reports..."
                    lblMessage.Visible = True
                    ' Lets the label and wait cursor repaint before the upload blocks the UI
                    ' thread.
                    Application.DoEvents()

                    Dim lFileAttachBAL As New CLS_FileAttach

                    ' A Nothing result is reported below as a missing operation type, and nothing
                    ' is uploaded.
                    m_FileAttach = lFileAttachBAL.GetFileAttach(My.Resources.ModuleName, m_TipoInfo.Id, False)

                    If m_FileAttach IsNot Nothing Then

                        Dim vFileInfo As New FileInfo(etxtFileName.Text.Trim)

                        If vFileInfo.Exists Then

                            ' An Id above zero means a file was already published for this type.
                            ' Answering No leaves through Exit Sub, but the outer Finally still
                            ' hides the label and resets the cursor and flag.
                            If m_FileAttach.Id > 0 Then
                                If MessageBox.Show("Existe publicado previamente un archivo RPT, ¿Desea reemplazarlo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    Exit Sub
                                End If
                            End If

                            ' Errors from the upload or save are shown here, so the form stays
                            ' open and the user can retry.
                            Try

                                lFileAttachBAL.UploadFileData(m_FileAttach, vFileInfo.FullName)

                                m_TipoBAL = New CLS_TipoComprobanteBAL

                                m_TipoInfo.ReportType = "Rpt"
                                ' The name is read from the attachment record after UploadFileData
                                ' has used it.
                                m_TipoInfo.ReportName = m_FileAttach.FileName

                                'Update Information
                                m_TipoBAL.SaveReportLayout(m_TipoInfo, m_TipoInfo.Report)

                                MessageBox.Show("Archivo de Crystal Reports publicado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' OK tells the caller that the layout was saved. Any other exit
                                ' leaves the result unset.
                                Me.DialogResult = Windows.Forms.DialogResult.OK
                                Me.Close()

                            Catch exUpload As Exception
                                MessageBox.Show(exUpload.Message)

                            End Try

                        Else
                            MessageBox.Show("No encuentro el archivo seleccionado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If

                    Else
                        MessageBox.Show("Debe seleccionar un tipo de operación para este archivo RPT.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Else
                    MessageBox.Show("Debe seleccionar archivo a publicar.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            Catch ex As Exception
                MessageBox.Show("btnPublish_Click: " & ex.Message)
            Finally
                lblMessage.Visible = False
                Application.DoEvents()
                Cursor = Cursors.Default
                lContinua = True
            End Try

        End If
    End Sub

    Private Sub ShowDialogBrowseFile()
        Dim currentDirectoryPath As String

        currentDirectoryPath = Environment.CurrentDirectory

        '::Configure dialog to Browse Files
        Dim vShowDialog As New OpenFileDialog

        Try
            vShowDialog.Multiselect = False
            vShowDialog.Title = "Seleccione archivo de rpt"
            vShowDialog.Filter = "Archivos de Crystal Reports (*.rpt)|*.rpt"
            ' RestoreDirectory makes the dialog put the process's current directory back after it
            ' closes.
            vShowDialog.RestoreDirectory = True
            vShowDialog.ShowDialog()

            ' Paths longer than 99 characters are refused. For example, a 120-character path shows
            ' the notice and leaves the text box unchanged.
            If vShowDialog.FileName.Length <= 99 Then
                etxtFileName.Text = vShowDialog.FileName
            Else
                MessageBox.Show("Excedió el número máximo de caracteres perimitidos.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("ShowDialogBrowseFile: " & ex.Message)
        Finally
            vShowDialog.Dispose()
        End Try
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click

    End Sub
End Class
