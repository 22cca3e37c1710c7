' Keeps the progress grid of a satellite install or update in shared DataTables and copies every
' step change into a text log. The FillDefault* functions build one row per step in the order of
' the step enums, so the instance methods can reach a step's row at index enum value minus 1.
' Those functions must run before any step-changing call. StatusImageCollection must be set before
' them, because each Estatus cell holds a PNG taken from it by GetImageFromCollection.
' ProcessTable, VerifyTable, the image collection and the log file name are shared, so every
' instance works on the same rows and the same log, while the per-product and per-project
' overloads return fresh tables that the row-indexed methods never touch.
Imports System.Text
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_SatelliteInstaller
Imports DevExpress.Utils
Imports System.IO
Namespace Classes
''' <summary>
''' Mixes instance methods that edit the shared tables with shared builders and log helpers; an
''' instance carries no state of its own, so any instance sees the same rows.
''' </summary>
Public Class CLS_Process
#Region "Enums "
    ''' <summary>
    ''' Enumeración de los pasos de instalación del satélite 
    ''' Nota: Si hay cambios en esta enumeración se debe modificar FillDefaultSteps
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum StepType
        ''' <summary>
        ''' Each value is also the 1-based position of its row in the table built by
        ''' FillDefaultSteps, so SearchSatellite (1) lives at row 0 and DeleteZip (7) at row 6.
        ''' </summary>
        SearchSatellite = 1
        DownloadSatellite = 2
        UnzipSatellite = 3
        MoveFiles = 4
        BackupDB = 5
        CHK = 6
        DeleteZip = 7
        ''' <summary>
        ''' No builder adds a row for Wrong, so passing it to a row-indexed method asks for row 98
        ''' and fails with an index error.
        ''' </summary>
        Wrong = 99
    End Enum

    ''' <summary>
    ''' Row order of FillDefaultStepsUpdate(Boolean, Boolean): ten rows, with KillProcess through
    ''' CompressFiles placed between the download and BackupDB, so DeleteZip ends up at row 9.
    ''' </summary>
    Public Enum StepTypeUpdate
        SearchSatellite = 1
        DownloadSatellite = 2
        KillProcess = 3
        BackupFiles = 4
        CompressFiles = 5
        BackupDB = 6
        UnzipSatellite = 7
        MoveFiles = 8
        CHK = 9
        DeleteZip = 10
        ''' <summary>
        ''' As in StepType, Wrong has no row in any table built here.
        ''' </summary>
        Wrong = 99
    End Enum

    ''' <summary>
    ''' Enumeración de los pasos de verificación de la instalación  del satélite 
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum VerifySteps
        ''' <summary>
        ''' Positions of the rows built by FillDefaultStepsVerify, which adds all five, and by
        ''' FillDefaultVerifyRequirement, which adds only the first four, so Dependence has no row
        ''' in the latter.
        ''' </summary>
        Connection = 1
        PermissionFolder = 2
        AvaliableSpace = 3
        BackupPermission = 4
        Dependence = 5
        ''' <summary>
        ''' No builder adds a row for _Completed, so it cannot be used as a row index.
        ''' </summary>
        _Completed = 99

    End Enum

    ''' <summary>
    ''' Enumeración de los estatus de paso
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum StatusStepType
        ''' <summary>
        ''' GetImageFromCollection uses these values as indexes into StatusImageCollection.Images,
        ''' so the collection has to hold its status images in this order, 0 through 3.
        ''' </summary>
        _Waiting = 0
        _Processing = 1
        _Completed = 2
        _Error = 3
    End Enum
