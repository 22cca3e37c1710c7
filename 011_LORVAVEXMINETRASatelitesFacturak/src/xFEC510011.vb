' Lists invoices not yet sent to the hub for a chosen year and month, and sends them to a remote
' database. Loading fills the status bar and defaults the year and the Spanish month name. The
' search button turns that name into a number and calls InitData, which fills the shared dt table
' and binds it to the grid. The send button needs the header table of the "ConcentradorCfg" book.
' It then loads the hub configuration and looks up the root project through the license service to
' get the remote connection string. Every row of dt goes to InsertToHub, and then the process date
' is stamped and the data reloaded.
Imports DevExpress.XtraBars

Public Class xFEC510011
    Inherits LORVAVEX.MINETRA.WinForms.MinetraBaseXtraForm1

    ''' <summary>
    ''' Keeps no field of its own: the name is stored in, and read back from, the caption of the
    ''' status bar item.
    ''' </summary>
    Public Property FormName As String
        Get
            Return FormNameBarStaticItem.Caption
        End Get
        Set(value As String)
            FormNameBarStaticItem.Caption = value
        End Set
    End Property

    Private Sub MinetraGeneralBarXtraForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Actualizar el nombre, versión y usuario de la forma
        VersionBarStaticItem.Caption = Application.ProductVersion
        ' The user name is shown only when a global user exists and has a non-empty name.
        If LORVAVEX.PROCNASA.GLOBAL.gUsuario IsNot Nothing Then
            If Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Nombre) Then
                UserNameBarStaticItem.Caption = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Nombre
                FormNameBarStaticItem.Caption = FormName
            End If
        End If
        BarEditItemAnio.EditValue = Now.Year
        ' The month name is taken from a Spanish culture so that GetMesNumber matches it under any
        ' regional setting.
        BarEditItemMes.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)
        Me.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        'Cerrar la forma
        Me.Close()
    End Sub

    Private Sub ProyectoBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProyectoBarLargeButtonItem.ItemClick
        Cursor = Cursors.WaitCursor
        Dim sqlConGA As New SqlClient.SqlConnection
        Dim sqlConGB As New SqlClient.SqlConnection
        Try
            ' dt starts as an empty table, so sending before any search stops here; the Return
            ' still runs the Finally block, which restores the cursor.
            If dt IsNot Nothing Then
                If dt.Rows.Count = 0 Then
                    MessageBox.Show("No existen comprobantes Seleccionados por Enviar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
            End If
            Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim oConfig As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oBook.GetBook("ConcentradorCfg")
            Dim tableName As String
            tableName = oConfig.HeaderTableName
            ' Without the header table of the configuration book, nothing is sent and only the
            ' message at the end of this branch is shown.
            If CoreFoundation.eBook.ModFunciones.chkifTableExists(tableName) Then
                Dim BalHub As New BusinessLayer.Interfaces.CLS_ConcentradorBAL
                ' The loaded configuration supplies the root project id used below and carries
                ' fechaProceso, which is saved back under the same book name after sending.
                Dim BalConfig As EntityObjects.Interfaces.CLS_ConcentradorInfo = BalHub.LoadGeneralConfiguracion()
                Dim bal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                Dim o As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                o.LicenseServiceActive()
                Dim BalProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = o.GetProject(BalConfig.idProyectoRaiz)

                ' The remote connection string comes from the project returned by the license
                ' service, while the local one comes from the global configuration.
                Dim ConectionStringRemote As String = bal.GetConnectionStringsObject(BalProject).SystemConnectionString
                Dim ConectionStringLocal As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                sqlConGA = New SqlClient.SqlConnection(ConectionStringLocal)
                sqlConGB = New SqlClient.SqlConnection(ConectionStringRemote)
                sqlConGA.Open()
                sqlConGB.Open()

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim i As Integer = 0
                        Using sqlConGA
                            Using sqlConGB
                                For Each dr As DataRow In dt.Rows
                                    i += 1
                                    ' InitData makes sure the Mensaje column exists, so this write
                                    ' cannot fail on a missing column; with 3 rows, the second
                                    ' pass reads "Enviando Factura 2 de 3".
                                    dr("Mensaje") = $"Enviando Factura {i} de {dt.Rows.Count}"
                                    ProgramMessageBarStaticItem.Caption = $"Enviando Factura {i} de {dt.Rows.Count}"
                                    ' Lets the status bar repaint between rows, since the loop
                                    ' runs on the UI thread.
                                    Application.DoEvents()
                                    ' If this throws, the Catch shows the error, rows already sent
                                    ' stay sent, and the process date below is not updated.
                                    BalHub.InsertToHub(dr, BalProject, BalConfig, ConectionStringLocal, ConectionStringRemote)
                                Next
                            End Using
                        End Using
                        BalConfig.fechaProceso = Now
                        BalHub.Update(BalConfig, "ConcentradorCfg")
                        MessageBox.Show("Comprobantes enviados correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Reloads dt and the grid from the year and month currently chosen in the
                        ' bar.
                        InitData(BarEditItemAnio.EditValue, GetMesNumber(BarEditItemMes.EditValue.ToString))
                    Else
                        MessageBox.Show("No existen comprobantes Seleccionados por Enviar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("Se necesita book de configuración del Concentrador de Facturas.")
            End If
        Catch ex As Exception
            MessageBox.Show($"ButtonItem_ItemClick: {ex.Message}", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Both variables always hold a connection object, opened or not, so they are closed on
            ' every exit path.
            If sqlConGA IsNot Nothing AndAlso sqlConGB IsNot Nothing Then
                sqlConGA.Close()
                sqlConGB.Close()
            End If
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Pumps pending window messages so the new text paints at once during long work.
    ''' </summary>
    Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Matching ignores case through ToLower; a name not listed falls off the end, and the function
    ''' returns the Integer default of 0.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower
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
        End Select
    End Function
    ''' <summary>
    ''' Shared by InitData, the search button and the send button; InitData replaces it with a new
    ''' table on each call.
    ''' </summary>
    Dim dt As New DataTable()
    ''' <summary>
    ''' Adds the Mensaje column only when the returned table lacks it, so calling this again never
    ''' adds a duplicate column.
    ''' </summary>
    Public Function InitData(ByVal anio As Integer, ByVal mes As Integer) As DataTable
        Dim bal As New BusinessLayer.CLS_ComprobanteBAL()
        dt = bal.GetComprobantesNoEnviadosConcentradorTable(anio, mes)
        If Not dt.Columns.Contains("Mensaje") Then
            dt.Columns.Add("Mensaje", Type.GetType("System.String"))
        End If
        FacturasNoEnviadasGridControl.DataSource = dt
        FacturasNoEnviadasGridControl.RefreshDataSource()
        Return dt
    End Function

    Private Sub BarButtonItemBuscar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemBuscar.ItemClick
        ' EditValue is converted implicitly to Integer; it holds the current year from Load until
        ' the user changes it, and "Marzo" becomes 3 in the next line.
        Dim anio As Integer = BarEditItemAnio.EditValue
        Dim mes As Integer = GetMesNumber(BarEditItemMes.EditValue.ToString)
        InitData(anio, mes)
        If dt IsNot Nothing Then
            If dt.Rows.Count = 0 Then
                MessageBox.Show("No existen Factuas Pendientes por Enviar al Proyecto Concentrador WEB.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        FacturasNoEnviadasGridControl.DataSource = dt
        FacturasNoEnviadasGridControl.RefreshDataSource()
    End Sub
End Class
