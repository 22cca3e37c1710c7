' A Windows form that runs invoice processing on one background thread and shows a message log
' grid, a clock and a tray icon. On load it builds and binds the message grid, fills the status
' captions and directory boxes from the global configuration, and starts the clock. It then
' creates all three interface processors and binds the thread to one of them according to the
' configured interface type. The Start button launches that thread. Closing after confirmation, or
' disposing, aborts the thread if it is alive. Minimizing hides the form to the tray, and the tray
' icon or its menu restores it to the size captured at load.
Imports System
Imports System.Threading
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Imports DevExpress
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository


Imports LORVAVEX.MINETRA.Comun.ENTIDADES
Imports LORVAVEX.MINETRA.Comun.BUSINESSLAYER
Imports LORVAVEX.MINETRA.Comun.PRESENTACION
Imports LORVAVEX.MINETRA.Comun
Imports LORVAVEX.MINETRA.Comun.VARIOS
Imports LORVAVEX.MINETRA.Satelites.Facturak.ENTIDADES
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLogic

Imports LORVAVEX.MINETRA.Satelites.Facturak.PresentationLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Soldenia
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.PresentationLayer.Soldenia

Public Class xFEC700010

#Region "Declaraciones Privadas"
    ''' <summary>
    ''' Stays Nothing until Load runs. It is started only from the Start button and aborted from
    ''' FormClosing or Disposed.
    ''' </summary>
    Private m_ThreadFacturak As Thread
    Private m_LorvavexInterfaseBAL As CLS_InterfaseBAL
    Private m_SoldeniaInterfaseBAL As CLS_SoldeniaInterfaseBAL
    Private m_GenericSQLInterfaseBAL As CLS_InterfaseGenericSQLBAL
    ''' <summary>
    ''' Captured once at load, so a restore from the tray always returns to that size, not to the
    ''' minimized size.
    ''' </summary>
    Private m_size As System.Drawing.Size

#End Region

    Public Sub New()
        InitializeComponent()
        ' Attached after InitializeComponent, so the grid and status controls already exist when
        ' the Load handler runs.
        AddHandler Me.Load, AddressOf xFEC700010_Load
    End Sub

