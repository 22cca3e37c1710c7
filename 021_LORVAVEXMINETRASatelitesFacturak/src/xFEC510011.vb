' Lists the invoices a business layer reports as not yet sent to the Concentrador project for a
' chosen year and month, and sends them there one row at a time. The search button and the refresh
' after a send both go through InitData, which replaces the shared table dt and binds it to the
' grid. The send button then walks that same table. Month names from the month selector are turned
' into numbers by GetMesNumber before any query. A send is refused when dt has no rows, so a
' search must come first.
Option Explicit On
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA

Public Class xFEC510011
    Inherits LORVAVEX.MINETRA.WinForms.MinetraBaseXtraForm1
    ''' <summary>
    ''' Shared by InitData, the search handler and the send handler; it starts empty, so pressing
    ''' send before any search reaches the no-rows message.
    ''' </summary>
    Dim dt As New DataTable

#Region "Fields"

    Public Property FormName() As String
        Get
            Return FormNameBarStaticItem.Caption
        End Get
        Set(ByVal value As String)
            FormNameBarStaticItem.Caption = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    Private Sub MinetraGeneralBarXtraForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VersionBarStaticItem.Caption = Application.ProductVersion
        If gUsuario IsNot Nothing Then
            If Not String.IsNullOrEmpty(gUsuario.Nombre) Then
                UserNameBarStaticItem.Caption = gUsuario.Nombre
                FormNameBarStaticItem.Caption = FormName
            End If
        End If
        ' The year defaults to the current one; with the month below, the form opens on the
        ' current period, though nothing loads until search is pressed.
        BarEditItemAnio.EditValue = Now.Year
        ' The month name is taken from a Spanish culture so that GetMesNumber, which knows only
        ' Spanish names, matches it under any regional setting.
        BarEditItemMes.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)
        Me.WindowState = FormWindowState.Maximized
    End Sub

#End Region

