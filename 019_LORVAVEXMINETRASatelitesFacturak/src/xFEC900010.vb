' Runs a tray-resident Windows Forms host for a background invoicing worker. On load it registers
' global exception handlers, builds the message grid and fills status captions from configuration.
' It also creates one business-layer object per interface type and prepares, but does not start, a
' background thread bound to the ProcessFacturas variant chosen by the configured type. The Start
' button launches that thread once, and confirmed closing or disposal aborts it. On first
' activation the process ends if another copy from the same executable path is running, and
' minimizing hides the form behind a notify icon from which it can be restored.
Imports System.Threading
Imports DevExpress.XtraBars

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Soldenia
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.PROCNASA.BusinessLayer


Public Class xFEC900010

    ''' <summary>
    ''' Created in Load and started only from bbtnIniciar; a Thread object runs once, so it cannot
    ''' be started again after it ends or is aborted.
    ''' </summary>
    Dim m_ThreadFacturak As Threading.Thread

    Dim m_LorvavexInterfaseBAL As CLS_InterfaseBAL
    Dim m_SoldeniaInterfaseBAL As CLS_SoldeniaInterfaseBAL
    Dim m_GenericSQLInterfaseBAL As CLS_InterfaseGenericSQLBAL
    Dim m_InterfazSendAddendaBAL As CLS_InterfazSendAddendaBAL

    ''' <summary>
    ''' Size recorded at load and reapplied when the form is reopened from the tray icon.
    ''' </summary>
    Dim m_size As Size

    ''' <summary>
    ''' Set once the first activation passes the duplicate-instance check, so later activations,
    ''' such as restoring from the tray, skip that check.
    ''' </summary>
    Dim ValidOpenForm As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Load is wired here by AddHandler, and Load fires once per form instance, so the global
        ' exception handlers are registered once.
        AddHandler Me.Load, AddressOf xFEC900010_Load
    End Sub

#Region " Eventos "

    Private Sub xFEC900010_Load(sender As Object, e As EventArgs)
        SetUnhandlerExceptionEvents()
        SetDataGridViewStyle()
        m_size = Me.Size
        stapForm.Caption = Me.Name
        stapProyect.Caption = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode
        stapInterfase.Caption = gSystemConfig.InterfaseType.ToString()
        txtEntrada.Text = gSystemConfig.InputDirectory
        txtSalida.Text = gSystemConfig.OutputDirectory
        tmrTime.Start()
        m_LorvavexInterfaseBAL = New CLS_InterfaseBAL()
        m_SoldeniaInterfaseBAL = New CLS_SoldeniaInterfaseBAL()
        ' The generic SQL processor gets its carta porte business object in the initializer,
        ' before either of its methods can run on the thread.
        m_GenericSQLInterfaseBAL = New CLS_InterfaseGenericSQLBAL() With {.InterfaseCartaPorteBal = New WelvoNiaCore.BusinessLayer.CLS_InterfaseCartaPorte_BAL()}
        m_InterfazSendAddendaBAL = New CLS_InterfazSendAddendaBAL()
        ' The configured interface type picks the processor that the worker thread runs.
        Select Case gSystemConfig.InterfaseType
            Case CLS_ConfiguracionInfo.eInterfaseType.GenericSQL
                m_ThreadFacturak = New Thread(AddressOf m_GenericSQLInterfaseBAL.ProcessFacturas)
            Case CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa
                m_ThreadFacturak = New Thread(AddressOf m_GenericSQLInterfaseBAL.ProcessFacturasMultiEmpresa)
            Case CLS_ConfiguracionInfo.eInterfaseType.Soldenia
                m_ThreadFacturak = New Thread(AddressOf m_SoldeniaInterfaseBAL.ProcessFacturas)
            Case CLS_ConfiguracionInfo.eInterfaseType.SendAddenda
                m_ThreadFacturak = New Thread(AddressOf m_InterfazSendAddendaBAL.ProcessFacturas)
            Case Else
                m_ThreadFacturak = New Thread(AddressOf m_LorvavexInterfaseBAL.ProcessFacturas)
        End Select
        ' As a background thread it does not keep the process alive once the UI thread exits.
        m_ThreadFacturak.IsBackground = True
    End Sub

    Private Sub xFEC900010_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not ValidOpenForm Then

            Me.Text = String.Format("@Facturak - Interfase - {0}", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode.ToString)

            Dim processes As Process()
            ' Candidates are every process sharing this name; the loop narrows them to other
            ' copies of this executable.
            processes = Process.GetProcessesByName("WelvoNia")
            Dim currentProcess As Process = Process.GetCurrentProcess()

            For Each process As Process In processes
                ' Only copies started from this same executable path count, so a copy run from
                ' another folder is not blocked. AndAlso reads the path only for other processes
                ' with this name; a process whose path cannot be read is not counted.
                If ((process.Id <> currentProcess.Id) _
                    AndAlso (GetProcessPath(process) = Application.ExecutablePath)) Then
                    ' End stops the whole process at once without raising FormClosing, so the
                    ' worker thread prepared in Load never starts.
                    MessageBox.Show("Interfase ya esta en ejecución", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End
                End If
            Next

            ValidOpenForm = True
        End If
    End Sub

    Private Sub xFEC900010_FormClosing(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Button2 makes No the default, so pressing Enter keeps the interface running; No sets
        ' e.Cancel and the form stays open.
        If MessageBox.Show("¿Desea salir de la Interfase @Facturak?", "Seleccione una opción", _
            MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            If Not m_ThreadFacturak Is Nothing Then
                ' Any live thread is aborted, whether running, sleeping, waiting or marked as
                ' background.
                If m_ThreadFacturak.IsAlive Then
                    Try
                        m_ThreadFacturak.Abort()
                    Catch ex As ThreadAbortException
                    End Try
                End If
            End If
            ' Dispose raises Disposed, which runs the same abort guard again.
            Me.Dispose()
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Second abort point, reached by any disposal of the form, including one that skips the
    ''' FormClosing confirmation.
    ''' </summary>
    Private Sub xFEC900010_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        If Not m_ThreadFacturak Is Nothing Then
            If m_ThreadFacturak.IsAlive Then
                Try
                    m_ThreadFacturak.Abort()
                Catch ex As ThreadAbortException

                End Try
            End If
        End If

    End Sub

    Private Sub bbtnIniciar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        Try

            ' The log entry is added before Start, so it appears even if Start throws.
            SetNewMensaje("Iniciando subproceso de Facturación." & Now.ToShortDateString & " " & Now.ToShortTimeString)

            If Not m_ThreadFacturak Is Nothing Then
                ' Before the first start, with IsBackground set in Load, the state is Unstarted
                ' combined with Background, which differs from Running, so Start is called.
                If Not (m_ThreadFacturak.ThreadState = ThreadState.Running) Then
                    m_ThreadFacturak.Start()
                End If
            End If
            ' Disabling the button is what stops a second click from starting the same Thread
            ' again; if Start throws, the catch skips this line and the button stays enabled.
            bbtnIniciar.Enabled = False
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    Private Sub bbtnDetener_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDetener.ItemClick

    End Sub

    Private Sub bbtnSalir_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Double-clicking the tray icon reuses the menu item's restore sequence.
        AbrirInterfaseFacturakToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NotifyIcon1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove
        ' The tooltip text is refreshed on each mouse move over the tray icon.
        NotifyIcon1.Text = String.Format("@Facturak - Interfase - {0}", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode.ToString)
    End Sub

    Private Sub AbrirInterfaseFacturakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbrirInterfaseFacturakToolStripMenuItem.Click
        ' Show reverses the Hide done in Resize; setting Normal and then m_size brings the window
        ' back at the size recorded at load.
        Me.Show()
        Me.Text = String.Format("@Facturak - Interfase - {0}", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode.ToString)
        Me.WindowState = FormWindowState.Normal
        Me.Size = m_size
        Me.Activate()
        Me.Focus()
    End Sub

    Private Sub CerrarInterfaseFacturakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CerrarInterfaseFacturakToolStripMenuItem.Click
        ' Closing from the tray menu goes through bbtnSalir, and so through the FormClosing
        ' confirmation.
        bbtnSalir.PerformClick()
    End Sub

    Private Sub xFEC900010_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing moves the form to the tray: it is hidden and removed from the taskbar,
        ' leaving the notify icon as the way back.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
            Me.Text = String.Format("@Facturak - Interfase - {0}", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode.ToString)
            NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub

    Private Sub tmrTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTime.Tick
        ' The timer started in Load keeps the status bar clock current.
        Me.stapTime.Caption = System.DateTime.Now.ToLongTimeString
    End Sub

#End Region

#Region " Metodos "

    ''' <summary>
    ''' InitMessageLogTable prepares dtMENSAJES, which is then wrapped in a DataView and bound to
    ''' GridControl1.
    ''' </summary>
    Private Sub SetDataGridViewStyle()

        ' Inicializamos tabla
        InitMessageLogTable()

        ' Creamos columna
        CreateImageColumn()
        Dim DataviewMessages As New DataView(dtMENSAJES)
        Me.GridControl1.DataSource = DataviewMessages

    End Sub

    ''' <summary>
    ''' Gives four grid columns picture check boxes. Guardado, CFD and Impreso share one editor
    ''' showing the Check resource, while Error gets a second editor showing Warning. Each With
    ''' block expects its named column to exist in GridView1.
    ''' </summary>
    Private Sub CreateImageColumn()

        ' Each RepositoryItems.Add call registers a separate editor with the grid; TryCast yields
        ' Nothing if the added item is not a check edit.
        Dim rpciCheck As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = _
                            TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        Dim rpciImpreso As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = _
                            TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)

        rpciCheck.PictureChecked = My.Resources.Check
        rpciCheck.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined

        With Me.GridView1.Columns("Guardado")
            .ColumnEdit = rpciCheck
            .Caption = .Caption & ""
        End With

        rpciCheck.PictureChecked = My.Resources.Check
        rpciCheck.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With Me.GridView1.Columns("CFD")
            .ColumnEdit = rpciCheck
            .Caption = .Caption & ""
        End With

        rpciCheck.PictureChecked = My.Resources.Check
        rpciCheck.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With Me.GridView1.Columns("Impreso")
            .ColumnEdit = rpciCheck
            .Caption = .Caption & ""
        End With

        rpciImpreso.PictureChecked = My.Resources.Warning
        rpciImpreso.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With Me.GridView1.Columns("Error")
            .ColumnEdit = rpciImpreso
            .Caption = .Caption & ""
        End With

    End Sub

    Private Sub SetUnhandlerExceptionEvents()
        ' The handlers are Shared, so they do not depend on this form instance.
        AddHandler Application.ThreadException, AddressOf Form_UIThreadException

        ' Add the event handler for handling non-UI thread exceptions to the event.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
    End Sub

    Private Shared Sub Form_UIThreadException(ByVal sender As Object, ByVal t As _
            System.Threading.ThreadExceptionEventArgs)
        ' Cancel is the fallback when the dialog itself fails; only Abort exits, so Retry and
        ' Ignore both let the application continue.
        Dim result As DialogResult = DialogResult.Cancel
        Try
            result = ShowThreadExceptionDialog("Windows Forms Error", t.Exception)
        Catch
            ' If the error dialog cannot be shown, a plain message is tried, and the application
            ' exits whatever that box returns.
            Try
                MessageBox.Show("Fatal Windows Forms Error", _
                    "Fatal Windows Forms Error", MessageBoxButtons.AbortRetryIgnore, _
                        MessageBoxIcon.Stop)
            Finally
                Application.Exit()
            End Try
        End Try

        ' Exits the program when the user clicks Abort.
        If result = DialogResult.Abort Then
            Application.Exit()
        End If
    End Sub

    Private Shared Sub CurrentDomain_UnhandledException(ByVal sender As Object, ByVal e As _
            UnhandledExceptionEventArgs)
        Try
            ' An ExceptionObject that is not an Exception fails this cast, lands in the catch and
            ' ends the application, as a failed log write does.
            Dim ex As Exception = CType(e.ExceptionObject, Exception)
            ' Writes the message and stack trace to the Application event log under the source
            ' name given here; on success nothing is shown to the user.
            CLS_EventLog.WriteToEventLog("Ocurrio un error en la aplicacion. Contacte a su administrador con la siguiente informacion:" & vbLf & vbLf & ex.Message _
                & vbLf & vbLf & "Stack Trace:" & vbLf & ex.StackTrace, "WelvoNia", EventLogEntryType.Error, "Application")
        Catch exc As Exception
            Try
                MessageBox.Show("Fatal Non-UI Error. Could not write the error to the event log. Reason: " _
                        & exc.Message, "Fatal Non-UI Error", _
                        MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Finally
                Application.Exit()
            End Try
        End Try
    End Sub

    Private Shared Function ShowThreadExceptionDialog(ByVal title As String, ByVal e As Exception) _
                    As DialogResult
        ' The Abort/Retry/Ignore buttons let Form_UIThreadException tell a request to exit from a
        ' request to continue.
        Return MessageBox.Show("Ocurrio un error en la aplicacion. Contacte a su administrador con la siguiente informacion:" & vbLf & vbLf & e.Message & _
            vbLf & vbLf & "Stack Trace:" & vbLf & e.StackTrace, title, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
    End Function 's ShowThreadExceptionDialog

    Private Shared Function GetProcessPath(ByVal p As Process) As String
        Try
            ' MainModule can throw for processes that cannot be inspected; the Nothing returned
            ' then never equals Application.ExecutablePath in the Activated loop.
            Return p.MainModule.FileName
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

End Class