#End Region
#Region "Variables y constantes"
    ''' <summary>
    ''' Names of the columns the builders create; the methods below write the same names as string
    ''' literals, so renaming a column means changing both places.
    ''' </summary>
    Public Class ColumnNames
        Public Const ID As String = "ID"
        Public Const Tarea As String = "Tarea"
        Public Const Estatus As String = "Estatus"
        Public Const Proceso As String = "Proceso"
        Public Const Mensaje As String = "Mensaje"
        Public Const Producto As String = "Producto"
        Public Const Version As String = "Version"
        ''' <summary>
        ''' ProyectoId exists only in the per-project table, and the per-product table's
        ''' StepIndicator column has no constant here.
        ''' </summary>
        Public Const ProyectoId As String = "ProyectoId"
        Public Const NombreLargo As String = "NombreLargo"

    End Class
    ''' <summary>
    ''' File and folder names for the log, downloads and backups, held in shared fields so every
    ''' part of the program reads the same values.
    ''' </summary>
    Public Class PathFiles

        Public Const LogFileName As String = "LogInstall_"
        ''' <summary>
        ''' VB string literals do not treat the backslash as an escape character, so these constants
        ''' hold the doubled backslashes exactly as written.
        ''' </summary>
        Public Const DownloadFolderName As String = "\\_VersionesMinetra\\Downloads\\"
        Public Const BakupFolderName As String = "\\_VersionesMinetra\\VersionAnterior\\BackUp_"
        ''' <summary>
        ''' Constante para leer el archivo de cofiguración   que contiene el path de la publicación.
        ''' </summary>
        ''' <remarks></remarks>
        Public Const LorvavexSys As String = "Lorvavex.sys"

        ''' <summary>
        ''' CreateLogFile, WriteOnLog and ReadLogFile use this field directly, and an empty value is
        ''' what makes a new log name get built.
        ''' </summary>
        Public Shared _LogFullFileName As String
        ''' <summary>
        ''' An instance property over a shared field, so setting it through any PathFiles object
        ''' changes the log path for everyone.
        ''' </summary>
        Public Property LogFullFileName As String
            Get
                Return _LogFullFileName
            End Get
            Set(value As String)
                _LogFullFileName = value

            End Set
        End Property
        ''' <summary>
        ''' The log folder is MainPath followed by \_VersionesMinetra\, so with MainPath "C:\App"
        ''' the log lands in C:\App\_VersionesMinetra\.
        ''' </summary>
        Private Shared _MainPath As String
        ''' <summary>
        ''' Path Principal del manifiesto-- inicio de búsqueda
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property MainPath As String
            Get
                Return _MainPath
            End Get
            Set(value As String)
                _MainPath = value
            End Set
        End Property

        Private Shared _DownloadFullFolderName As String
        ''' <summary>
        ''' Obtiene o Asigna el nombre completo de la carpeta de descarga: XX:\\_VersionesMinetra\\Downloads\\
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property DownloadFullFolderName As String
            Get
                Return _DownloadFullFolderName
            End Get
            Set(value As String)
                _DownloadFullFolderName = value
            End Set
        End Property

        Private Shared _DownloadFullFileName As String
        ''' <summary>
        ''' Obtiene o Asigna el nombre el nombre completo del archivo descargado 
        ''' XX:\\_VersionesMinetra\\Downloads\\miversion.zip
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property DownloadFullFileName As String
            Get
                Return _DownloadFullFileName
            End Get
            Set(value As String)
                _DownloadFullFileName = value
            End Set
        End Property

        Private Shared _BakupFullFolderName As String
        ''' <summary>
        ''' Obtiene o Asigna el nombre del path completo de la carpeta 
        ''' que estará en una nueva carpeta de Backup: _VersionesMinetra\VersionAnterior\BackUp_yyyyMMdd-HHmmss
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property BackupFullFolderName As String
            Get
                Return _BakupFullFolderName
            End Get
            Set(value As String)
                _BakupFullFolderName = value
            End Set
        End Property

        Public Shared _BackupFullFileName As String
        Public Shared Property BackupFullFileName As String
            Get
                Return _BackupFullFileName
            End Get
            Set(value As String)
                _BackupFullFileName = value
            End Set
        End Property

    End Class