#Region "Button Events"

    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub ProyectoBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProyectoBarLargeButtonItem.ItemClick
        Me.Cursor = Cursors.WaitCursor
        Dim concentradorDatabaseConnection As New SqlConnection
        Dim sourceDatabaseConnection As New SqlConnection
        Try
            ' Exit Sub inside the Try still runs the Finally block, so the wait cursor is reset.
            If dt IsNot Nothing AndAlso dt.Rows.Count = 0 Then
                MessageBox.Show("No existen comprobantes Seleccionados por Enviar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            Dim bkEngine As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim cnfFacturasConcentrador As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bkEngine.GetBook("ConcentradorCfg")
            ' Sending goes ahead only when the check on the header table of the "ConcentradorCfg"
            ' book returns True; otherwise the user is told the configuration book is needed.
            Dim exist As Boolean = chkifTableExists(cnfFacturasConcentrador.HeaderTableName)
            If exist Then
                Dim concentradorBAL As New BusinessLayer.Interfaces.CLS_ConcentradorBAL
                Dim conCfg As CLS_ConcentradorInfo = concentradorBAL.LoadGeneralConfiguracion()
                Dim projectBL As New CLS_Project
                Dim liceneServiceProxy As New CLS_LicenseServiceProxy
                liceneServiceProxy.LicenseServiceActive()
                ' The target project is found by the root project id kept in the Concentrador
                ' configuration, and its system connection string is taken from that project.
                Dim Project As CLS_ProjectInfo = liceneServiceProxy.GetProject(conCfg.idProyectoRaiz)
                Dim ConcentradorConnectionString As String = projectBL.GetConnectionStringsObject(Project).SystemConnectionString
                Dim connectionConfig = [GLOBAL].CONFIG
                Dim sourceConnectionString As String = connectionConfig.SystemConnectionString

                concentradorDatabaseConnection = New SqlConnection(sourceConnectionString)
                sourceDatabaseConnection = New SqlConnection(ConcentradorConnectionString)

                concentradorDatabaseConnection.Open()
                sourceDatabaseConnection.Open()


                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim rowCounter As Integer = 0

                    Using concentradorDatabaseConnection
                    Using sourceDatabaseConnection
                        For Each row As DataRow In dt.Rows
                            rowCounter += 1
                            ' The Mensaje column exists because InitData adds it; with three rows,
                            ' the second pass writes "Enviando Factura 2 de 3" to the row and the
                            ' status bar.
                            row("Mensaje") = String.Format("Enviando Factura {0} de {1}", rowCounter, dt.Rows.Count)
                            ProgramMessageBarStaticItem.Caption = String.Format("Enviando Factura {0} de {1}", rowCounter, dt.Rows.Count)
                            ' Lets the status bar repaint between rows, since the loop runs on the
                            ' UI thread.
                            Application.DoEvents()
                            ' If any row throws, control jumps to the Catch: earlier rows stay
                            ' processed, and the date update and refresh are skipped.
                            concentradorBAL.InsertToHub(row, Project, conCfg, sourceConnectionString, ConcentradorConnectionString)
                        Next
                    End Using
                    End Using
                    ' The process date is stamped and saved under the "ConcentradorCfg" book only
                    ' after every row has been passed on.
                    conCfg.fechaProceso = Now
                    concentradorBAL.Update(conCfg, "ConcentradorCfg")
                    MessageBox.Show("Comprobantes enviados correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Reloads the selected period so dt and the grid show what the business layer
                    ' now reports as unsent.
                    Call InitData(BarEditItemAnio.EditValue, GetMesNumber(BarEditItemMes.EditValue.ToString))
                Else
                    MessageBox.Show("No existen comprobantes Seleccionados por Enviar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Se necesita book de configuración del Concentrador de Facturas.")
            End If
        Catch ex As Exception
            ' Any failure, including opening either connection, is shown as an information box
            ' prefixed with "ButtonItem_ItemClick:".
            MessageBox.Show(String.Format("ButtonItem_ItemClick: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Both variables start as New SqlConnection, so this check passes and Close runs even
            ' when they were never opened.
            If concentradorDatabaseConnection IsNot Nothing AndAlso sourceDatabaseConnection IsNot Nothing Then
                concentradorDatabaseConnection.Close()
                sourceDatabaseConnection.Close()
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Lets other code show progress text; DoEvents makes the caption paint at once.
    ''' </summary>
    Public Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        Application.DoEvents()
    End Sub

#End Region

    ''' <summary>
    ''' Lowercases the name and matches Spanish month names, plus "february" for 2. For example,
    ''' "Marzo" becomes "marzo" and returns 3, and an unknown name returns 0, which is passed on to
    ''' the query as the month.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Dim temp As String = MesName.ToLower
        Select Case temp
            Case "enero"
                Return 1
            Case "febrero", "february"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Replaces the shared table with a fresh query result and adds a Mensaje text column when
    ''' missing, so the send loop can write progress into it. It then binds the table to the grid
    ''' and returns it.
    ''' </summary>
    Public Function InitData(ByVal anio As Integer, ByVal mes As Integer) As DataTable
        Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
        dt = ComprobanteBAL.GetComprobantesNoEnviadosConcentradorTable(anio, mes)
        If Not dt.Columns.Contains("Mensaje") Then
            dt.Columns.Add("Mensaje", Type.GetType("System.String"))
        End If
        FacturasNoEnviadasGridControl.DataSource = dt
        FacturasNoEnviadasGridControl.RefreshDataSource()
        Return dt
    End Function

    Private Sub BarButtonItemBuscar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemBuscar.ItemClick
        ' EditValue is converted to Integer implicitly; a value that cannot convert throws here,
        ' since this handler has no Try.
        Dim anio As Integer = BarEditItemAnio.EditValue
        Dim mes As Integer = GetMesNumber(BarEditItemMes.EditValue.ToString)
        Call InitData(anio, mes)
        ' An empty result only brings up a notice, and the empty table stays bound.
        If dt IsNot Nothing AndAlso dt.Rows.Count = 0 Then
            MessageBox.Show("No existen Factuas Pendientes por Enviar al Proyecto Concentrador WEB.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        FacturasNoEnviadasGridControl.DataSource = dt
        FacturasNoEnviadasGridControl.RefreshDataSource()
    End Sub
End Class
