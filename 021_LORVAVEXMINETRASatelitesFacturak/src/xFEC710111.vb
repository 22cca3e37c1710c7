' Lets the user choose a Crystal Reports .rpt file and publish it as the attachment of the print
' template passed to the constructor. On load, the template's description and report name fill the
' form. The browse button puts the chosen path into the file-name editor. Publish then saves the
' template to get its Id and loads the attachment record keyed by "PrintTemplate" and that Id. It
' reads the file into that record, saves it, and saves the template again with the file's name.
' The lContinua flag is shared by both handlers so that a second click is ignored while one is
' still running.
Imports System.IO
Imports System
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Presentation

Public Class xFEC710111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    Dim m_FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
    Dim m_TemplateInfo As CLS_PrintTemplateInfo
    Dim m_TemplateBAL As CLS_PrintTemplateBAL
    ''' <summary>
    ''' Set to False while a handler works and restored to True in its Finally block, so clicks made
    ''' during dialogs or DoEvents are dropped.
    ''' </summary>
    Dim lContinua As Boolean = True

    Sub New(ByVal TemplateInfo As CLS_PrintTemplateInfo)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        m_TemplateInfo = TemplateInfo
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Although named Activated, this handles Load. It is skipped when no template was given.
    ''' </summary>
    Private Sub xFEC710111_Activated(sender As Object, e As EventArgs) Handles Me.Load
        If Not m_TemplateInfo Is Nothing Then
            txtTypeDescription.Text = m_TemplateInfo.Descripcion
            etxtFileName.Text = m_TemplateInfo.ReportName
            FormNameBarStaticItem.Caption = MyBase.Name
        End If
    End Sub

    Private Sub btneBrowseFile_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles etxtFileName.ButtonClick
        ' The Finally block restores the cursor and the flag even if the dialog code throws.
        If lContinua Then
            Try
                lContinua = False
                Cursor = Cursors.WaitCursor

                ShowDialogBrowseFile()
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
                    ' Lets the message label paint before the blocking saves and file read.
                    Application.DoEvents()

                    m_TemplateBAL = New CLS_PrintTemplateBAL
                    ' The template is saved first so that it has an Id. That Id is the key for the
                    ' attachment lookup.
                    m_TemplateInfo.Id = m_TemplateBAL.Save(m_TemplateInfo)

                    Dim m_FileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    ' A Nothing result ends in the warning in the final Else branch instead of a
                    ' save.
                    m_FileAttach = m_FileBAL.GetFileAttach("PrintTemplate", m_TemplateInfo.Id, False)
                    If Not m_FileAttach Is Nothing Then
                        Dim lFileInfo As New FileInfo(etxtFileName.Text.Trim)
                        If lFileInfo.Exists Then
                            Dim lBlobData() As Byte
                            Using lFileStream As New FileStream(lFileInfo.FullName, FileMode.Open, FileAccess.Read)
                                ' VB sizes arrays by upper bound, hence Length - 1. For example, a
                                ' 10-byte file gives lBlobData(9), which is 10 elements.
                                ReDim lBlobData(CInt(lFileStream.Length) - 1)
                                lFileStream.Read(lBlobData, 0, CInt(lFileStream.Length))
                            End Using
                            ' 3145728 is 3 × 1024 × 1024 bytes. A file of 3145729 bytes gets the 3
                            ' MB warning.
                            If lBlobData.Length <= 3145728 Then
                                m_FileAttach.FileName = lFileInfo.Name
                                m_FileAttach.FileData = lBlobData
                                ' Extension includes the dot, so this stores ".rpt".
                                m_FileAttach.ContentType = lFileInfo.Extension

                                ' An Id above zero means a stored attachment already exists.
                                ' Answering No leaves the Try with nothing saved, but the outer
                                ' Finally still runs.
                                If m_FileAttach.Id > 0 AndAlso MessageBox.Show("Existe publicado previamente un archivo RPT, ¿Desea reemplazarlo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    Exit Try
                                End If

                                ' Save errors are shown here and the form stays open. The template
                                ' is updated only after the attachment save succeeds.
                                Try
                                    m_FileBAL.Save(m_FileAttach)

                                    m_TemplateInfo.ReportType = "Rpt"
                                    m_TemplateInfo.ReportName = m_FileAttach.FileName
                                    m_TemplateInfo.Report = m_FileAttach.FileName
                                    m_TemplateBAL.Save(m_TemplateInfo)

                                    MessageBox.Show("Archivo de Crystal Reports publicado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' Tells the caller that publishing succeeded.
                                    DialogResult = DialogResult.OK
                                    Me.Close()
                                Catch ex As System.Exception
                                    MessageBox.Show(ex.Message)
                                End Try
                            Else
                                MessageBox.Show("El archivo no puede ser mayor a 3 MB", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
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
                ' Runs on every path, including the Exit Try on a declined replacement.
                lblMessage.Visible = False
                Application.DoEvents()
                Cursor = Cursors.Default
                lContinua = True
            End Try
        End If
    End Sub

    Private Sub ShowDialogBrowseFile()
        Dim lDirPath As String = Application.StartupPath
        Dim lFileDialog As New OpenFileDialog
        Try
            lFileDialog.Multiselect = False
            lFileDialog.Title = "Seleccione archivo de rpt"
            lFileDialog.Filter = "Archivos de Crystal Reports (*.rpt)|*.rpt"
            ' Cancelling leaves the current file name unchanged.
            If lFileDialog.ShowDialog() <> DialogResult.OK Then
                Return
            End If
            ' Paths longer than 99 characters are refused.
            If lFileDialog.FileName.Length <= 99 Then
                etxtFileName.Text = lFileDialog.FileName
            Else
                MessageBox.Show("Excedió el número máximo de caracteres perimitidos.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            lFileDialog.RestoreDirectory = True
        Catch ex As System.Exception
            MessageBox.Show("ShowDialogBrowseFile: " & ex.Message)
        End Try
    End Sub
End Class
