' Reads and writes import log records kept in the "BitacoraImportacion" book. The constructor
' takes the connection string from the global configuration and, when there is one, asks
' CLS_MAESTRA for the book's header table name. Insert and Update turn an entity into a list of
' named, typed field values and pass it to the book layer's InsertinBook and UpdateinBook.
' GetEntityObject() selects every row with a positive NUM_DOC from the header table, and
' GetEntityObject(row) maps one such row back to an entity. The two shared functions only build
' SQL text with a <Bitacora> placeholder and date parameters for a caller to fill in and run.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports System.Data.SqlClient
Imports System.Linq

Namespace DataLayer.Zalrevik


Public Class CLS_BitacoraImportacion_DAL
    ''' <summary>
    ''' Key used both to look up the header table name and to name the target book in InsertinBook
    ''' and UpdateinBook.
    ''' </summary>
    Public Const BookName As String = "BitacoraImportacion"
    ''' <summary>
    ''' Stays empty when no connection string is found, and GetEntityObject() then returns Nothing
    ''' instead of querying.
    ''' </summary>
    Public HeaderTableName As String = String.Empty
    ''' <summary>
    ''' Created only by the constructor and only when a connection string is available; otherwise it
    ''' stays Nothing.
    ''' </summary>
    Public MaestraDAL As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
    Property ConnectionString As String

    Sub New()
        If String.IsNullOrEmpty(ConnectionString) Then
            ' The global value is copied only when it is neither Nothing nor empty, so
            ' ConnectionString can stay empty after construction.
            If Not PROCNASA.GLOBAL.CONFIG.SystemConnectionString Is Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If
        ' MaestraDAL and HeaderTableName are resolved once here. Setting ConnectionString after
        ' construction does not recompute them, though Insert and Update do pick up the new value.
        If Not String.IsNullOrEmpty(ConnectionString) Then
            Me.MaestraDAL = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Me.HeaderTableName = Me.MaestraDAL.GetHeaderTableName(BookName)
        End If
    End Sub

    ''' <summary>
    ''' Returns whatever InsertinBook returns. A null argument or any failure is rethrown as a plain
    ''' Exception whose message is prefixed "Insert :".
    ''' </summary>
    Function Insert(ByVal BitacoraImportacion As CLS_BitacoraImportacion_Info) As Integer
        Try
            If Not BitacoraImportacion Is Nothing Then
                Dim FieldValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With BitacoraImportacion
                    ' CStr formats each Date with the current culture's settings. The DateTime
                    ' field type is what tells the book layer to treat that text as a date.
                    FieldValues.Add(New CLS_FieldValues("FechaEjecucion", CStr(.FechaEjecucion), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("FechaTerminacion", CStr(.FechaTerminacion), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("FechaInicio", CStr(.FechaInicio), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("FechaFin", CStr(.FechaFin), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("FechaCreacion", CStr(.FechaCreacion), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("Archivo", .Archivo, ModEnums.FieldType.String))
                    FieldValues.Add(New CLS_FieldValues("RFCEmpresa", .RFCEmpresa, ModEnums.FieldType.String))
                    FieldValues.Add(New CLS_FieldValues("Mensaje", .Mensaje, ModEnums.FieldType.String))
                    FieldValues.Add(New CLS_FieldValues("Status", .Status, ModEnums.FieldType.String))
                End With
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValues, Nothing, Me.ConnectionString)
            Else
                Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Throw New Exception($"Insert :{ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Sends seven fields, leaving out FechaTerminacion and FechaCreacion, so those columns are not
    ''' written by an update. The row is chosen by the entity's Id.
    ''' </summary>
    Function Update(ByVal BitacoraImportacion As CLS_BitacoraImportacion_Info) As Integer
        Try
            If Not BitacoraImportacion Is Nothing Then
                Dim FieldValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With BitacoraImportacion
                    FieldValues.Add(New CLS_FieldValues("FechaEjecucion", CStr(.FechaEjecucion), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("FechaInicio", CStr(.FechaInicio), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("FechaFin", CStr(.FechaFin), ModEnums.FieldType.DateTime))
                    FieldValues.Add(New CLS_FieldValues("Archivo", .Archivo, ModEnums.FieldType.String))
                    FieldValues.Add(New CLS_FieldValues("RFCEmpresa", .RFCEmpresa, ModEnums.FieldType.String))
                    FieldValues.Add(New CLS_FieldValues("Mensaje", .Mensaje, ModEnums.FieldType.String))
                    FieldValues.Add(New CLS_FieldValues("Status", .Status, ModEnums.FieldType.String))
                End With
                ' Id is the same value that GetEntityObject(row) reads from NUM_DOC, so an entity
                ' loaded from a row can be passed straight back here.
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValues, Nothing, BitacoraImportacion.Id, Me.ConnectionString)
            Else
                Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Throw New Exception($"Update :{ex.Message}")
        End Try
    End Function

    Function GetEntityObject() As DataTable
        Try
            ' HeaderTableName is only set when the constructor had a connection string, so this
            ' check also covers the case where none was configured.
            If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
                Dim Sql As New StringBuilder
                Sql.AppendFormat("SELECT {0},{1},{2},{3},{4},{5},{6},{7},{8} ",
                                 "NUM_DOC",
                                 "FechaEjecucion",
                                 "FechaInicio",
                                 "FechaFin",
                                 "FechaCreacion",
                                 "Archivo",
                                 "RFCEmpresa",
                                 "Mensaje",
                                 "Status")
                ' The table name is inserted as text rather than as a parameter, because SQL
                ' parameters cannot stand for table names.
                Sql.AppendFormat("FROM {0} WHERE {1} > 0", Me.HeaderTableName, "NUM_DOC")
                Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception($"GetEntityObject :{ex.Message}")
        End Try
    End Function

    Public Shared Function GetQueryBitacoraByCreation() As String
        Try
            Dim Sql As New StringBuilder
            Sql.AppendFormat("SELECT {0},{1},{2},{3},{4},{5},{6},{7},{8} ",
                             "NUM_DOC",
                             "FechaEjecucion",
                             "FechaInicio",
                             "FechaFin",
                             "FechaCreacion",
                             "Archivo",
                             "RFCEmpresa",
                             "Mensaje",
                             "Status")
            Sql.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
            ' DateAdd/DateDiff cut @FechaInicio to midnight of its day and move @FechaFin to
            ' midnight of the next day, so a row whose FechaFin falls on that last day is included.
            Sql.AppendFormat("And {0} >= DateAdd(dd, DateDiff(dd, 0, @FechaInicio ),0) ", "FechaInicio")
            ' For example, a @FechaFin of 15:00 on some day is turned into midnight at the start
            ' of the next day. A FechaFin at 23:59 on that day therefore still passes the < test.
            Sql.AppendFormat("And {0} < DateAdd(dd, DateDiff(dd, 0, @FechaFin ),1) ", "FechaFin")
            Return Sql.ToString
        Catch ex As Exception
            Throw New Exception($"GetEntityObject :{ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Returns SQL text with the same column list and placeholder as GetQueryBitacoraByCreation,
    ''' but it filters on FechaEjecucion.
    ''' </summary>
    Public Shared Function GetQueryBitacoraByExecute() As String
        Try
            Dim Sql As New StringBuilder
            Sql.AppendFormat("SELECT {0},{1},{2},{3},{4},{5},{6},{7},{8} ",
                             "NUM_DOC",
                             "FechaEjecucion",
                             "FechaInicio",
                             "FechaFin",
                             "FechaCreacion",
                             "Archivo",
                             "RFCEmpresa",
                             "Mensaje",
                             "Status")
            Sql.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
            ' BETWEEN includes both ends and keeps the times exactly as passed. If @FechaFin is
            ' midnight, executions later that same day are left out. The text ends without a
            ' trailing space, so any clause appended after it needs a leading space.
            Sql.AppendFormat("And {0} BETWEEN @FechaInicio and @FechaFin", "FechaEjecucion")
            Return Sql.ToString
        Catch ex As Exception
            Throw New Exception($"GetEntityObject :{ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Expects the column names produced by the SELECT lists above. A null row returns Nothing
    ''' rather than throwing.
    ''' </summary>
    Function GetEntityObject(row As DataRow) As CLS_BitacoraImportacion_Info
        Try
            If Not row Is Nothing Then
                ' A null NUM_DOC becomes 0, null dates become the default Date, and null strings
                ' become empty. FechaCreacion and FechaTerminacion are not read, so they
                ' keep their defaults. A row without one of the read columns throws, and the error
                ' is rethrown with a "getEntityObject:" prefix.
                Return New CLS_BitacoraImportacion_Info With {
                    .Id = CType(IIf(row("NUM_DOC") Is DBNull.Value, 0, row("NUM_DOC")), Integer),
                    .FechaEjecucion = CType(IIf(row("FechaEjecucion") Is DBNull.Value, Nothing, row("FechaEjecucion")), Date),
                    .FechaInicio = CType(IIf(row("FechaInicio") Is DBNull.Value, Nothing, row("FechaInicio")), Date),
                    .FechaFin = CType(IIf(row("FechaFin") Is DBNull.Value, Nothing, row("FechaFin")), Date),
                    .Archivo = CType(IIf(row("Archivo") Is DBNull.Value, String.Empty, row("Archivo")), String),
                    .RFCEmpresa = CType(IIf(row("RFCEmpresa") Is DBNull.Value, String.Empty, row("RFCEmpresa")), String),
                    .Mensaje = CType(IIf(row("Mensaje") Is DBNull.Value, String.Empty, row("Mensaje")), String),
                    .Status = CType(IIf(row("Status") Is DBNull.Value, String.Empty, row("Status")), String)}
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception($"getEntityObject: {ex.Message}")
        End Try
    End Function

End Class
End Namespace
