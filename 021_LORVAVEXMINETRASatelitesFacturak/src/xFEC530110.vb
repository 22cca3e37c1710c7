' Publishes a Crystal Reports .rpt file as the report layout for one voucher type, passed in as a
' CLS_TipoComprobanteInfo. The edit box's button opens a file picker that fills etxtFileName.
' Publishing then fetches the type's attachment record, uploads the file into it, saves the layout
' on the type, updates the replication table and copies the file under the application folder. The
' lContinua flag is shared by both handlers, so a second click is ignored while one operation
' runs; each Finally block resets it.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class xFEC530110
    Private m_FileAttach As CLS_FileAttachInfo
    Private m_TipoBAL As CLS_TipoComprobanteBAL
    Private m_TipoInfo As CLS_TipoComprobanteInfo
    ''' <summary>
    ''' Stays False only while a handler is busy, which blocks re-entry from repeated clicks.
    ''' </summary>
    Private lContinua As Boolean = True

    Public Sub New(TipoInfo As CLS_TipoComprobanteInfo)
        InitializeComponent()
        m_TipoInfo = TipoInfo
    End Sub

    Private Sub xFEC530110_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The description is refreshed each time the form is activated, and is skipped when no
        ' type was passed.
        If m_TipoInfo IsNot Nothing Then
            txtTypeDescription.Text = m_TipoInfo.Descripcion
        End If
    End Sub

    Private Sub btneBrowseFile_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles etxtFileName.ButtonClick
        If lContinua Then
            Try
                lContinua = False
                Me.Cursor = Cursors.WaitCursor
                ShowDialogBrowseFile()
            Catch ex As Exception
                MessageBox.Show("btnBrowse_Click: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Finally
                Me.Cursor = Cursors.Default
                lContinua = True
            End Try
        End If
    End Sub

    Private Sub btnPublicar_Click(sender As Object, e As EventArgs) Handles btnPublicar.Click
        If lContinua Then
            Try
                If etxtFileName.Text.Trim() <> String.Empty Then
                    lContinua = False
                    Me.Cursor = Cursors.WaitCursor
                    lblMessage.Text = "Publicando archivo de Crystal Reports..."
                    lblMessage.Visible = True
                    ' Lets the status label repaint before the upload and database calls block the
                    ' UI thread.
                    Application.DoEvents
                    Dim fileAttachBAL As New CLS_FileAttach()
                    Dim fiSource As IO.FileInfo
                    ' The lookup is keyed by the module name and the type's Id. When it returns
                    ' Nothing, the user is warned to pick an operation type.
                    m_FileAttach = fileAttachBAL.GetFileAttach(My.Resources.ModuleName, m_TipoInfo.Id, False)
                    If m_FileAttach IsNot Nothing Then
                        fiSource = New IO.FileInfo(etxtFileName.Text.Trim)
                        If fiSource.Exists Then
                            ' An Id above zero means a file was already published for this type,
                            ' so replacing it needs confirmation.
                            If m_FileAttach.Id > 0 Then
                                If MessageBox.Show("Existe publicado previamente un archivo RPT, ¿Desea reemplazarlo?", _
                                "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    ' Leaving here still runs the outer Finally, which hides the
                                    ' label, restores the cursor and clears the busy flag.
                                    Exit Sub
                                End If
                            End If
                            Try
                                ' The upload comes first, so the layout is saved only after the
                                ' file data is stored.
                                fileAttachBAL.UploadFileData(m_FileAttach, fiSource.FullName)
                                m_TipoBAL =New CLS_TipoComprobanteBAL
                                m_TipoInfo.ReportType ="Rpt"
                                ' The attachment's FileName also becomes the name of the local
                                ' copy, so the saved report name and the copied file match.
                                m_TipoInfo.ReportName = m_FileAttach.FileName
                                m_TipoBAL.SaveReportLayout(m_TipoInfo, m_TipoInfo.Report)
                                ' Replication uses the attachment's ProgramSec and IdSec. The local
                                ' copy runs last, so a failed copy is reported once replication is
                                ' done.
                                Replicar(m_FileAttach.ProgramSec, m_FileAttach.IdSec)
                                CopyAndReplaceFile(etxtFileName.Text, m_FileAttach.FileName)
                                MessageBox.Show("Archivo de Crystal Reports publicado correctamente.", _
                                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.DialogResult=DialogResult.OK
                                Me.Close()
                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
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
                Application.DoEvents
                Me.Cursor = Cursors.Default
                lContinua = True
            End Try
        End If
    End Sub

	Private Sub ShowDialogBrowseFile()
		Dim currentDir As String = Environment.CurrentDirectory
		Dim openDlg As New OpenFileDialog
		Try
			openDlg.Multiselect = False
			openDlg.Title = "Seleccione archivo de rpt"
			openDlg.Filter = "Archivos de Crystal Reports (*.rpt)|*.rpt"
			openDlg.RestoreDirectory = True
			openDlg.ShowDialog()

			' Paths longer than 99 characters are rejected and the previous text is kept. A new
			' dialog starts with an empty FileName, so cancelling it clears the field.
			If openDlg.FileName.Length <= 99 Then
				etxtFileName.Text = openDlg.FileName
			Else
				MessageBox.Show("Excedió el número máximo de caracteres perimitidos.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If

		Catch ex As Exception
			MessageBox.Show("ShowDialogBrowseFile: " & ex.Message)
		Finally
			' Disposed in Finally so the dialog is released even if showing it throws.
			openDlg.Dispose()
		End Try
	End Sub

	Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        
    End Sub

    Private Sub Replicar(ProgramSecorigen As String, IdSecOrigen as Integer) 
        Dim reportBAL as CLS_ReportBAL = new CLS_ReportBAL()
        ' Looks up the report named "ReciboNomina". If it is missing or has a non-positive Id, a
        ' fresh CLS_ReportInfo stands in, so Id can always be read.
        Dim m_ReportInfo As CLS_ReportInfo = reportBAL.GetReport("ReciboNomina")
        If m_ReportInfo Is Nothing OrElse m_ReportInfo.Id <= 0 Then
            m_ReportInfo = New CLS_ReportInfo
        End If
        m_TipoBAL = new CLS_TipoComprobanteBAL
        ' Passes the source attachment keys, the "dbCONF_REPORTES" table name and the report Id to
        ' the business layer.
        m_TipoBAL.ActualizaReporte(ProgramSecorigen,IdSecOrigen,"dbCONF_REPORTES",m_ReportInfo.Id)

    End Sub

    Private Sub CopyAndReplaceFile(PathFile As String, nameFile As String)
        Dim sourceFilePath As String = PathFile
        Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory
      
        ' The destination is the eFactTMP\RPT folder under the application base directory, named
        ' after the published file rather than the source file.
        Dim destinationFilePath As String = $"{appPath}\eFactTMP\RPT\{nameFile}"
        Try
            'Verifica que el archivo de origen exista
            If System.IO.File.Exists(sourceFilePath) Then
                ' Verifica que el directorio de destino exista, si no, crearlo
                Dim destinationDirectory As String = System.IO.Path.GetDirectoryName(destinationFilePath)
                ' Creates the whole destination folder chain if needed, so the copy does not fail
                ' on a fresh install.
                If Not System.IO.Directory.Exists(destinationDirectory) Then
                    System.IO.Directory.CreateDirectory(destinationDirectory)
                End If

                ' Verifica que el archivo de destino no exista o sobrescribirlo
                If System.IO.File.Exists(destinationFilePath) Then
                    Console.WriteLine("El archivo ya existe en la ruta de destino: " & destinationFilePath)
                    Console.Write("¿Deseas sobrescribirlo? (S/N): ")

                    ' When ReadLine returns Nothing, for example because no console input is
                    ' available, the answer defaults to "S" and the file is overwritten. Any
                    ' answer other than S, in either case, cancels the copy.
                    Dim respuesta As String = If(Console.ReadLine(), "S").ToUpper()

                    If respuesta <> "S" Then
                        Console.WriteLine("Operación cancelada por el usuario.")
                        Exit Sub
                    End If
                End If

                ' Copia y reemplaza el archivo
                System.IO.File.Copy(sourceFilePath, destinationFilePath, True)
                Console.WriteLine("Archivo copiado exitosamente a: " & destinationFilePath)
            Else
                ' A missing source is only logged and does not throw, so the caller still reports
                ' success.
                Console.WriteLine("El archivo de origen no existe: " & sourceFilePath)
            End If
        Catch ex As Exception
            ' Errors are written to the console and rethrown, so the publish does not report
            ' success.
            Console.WriteLine("Error al copiar el archivo: " & ex.Message)
            Throw
        End Try
        'espera una señal de entrada del usuario
        Console.ReadLine()
    End Sub


End Class
