' Runs a Windows form that watches an input folder for pairs of invoice files and records each
' complete pair for later processing. On load, the form makes sure the shared PROCNASA
' configuration exists, then reads the interface configuration for the input and output
' directories and points the watcher at the input one. The Iniciar and Detener buttons start and
' stop the watcher. When a file appears, the handler looks for the matching .dig and .cpo files
' with the same base name and saves one CLS_FileInfo record once both exist. Failures are written
' to the event log together with a flag naming the last step reached.
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Drawing

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA

Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.Funciones

Public Class xFEC650010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

#Region "private_var"
    ''' <summary>
    ''' Set by Load from CLS_ConfiguracionBAL; its InputDirectory and OutputDirectory feed PathIn,
    ''' PathOut and the watcher folder.
    ''' </summary>
    Private g_ConfiguracionInfo As CLS_ConfiguracionInfo

    ''' <summary>
    ''' Copied from the shared configuration's SystemConnectionString during Load.
    ''' </summary>
    Private strConn As String
    Private m_PathIn As String
    Private m_PathOut As String
#End Region

#Region "controls"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind FileCreated and FileWatchError.
    ''' </summary>
    Private WithEvents mWATCHER As New CLS_FileSystemWatcherBAL

#End Region

    Public Property PathIn() As String
        Get
            Return m_PathIn
        End Get
        Set(ByVal Value As String)
            m_PathIn = Value
        End Set
    End Property

    Public Property PathOut() As String
        Get
            Return m_PathOut
        End Get
        Set(ByVal Value As String)
            m_PathOut = Value
        End Set
    End Property

    Private Sub xFEC650010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lobjConfiguracionBAL As CLS_ConfiguracionBAL
        ' Advanced before each stage so the catch block's log entry shows which stage threw;
        ' "0x0000" means the failure came before the first stage.
        Dim lstrFlagError As String = "0x0000"

        Try

            LogEvent("Se arranca el servicio.")

            '//// Identifica el numero de control inicial.
            lstrFlagError = "Flag 0x0001"

            ' The shared configuration is rebuilt only when it is missing or its system connection
            ' string is blank, so a configuration that is already loaded is kept.
            If PROCNASA.GLOBAL.CONFIG Is Nothing OrElse PROCNASA.GLOBAL.CONFIG.SystemConnectionString.Trim = "" Then

                PROCNASA.GLOBAL.CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")

                With PROCNASA.GLOBAL.CONFIG
                    ' Read runs first so the three CONN_STRING values are copied from the
                    ' connection strings it has just loaded.
                    .Read()
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                End With

            End If

            lstrFlagError = "Flag 0x0002"

            lobjConfiguracionBAL = New CLS_ConfiguracionBAL()

            ' If this load fails, the catch below logs flag 0x0002, and the paths and watcher
            ' folder are left unset.
            g_ConfiguracionInfo = lobjConfiguracionBAL.LoadConfiguracionInterfase()

            lstrFlagError = "Flag 0x0003"

            PathIn = g_ConfiguracionInfo.InputDirectory
            PathOut = g_ConfiguracionInfo.OutputDirectory

            strConn = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

            txtEntrada.Text = PathIn
            txtSalida.Text = PathOut

            lstrFlagError = "Flag 0x0004"

            ' Only sets the folder. Monitoring does not begin until bbtnIniciar calls StartWatch.
            mWATCHER.FolderToMonitor = PathIn

            ' Writes under the "Minetra" source, while LogEvent writes under "FacturakService".
            CLS_EventLog.WriteToEventLog(String.Format("[Monitoring Path: {0}]", mWATCHER.FolderToMonitor), "Minetra", EventLogEntryType.Information, "Application")

        Catch lobjExcept As Exception
            LogEvent(String.Format("[OnStart] : {0} ({1})", lobjExcept.Message, lstrFlagError), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the watcher, so files created afterwards raise no FileCreated event and get no record.
    ''' </summary>
    Private Sub bbtnDetener_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDetener.ItemClick
        mWATCHER.StopWatch()
        CLS_EventLog.WriteToEventLog("Servicio detenido correctamente", "eFacturasWatcher", EventLogEntryType.Information, "Application")
        MessageBox.Show("Servicio detenido correctamente")
    End Sub


    Private Sub bbtnIniciar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        mWATCHER.StartWatch()
        CLS_EventLog.WriteToEventLog("Servicio iniciado correctamente.", "eFacturasWatcher", EventLogEntryType.Information, "Application")
        MessageBox.Show("Servicio iniciado correctamente.")
    End Sub

    Private Sub mWATCHER_FileCreated(ByVal e As System.IO.FileSystemEventArgs) Handles mWATCHER.FileCreated
        Dim strPath As String
        Dim strFile As String
        Dim fileEncabezado As String
        Dim fileDetalle As String
        Dim infoEncabezado As FileInfo
        Dim infoDetalle As FileInfo
        Dim objFile As CLS_FileInfo
        Dim lstrFlagError As String = "0x0000"

        Try
            '//// Identifica el numero de control inicial.
            lstrFlagError = "Flag 0x0001"

            ' Runs for whichever file of the pair arrives, so the second arrival finds both present,
            ' and so does the first when both are copied quickly. For example, "INV01.cpo" gives
            ' strFile "INV01", then checks "INV01.dig" and "INV01.cpo".
            strPath = PROCNASA.Funciones.mod_path_(Path.GetDirectoryName(e.FullPath))
            strFile = Path.GetFileNameWithoutExtension(e.Name)

            ' Both names are built from the same base name, whatever the extension of the file
            ' that triggered the event.
            fileEncabezado = String.Format("{0}{1}.dig", strPath, strFile)
            fileDetalle = String.Format("{0}{1}.cpo", strPath, strFile)

            infoEncabezado = New FileInfo(fileEncabezado)
            infoDetalle = New FileInfo(fileDetalle)

            lstrFlagError = "Flag 0x0002"
            '//// Se inicia el ingreso.
            If infoEncabezado.Exists And infoDetalle.Exists Then

                objFile = New CLS_FileInfo
                objFile.FileName = strFile
                objFile.FileEncabezado = fileEncabezado
                objFile.FileDetalle = fileDetalle
                ' A new record starts unprocessed, with zero operation and comprobante IDs, and is
                ' stamped with the local time of detection.
                objFile.IsProcessed = False
                objFile.OperationID = 0
                objFile.ComprobanteID = 0
                objFile.Fecha = Date.Now

                lstrFlagError = "Flag 0x0003"

                ' The watcher raises each event on a thread of its own, so both events of a pair
                ' copied quickly find both files; one at a time, the second finds the pair saved.
                SyncLock mWATCHER
                    With New CLS_FileInfoBAL
                        .Save(objFile)
                    End With
                End SyncLock

                lstrFlagError = "Flag 0x0004"

            End If

        Catch lobjExcept As Exception
            ' Errors are logged and swallowed, so one bad pair does not stop the handler from
            ' running for later files.
            LogEvent(String.Format("[mWATCHER_FileCreated] : {0} ({1})", lobjExcept.Message, lstrFlagError), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Errors from the watcher are only logged here. The watcher is not restarted.
    ''' </summary>
    Private Sub mWATCHER_FileWatchError(ByVal ErrorMsg As String) Handles mWATCHER.FileWatchError
        LogEvent(String.Format("Ocurrio un error en el objeto mWATCHER ({0}).", ErrorMsg.Trim()), EventLogEntryType.Error)
    End Sub

    ''' <summary>
    ''' Registers the "FacturakService" source under the "FacturakLog" log if it is not there yet,
    ''' then writes the entry. Disposing the EventLog through Using releases its handle after each
    ''' write.
    ''' </summary>
    Private Sub LogEvent(ByVal Mensaje As String, Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information)

        Using objEventLog As New EventLog()

            If Not EventLog.SourceExists("FacturakService") Then
                EventLog.CreateEventSource("FacturakService", "FacturakLog")
            End If

            objEventLog.Source = "FacturakService"
            objEventLog.WriteEntry(Mensaje, EventType)
        End Using

    End Sub

End Class