#Region "Metodos Privados"

    Private Sub xFEC700010_Load(sender As Object, e As EventArgs)
        ' Builds the message table and binds the grid before any status text is set.
        SetDataGridViewStyle()
        m_size = Me.Size
        stapForm.Caption = Me.Name
        stapProyect.Caption = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode
        stapInterfase.Caption = gSystemConfig.InterfaseType.ToString()
        txtEntrada.Text = gSystemConfig.InputDirectory
        txtSalida.Text = gSystemConfig.OutputDirectory
        tmrTime.Start()
        ' All three processors are created on every load, even though only one is bound to the
        ' thread below.
        m_LorvavexInterfaseBAL = New CLS_InterfaseBAL()
        m_SoldeniaInterfaseBAL = New CLS_SoldeniaInterfaseBAL()
        m_GenericSQLInterfaseBAL = New CLS_InterfaseGenericSQLBAL()
        ' The configured interface type picks the processor that the worker thread runs.
        Select Case gSystemConfig.InterfaseType
            Case CLS_ConfiguracionInfo.eInterfaseType.GenericSQL
                m_ThreadFacturak = New Thread(AddressOf m_GenericSQLInterfaseBAL.ProcessFacturas)
            Case CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa
                m_ThreadFacturak = New Thread(AddressOf m_GenericSQLInterfaseBAL.ProcessFacturasMultiEmpresa)
            Case CLS_ConfiguracionInfo.eInterfaseType.Soldenia
                m_ThreadFacturak = New Thread(AddressOf m_SoldeniaInterfaseBAL.ProcessFacturas)
            Case Else
                m_ThreadFacturak = New Thread(AddressOf m_LorvavexInterfaseBAL.ProcessFacturas)
        End Select
        ' As a background thread it does not keep the process alive once the form's foreground
        ' thread ends.
        m_ThreadFacturak.IsBackground = True
    End Sub
    Private Sub xFEC700010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Button2 (No) is the default, so pressing Enter keeps the interface running.
        Dim msgbox As DialogResult = MessageBox.Show("¿Desea salir de la Interfase @Facturak?", _
                                                                     "Seleccione una opción", _
                                                                     MessageBoxButtons.YesNo, _
                                                                     MessageBoxIcon.Question, _
                                                                     MessageBoxDefaultButton.Button2)
        If (msgbox = Windows.Forms.DialogResult.Yes) Then
            If Not m_ThreadFacturak Is Nothing Then
                ' Any live thread is aborted, whether running, sleeping, blocked or in the
                ' background. A worker that was never started is left alone.
                If m_ThreadFacturak.IsAlive Then
                    Try
                        m_ThreadFacturak.Abort()
                    Catch ex As ThreadAbortException
                    End Try
                End If
            End If
            ' Disposing raises Disposed, which repeats the alive check for the same thread.
            Me.Dispose()
        Else
            ' Cancelling keeps the form open and leaves the worker untouched.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Handles disposal that does not pass through the confirmed FormClosing path.
    ''' </summary>
    Private Sub xFEC700010_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not m_ThreadFacturak Is Nothing Then
            If m_ThreadFacturak.IsAlive Then
                Try
                    m_ThreadFacturak.Abort()
                Catch ex As ThreadAbortException
                End Try
            End If
        End If
    End Sub

    Private Sub bbtnIniciar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        Try
            ' The message is logged before Start is attempted, so it appears even if Start throws.
            SetNewMensaje("Iniciando subproceso de Facturación." & Now.ToShortDateString & " " & Now.ToShortTimeString)
            If Not m_ThreadFacturak Is Nothing Then
                ' ThreadState is a flag set, so a started background thread reports Background
                ' (4), not Running (0), and this comparison alone does not block a second Start.
                ' Only the disabled button below does that.
                If m_ThreadFacturak.ThreadState <> ThreadState.Running Then
                    m_ThreadFacturak.Start()
                End If
            End If
            ' Reached only if Start did not throw. After a failure the button stays enabled, so
            ' the user can try again.
            bbtnIniciar.Enabled = False

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

    End Sub

    Private Sub bbtnDetener_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDetener.ItemClick


    End Sub

    Private Sub bbtnSalir_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Double-click goes through the menu item, so both paths share the same restore steps.
        Me.AbrirInterfaseFacturakToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NotifyIcon1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove
        NotifyIcon1.Text = "Interfase @Facturak"
    End Sub

    Private Sub AbrirInterfaseFacturakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbrirInterfaseFacturakToolStripMenuItem.Click
        ' The form is shown before the state and size are set, reversing the hide done on
        ' minimize.
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Size = m_size
        Me.Activate()
        Me.Focus()
    End Sub

    Private Sub CerrarInterfaseFacturakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CerrarInterfaseFacturakToolStripMenuItem.Click
        ' Goes through Salir and then Close, so exiting from the tray still asks for confirmation
        ' in FormClosing.
        bbtnSalir.PerformClick()
    End Sub

    Private Sub xFEC700010_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' On minimize the form is hidden and taken off the taskbar, leaving only the tray icon.
        ' The balloon tip is requested for 3000 ms.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
            NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub

    Private Sub tmrTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTime.Tick
        ' Refreshed on each timer tick, started in Load.
        stapTime.Caption = DateTime.Now.ToLongTimeString

    End Sub

    Private Sub SetDataGridViewStyle()
        InitMessageLogTable()
        CreateImageColumn()

        ' The grid shows dtMENSAJES through a DataView rather than the table itself.
        Dim dvGridView1 As New DataView(dtMENSAJES)
        GridControl1.DataSource = dvGridView1
    End Sub
    Private Sub CreateImageColumn()
        Dim repositoryItemCheckEdit1, repositoryItemCheckEdit2 As RepositoryItemCheckEdit

        ' Two editors are registered. The first, with the Check picture, is shared by three
        ' columns. The second, with the Warning picture, is used only by Error.
        repositoryItemCheckEdit1 = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        repositoryItemCheckEdit2 = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)

        repositoryItemCheckEdit1.PictureChecked = My.Resources.Resources.Check
        repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16

        ' Appending an empty string leaves the caption as it is.
        With GridView1.Columns("Guardado")
            .ColumnEdit = repositoryItemCheckEdit1

            .Caption &= ""
        End With

        ' This sets the same shared editor instance again, so the Guardado, CFD and Impreso
        ' columns always show identical settings.
        repositoryItemCheckEdit1.PictureChecked = My.Resources.Resources.Check
        repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16

        With GridView1.Columns("CFD")
            .ColumnEdit = repositoryItemCheckEdit1
            .Caption &= ""
        End With

        repositoryItemCheckEdit1.PictureChecked = My.Resources.Resources.Check
        repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16

        With GridView1.Columns("Impreso")
            .ColumnEdit = repositoryItemCheckEdit1
            .Caption &= ""
        End With

        ' A separate editor is needed here, because changing the shared one would also change the
        ' other three columns.
        repositoryItemCheckEdit2.PictureChecked = My.Resources.Resources.Warning
        repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16

        With GridView1.Columns("Error")
            .ColumnEdit = repositoryItemCheckEdit2
            .Caption &= ""
        End With

    End Sub

#End Region
End Class