#End Region
    ''' <summary>
    ''' Shared step table for the install and update flow; the Fill functions create and clear its
    ''' backing field _ProcessTable, which is the same object the property returns.
    ''' </summary>
    Public Shared Property ProcessTable As DataTable

    ''' <summary>
    ''' Shared table for the pre-install checks, filled by FillDefaultStepsVerify or
    ''' FillDefaultVerifyRequirement; whichever runs later replaces the rows of the other.
    ''' </summary>
    Public Shared Property VerifyTable As DataTable
    ''' <summary>
    ''' Source of the status icons for the one-argument GetImageFromCollection; while it is Nothing,
    ''' every status cell receives Nothing.
    ''' </summary>
    Public Shared Property StatusImageCollection As ImageCollection
    ''' <summary>
    ''' Its ProgramCode and Version become part of the log file name when the name is first built.
    ''' </summary>
    Public Shared Property SatelliteInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo
#Region "Metodos"
    ''' <summary>
    ''' Actualizar la tabla de steps
    ''' </summary>
    ''' <param name="oldStep"></param>
    ''' <param name="NewStep"></param>
    ''' <param name="comment"></param>
    ''' <remarks></remarks>
    Public Sub ChangeStep(oldStep As StepType, StatusOldStep As StatusStepType, NewStep As StepType, comment As String)
        Try
            ProcessTable.Rows(oldStep - 1).BeginEdit()
            ProcessTable.Rows(oldStep - 1).Item("Estatus") = GetImageFromCollection(StatusOldStep)
            ProcessTable.Rows(oldStep - 1).EndEdit()
            ' The log line reads like "[timestamp] Fin de Paso 3 - Descomprimir ZIP", built from
            ' the row's ID and Tarea cells, so the log text follows the table content.
            WriteOnLog(String.Format("[{2}] Fin de Paso {0} - {1} ", ProcessTable.Rows(oldStep - 1).Item("ID").ToString, ProcessTable.Rows(oldStep - 1).Item("Tarea").ToString, DateTime.Now.ToLocalTime()))
            ' Example: the comment "descargando" becomes "[descargando]"; an empty or Nothing
            ' comment stays as it is, so the new step's message ends up empty.
            If Not String.IsNullOrEmpty(comment) Then
                comment = $"[{comment}]"
            End If
            ' Rows are found by enum value minus 1, which relies on the row order set by the Fill
            ' functions.
            ProcessTable.Rows(NewStep - 1).BeginEdit()
            ProcessTable.Rows(NewStep - 1).Item("Estatus") = GetImageFromCollection(StatusStepType._Processing)
            ' The format string uses only argument {1}, so the row's current Mensaje is dropped
            ' and replaced by the bracketed comment; the comparison only skips the write when the
            ' text is already the same.
            If Not ProcessTable.Rows(NewStep - 1).Item("Mensaje") = comment Then
                ProcessTable.Rows(NewStep - 1).Item("Mensaje") = String.Format("{1}", ProcessTable.Rows(NewStep - 1).Item("Mensaje"), comment)
            End If

            ProcessTable.Rows(NewStep - 1).EndEdit()
            WriteOnLog(String.Format("[{2}] Inicia Paso {0} - {1} ", ProcessTable.Rows(NewStep - 1).Item("ID").ToString, ProcessTable.Rows(NewStep - 1).Item("Tarea").ToString, DateTime.Now.ToLocalTime()))
        Catch ex As Exception
            ' Only the message is kept, prefixed with the method name; the original exception is
            ' not attached as the inner exception.
            Throw New Exception($"ChangeStep: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Does the same hand-over on VerifyTable, but the finished check only gets a log line: its
    ''' Estatus and Mensaje stay as they are, and ChangeVerifyStatusStep is the method that sets a
    ''' check's outcome.
    ''' </summary>
    Public Sub ChangeStepVerify(oldStep As VerifySteps, StatusOldStep As VerifySteps, NewStep As VerifySteps, comment As String)
        Try
            ' oldStep 0 means there is no previous check, which lets the first call start
            ' Connection without reaching for row -1.
            If oldStep > 0 Then
                VerifyTable.Rows(oldStep - 1).BeginEdit()
                VerifyTable.Rows(oldStep - 1).EndEdit()
                WriteOnLog(String.Format("[{2}] Fin de Paso {0} - {1} ", VerifyTable.Rows(oldStep - 1).Item("ID").ToString, VerifyTable.Rows(oldStep - 1).Item("Tarea").ToString, DateTime.Now.ToLocalTime()))
            End If

            If Not String.IsNullOrEmpty(comment) Then
                comment = $"[{comment}]"
            End If
            ' The new check shows the processing icon and takes the bracketed comment as its
            ' message, the same way ChangeStep treats its new row.
            VerifyTable.Rows(NewStep - 1).BeginEdit()
            VerifyTable.Rows(NewStep - 1).Item("Estatus") = GetImageFromCollection(StatusStepType._Processing)
            If Not VerifyTable.Rows(NewStep - 1).Item("Mensaje") = comment Then
                VerifyTable.Rows(NewStep - 1).Item("Mensaje") = String.Format("{1}", VerifyTable.Rows(NewStep - 1).Item("Mensaje"), comment)
            End If

            VerifyTable.Rows(NewStep - 1).EndEdit()
            WriteOnLog(String.Format("[{2}] Inicia Paso {0} - {1} ", VerifyTable.Rows(NewStep - 1).Item("ID").ToString, VerifyTable.Rows(NewStep - 1).Item("Tarea").ToString, DateTime.Now.ToLocalTime()))


        Catch ex As Exception
            ' Errors carry the prefix "ChangeStep:", the same prefix that ChangeStep uses.
            Throw New Exception($"ChangeStep: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Records the result of one check: the status icon and the message replace what the row had,
    ''' and the message is also written to the log.
    ''' </summary>
    Public Sub ChangeVerifyStatusStep(_Step As VerifySteps, StatusStep As StatusStepType, msg As String)
        Try
            VerifyTable.Rows(_Step - 1).BeginEdit()
            VerifyTable.Rows(_Step - 1).Item("Estatus") = GetImageFromCollection(StatusStep)
            VerifyTable.Rows(_Step - 1).Item("Mensaje") = msg
            VerifyTable.Rows(_Step - 1).EndEdit()
            WriteOnLog(String.Format("[{2}] Resultado de Paso {0} - {1} : {3} ", VerifyTable.Rows(_Step - 1).Item("ID").ToString, VerifyTable.Rows(_Step - 1).Item("Tarea"), DateTime.Now.ToLocalTime(), msg))
        Catch ex As Exception
            Throw New Exception($"ChangeStatusStep: {ex.Message}")
        End Try

    End Sub


    ''' <summary>
    ''' Sets the final status of one process step without starting another step.
    ''' </summary>
    Public Sub ChangeStatusStep(_Step As StepType, StatusStep As StatusStepType)
        Try
            ProcessTable.Rows(_Step - 1).BeginEdit()
            ProcessTable.Rows(_Step - 1).Item("Estatus") = GetImageFromCollection(StatusStep)
            ProcessTable.Rows(_Step - 1).EndEdit()
            ' IIf evaluates both branches and returns Object; any status other than _Completed
            ' puts INCOMPLETO straight after the closing bracket, giving a line like
            ' "[timestamp]INCOMPLETO Fin de Paso 3 - Descomprimir ZIP".
            WriteOnLog(String.Format("[{2}]{3} Fin de Paso {0} - {1} ", ProcessTable.Rows(_Step - 1).Item("ID").ToString, ProcessTable.Rows(_Step - 1).Item("Tarea"), DateTime.Now.ToLocalTime(), IIf(StatusStep <> StatusStepType._Completed, "INCOMPLETO", String.Empty)))
        Catch ex As Exception
            Throw New Exception($"ChangeStatusStep: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Marks a step as failed: ErrorMessage replaces its message and the error icon is shown. There
    ''' is no Try here, so a bad index or an unfilled table reaches the caller as the original
    ''' exception, without a prefix.
    ''' </summary>
    Public Sub InterruptStep(paso As StepType, ErrorMessage As String)
        ProcessTable.Rows(paso - 1).BeginEdit()
        ProcessTable.Rows(paso - 1).Item("Mensaje") = ErrorMessage
        ProcessTable.Rows(paso - 1).Item("Estatus") = GetImageFromCollection(StatusStepType._Error)
        ProcessTable.Rows(paso - 1).EndEdit()
        WriteOnLog(String.Format("[{3}] INTERRUPCIÓN en paso {0} - {1}. {2} ", ProcessTable.Rows(paso - 1).Item("ID").ToString,
                                 ProcessTable.Rows(paso - 1).Item("Tarea"),
                                 ErrorMessage,
                                 DateTime.Now.ToLocalTime()
                                 ))
    End Sub

    Public Sub SetStepAsCurrent(paso As StepType)
        ' Opens and closes an edit on every ProcessTable row without assigning any column.
        For Each row As DataRow In ProcessTable.Rows
            row.BeginEdit()
            row.EndEdit()
        Next
    End Sub

    ''' <summary>
    ''' Appends to the existing message with one space between. Example: "[descargando]" plus
    ''' "reintento" gives "[descargando] reintento"; an empty message gives " reintento" with a
    ''' leading space.
    ''' </summary>
    Public Sub AddMessageToStep(paso As StepType, ErrorMessage As String)
        ProcessTable.Rows(paso - 1).BeginEdit()
        ProcessTable.Rows(paso - 1).Item("Mensaje") = String.Format("{0} {1}", ProcessTable.Rows(paso - 1).Item("Mensaje").ToString, ErrorMessage)
        ProcessTable.Rows(paso - 1).EndEdit()
    End Sub

    ''' <summary>
    ''' Resets ProcessTable to the seven install steps in StepType order, each waiting at progress 0
    ''' with an empty message, and returns it. The same DataTable object is kept across calls:
    ''' columns are added only the first time, and after that only the rows are cleared and rebuilt.
    ''' </summary>
    Public Shared Function FillDefaultSteps(OnlyUpdateDlls As Boolean, doBackup As Boolean) As DataTable
        Try
            ' _ProcessTable is the backing field of the auto-implemented ProcessTable property,
            ' which VB makes reachable under that name.
            If _ProcessTable Is Nothing Then
                _ProcessTable = New DataTable()
            End If
            If _ProcessTable.Columns.Count = 0 Then
                ' Type.GetType("System.Byte[]") yields the byte array type, so Estatus stores PNG
                ' bytes rather than an Image object.
                _ProcessTable.Columns.Add("ID", Type.GetType("System.Int32"))
                _ProcessTable.Columns.Add("Tarea", Type.GetType("System.String"))
                _ProcessTable.Columns.Add("Estatus", Type.GetType("System.Byte[]"))
                _ProcessTable.Columns.Add("Proceso", Type.GetType("System.Int32"))
                _ProcessTable.Columns.Add("Mensaje", Type.GetType("System.String"))
            End If
            ' Clearing the rows drops any earlier progress, so calling this again restarts every
            ' step at waiting.
            _ProcessTable.Rows.Clear()
            ' Rows are added in enum order; the row-indexed methods depend on each ID being equal
            ' to its position plus 1.
            Dim Mrow As DataRow = _ProcessTable.NewRow

            Mrow("ID") = StepType.SearchSatellite
            Mrow("Tarea") = "Buscar producto"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow

            Mrow("ID") = StepType.DownloadSatellite
            Mrow("Tarea") = "Descargar producto"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepType.UnzipSatellite
            Mrow("Tarea") = "Descomprimir ZIP"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepType.MoveFiles
            Mrow("Tarea") = "Mover a Principal"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty

            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepType.BackupDB
            Mrow("Tarea") = "Respaldar Base de Datos"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty

            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepType.CHK
            Mrow("Tarea") = "Actualizar BD"
            ' With OnlyUpdateDlls the database step starts out done: completed icon, progress 100
            ' and the message "Ya se ha actualizado"; otherwise it waits at 0 like the others. IIf
            ' builds both images either way.
            Mrow("Estatus") = IIf(OnlyUpdateDlls, GetImageFromCollection(StatusStepType._Completed), GetImageFromCollection(StatusStepType._Waiting))
            Mrow("Proceso") = IIf(OnlyUpdateDlls, 100, 0)
            Mrow("Mensaje") = IIf(OnlyUpdateDlls, "Ya se ha actualizado", String.Empty)
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepType.DeleteZip
            Mrow("Tarea") = "Eliminar Zip"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            ' Returns the property, which is the same table just filled.
            Return ProcessTable
        Catch ex As Exception
            Throw New Exception($"FillDefaultSteps: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Performs the same reset as FillDefaultSteps but with the ten StepTypeUpdate rows; both
    ''' functions fill the one shared ProcessTable, so the later call decides which row layout the
    ''' row-indexed methods see.
    ''' </summary>
    Public Shared Function FillDefaultStepsUpdate(OnlyUpdateDlls As Boolean, doBackup As Boolean) As DataTable
        Try
            If _ProcessTable Is Nothing Then
                _ProcessTable = New DataTable()
            End If
            If _ProcessTable.Columns.Count = 0 Then
                _ProcessTable.Columns.Add("ID", Type.GetType("System.Int32"))
                _ProcessTable.Columns.Add("Tarea", Type.GetType("System.String"))
                _ProcessTable.Columns.Add("Estatus", Type.GetType("System.Byte[]"))
                _ProcessTable.Columns.Add("Proceso", Type.GetType("System.Int32"))
                _ProcessTable.Columns.Add("Mensaje", Type.GetType("System.String"))
            End If
            ' Clearing keeps the columns, so a table first built by FillDefaultSteps is reused
            ' here with the same five columns.
            _ProcessTable.Rows.Clear()
            Dim Mrow As DataRow = _ProcessTable.NewRow

            Mrow("ID") = StepTypeUpdate.SearchSatellite
            Mrow("Tarea") = "Buscar producto"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow

            Mrow("ID") = StepTypeUpdate.DownloadSatellite
            Mrow("Tarea") = "Descargar producto"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow

            Mrow("ID") = StepTypeUpdate.KillProcess
            Mrow("Tarea") = "Detener Procesos"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow

            Mrow("ID") = StepTypeUpdate.BackupFiles
            Mrow("Tarea") = "Respaldar archivos de versión actual"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow

            Mrow("ID") = StepTypeUpdate.CompressFiles
            Mrow("Tarea") = "Comprimiendo archivos de versión actual"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepTypeUpdate.BackupDB
            Mrow("Tarea") = "Respaldar Base de Datos"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty

            _ProcessTable.Rows.Add(Mrow)


            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepTypeUpdate.UnzipSatellite
            Mrow("Tarea") = "Descomprimir ZIP"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepTypeUpdate.MoveFiles
            Mrow("Tarea") = "Mover a Principal"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty

            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepTypeUpdate.CHK
            Mrow("Tarea") = "Actualizar BD"
            ' Marks the database step as done in advance when OnlyUpdateDlls is set, the same way
            ' FillDefaultSteps does.
            Mrow("Estatus") = IIf(OnlyUpdateDlls, GetImageFromCollection(StatusStepType._Completed), GetImageFromCollection(StatusStepType._Waiting))
            Mrow("Proceso") = IIf(OnlyUpdateDlls, 100, 0)
            Mrow("Mensaje") = IIf(OnlyUpdateDlls, "Ya se ha actualizado", String.Empty)
            _ProcessTable.Rows.Add(Mrow)

            Mrow = _ProcessTable.NewRow
            Mrow("ID") = StepTypeUpdate.DeleteZip
            Mrow("Tarea") = "Eliminar Zip"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Proceso") = 0
            Mrow("Mensaje") = String.Empty
            _ProcessTable.Rows.Add(Mrow)

            Return ProcessTable
        Catch ex As Exception
            Throw New Exception($"FillDefaultStepsUpdate: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Resets the shared VerifyTable to the five checks in VerifySteps order, each waiting with no
    ''' message; unlike ProcessTable, it has no Proceso column.
    ''' </summary>
    Public Shared Function FillDefaultStepsVerify() As DataTable
        Try
            If _VerifyTable Is Nothing Then
                _VerifyTable = New DataTable()
            End If
            If _VerifyTable.Columns.Count = 0 Then
                VerifyTable.Columns.Add("ID", Type.GetType("System.Int32"))
                VerifyTable.Columns.Add("Tarea", Type.GetType("System.String"))
                VerifyTable.Columns.Add("Estatus", Type.GetType("System.Byte[]"))
                VerifyTable.Columns.Add("Mensaje", Type.GetType("System.String"))

            End If
            ' Only the rows are cleared, so earlier results disappear while the columns and the
            ' table object stay.
            _VerifyTable.Rows.Clear()

            Dim Mrow As DataRow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.Connection
            Mrow("Tarea") = "Coneccion a Internet"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)


            Mrow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.PermissionFolder
            Mrow("Tarea") = "Permisos de disco"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)


            Mrow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.AvaliableSpace
            Mrow("Tarea") = "Espacio Disponible"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)

            Mrow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.BackupPermission
            Mrow("Tarea") = "Respaldo BD"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)

            Mrow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.Dependence
            Mrow("Tarea") = "Depende de otro producto"
            Mrow("Estatus") = GetImageFromCollection(StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)


            Return _VerifyTable
        Catch ex As Exception
            Throw New Exception($"FillDefaultStepsVerify: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Stores the progress value in Proceso without checking its range; the builders start it at 0,
    ''' or at 100 for a database step marked done in advance.
    ''' </summary>
    Public Sub SetProgressToStep(CurrentStep As StepType, ProgressValue As Integer)
        Try
            ProcessTable.Rows(CurrentStep - 1).BeginEdit()
            ProcessTable.Rows(CurrentStep - 1).Item("Proceso") = ProgressValue
            ProcessTable.Rows(CurrentStep - 1).EndEdit()
        Catch ex As Exception
            Throw New Exception($"SetProgressToStep: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the step's message outright, unlike AddMessageToStep, which appends to it.
    ''' </summary>
    Public Sub SetMessageToStep(CurrentStep As StepType, Message As String)
        Try
            ProcessTable.Rows(CurrentStep - 1).BeginEdit()
            ProcessTable.Rows(CurrentStep - 1).Item("Mensaje") = Message
            ProcessTable.Rows(CurrentStep - 1).EndEdit()
        Catch ex As Exception
            Throw New Exception($"SetMessageToStep: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    '''Llena las instrucciones por default -- Con la información antigua, es decir, no hay información de producto 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FillDefaultStepsUpdate(ProductsInfo As List(Of CLS_ProductInfo), StatusImageCollection As ImageCollection) As DataTable
        ' Builds a new, unshared table with eight rows per product, in ProductsInfo order,
        ' covering the file side of an update; the BackupDB and CHK steps are left to the
        ' per-project overload. A Nothing or empty list throws, and the caller receives
        ' "FillDefaultStepsUpdate: No se recibió la lista de productos a actualizar."
        Try

            If ProductsInfo Is Nothing OrElse ProductsInfo.Count <= 0 Then
                Throw New Exception("No se recibió la lista de productos a actualizar.")
            End If

            Dim retDt As New DataTable
            ' retDt was just created, so the columns are always added here.
            If retDt.Columns.Count = 0 Then
                retDt.Columns.Add("StepIndicator", Type.GetType("System.Int32"))   'indicador que identificará el orden de los pasos --iniciando en 1
                retDt.Columns.Add("ID", Type.GetType("System.Int32"))  'indicador del paso tomado StepTypeUpdate
                retDt.Columns.Add("Tarea", Type.GetType("System.String"))
                retDt.Columns.Add("Estatus", Type.GetType("System.Byte[]"))
                retDt.Columns.Add("Proceso", Type.GetType("System.Int32"))
                retDt.Columns.Add("Mensaje", Type.GetType("System.String"))
                retDt.Columns.Add("Producto", Type.GetType("System.String"))
                retDt.Columns.Add("Version", Type.GetType("System.String"))
                retDt.Columns.Add("NombreLargo", Type.GetType("System.String"))
            End If

            ' Example: two products give 16 rows, with StepIndicator running from 1 to 8 for each.
            ' StepIndicator and ID part ways after 5 (StepIndicator 6 is UnzipSatellite with ID 7,
            ' and 8 is DeleteZip with ID 10), so rows here cannot be found by ID minus 1.
            For Each prod As CLS_ProductInfo In ProductsInfo
                ' Name is trimmed and upper-cased and NewVersion is trimmed: Name " sat" with
                ' NewVersion "2.1 " gives "SAT v2.1". A Nothing Name or NewVersion throws, and the
                ' exception is rethrown with the method prefix.
                Dim nombrreLargo As String = $"{prod.Name.Trim.ToUpper} v{prod.NewVersion.Trim}"
                Dim Mrow As DataRow
                'Capturar StepIndicator --
                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 1
                Mrow.Item("ID") = StepTypeUpdate.SearchSatellite
                Mrow.Item("Tarea") = "Buscar Satellite"
                ' Uses the collection passed in, which hides the shared StatusImageCollection
                ' property inside this function.
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)

                'Capturar StepIndicator --
                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 2
                Mrow.Item("ID") = StepTypeUpdate.DownloadSatellite
                Mrow.Item("Tarea") = "Descargar satellite"
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)

                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 3
                Mrow.Item("ID") = StepTypeUpdate.KillProcess
                Mrow.Item("Tarea") = "Detener Procesos"
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)

                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 4
                Mrow.Item("ID") = StepTypeUpdate.BackupFiles
                Mrow.Item("Tarea") = "Respaldando archivos de versión actual"
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)

                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 5
                Mrow.Item("ID") = StepTypeUpdate.CompressFiles
                Mrow.Item("Tarea") = "Comprimiendo archivos de versión actual"
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)

                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 6
                Mrow.Item("ID") = StepTypeUpdate.UnzipSatellite
                Mrow.Item("Tarea") = "Descomprimir ZIP"
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)

                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 7
                Mrow.Item("ID") = StepTypeUpdate.MoveFiles
                Mrow.Item("Tarea") = "Mover a Principal"
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)

                Mrow = retDt.NewRow
                Mrow.Item("StepIndicator") = 8
                Mrow.Item("ID") = StepTypeUpdate.DeleteZip
                Mrow.Item("Tarea") = "Eliminar Zip"
                Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                Mrow.Item("Proceso") = 0
                Mrow.Item("Mensaje") = String.Empty
                Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                Mrow.Item("Version") = prod.NewVersion.Trim
                Mrow.Item("NombreLargo") = nombrreLargo
                retDt.Rows.Add(Mrow)
            Next

            Return retDt

        Catch ex As Exception
            Throw New Exception($"FillDefaultStepsUpdate: {ex.Message}")
        End Try


    End Function

    ''' <summary>
    '''Llena las instrucciones por default -- Contema por proyecto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FillDefaultStepsUpdate(ProjectsList As List(Of CLS_ProjectInfo), StatusImageCollection As ImageCollection) As DataTable
        ' Builds a new table of database steps per project: each project with at least one product
        ' gets one BackupDB row followed by one CHK row per product, all tagged with ProyectoId.
        ' Projects whose product list is Nothing or empty add no rows, so the result can be empty;
        ' a Nothing ProjectsList makes the loop throw, and the exception is rethrown with the
        ' method prefix.
        Try

            Dim retDt As New DataTable
            If retDt.Columns.Count = 0 Then
                retDt.Columns.Add("ID", Type.GetType("System.Int32"))  'indicador del paso tomado StepTypeUpdate
                retDt.Columns.Add("Tarea", Type.GetType("System.String"))
                retDt.Columns.Add("Estatus", Type.GetType("System.Byte[]"))
                retDt.Columns.Add("Proceso", Type.GetType("System.Int32"))
                retDt.Columns.Add("Mensaje", Type.GetType("System.String"))
                retDt.Columns.Add("Producto", Type.GetType("System.String"))
                retDt.Columns.Add("Version", Type.GetType("System.String"))
                retDt.Columns.Add("ProyectoId", Type.GetType("System.Int32"))
                retDt.Columns.Add("NombreLargo", Type.GetType("System.String"))

            End If
            For Each Proy As CLS_ProjectInfo In ProjectsList
                If Not Proy.ProductsListInfo Is Nothing AndAlso Proy.ProductsListInfo.Count > 0 Then
                    ' Example: Id 4 with ConfigurationName "Prod" gives "[4] - Prod", shared by
                    ' the backup row and every product row of that project.
                    Dim nombreLargo As String = $"[{Proy.Id}] - {Proy.ConfigurationName}"
                    Dim Mrow As DataRow

                    Mrow = retDt.NewRow
                    ' The backup row sets no Producto or Version, so those cells stay DBNull.
                    Mrow.Item("ID") = StepTypeUpdate.BackupDB
                    Mrow.Item("Tarea") = "Respaldar bases de datos"
                    Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                    Mrow.Item("Proceso") = 0
                    Mrow.Item("Mensaje") = String.Empty
                    Mrow.Item("ProyectoId") = Proy.Id
                    Mrow.Item("NombreLargo") = nombreLargo
                    retDt.Rows.Add(Mrow)

                    For Each prod As CLS_ProductInfo In Proy.ProductsListInfo

                        Mrow = retDt.NewRow
                        Mrow.Item("ID") = StepTypeUpdate.CHK
                        ' Example: Name "sat" with NewVersion "2.1" gives the task "Actualizar SAT
                        ' v2.1".
                        Mrow.Item("Tarea") = String.Format("Actualizar {0} v{1}", prod.Name.Trim.ToUpper, prod.NewVersion.Trim)
                        Mrow.Item("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                        Mrow.Item("Proceso") = 0
                        Mrow.Item("Mensaje") = String.Empty
                        Mrow.Item("Producto") = prod.Name.Trim.ToUpper
                        Mrow.Item("Version") = prod.NewVersion.Trim
                        Mrow.Item("ProyectoId") = Proy.Id
                        Mrow.Item("NombreLargo") = nombreLargo
                        retDt.Rows.Add(Mrow)

                    Next
                End If

            Next


            Return retDt

        Catch ex As Exception
            Throw New Exception($"FillDefaultStepsUpdate: {ex.Message}")
        End Try


    End Function

    ''' <summary>
    '''Llena las instrucciones por default -- Con la información antigua, es decir, no hay información de producto 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FillDefaultVerifyRequirement() As DataTable
        ' Rebuilds the shared VerifyTable the way FillDefaultStepsVerify does, but with only the
        ' first four checks, so VerifySteps.Dependence points past the last row. With no parameter
        ' of that name here, StatusImageCollection refers to the shared property.
        Try

            If _VerifyTable Is Nothing Then
                _VerifyTable = New DataTable()
            End If
            If _VerifyTable.Columns.Count = 0 Then
                ' VerifyTable and _VerifyTable are the same object: the property and its backing
                ' field.
                VerifyTable.Columns.Add("ID", Type.GetType("System.Int32"))
                VerifyTable.Columns.Add("Tarea", Type.GetType("System.String"))
                VerifyTable.Columns.Add("Estatus", Type.GetType("System.Byte[]"))
                VerifyTable.Columns.Add("Mensaje", Type.GetType("System.String"))

            End If
            _VerifyTable.Rows.Clear()

            Dim Mrow As DataRow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.Connection
            Mrow("Tarea") = "Coneccion a Internet"
            Mrow("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)


            Mrow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.PermissionFolder
            Mrow("Tarea") = "Permisos de disco"
            Mrow("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)


            Mrow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.AvaliableSpace
            Mrow("Tarea") = "Espacio Disponible"
            Mrow("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)


            Mrow = _VerifyTable.NewRow
            Mrow("ID") = VerifySteps.BackupPermission
            Mrow("Tarea") = "Respaldo BD"
            Mrow("Estatus") = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            Mrow("Mensaje") = String.Empty
            _VerifyTable.Rows.Add(Mrow)

            Return _VerifyTable

        Catch ex As Exception
            ' Errors here carry the FillDefaultStepsVerify prefix.
            Throw New Exception($"FillDefaultStepsVerify: {ex.Message}")
        End Try


    End Function

    ''' <summary>
    ''' Sets the log file name once: while _LogFullFileName holds a value, later calls do nothing,
    ''' so one run writes a single log.
    ''' </summary>
    Public Shared Sub CreateLogFile()
        ' Any failure, such as a Nothing SatelliteInfo or a folder that cannot be created, is
        ' swallowed before the assignment and leaves the name empty, so the next WriteOnLog tries
        ' again.
        Try
            If String.IsNullOrEmpty(PathFiles._LogFullFileName) Then
                'Path del archivo log 
                Dim archivo As String = $"{PathFiles.MainPath}\_VersionesMinetra\"
                ' CreateDirectory also succeeds when the folder already exists, and it creates any
                ' missing parent folders.
                IO.Directory.CreateDirectory(archivo)

                ' The name is "LogInstall_" followed by ProgramCode and Version with no separator,
                ' then "-yyyyMMddHHmmss.txt". For example, ProgramCode "SAT" with Version "1.0"
                ' gives LogInstall_SAT1.0-yyyyMMddHHmmss.txt.
                PathFiles._LogFullFileName = $"{archivo}{PathFiles.LogFileName}{_SatelliteInfo.ProgramCode}{_SatelliteInfo.Version}-{DateTime.Now.ToString("yyyyMMddHHmmss")}.txt"

            End If

        Catch ex As Exception
            'no hace nada -- Al viene es solo para monitoreo
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line to the log, first building the log name with the same rule as CreateLogFile
    ''' if no name is set yet.
    ''' </summary>
    Public Shared Sub WriteOnLog(ByVal text As String)
        ' Errors are swallowed, so a logging failure never interrupts the step methods that call
        ' this one.
        Try

            ' Empty or Nothing text writes nothing, not even a blank line.
            If String.IsNullOrEmpty(text) Then
                Return
            End If
            If String.IsNullOrEmpty(PathFiles._LogFullFileName) Then
                'Path del archivo log 
                Dim archivo As String = $"{PathFiles.MainPath}\_VersionesMinetra\"
                If Not IO.Directory.Exists(archivo) Then
                    IO.Directory.CreateDirectory(archivo)
                End If
                PathFiles._LogFullFileName = $"{archivo}{PathFiles.LogFileName}{_SatelliteInfo.ProgramCode}{_SatelliteInfo.Version}-{DateTime.Now.ToString("yyyyMMddHHmmss")}.txt"

            End If
            ' AppendLine adds the line break; File.AppendAllText creates the file on the first
            ' write, appends after that, and opens and closes it on each call.
            Dim sb As New StringBuilder
            sb.AppendLine(text)
            File.AppendAllText(PathFiles._LogFullFileName, sb.ToString)

        Catch ex As Exception
            'no hace nada -- Al viene es solo para monitoreo
        End Try

    End Sub


    ''' <summary>
    ''' Returns the log lines; if reading fails, for example because no name has been built or the
    ''' file does not exist yet, the exception is swallowed and the function returns Nothing.
    ''' </summary>
    Public Shared Function ReadLogFile() As String()
        Try
            Return File.ReadAllLines(PathFiles._LogFullFileName)
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' True only for 8, one past DeleteZip (7), the last StepType row.
    ''' </summary>
    Public Function isFinished(paso As Integer) As Boolean
        If paso = 8 Then
            Return True
        Else

            Return False
        End If

    End Function

    ''' <summary>
    ''' True only for 11, one past DeleteZip (10), the last StepTypeUpdate row.
    ''' </summary>
    Public Function isFinishedUpdate(paso As Integer) As Boolean
        If paso = 11 Then
            Return True
        Else

            Return False
        End If

    End Function

#End Region
#Region "Util"
    ''' <summary>
    ''' Turns the status icon at index StatusStype into PNG bytes for an Estatus cell; a Nothing
    ''' collection or a missing index makes it return Nothing instead of throwing.
    ''' </summary>
    Public Shared Function GetImageFromCollection(StatusStype As StatusStepType) As Byte()
        Try

            Dim ms As New MemoryStream()
            ' The enum value is used directly as the image index, so _Error (3) needs at least
            ' four images in the collection.
            StatusImageCollection.Images(StatusStype).Save(ms, Drawing.Imaging.ImageFormat.Png)

            ' ToArray copies the whole stream whatever its position, so no rewind is needed after
            ' Save.
            Return ms.ToArray
        Catch ex As Exception
            Return Nothing
            'no hace nada 
        End Try
    End Function

    ''' <summary>
    ''' Performs the same conversion with a collection given by the caller; the per-product and
    ''' per-project builders and FillDefaultVerifyRequirement use this form.
    ''' </summary>
    Public Shared Function GetImageFromCollection(StatusImageCollection As ImageCollection, StatusStype As StatusStepType) As Byte()
        Try

            Dim ms As New MemoryStream()
            StatusImageCollection.Images(StatusStype).Save(ms, Drawing.Imaging.ImageFormat.Png)

            Return ms.ToArray
        Catch ex As Exception
            Return Nothing
            'no hace nada 
        End Try
    End Function
#End Region
End Class
End Namespace
