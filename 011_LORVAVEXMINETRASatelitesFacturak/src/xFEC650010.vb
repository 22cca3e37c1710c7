' Watches an input folder for pairs of invoice files that share a base name and records each
' complete pair through the business layer. On load, the form makes sure the global configuration
' exists and reads the input and output directories from the interface configuration. It then
' shows both directories and points the watcher at the input one. The Iniciar and Detener buttons
' start and stop the watcher. Each created file fires FileCreated, which saves a record once both
' the .dig and the .cpo file of its pair are present.
Imports System.IO

Public Class xFEC650010
    ''' <summary>
    ''' Declared WithEvents so the FileCreated and FileWatchError handlers below attach to it;
    ''' FileCreated also uses it as the lock object around saves.
    ''' </summary>
    Private WithEvents mWATCHER As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FileSystemWatcherBAL
    Private g_ConfiguracionInfo As CLS_ConfiguracionInfo
    Private strConn As String
    Private m_PathIn As String
    Private m_PathOut As String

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
        ' Each step sets this marker, and the error log message carries the last one reached, so a
        ' failure can be traced to its step.
        Dim mVarFlag As String = "0x0000"
        Try
            LogEvent("Se arranca el servicio.", EventLogEntryType.Information)
            mVarFlag = "Flag 0x0001"
            ' The configuration is rebuilt only when it is missing or has a blank system
            ' connection string, so an already loaded configuration is kept as is.
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing OrElse LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString.Trim = "" Then
                LORVAVEX.PROCNASA.GLOBAL.CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")
                With LORVAVEX.PROCNASA.GLOBAL.CONFIG
                    .Read()
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                End With
            End If
            mVarFlag = "Flag 0x0002"
            Dim cls As New CLS_ConfiguracionBAL
            g_ConfiguracionInfo = cls.LoadConfiguracionInterfase()
            mVarFlag = "Flag 0x0003"
            Me.PathIn = g_ConfiguracionInfo.InputDirectory
            Me.PathOut = g_ConfiguracionInfo.OutputDirectory
            ' This string is read after the block above, so the configuration has either just been
            ' read or was already loaded.
            strConn = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Me.txtEntrada.Text = PathIn
            Me.txtSalida.Text = PathOut
            mVarFlag = "Flag 0x0004"

            ' Only the folder is set here; in this form, watching begins only when the Iniciar
            ' button calls StartWatch.
            mWATCHER.FolderToMonitor = PathIn
            Call LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog( _
                String.Format("[Monitoring Path: {0}]", mWATCHER.FolderToMonitor), _
                "Minetra", EventLogEntryType.Information, "Application")
        Catch ex As Exception
            LogEvent(String.Format("[OnStart] : {0} ({1})", ex.Message, mVarFlag), EventLogEntryType.Error)
        End Try
    End Sub

    Private Sub bbtnDetener_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDetener.ItemClick
        mWATCHER.StopWatch()
        Call LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Servicio detenido correctamente", "eFacturasWatcher", EventLogEntryType.Information, "Application")

        Call MessageBox.Show("Servicio detenido correctamente")
    End Sub

    Private Sub bbtnIniciar_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        mWATCHER.StartWatch()

        Call LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Servicio iniciado correctamente.", "eFacturasWatcher", EventLogEntryType.Information, "Application")

        Call MessageBox.Show("Servicio iniciado correctamente.")
    End Sub

    Private Sub mWATCHER_FileCreated(e As System.IO.FileSystemEventArgs) Handles mWATCHER.FileCreated
        Dim mVarFlag As String = "0x0000"
        Try
            mVarFlag = "Flag 0x0001"
            ' The result is joined straight to the base name below, so it must end where a file
            ' name can follow.
            Dim _path As String = LORVAVEX.PROCNASA.Funciones.mod_path_(System.IO.Path.GetDirectoryName(e.FullPath))
            Dim _file As String = System.IO.Path.GetFileNameWithoutExtension(e.Name)
            ' For example, creating either A1.dig or A1.cpo in the watched folder checks for both
            ' A1.dig and A1.cpo in that folder. Any other file named A1 runs the same check.
            Dim _fileEncabezado As String = String.Format("{0}{1}.dig", _path, _file)
            Dim _fileDetalle As String = String.Format("{0}{1}.cpo", _path, _file)

            Dim fic As New System.IO.FileInfo(_fileEncabezado)
            Dim fic1 As New System.IO.FileInfo(_fileDetalle)

            mVarFlag = "Flag 0x0002"
            ' Whichever file of the pair arrives second passes this test; the first one returns
            ' without saving.
            If fic.Exists And fic1.Exists Then
                Dim FileInfo As New CLS_FileInfo
                With FileInfo
                    .FileName = _file
                    .FileEncabezado = _fileEncabezado
                    .FileDetalle = _fileDetalle
                    ' The record starts as unprocessed, with both IDs at zero and the time it was
                    ' detected.
                    .IsProcessed = False
                    .OperationID = 0
                    .ComprobanteID = 0
                    .Fecha = Date.Now
                End With

                mVarFlag = "Flag 0x0003"
                Dim FileInfoBAL As New CLS_FileInfoBAL
                ' The watcher raises each event on a thread of its own, so both events of a pair
                ' copied quickly find both files; one at a time, the second finds the pair saved.
                SyncLock mWATCHER
                    Dim return_ As Integer = FileInfoBAL.Save(FileInfo)
                End SyncLock

                mVarFlag = "Flag 0x0004"
            End If
        Catch ex As Exception
            ' Errors are logged rather than rethrown, so a bad pair does not affect later events.
            LogEvent(String.Format("[mWATCHER_FileCreated] : {0} ({1})", ex.Message, mVarFlag), EventLogEntryType.Error)
        End Try
    End Sub

    Private Sub mWATCHER_FileWatchError(ErrorMsg As String) Handles mWATCHER.FileWatchError
        ' Trim is called on the message, so a null ErrorMsg would throw here.
        LogEvent(String.Format("Ocurrio un error en el objeto mWATCHER ({0}).", ErrorMsg.Trim), EventLogEntryType.Error)
    End Sub

    Private Sub LogEvent(ByVal Mensaje As String, _
            Optional ByVal EventType As System.Diagnostics.EventLogEntryType = System.Diagnostics.EventLogEntryType.Information)
        Using objAuEventLog As New System.Diagnostics.EventLog
            ' Writing needs a registered source, so FacturakService is created in the FacturakLog
            ' log the first time this runs.
            If Not EventLog.SourceExists("FacturakService") Then
                EventLog.CreateEventSource("FacturakService", "FacturakLog")
            End If
            objAuEventLog.Source = "FacturakService"
            objAuEventLog.WriteEntry(Mensaje, EventType)
        End Using
    End Sub

End Class
