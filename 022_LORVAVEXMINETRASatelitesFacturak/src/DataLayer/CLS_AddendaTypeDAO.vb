' Reads and writes addenda type records kept in the book named by BookName, with CLS_MAESTRA
' mapping that book to its physical header table before each query. Writes go through the base
' class's InsertinBook and UpdateinBook. Reads build SQL text, run it with
' SqlHelper.ExecuteDatatable and turn each DataRow into a CLS_AddendaTypeInfo through the private
' row mapper. Every call uses the ConnectionString inherited from CLS_BaseDataObject. Insert and
' Update print a message prefixed with the method name and throw it again, while the readers throw
' the caught exception unchanged.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
Public Class CLS_AddendaTypeDAO
    Inherits CLS_BaseDataObject
    Public Const BookName As String = "efact_AddendaType"
    Public Function Insert(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As Integer
        Try
            Dim lFieldValues As New List(Of CLS_FieldValues)
            lFieldValues.Add(New CLS_FieldValues("code", AddendaTypeInfo.Code))
            lFieldValues.Add(New CLS_FieldValues("description", AddendaTypeInfo.Description))
            ' num_doc is not sent, and the optional third argument keeps its default; the result
            ' of InsertinBook is returned unchanged.
            Return InsertinBook(BookName, lFieldValues, , ConnectionString)
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaTypeDAO.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            ' Callers get a plain Exception carrying only the prefixed message, with no inner
            ' exception attached.
            Throw New Exception(Message)
        End Try
    End Function
    Public Function Update(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As Integer
        Try
            Dim lFieldValues As New List(Of CLS_FieldValues)
            ' The Id goes in both as the numeric num_doc field and as the record key passed to
            ' UpdateinBook.
            lFieldValues.Add(New CLS_FieldValues("num_doc", CStr(AddendaTypeInfo.Id), FieldType.Numeric))
            lFieldValues.Add(New CLS_FieldValues("code", AddendaTypeInfo.Code))
            lFieldValues.Add(New CLS_FieldValues("description", AddendaTypeInfo.Description))
            Return UpdateinBook(BookName, lFieldValues, , AddendaTypeInfo.Id, ConnectionString)
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaTypeDAO.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
    Private Function GetEntityObject(ByVal Row As DataRow) As CLS_AddendaTypeInfo
        Try
            Dim lAddendaTypeInfo As New CLS_AddendaTypeInfo

            ' A null num_doc becomes Id 0. Code and description are trimmed so that trailing
            ' padding from the database is dropped.
            lAddendaTypeInfo.Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
            lAddendaTypeInfo.Code = Row("code").ToString().Trim()
            lAddendaTypeInfo.Description = Row("description").ToString().Trim()

            Return lAddendaTypeInfo
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_AddendaTypeInfo
        Try
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim VinanteTableName As String = maestra.GetHeaderTableName(BookName)
            ' The Integer Id is written straight into the SQL, so Id 7 gives "select * from
            ' <table> where num_doc=7;".
            Dim sqlstring = String.Format("select * from {0} where {1}={2};", VinanteTableName, "num_doc", Id)
            Dim dt = SqlHelper.ExecuteDatatable(sqlstring, ConnectionString)

            Dim AddendaTypeInfo As CLS_AddendaTypeInfo = Nothing
            ' Only the first matching row is used, and no match returns Nothing.
            If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                Dim oRow = dt.Rows(0)
                AddendaTypeInfo = GetEntityObject(oRow)
            End If
            Return AddendaTypeInfo
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    Public Function GetEntityObject(ByVal Code As String) As CLS_AddendaTypeInfo
        Try
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim VinanteTableName As String = maestra.GetHeaderTableName(BookName)
            ' Single quotes are doubled so that the code stays inside the SQL literal, so O'K
            ' becomes 'O''K'.
            Dim sqlstring = String.Format("select * from {0} where {1}='{2}';", VinanteTableName, "code", Replace(Code, "'", "''"))
            Dim dt = SqlHelper.ExecuteDatatable(sqlstring, ConnectionString)

            Dim AddendaTypeInfo As CLS_AddendaTypeInfo = Nothing
            If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                Dim oRow = dt.Rows(0)
                AddendaTypeInfo = GetEntityObject(oRow)
            End If
            Return AddendaTypeInfo
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    ''' <summary>
    ''' Filters only on fields that differ from a freshly constructed CLS_AddendaTypeInfo. It
    ''' returns Nothing, not an empty list, when the criteria are Nothing or when no row matches.
    ''' </summary>
    Public Function FindBy(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As List(Of CLS_AddendaTypeInfo)
        Dim sb As StringBuilder
        Dim sqlstring As String
        Dim lAddendaTypeInfos As List(Of CLS_AddendaTypeInfo) = Nothing
        Dim dt As DataTable
        Try
            If AddendaTypeInfo IsNot Nothing Then
                Dim DefaultValue As New CLS_AddendaTypeInfo()
                ' The fixed num_doc>0 condition gives every appended " and (...)" clause a WHERE
                ' clause to follow.
                sb = New StringBuilder(String.Format("where (NUM_DOC>0)"))
                If AddendaTypeInfo.Id <> DefaultValue.Id Then
                    sb.Append(String.Format(" and ({0}={1})", "num_doc", AddendaTypeInfo.Id))
                End If
                ' Whether to filter is decided by a trimmed, case-insensitive comparison, but the
                ' SQL uses the code exactly as given, only with its quotes escaped.
                If AddendaTypeInfo.Code.Trim().ToUpper() <> DefaultValue.Code.Trim().ToUpper() Then
                    sb.Append(String.Format(" and ({0}='{1}')", "code", Replace(AddendaTypeInfo.Code, "'", "''")))
                End If

                If Trim(AddendaTypeInfo.Description).ToUpper() <> Trim(DefaultValue.Description).ToUpper() Then
                    sb.Append(String.Format(" and ({0}='{1}')", "description", Replace(AddendaTypeInfo.Description, "'", "''")))
                End If


                Dim maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim VinanteTableName As String = maestra.GetHeaderTableName(BookName)

                ' With only Code "A1" set, this gives "select * from <table> where (NUM_DOC>0) and
                ' (code='A1');".
                sqlstring = String.Format("select * from {0} {1};", VinanteTableName, sb.ToString())
                dt = SqlHelper.ExecuteDatatable(sqlstring, ConnectionString)

                If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                    lAddendaTypeInfos = New List(Of CLS_AddendaTypeInfo)
                    For Each oRow As DataRow In dt.Rows
                        lAddendaTypeInfos.Add(GetEntityObject(oRow))
                    Next
                    Return lAddendaTypeInfos
                End If
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
        ' This line is reached only when the criteria are Nothing or the query returned no rows.
        Return lAddendaTypeInfos
    End Function
End Class
End Namespace
