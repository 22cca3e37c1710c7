' Windows form that publishes a Crystal Reports .rpt file as the attached file of a print template
' passed into the constructor. Loading fills the description and file name from that template, and
' the browse button lets the user pick a new .rpt path. Publishing saves the template to obtain
' its Id, then uses that Id to look up the attachment record. It stores the file bytes in that
' record and then saves the template again, this time pointing at the uploaded file name. The
' shared lContinua flag keeps the browse and publish handlers from running while either one is
' still busy.
Imports System.IO
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Core

Imports DevExpress.XtraEditors

Public Class xFEC710111
    ''' <summary>
    ''' Attachment record looked up during publishing and then filled with the chosen file's name,
    ''' bytes and extension.
    ''' </summary>
    Private m_FileAttach As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
    Private m_TemplateInfo As CLS_PrintTemplateInfo
    ''' <summary>
    ''' Created anew on each publish and used for both template saves.
    ''' </summary>
    Private m_TemplateBAL As CLS_PrintTemplateBAL
    ''' <summary>
    ''' Re-entry guard: each handler clears it while working and sets it back in its Finally block.
    ''' </summary>
    Dim lContinua As Boolean = True

    Public Sub New(ByVal TemplateInfo As CLS_PrintTemplateInfo)
        InitializeComponent()
        m_TemplateInfo = TemplateInfo
    End Sub

    ''' <summary>
    ''' Runs on Load, not on activation; with no template the fields keep their designer values.
    ''' </summary>
    Private Sub xFEC710111_Activated(sender As Object, e As EventArgs) Handles MyBase.Load
        If (m_TemplateInfo Is Nothing) = False Then
            txtTypeDescription.Text = m_TemplateInfo.Descripcion
            etxtFileName.Text = m_TemplateInfo.ReportName
            FormNameBarStaticItem.Caption = Me.Name
        End If
    End Sub

    Private Sub btneBrowseFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles etxtFileName.ButtonClick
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
                ' A blank or whitespace-only path skips all work and ends in the warning at the
                ' final Else.
                If etxtFileName.Text.Trim <> String.Empty Then
                    lContinua = False
                    Cursor = Cursors.WaitCursor
                    lblMessage.Text = "Publicando archivo de Crystal Reports..."
                    lblMessage.Visible = True
                    ' Lets the label paint before the blocking saves; lContinua stops a second
                    ' click pumped through here from starting another publish.
                    Application.DoEvents()

                    m_TemplateBAL = New CLS_PrintTemplateBAL
                    ' The first save returns the template Id, which must be stored back because it
                    ' keys the attachment lookup below.
                    m_TemplateInfo.Id = m_TemplateBAL.Save(m_TemplateInfo)

                    Dim fstream As System.IO.FileStream
                    Dim bb As Byte()
                    Dim file_info As FileInfo
                    Dim BAL_FileAttach As CoreFoundation.eBook.BusinessLayer.CLS_FileAttach = New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    ' Looks the record up by the "PrintTemplate" category and the template Id;
                    ' Nothing leads to the warning about choosing an operation type.
                    m_FileAttach = BAL_FileAttach.GetFileAttach("PrintTemplate", m_TemplateInfo.Id, False)
                    If (m_FileAttach Is Nothing) = False Then
                        file_info = New FileInfo(etxtFileName.Text.Trim)
                        If file_info.Exists Then
                            fstream = New FileStream(file_info.FullName, FileMode.Open, FileAccess.Read)
                            Using fstream
                                ' Upper bound Length - 1 gives exactly Length elements, for
                                ' example a 10-byte file gives indexes 0 to 9.
                                ReDim bb(CInt(fstream.Length) - 1)
                                fstream.Read(bb, 0, CInt(fstream.Length))
                                ' The limit is 3,145,728 bytes, so a 4,000,000-byte file is
                                ' rejected before anything is stored.
                                If fstream.Length > 3 * 1024 * 1024 Then
                                    MessageBox.Show("El archivo no puede ser mayor a 3 MB", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' Returning here still runs the outer Finally, which hides the
                                    ' label and resets the cursor and guard.
                                    Return
                                End If

                                m_FileAttach.FileName = file_info.Name
                                m_FileAttach.FileData = bb
                                m_FileAttach.ContentType = file_info.Extension
                                ' An Id above zero means an attachment already exists; answering
                                ' No keeps it and leaves the template unchanged.
                                If m_FileAttach.Id > 0 Then
                                    If MessageBox.Show("Existe publicado previamente un archivo RPT, ¿Desea reemplazarlo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                        Return
                                    End If
                                End If
                                Try
                                    BAL_FileAttach.Save(m_FileAttach)

                                    ' The template is repointed only after the attachment save
                                    ' succeeds, and both names get the bare file name without its
                                    ' folder.
                                    m_TemplateInfo.ReportType = "Rpt"
                                    m_TemplateInfo.ReportName = m_FileAttach.FileName
                                    m_TemplateInfo.Report = m_FileAttach.FileName
                                    m_TemplateBAL.Save(m_TemplateInfo)

                                    MessageBox.Show("Archivo de Crystal Reports publicado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' OK tells the calling code that a file was published.
                                    DialogResult = DialogResult.OK
                                    Close()
                                Catch ex As Exception
                                    ' A failed save is reported and the form stays open so the
                                    ' user can retry.
                                    MessageBox.Show(ex.Message)
                                End Try
                            End Using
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
        Dim sPath As String = Application.StartupPath
        Dim fdlg As New OpenFileDialog
        Try
            With fdlg
                .Multiselect = False
                .Title = "Seleccione archivo de rpt"
                .Filter = "Archivos de Crystal Reports (*.rpt)|*.rpt"
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Return
                End If
                ' The full path is limited to 99 characters.
                If .FileName.Length <= 99 Then
                    etxtFileName.Text = .FileName
                Else
                    MessageBox.Show("Excedió el número máximo de caracteres perimitidos.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                .RestoreDirectory = True
            End With
        Catch ex As Exception
            MessageBox.Show("ShowDialogBrowseFile: " + ex.Message)
        End Try
    End Sub

End Class
