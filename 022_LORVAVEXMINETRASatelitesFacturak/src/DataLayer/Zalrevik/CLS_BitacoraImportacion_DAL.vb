' Reads and writes the BitacoraImportacion book, which logs import runs. The constructor takes the
' global system connection string and, when one exists, asks CLS_MAESTRA for the physical header
' table name. Insert and Update turn an info entity into a list of named, typed field values and
' pass it to the shared book functions. Reads select the same nine columns; the DataRow overload
' maps one row back to an entity. The two shared methods only build SQL text, which holds a
' "<Bitacora>" placeholder and @FechaInicio/@FechaFin parameters that callers must replace and
' bind.
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Libraries
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik
Imports LORVAVEX.PROCNASA
Imports System.Text

Namespace DataLayer.Zalrevik
''' <summary>
''' Capa de acceso a datos del eLIBRO [BitacoraImportacion]
''' </summary>
Public Class CLS_BitacoraImportacion_DAL
    Public Const BookName As String = "BitacoraImportacion"
    ''' <summary>
    ''' Stays empty unless the constructor found a connection string; the parameterless
    ''' GetEntityObject checks it before building SQL.
    ''' </summary>
    Public HeaderTableName As String = String.Empty

    Public Property ConnectionString As String
    Public MaestraDAL As MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

    Public Sub New()
        If String.IsNullOrEmpty(ConnectionString) Then
            If ([GLOBAL].CONFIG.SystemConnectionString IsNot Nothing) AndAlso
                    (Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End If

        ' Without a global connection string, MaestraDAL stays Nothing and HeaderTableName stays
        ' empty, so the parameterless GetEntityObject returns Nothing.
        If Not String.IsNullOrEmpty(ConnectionString) Then
            MaestraDAL = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
        End If
    End Sub

    ''' <summary>
    ''' Sends nine fields, including FechaTerminacion and FechaCreacion, and returns whatever
    ''' integer Functions.InsertinBook gives back.
    ''' </summary>
    Public Function Insert(ByVal BitacoraImportacion As CLS_BitacoraImportacion_Info) As Integer
        Try
            If BitacoraImportacion IsNot Nothing Then

                Dim FieldValues As New List(Of CLS_FieldValues)
                With BitacoraImportacion
                    FieldValues.Add(New CLS_FieldValues("FechaEjecucion", .FechaEjecucion, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("FechaTerminacion", .FechaTerminacion, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("FechaInicio", .FechaInicio, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("FechaFin", .FechaFin, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("FechaCreacion", .FechaCreacion, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("Archivo", .Archivo, ModEnums.FieldType.TEXT))
                    FieldValues.Add(New CLS_FieldValues("RFCEmpresa", .RFCEmpresa, ModEnums.FieldType.TEXT))
                    FieldValues.Add(New CLS_FieldValues("Mensaje", .Mensaje, ModEnums.FieldType.TEXT))
                    FieldValues.Add(New CLS_FieldValues("Status", .Status, ModEnums.FieldType.TEXT))
                End With

                Return Functions.InsertinBook(BookName,
                                              FieldValues,
                                              Nothing,
                                              ConnectionString)

            End If
            ' Reached only when the argument is Nothing; the Catch below catches this exception
            ' too and wraps it.
            Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
        Catch ex As Exception
            ' Every failure, whether from the book call or the missing-argument throw above, comes
            ' back as a new Exception whose message is prefixed "Insert :". The original exception
            ' is not kept as InnerException.
            Throw New Exception(String.Format("Insert :{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Sends seven fields and leaves out FechaTerminacion and FechaCreacion, which Insert does
    ''' send. The record is chosen by BitacoraImportacion.Id.
    ''' </summary>
    Public Function Update(ByVal BitacoraImportacion As CLS_BitacoraImportacion_Info) As Integer
        Try
            If BitacoraImportacion IsNot Nothing Then

                Dim FieldValues As New List(Of CLS_FieldValues)

                With BitacoraImportacion
                    FieldValues.Add(New CLS_FieldValues("FechaEjecucion", .FechaEjecucion, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("FechaInicio", .FechaInicio, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("FechaFin", .FechaFin, ModEnums.FieldType.DATE_))
                    FieldValues.Add(New CLS_FieldValues("Archivo", .Archivo, ModEnums.FieldType.TEXT))
                    FieldValues.Add(New CLS_FieldValues("RFCEmpresa", .RFCEmpresa, ModEnums.FieldType.TEXT))
                    FieldValues.Add(New CLS_FieldValues("Mensaje", .Mensaje, ModEnums.FieldType.TEXT))
                    FieldValues.Add(New CLS_FieldValues("Status", .Status, ModEnums.FieldType.TEXT))
                End With

                Return Functions.UpdateinBook(BookName,
                                              FieldValues,
                                              Nothing,
                                              BitacoraImportacion.Id,
                                              ConnectionString)

            End If
            Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
        Catch ex As Exception
            ' Wraps any failure with the prefix "Update :", including the throw for a Nothing
            ' argument.
            Throw New Exception(String.Format("Update :{0}", ex.Message))
        End Try
    End Function

    Public Function GetEntityObject() As DataTable
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim sql As New StringBuilder

                ' The nine-element array fills placeholders {0} through {8}. GetEntityObject(row)
                ' expects these same column names.
                sql.AppendFormat("SELECT {0},{1},{2},{3},{4},{5},{6},{7},{8} ", {"NUM_DOC", "FechaEjecucion", "FechaInicio", "FechaFin", "FechaCreacion", "Archivo", "RFCEmpresa", "Mensaje", "Status"})
                ' Only rows whose NUM_DOC is greater than zero are returned.
                sql.AppendFormat("FROM {0} WHERE {1} > 0", HeaderTableName, "NUM_DOC")

                Return DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject :{0}", ex.Message))
        End Try
    End Function
    Public Shared Function GetQueryBitacoraByCreation() As String
        Try
            Dim sql As New StringBuilder

            sql.AppendFormat("SELECT {0},{1},{2},{3},{4},{5},{6},{7},{8} ", {"NUM_DOC", "FechaEjecucion", "FechaInicio", "FechaFin", "FechaCreacion", "Archivo", "RFCEmpresa", "Mensaje", "Status"})
            sql.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
            ' DateAdd(dd, DateDiff(dd, 0, x), 0) cuts the time off the parameter, so @FechaInicio
            ' at 15:30 becomes 00:00 of that day and runs starting earlier that day still match.
            sql.AppendFormat("And {0} >= DateAdd(dd, DateDiff(dd, 0, @FechaInicio ),0) ", "FechaInicio")
            ' The end bound is midnight of the next day, so a run whose FechaFin is 09:00 on the
            ' end day is included.
            sql.AppendFormat("And {0} < DateAdd(dd, DateDiff(dd, 0, @FechaFin ),1) ", "FechaFin")

            Return sql.ToString()
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject :{0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Filters on FechaEjecucion instead of FechaInicio/FechaFin, and returns text with the same
    ''' "&lt;Bitacora&gt;" placeholder.
    ''' </summary>
    Public Shared Function GetQueryBitacoraByExecute() As String
        Try
            Dim sql As New StringBuilder

            sql.AppendFormat("SELECT {0},{1},{2},{3},{4},{5},{6},{7},{8} ", {"NUM_DOC", "FechaEjecucion", "FechaInicio", "FechaFin", "FechaCreacion", "Archivo", "RFCEmpresa", "Mensaje", "Status"})
            sql.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
            ' BETWEEN includes both ends and the parameters are not truncated to whole days. If
            ' @FechaFin is midnight, executions later that same day are left out.
            sql.AppendFormat("And {0} BETWEEN @FechaInicio and @FechaFin", "FechaEjecucion")

            Return sql.ToString()
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject :{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one row from either query or from GetEntityObject(). Every named column must exist in
    ''' the row; a missing column throws, and the error is rethrown with the prefix
    ''' "getEntityObject:".
    ''' </summary>
    Public Function GetEntityObject(ByVal row As DataRow) As CLS_BitacoraImportacion_Info
        Try
            If row IsNot Nothing Then
                Dim BitacoraImportacion As New CLS_BitacoraImportacion_Info
                With BitacoraImportacion
                    ' A DBNull NUM_DOC becomes Id 0. IIf evaluates both branches before choosing
                    ' one, which is harmless here because each branch is a plain value.
                    .Id = CInt(IIf(row("NUM_DOC") IsNot DBNull.Value, row("NUM_DOC"), 0))
                    ' For a DBNull date, CDate(Nothing) gives DateTime.MinValue, so null dates
                    ' come back as MinValue rather than as an empty value.
                    .FechaEjecucion = CDate(IIf(row("FechaEjecucion") IsNot DBNull.Value, row("FechaEjecucion"), Nothing))
                    .FechaInicio = CDate(IIf(row("FechaInicio") IsNot DBNull.Value, row("FechaInicio"), Nothing))
                    .FechaFin = CDate(IIf(row("FechaFin") IsNot DBNull.Value, row("FechaFin"), Nothing))
                    .FechaCreacion = CDate(IIf(row("FechaCreacion") IsNot DBNull.Value, row("FechaCreacion"), Nothing))
                    ' DBNull text columns become String.Empty.
                    .Archivo = CStr(IIf(row("Archivo") IsNot DBNull.Value, row("Archivo"), String.Empty))
                    .RFCEmpresa = CStr(IIf(row("RFCEmpresa") IsNot DBNull.Value, row("RFCEmpresa"), String.Empty))
                    .Mensaje = CStr(IIf(row("Mensaje") IsNot DBNull.Value, row("Mensaje"), String.Empty))
                    .Status = CStr(IIf(row("Status") IsNot DBNull.Value, row("Status"), String.Empty))
                End With
                Return BitacoraImportacion
            End If
            ' A Nothing row yields Nothing rather than an entity with default values.
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("getEntityObject: {0}", ex.Message))
        End Try
    End Function

End Class
End Namespace
