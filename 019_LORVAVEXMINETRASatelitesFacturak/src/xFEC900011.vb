' Hosts one background invoice-processing thread behind a DevExpress form with a message-log grid,
' a status bar and a tray icon. On Load it fills the status captions from global configuration and
' builds four business-layer objects. The configured interface type then picks one processing
' method as the thread's entry point, but the thread only starts when the Start button is clicked.
' Closing asks for confirmation and aborts a live thread, and the Disposed handler repeats that
' abort. Minimizing hides the form to the tray, and reopening restores it to the size saved on
' Load.
Imports System.Threading
Imports System.Data
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Models.General.GNS004

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Soldenia
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Public Class xFEC900011

    ''' <summary>
    ''' The only worker thread: created in Load, started at most once by bbtnIniciar, aborted by
    ''' FormClosing or Disposed.
    ''' </summary>
    Private m_ThreadFacturak As Thread

    'Variables generales
    Private m_LorvavexInterfaseBAL As CLS_InterfaseBAL
    ''' <summary>
    ''' All four processors are built on Load, whatever the interface type, but only one of them
    ''' supplies the thread's method.
    ''' </summary>
    Private m_SoldeniaInterfaseBAL As CLS_SoldeniaInterfaseBAL
    Private m_GenericSQLInterfaseBAL As CLS_InterfaseGenericSQLBAL
    Private m_InterfazSendAddendaBAL As CLS_InterfazSendAddendaBAL

    ''' <summary>
    ''' Captured on Load, before any minimize, so a restore from the tray always returns to the
    ''' initial form size.
    ''' </summary>
    Private m_size As System.Drawing.Size

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf xFEC900011_Load
    End Sub

    Private Sub xFEC900011_Load(sender As Object, e As EventArgs)
        ' Runs first so the grid is bound to the message table before anything can post a message.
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
        m_GenericSQLInterfaseBAL = New CLS_InterfaseGenericSQLBAL()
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
            ' Any interface type not matched above falls back to the Lorvavex processor.
            Case Else
                m_ThreadFacturak = New Thread(AddressOf m_LorvavexInterfaseBAL.ProcessFacturas)
        End Select
        ' A background thread does not keep the process alive once the UI thread ends.
        m_ThreadFacturak.IsBackground = True
    End Sub

    Private Sub xFEC900011_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Button2 is the default, so pressing Enter answers No and keeps the interface running.
        If MessageBox.Show("¿Desea salir de la Interfase @Facturak?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            If Not m_ThreadFacturak Is Nothing Then
                ' Any live thread is aborted, whether running, sleeping, blocked or flagged
                ' Background.
                If m_ThreadFacturak.IsAlive Then
                    Try
                        m_ThreadFacturak.Abort()
                    Catch ex As ThreadAbortException

                    End Try


                End If
            End If
            ' Disposing here raises the Disposed handler, which checks IsAlive again before any
            ' second abort.
            Me.Dispose()

        Else
            ' Cancelling keeps the form open and leaves the worker thread untouched.
            e.Cancel = True
        End If
    End Sub

    Private Sub xFEC900011_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Covers disposal that does not pass through the confirmed FormClosing path.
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

            ' The message is posted before the start attempt, so it is logged even when the thread
            ' field is Nothing.
            Call SetNewMensaje("Iniciando subproceso de Facturación." & Now.ToShortDateString & " " & Now.ToShortTimeString)

            If Not m_ThreadFacturak Is Nothing Then
                ' ThreadState is a flag set: on the first click a fresh background thread reports
                ' Unstarted plus Background, which is not equal to Running, so Start is called.
                If Not m_ThreadFacturak.ThreadState = ThreadState.Running Then
                    m_ThreadFacturak.Start()
                End If
            End If

            ' Disabling the button prevents a second Start on the same Thread object; it is only
            ' reached when Start did not throw.
            bbtnIniciar.Enabled = False
        Catch ex As Exception

            ' On an exception the button stays enabled, so the user can try again.
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

    End Sub

    Private Sub bbtnDetener_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDetener.ItemClick
    End Sub

    Private Sub bbtnSalir_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' A tray double-click reuses the menu item's restore logic rather than duplicating it.
        AbrirInterfaseFacturakToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NotifyIcon1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove
        Me.NotifyIcon1.Text = "Interfase @Facturak"
    End Sub

    Private Sub AbrirInterfaseFacturakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbrirInterfaseFacturakToolStripMenuItem.Click

        ' Show comes first because the form was hidden on minimize, then Normal state and the
        ' saved size are reapplied.
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Size = m_size

        Me.Activate()
        Me.Focus()

    End Sub

    Private Sub CerrarInterfaseFacturakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CerrarInterfaseFacturakToolStripMenuItem.Click
        ' Routing through bbtnSalir and Close means the exit confirmation in FormClosing still
        ' applies from the tray menu.
        Me.bbtnSalir.PerformClick()
    End Sub

    Private Sub xFEC900010_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            ' Hiding with ShowInTaskbar off leaves the tray icon as the only way back; the balloon
            ' tip shows for 3000 ms.
            Me.Hide()

            Me.ShowInTaskbar = False
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
            Me.NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub

    Private Sub tmrTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTime.Tick
        ' Ticks from tmrTime, started on Load, keep the status-bar clock current.
        Me.stapTime.Caption = DateTime.Now.ToLongTimeString
    End Sub

#Region "Configurar Rejilla"

    ''' <summary>
    ''' Establecer los estilos de visualizacion de la bitacora de mensajes
    ''' </summary>
    Private Sub SetDataGridViewStyle()
        ' The message table has to exist before the DataView below wraps it.
        Call InitMessageLogTable()

        Call CreateImageColumn()

        ' The grid is bound through a DataView over dtMENSAJES rather than to the table itself.
        Dim view As DataView = New DataView(dtMENSAJES)
        Me.GridControl1.DataSource = view
    End Sub

    ''' <summary>
    ''' Crear columana tipo grafica
    ''' </summary>
    Private Sub CreateImageColumn()
        ' Two repository editors are created: chkGuardado is shared by the Guardado, CFD and
        ' Impreso columns, and chkError is used only by Error.
        Dim chkGuardado As RepositoryItemCheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        Dim chkError As RepositoryItemCheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)

        chkGuardado.PictureChecked = My.Resources.Check
        chkGuardado.CheckStyle = CheckStyles.Style16
        Dim guardado As DevExpress.XtraGrid.Columns.GridColumn = Me.GridView1.Columns("Guardado")
        guardado.ColumnEdit = chkGuardado
        ' Appending an empty string leaves the caption unchanged.
        guardado.Caption = guardado.Caption & ""

        ' Reassigning the same picture and style to the shared editor changes nothing.
        chkGuardado.PictureChecked = My.Resources.Check
        chkGuardado.CheckStyle = CheckStyles.Style16
        Dim cfd As DevExpress.XtraGrid.Columns.GridColumn = Me.GridView1.Columns("CFD")
        cfd.ColumnEdit = chkGuardado
        cfd.Caption = cfd.Caption & ""

        chkGuardado.PictureChecked = My.Resources.Check
        chkGuardado.CheckStyle = CheckStyles.Style16
        Dim impreso As DevExpress.XtraGrid.Columns.GridColumn = Me.GridView1.Columns("Impreso")
        impreso.ColumnEdit = chkGuardado
        impreso.Caption = impreso.Caption & ""

        ' The Error column shows the warning image when checked, which sets it apart from the
        ' three check-image columns.
        chkError.PictureChecked = My.Resources.Warning
        chkError.CheckStyle = CheckStyles.Style16
        Dim errorVAlue As DevExpress.XtraGrid.Columns.GridColumn = Me.GridView1.Columns("Error")
        errorVAlue.ColumnEdit = chkError
        errorVAlue.Caption = errorVAlue.Caption & ""

    End Sub



#End Region

End Class
