' Shows a grid of public certificates: it loads the table through the certificate business object
' on first load, and offers a find panel, Excel export, print preview and a refresh that downloads
' certificates only on the database server machine. The long-running handlers share bEnableEvents
' as a busy flag. Each one clears it and sets a wait cursor, then restores both in Finally. Load
' clicks the update button itself when the certificate table is missing. SetProgramMessage writes
' status text and pumps messages so it paints during blocking work.
Imports System.Reflection.Assembly
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Presentation.SharedComponents
Imports LORVAVEX.MINETRA.Presentation.Session
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Entities

Public Class xFEC230210

    ''' <summary>
    ''' Reads and writes the caption of a status bar item, not the window's Text.
    ''' </summary>
    Public Property FormName As String
        Get
            Return FormNameBarStaticItem.Caption
        End Get
        Set(value As String)
            FormNameBarStaticItem.Caption = value
        End Set
    End Property

    Private Sub MinetraGeneralBarXtraForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart is cleared before any work, so the load body runs only the first time Load fires.
        If Me.bStart = True Then
            Me.bStart = False
            If Me.bEnableEvents = True Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                Try
                    ' The form is shown before the slow steps so the status messages are visible
                    ' while they run.
                    Me.Show()
                    VersionBarStaticItem.Caption = Application.ProductVersion
                    ' The user name is only written when a user object exists and its name is
                    ' non-empty. Otherwise the caption keeps whatever it already had.
                    If Not [GLOBAL].gUsuario Is Nothing Then
                        If Not String.IsNullOrEmpty([GLOBAL].gUsuario.Nombre) Then
                            UserNameBarStaticItem.Caption = [GLOBAL].gUsuario.Nombre
                            ProgramMessageBarStaticItem.Caption = ""
                        End If
                    End If
                    SetProgramMessage("Descargando la lista de certificados públicos del SAT...")
                    Dim objCert As New CLS_CertificadoBAL
                    If Not objCert.SatCertificateTableExists() Then
                        ' Load has already cleared bEnableEvents, and the update handler does
                        ' nothing unless it is True. The flag is raised only around PerformClick
                        ' and lowered again, so Load stays guarded until its Finally.
                        Me.bEnableEvents = True
                        UpdateBarLargeButtonItem.PerformClick()
                        Me.bEnableEvents = False
                    End If
                    SetProgramMessage("Obteniendo la tabla de certificados...")
                    ' The grid is bound even when the download was declined or refused, so it
                    ' shows whatever the table query returns.
                    GridControlCertificados.DataSource = objCert.GetCertificadosSATTable
                Catch ex As Exception
                    MessageBox.Show(String.Format("MinetraGeneralBarXtraForm_Load: {0}", ex.Message))
                Finally
                    ' Runs on success and on failure, so the status text, busy flag and cursor are
                    ' always reset.
                    SetProgramMessage("")
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub FilterBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarLargeButtonItem.ItemClick
        ' Only filters rows already in the grid; nothing is reloaded.
        GridView1.ShowFindPanel()
    End Sub

    Private Sub ExportExcelBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarLargeButtonItem.ItemClick
        ' A click that arrives while another guarded action is running is ignored.
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Exportando los datos a excel...")
                Call LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControlCertificados)
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintPreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Preparando la vista preeliminar...")
                Me.GridControlCertificados.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintPreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub UpdateBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles UpdateBarLargeButtonItem.ItemClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Uses the server name, credentials and database system from the global
                ' configuration. If this machine is not the database server, the user only gets
                ' the message below.
                If LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL.MachineIsDatabaseServer([GLOBAL].CONFIG.Server, [GLOBAL].CONFIG.Username, [GLOBAL].CONFIG.Password, [GLOBAL].CONFIG.DbSystem) = True Then
                    ' Answering No skips the download and leaves the existing table as it is.
                    If MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Sellos Digitales dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor
                        SetProgramMessage("Descargando los certificados del sitio del SAT. Espere un momento por favor...")
                        Dim objCert As New CLS_CertificadoBAL
                        ' A success message appears only when the download returns True. A False
                        ' result shows nothing.
                        If objCert.DownloadCertificatesFromSAT = True Then
                            MessageBox.Show("Consulta de Sellos del FTP SAT descargados correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    MessageBox.Show("Esta opción solo puede ser ejecutada desde la misma computadora donde se encuentra el servidor de base de datos.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Muestra un mensaje al usuario en la barra inferior de estado 
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <remarks></remarks>
    Public Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        ' DoEvents processes pending window messages so the caption repaints while the UI thread
        ' is busy. Queued clicks may be dispatched here too, and the handlers that check
        ' bEnableEvents then ignore them.
        Application.DoEvents()
    End Sub
End Class
