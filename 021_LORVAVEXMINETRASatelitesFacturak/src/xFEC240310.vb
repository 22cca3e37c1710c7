' A status-bar form that lists folio series from a business-layer table in a grid, with toolbar
' actions to search, export to Excel, print-preview and refresh the data from a remote folio
' download. On first load it fills the status bar, checks whether the folio table exists, and if
' not runs the update action before binding the grid. The handlers share the bEnableEvents flag as
' a busy guard: each clears it, shows a wait cursor and a status message, and restores all three
' in Finally. This keeps one action from starting while another is running, even though
' SetProgramMessage pumps pending UI events.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class xFEC240310

    ''' <summary>
    ''' Gets or sets the name of the form.
    ''' </summary>
    Public Property FormName As String
        Get
            ' The caption of the status-bar item is the only storage for this value, so reading it
            ' returns whatever was last shown there.
            Return FormNameBarStaticItem.Caption
        End Get
        Set(ByVal value As String)
            FormNameBarStaticItem.Caption = value
        End Set
    End Property

    Private Sub MinetraGeneralBarXtraForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The body runs only while bStart is set, and clears the flag first, so a repeated Load on
        ' the same instance skips initialization.
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                ' Through the FormName setter this puts the form's Name into the status-bar
                ' caption.
                Me.FormName = Me.Name

                Try
                    VersionBarStaticItem.Caption = Application.ProductVersion
                    If Not gUsuario Is Nothing AndAlso Not String.IsNullOrEmpty(gUsuario.Nombre) Then
                        UserNameBarStaticItem.Caption = gUsuario.Nombre
                        ProgramMessageBarStaticItem.Caption = ""
                    End If

                    Dim objBusinessLayer As New CLS_SerieBAL
                    ' When the folio table is missing, bEnableEvents is briefly set True so the
                    ' update handler's own guard lets PerformClick run it. It is then set False
                    ' again so the Finally below is the single place that re-enables events.
                    If Not objBusinessLayer.SatFoliosTableExists Then
                        bEnableEvents = True
                        UpdateBarLargeButtonItem.PerformClick()
                        bEnableEvents = False
                    End If
                    ' Binding happens after the possible update, so a freshly created table is
                    ' what the grid shows.
                    Me.GridControlListadoFolios.DataSource = objBusinessLayer.GetSeriesListadoTable

                Catch ex As Exception
                    MessageBox.Show(String.Format("MinetraGeneralBarXtraForm_Load: {0}", ex.Message))
                Finally
                    ' Finally clears the status text and re-enables events even when loading
                    ' throws, so the toolbar stays usable after an error.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try


            End If
        End If
    End Sub

    Private Sub BarLargeButtonItemSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemActualizar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim dialogResult As DialogResult

        dialogResult = MessageBox.Show("El proceso de actualización tardará pocos minutos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Question)
        If dialogResult = DialogResult.OK Then
            Dim objBusinessLayer As New CLS_SerieBAL
            Dim ApplicationRoot As String = String.Format("{0}\", System.Environment.CurrentDirectory)
            Dim ApplicationDataFolder As String = "eFactTMP\"
            Dim LocalDataFolder As String = ApplicationRoot.Trim & ApplicationDataFolder.Trim
            Dim inputFile As String
            Dim outputFile As String
            If Not Directory.Exists(LocalDataFolder) Then
                Directory.CreateDirectory(LocalDataFolder)
            End If

            '1. Copiamos el archivo del Servidor a la PC
            inputFile = "ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/foliosCFD.txt"
            outputFile = String.Format("{0}FoliosFCD.txt", LocalDataFolder)
            CLS_FTP.DownLoadFile(inputFile, outputFile, "", "")

            Try
                Dim localBRP As New CLS_SerieBAL
                localBRP.CreateFoliosSATDatabaseTables(outputFile)
            Catch ex As Exception
                MessageBox.Show(String.Format("No fue posible cargar la informacion a SQL. El servidor regresó el siguient error: {0}", ex.Message))
                Exit Sub
            Finally
                Me.GridControlListadoFolios.DataSource = objBusinessLayer.GetSeriesListadoTable
            End Try

            MessageBox.Show("Actualización correcta de Folios del SAT.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub FilterBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarLargeButtonItem.ItemClick
        ' Only opens the grid view's search panel over rows already bound; nothing is reloaded
        ' from the database.
        Me.GridView1.ShowFindPanel()
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub ExcelBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExcelBarLargeButtonItem.ItemClick
        ' If another action is in progress the flag is False and the click is ignored silently.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Generando archivo de excel...")
                ' Exports what the grid control holds, so any search filter applied in the view
                ' can affect the output.
                WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.GridControlListadoFolios)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Generando vista preliminar.")
                ' The preview is built from the bound grid, so no extra query is made.
                Me.GridControlListadoFolios.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintPreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub UpdateBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles UpdateBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' The download is refused unless this machine is the configured database server,
                ' checked with the server, user, password and system from CONFIG.
                If CLS_SQL.MachineIsDatabaseServer(CONFIG.Server, CONFIG.Username, CONFIG.Password, CONFIG.DbSystem) Then
                    Dim dialogResult As DialogResult

                    dialogResult = MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Folios dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If dialogResult = DialogResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor
                        SetProgramMessage("Descargando folios del sitio del SAT. Espere un momento por favor...")
                        Dim objBusiness As New CLS_SerieBAL
                        ' The grid is rebound and success reported only when DownloadFoliosFromSAT
                        ' returns True. A False result ends silently and leaves the old data in
                        ' place.
                        If objBusiness.DownloadFoliosFromSAT() Then
                            Me.GridControlListadoFolios.DataSource = objBusiness.GetSeriesListadoTable
                            MessageBox.Show("Consulta de Folios del FTP SAT descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    MessageBox.Show("Esta opción solo puede ejecutarse en el servidor de base de datos.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("UpdateBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Callers set the message before a long blocking step on the UI thread.
    ''' </summary>
    Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        ' DoEvents lets the caption repaint before that work starts. It also lets other queued
        ' clicks run, which is why the handlers check bEnableEvents.
        Application.DoEvents()
    End Sub

    Public Function chkifTableExists(ByVal table_name As String) As Boolean
        ' CONFIG is loaded lazily. It is created and read when it is Nothing or its
        ' SystemConnectionString is blank, although the query below uses CONN_STRING_BOOK.
        If CONFIG Is Nothing OrElse CONFIG.SystemConnectionString.Trim = "" Then
            CONFIG = New CLS_Config99("Lorvavex")
            CONFIG.Read()
        End If

        Try
            ' A Nothing table_name becomes an empty string, and each single quote is doubled so
            ' the name stays inside the literal, e.g. O'Brien becomes 'O''Brien'. The batch
            ' returns 1 or 0, so the result is True only when a table with that name exists.
            If CInt(SqlHelper.ExecuteScalar("if exists(select table_name from information_schema.tables where table_name = '" & If(table_name, "").Replace("'", "''") & "') select 1; else select 0;", CONFIG.CONN_STRING_BOOK)) > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After the message the function falls through without a Return, so Visual Basic
            ' yields False, the default for Boolean.
            MessageBox.Show("Error en la función xFEC240011.chkifTableExists(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
