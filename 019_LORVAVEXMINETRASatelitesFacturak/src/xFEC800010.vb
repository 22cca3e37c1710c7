' A form runs invoice processing on one background worker and shows progress messages in a grid.
' Load binds the grid to a shared message table and prepares the worker thread around the business
' object's processing method. Iniciar starts that thread. Minimizing hides the form into a tray
' icon, and the tray menu can restore the window or exit it. Exiting always goes through a
' confirmation that aborts a live worker before disposing the form.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Soldenia

Public Class xFEC800010

#Region "Declaraciones"
    ''' <summary>
    ''' Worker thread. Iniciar starts it, and both closing and disposing abort it while it is
    ''' alive.
    ''' </summary>
    Private m_ThreadFacturak As System.Threading.Thread

    ''' <summary>
    ''' Business object whose ProcessFacturas method is the worker thread's entry point. It is
    ''' created once per load.
    ''' </summary>
    Private m_SoldeniaInterfaseBAL As CLS_SoldeniaInterfaseBAL

    '[Size m_size]:	 Variable para liberar el tamaño original, cuando el form se ve minimizado.
    Dim m_size As System.Drawing.Size

#End Region

    Public Sub New()
        InitializeComponent()
        ' Load is wired here rather than with a Handles clause, so the thread and business object
        ' exist before any button can be used.
        AddHandler Me.Load, AddressOf xFEC800010_Load
    End Sub

#Region "Eventos"

    Private Sub xFEC800010_Load(sender As Object, e As EventArgs)
        SetDataGridViewStyle()
        ' The size is recorded at load, before any minimize, so the tray restore at 152 can return
        ' to it.
        m_size = Me.Size
        stapForm.Caption = Me.Name
        txtEntrada.Text = gSystemConfig.InputDirectory
        txtSalida.Text = gSystemConfig.OutputDirectory
        m_SoldeniaInterfaseBAL = New CLS_SoldeniaInterfaseBAL()
        ' The thread object is built once and never rebuilt, so it can be started only once for
        ' the life of the form.
        m_ThreadFacturak = New System.Threading.Thread(AddressOf m_SoldeniaInterfaseBAL.ProcessFacturas)
        ' As a background thread, it does not keep the process alive once the form's foreground
        ' thread ends.
        m_ThreadFacturak.IsBackground = True
    End Sub

    Private Sub xFEC800010_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Select Case MessageBox.Show("¿Desea salir de la Interfase @Facturak?",
                                    "Seleccione una opción", MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            Case Windows.Forms.DialogResult.Yes
                ' A thread that is still alive is aborted, including one that is waiting,
                ' sleeping or marked Background.
                If m_ThreadFacturak IsNot Nothing AndAlso m_ThreadFacturak.IsAlive Then
                    Try
                        m_ThreadFacturak.Abort()
                    Catch ex As Threading.ThreadAbortException
                    End Try
                End If
                ' Disposing raises the Disposed handler, which checks the thread again; by then it
                ' is no longer alive unless the abort failed.
                Me.Dispose()
            Case Else
                ' Any answer other than Yes cancels the close. No is the default button, so
                ' pressing Enter keeps the form open.
                e.Cancel = True
        End Select

    End Sub

    Private Sub xFEC800010_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If m_ThreadFacturak IsNot Nothing AndAlso m_ThreadFacturak.IsAlive Then
            Try
                m_ThreadFacturak.Abort()
            Catch ex As Threading.ThreadAbortException
            End Try
        End If
    End Sub
    Private Sub bbtnIniciar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        Try
            MOD_Interfase.SetNewMensaje("Iniciando subproceso de Facturación.")

            ' Inicializando modulo de operación.
            If m_ThreadFacturak IsNot Nothing AndAlso m_ThreadFacturak.ThreadState <> Threading.ThreadState.Running Then
                ' The thread is started only from its unstarted state here. If Start throws,
                ' control jumps to the Catch, so the button stays enabled.
                m_ThreadFacturak.Start()
            End If
            ' Disabling the button stops a second click from calling Start on the same thread.
            bbtnIniciar.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub
    Private Sub bbtnDetener_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDetener.ItemClick

    End Sub
    Private Sub bbtnSalir_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        ' Closing goes through the FormClosing confirmation, so the worker is aborted only if the
        ' user agrees.
        Me.Close()
    End Sub

#End Region

#Region "Funciones y Procedimientos Privados"

    Private Sub SetDataGridViewStyle()

        ' Inicializando DataTable que llena DataGridView
        MOD_Interfase.InitMessageLogTable()

        ' Creando las columnas que se utilizaran dentro del Datagridview
        CreateImageColumn()

        ' The grid binds to a DataView over the shared table, so rows in that table appear in the
        ' grid without rebinding.
        Dim DataTable_Gestion = New DataView(MOD_Interfase.dtMENSAJES)
        GridControl1.DataSource = DataTable_Gestion
    End Sub

    Private Sub CreateImageColumn()

        ' Two separate check editors are created. One shows a check image and is shared by three
        ' columns; the other shows a warning image for Error.
        Dim checkedcol As RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        Dim cancelcol As RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)

        checkedcol.PictureChecked = My.Resources.Resources.Check
        checkedcol.CheckStyle = CheckStyles.UserDefined
        Dim col As Columns.GridColumn
        ' Columns are looked up by field name before the data source is bound at 105, so each
        ' named column must already exist in the view.
        col = GridView1.Columns("Guardado")
        col.ColumnEdit = checkedcol
        ' The caption is kept as is; only a Nothing caption becomes an empty string.
        col.Caption = If(col.Caption, "")
        checkedcol.PictureChecked = My.Resources.Resources.Check
        checkedcol.CheckStyle = CheckStyles.UserDefined
        col = GridView1.Columns("CFD")
        col.ColumnEdit = checkedcol
        col.Caption = If(col.Caption, "")
        checkedcol.PictureChecked = My.Resources.Resources.Check
        checkedcol.CheckStyle = CheckStyles.UserDefined
        col = GridView1.Columns("Impreso")
        col.ColumnEdit = checkedcol
        col.Caption = If(col.Caption, "")


        cancelcol.PictureChecked = My.Resources.Resources.Warning
        cancelcol.CheckStyle = CheckStyles.UserDefined
        col = GridView1.Columns("Error")
        col.ColumnEdit = cancelcol
        col.Caption = If(col.Caption, "")


    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Double-clicking the tray icon reuses the menu item's restore logic.
        AbrirInterfaseFacturakToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NotifyIcon1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove
        NotifyIcon1.Text = "Interfase @Facturak"
    End Sub

    Private Sub AbrirInterfaseFacturakToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AbrirInterfaseFacturakToolStripMenuItem.Click

        Me.Show()
        Me.WindowState = FormWindowState.Normal
        ' Restoring the recorded size undoes any size change from the minimize-to-tray sequence.
        Me.Size = m_size
        Me.Activate()
        Me.Focus()

    End Sub

    Private Sub CerrarInterfaseFacturakToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CerrarInterfaseFacturakToolStripMenuItem.Click
        ' Exiting from the tray goes through the same Salir path and its confirmation.
        bbtnSalir.PerformClick()
    End Sub


    Private Sub xFEC800010_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize

        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
            Me.ShowInTaskbar = False
            ' Minimized is set again after Hide, so the window is still minimized while it is
            ' hidden. Restoring it is left to the tray menu.
            Me.WindowState = FormWindowState.Minimized
            ' The balloon tip is requested for 3000 ms to show that the form is now in the tray.
            NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub

#End Region

End Class
