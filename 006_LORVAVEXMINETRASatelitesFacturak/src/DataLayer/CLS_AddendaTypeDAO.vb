' Maps addenda type records between CLS_AddendaTypeInfo objects and the book named by BookName.
' Writes go through the base class's InsertinBook and UpdateinBook helpers. Reads resolve the
' physical table with CLS_MAESTRA.GetHeaderTableName, run a SELECT with
' SqlHelper.ExecuteDatatable, and turn each row into an entity through the private row overload of
' GetEntityObject. Strings placed inside SQL literals first pass through EscapeSql.
' ConnectionString is handed to every data call, so it has to be set before any method is used.
Option Strict Off
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
    Public Class CLS_AddendaTypeDAO : Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Logical book name, not a table name; each read looks up the real header table from it at
        ''' query time.
        ''' </summary>
        Public Const BookName As String = "efact_AddendaType"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sends only code and description, so the num_doc value is never supplied from
        ''' AddendaTypeInfo here. The result is whatever InsertinBook returns.
        ''' </summary>
        Public Function Insert(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As Integer
            Try
                Dim ldoFields As New List(Of CLS_FieldValues)
                'code
                ldoFields.Add(New CLS_FieldValues("code", AddendaTypeInfo.Code))
                'description nvarchar(250),
                ldoFields.Add(New CLS_FieldValues("description", AddendaTypeInfo.Description))

                ' The empty third argument leaves that optional parameter of InsertinBook at its
                ' default.
                Insert = InsertinBook(BookName, ldoFields, , ConnectionString)
            Catch ex As Exception
                ' Any failure is written to the console and rethrown as a new Exception whose
                ' message is prefixed with the class and method name. The original exception is
                ' not attached as the inner exception.
                Dim lsMessage As String = String.Format("CLS_AddendaTypeDAO.Insert: {0}", ex.Message)
                Console.WriteLine(lsMessage)
                Throw New Exception(lsMessage)
            End Try
        End Function

        ''' <summary>
        ''' num_doc is sent as a numeric field, and Id is passed again to UpdateinBook as the key of
        ''' the record to change.
        ''' </summary>
        Public Function Update(AddendaTypeInfo As CLS_AddendaTypeInfo) As Integer
            Try
                Dim ldoFields As New List(Of CLS_FieldValues)
                'num_doc
                ldoFields.Add(New CLS_FieldValues("num_doc", AddendaTypeInfo.Id, ModEnums.FieldType.Numerico))
                'code
                ldoFields.Add(New CLS_FieldValues("code", AddendaTypeInfo.Code))
                'description nvarchar(250),
                ldoFields.Add(New CLS_FieldValues("description", AddendaTypeInfo.Description))

                Update = UpdateinBook(BookName, ldoFields, , AddendaTypeInfo.Id, ConnectionString)
            Catch ex As Exception
                Dim lsMessage As String = String.Format("CLS_AddendaTypeDAO.Update: {0}", ex.Message)
                Console.WriteLine(lsMessage)
                Throw New Exception(lsMessage)
            End Try
        End Function

        ''' <summary>
        ''' A DBNull num_doc becomes 0, and code and description are trimmed. For example, a row
        ''' with num_doc NULL and code " A1 " yields Id 0 and Code "A1".
        ''' </summary>
        Private Function GetEntityObject(ByVal Row As DataRow) As CLS_AddendaTypeInfo
            Try
                GetEntityObject = New CLS_AddendaTypeInfo With
                {
                        .Id = CInt(IIf(Not IsDBNull(Row.Item("num_doc")), Row.Item("num_doc"), 0)),
                        .Code = Row.Item("code").ToString.Trim,
                        .Description = Row.Item("description").ToString.Trim
                }
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when no row matches and uses only the first row otherwise. Id 7 gives
        ''' "select * from &lt;table&gt; where num_doc=7;".
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_AddendaTypeInfo
            Try
                Dim taskManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = taskManager.GetHeaderTableName(BookName)

                Dim Datos As DataTable
                Datos = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1}={2};", TableName, "num_doc", Id), ConnectionString)

                GetEntityObject = Nothing
                If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                    Dim Row As DataRow = Datos.Rows.Item(0)
                    GetEntityObject = GetEntityObject(Row)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The code is quoted after escaping, so O'K becomes 'O''K'. Only the first matching row is
        ''' used, and Nothing is returned when there is none.
        ''' </summary>
        Public Function GetEntityObject(ByVal Code As String) As CLS_AddendaTypeInfo
            Try
                Dim taskManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = taskManager.GetHeaderTableName(BookName)

                Dim Datos As DataTable
                Datos = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1}='{2}';", TableName, "code", EscapeSql(Code)), ConnectionString)

                GetEntityObject = Nothing
                If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                    Dim Row As DataRow = Datos.Rows.Item(0)
                    GetEntityObject = GetEntityObject(Row)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Each property that differs from a freshly constructed CLS_AddendaTypeInfo adds an
        ''' equality condition. Returns Nothing, not an empty list, when the argument is Nothing or
        ''' no row matches.
        ''' </summary>
        Public Function FindBy(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As List(Of CLS_AddendaTypeInfo)
            Dim Entities As List(Of CLS_AddendaTypeInfo) = Nothing
            Try
                If AddendaTypeInfo IsNot Nothing Then
                    Dim EmptyObj As New CLS_AddendaTypeInfo()
                    ' The fixed NUM_DOC>0 condition means rows whose num_doc is zero or negative
                    ' are never returned.
                    Dim Filter As New Text.StringBuilder("where (NUM_DOC>0)")
                    ' With Id 5 and Code "X" left otherwise default, the clause becomes "where
                    ' (NUM_DOC>0) and (num_doc=5) and (code='X')".
                    If AddendaTypeInfo.Id <> EmptyObj.Id Then
                        Filter.Append(String.Format(" and ({0}={1})", "num_doc", AddendaTypeInfo.Id))
                    End If

                    ' The comparison against the default trims and ignores case, but the filter
                    ' itself uses the untrimmed value.
                    If AddendaTypeInfo.Code.Trim.ToUpper <> EmptyObj.Code.Trim.ToUpper Then
                        Filter.Append(String.Format(" and ({0}='{1}')", "code", EscapeSql(AddendaTypeInfo.Code)))
                    End If

                    If AddendaTypeInfo.Description.Trim.ToUpper <> EmptyObj.Description.Trim.ToUpper Then
                        Filter.Append(String.Format(" and ({0}='{1}')", "description", EscapeSql(AddendaTypeInfo.Description)))
                    End If

                    Dim taskManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim TableName As String = taskManager.GetHeaderTableName(BookName)

                    Dim Datos As DataTable
                    Datos = SqlHelper.ExecuteDatatable(String.Format("select * from {0} {1};", TableName, Filter.ToString), ConnectionString)
                    If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                        Entities = New List(Of CLS_AddendaTypeInfo)
                        For Each Row As DataRow In Datos.Rows
                            Entities.Add(GetEntityObject(Row))
                        Next
                        ' FindBy is assigned only on this path, so every other path returns
                        ' Nothing.
                        FindBy = Entities
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Doubles each single quote so the value stays inside a single-quoted SQL literal. A
        ''' Nothing value is returned unchanged.
        ''' </summary>
        Private Shared Function EscapeSql(ByVal Value As String) As String
            If Value Is Nothing Then Return Value
            Return Value.Replace("'", "''")
        End Function
    End Class
End Namespace
