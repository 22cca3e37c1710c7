' Windows form that runs the invoice processing routine of CLS_InterfaseBAL on a background thread
' while showing a message log grid and sitting in the notification area when minimized. Load
' builds the grid and creates the thread without starting it; the Iniciar button starts it once.
' Closing asks for confirmation, aborts the thread only if it is alive, then disposes the form,
' and the Disposed handler repeats the same guarded abort. The size captured at load is reapplied
' whenever the form is restored from the tray icon.
Imports System.Threading
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Public Class xFEP130010

#Region "Private Variables"

    Private m_ThreadFacturak As Thread '<-Este subproceso hace posible parar la interfase @Facturak sin detener toda la aplicacion.
    Private m_LorvavexInterfaseBAL As CLS_InterfaseBAL
    ''' <summary>
    ''' Size captured at load; restoring from the tray resets the form to this size rather than to
    ''' whatever it had when minimized.
    ''' </summary>
    Private m_size As Size

#End Region

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf xFEP130010_Load
    End Sub

#Region "Event Handlers"

    Private Sub xFEP130010_Load(sender As Object, e As EventArgs)
        SetDataGridViewStyle()
        m_size = Me.Size
        m_LorvavexInterfaseBAL = New CLS_InterfaseBAL()
        ' The thread is only created here; it is started from bbtnIniciar, so until then its state
        ' stays Unstarted.
        m_ThreadFacturak = New Thread(AddressOf m_LorvavexInterfaseBAL.ProcessFacturas)
        ' As a background thread it does not keep the process alive once the form and application
        ' exit.
        m_ThreadFacturak.IsBackground = True
    End Sub
    '<--Cierra el formulario y mata todos los procesos.-->
    'Debe hacer clic en Si, Para cerrar el formulario o cancelar para .
    Private Sub xFEP130010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If MessageBox.Show("¿Desea salir de la Interfase @Facturak?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                            MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            'It kills all thread...
            If Not m_ThreadFacturak Is Nothing Then
                ' ThreadState is a flags value and Running is zero, so the code masks the inactive
                ' flags instead of comparing to Running. For example, if Iniciar was never
                ' clicked, the state is Unstarted, the masked result is nonzero, and no abort is
                ' attempted.
                If (m_ThreadFacturak.ThreadState And (ThreadState.Unstarted Or ThreadState.Stopped Or ThreadState.AbortRequested Or ThreadState.Aborted)) = 0 Then
                    Try
                        m_ThreadFacturak.Abort()
                    Catch ex As ThreadAbortException
                    End Try
                End If
            End If
            'Closes the form.
            Me.Dispose()
        Else
            ' Answering No cancels the close, so the form and its thread keep running.
            e.Cancel = True 'No cierra el formulario
        End If
    End Sub
    ''' <summary>
    ''' Dispose() from FormClosing also raises this event, so the state check keeps the second
    ''' pass from aborting again.
    ''' </summary>
    Private Sub xFEP130010_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not m_ThreadFacturak Is Nothing Then
            If (m_ThreadFacturak.ThreadState And (ThreadState.Unstarted Or ThreadState.Stopped Or ThreadState.AbortRequested Or ThreadState.Aborted)) = 0 Then
                Try
                    m_ThreadFacturak.Abort()
                Catch ex As ThreadAbortException
                End Try
            End If
        End If
    End Sub
    '<--Iniciar el proceso de interfase con facturak-->
    Private Sub bbtnIniciar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        Try
            ' The message is logged before the start attempt, so it appears even if Start fails.
            MOD_Interfase.SetNewMensaje("Iniciando subproceso de Facturación.")
            If Not m_ThreadFacturak Is Nothing Then
                ' A thread can be started only once. Any state other than Running, for example
                ' Stopped, still reaches Start, which then throws; the Catch shows that message.
                If m_ThreadFacturak.ThreadState <> ThreadState.Running Then
                    m_ThreadFacturak.Start() 'Función que inicia la lógica de Facturak. 
                End If
            End If
            ' This is reached only after Start succeeds, so a failed start leaves the button
            ' enabled.
            bbtnIniciar.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub
    Private Sub bbtnDetener_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDetener.ItemClick
    End Sub
    Private Sub bbtnSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Me.Close()
    End Sub
    'Estos Handles sirven para el acceso rapido mediante el icono de la barra de tareas-->
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' A double-click reuses the menu item's restore logic instead of duplicating it.
        AbrirInterfaseFacturakToolStripMenuItem.PerformClick()
    End Sub
    Private Sub NotifyIcon1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove
        NotifyIcon1.Text = "Interfase @Facturak"
    End Sub
    Private Sub AbrirInterfaseFacturakToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AbrirInterfaseFacturakToolStripMenuItem.Click
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Size = m_size
        Me.Activate()
        Me.Focus()
    End Sub
    Private Sub CerrarInterfaseFacturakToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CerrarInterfaseFacturakToolStripMenuItem.Click
        ' Routing through bbtnSalir sends the tray close through Me.Close and therefore through
        ' the FormClosing confirmation.
        bbtnSalir.PerformClick()
    End Sub
    Private Sub xFEP130010_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            ' Hiding the form and removing it from the taskbar leaves the tray icon as the only
            ' way back in.
            Me.Hide()
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
            ' The balloon is requested for 3000 milliseconds to signal that the form is now in the
            ' tray.
            NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub
#End Region

#Region "Methods"
    'Set data grid
    Private Sub SetDataGridViewStyle()
        ' This runs before the DataView is built over dtMENSAJES and before the grid is bound to
        ' it.
        MOD_Interfase.InitMessageLogTable()  'Creator function.      
        Me.CreateImageColumn()
        Dim sObject As New DataView(MOD_Interfase.dtMENSAJES)
        GridControl1.DataSource = sObject
    End Sub
    'Insert tick image into cells.
    Private Sub CreateImageColumn()
        ' Two separate repository items are created so the Error column can show a different
        ' picture from the other three columns.
        Dim editCFDStep As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        Dim editCFDStepError As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)

        'Columna: Guardo.
        editCFDStep.PictureChecked = My.Resources.Check
        editCFDStep.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        ' The check picture item is shared by the Guardado, CFD and Impreso columns, and each
        ' column is looked up by its field name.
        With GridView1.Columns.Item("Guardado")
            .ColumnEdit = editCFDStep
            .Caption = .Caption & ""
        End With

        'Columna: CFD.
        editCFDStep.PictureChecked = My.Resources.Check
        editCFDStep.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With GridView1.Columns.Item("CFD")
            .ColumnEdit = editCFDStep
            .Caption = .Caption & ""
        End With

        'Columna: Impreso.
        editCFDStep.PictureChecked = My.Resources.Check
        editCFDStep.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With GridView1.Columns.Item("Impreso")
            .ColumnEdit = editCFDStep
            .Caption = .Caption & ""
        End With

        'Columna: Error
        editCFDStepError.PictureChecked = My.Resources.Warning
        editCFDStepError.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined

        ' Only the Error column gets the warning picture item.
        With GridView1.Columns.Item("Error")
            .ColumnEdit = editCFDStepError
            .Caption = .Caption & ""
        End With
    End Sub


#End Region
End Class
