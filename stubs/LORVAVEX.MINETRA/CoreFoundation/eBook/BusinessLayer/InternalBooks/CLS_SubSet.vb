' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet: the subsets
' (configured views over a book or report) stored in dbSUBSET with their processes in dbSUBSET_PROC.
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_SubSet
        Public Property ConnectionString As String = ""

        ' Every simple property of the entity is one column of the same name.
        Private Shared Function Props(t As Type) As PropertyInfo()
            Return t.GetProperties().Where(Function(p) p.Name <> "Id" AndAlso p.CanWrite AndAlso (p.PropertyType.IsEnum OrElse p.PropertyType.IsPrimitive OrElse p.PropertyType Is GetType(String))).ToArray()
        End Function

        Private Sub Ensure()
            EnsureCatalog(ConnectionString)
            For Each t In {Tuple.Create("dbSUBSET", GetType(CLS_SubsetInfo), "ID_SUBSET int not null primary key"),
                           Tuple.Create("dbSUBSET_PROC", GetType(CLS_SubsetProcessInfo), "ID_SUBSET int not null, ORDEN int not null")}
                If TableExists(t.Item1, ConnectionString) Then Continue For
                Exec(String.Format("create table {0} ({1}{2})", t.Item1, t.Item3, String.Concat(Props(t.Item2).Select(Function(p) ", [" & p.Name & "] nvarchar(1000) null"))), ConnectionString)
            Next
        End Sub

        Private Shared Function Fill(Of T As New)(r As DataRow) As T
            Dim o As New T
            For Each p In Props(GetType(T))
                Dim v = r(p.Name)
                If IsDBNull(v) Then Continue For
                p.SetValue(o, If(p.PropertyType.IsEnum, [Enum].Parse(p.PropertyType, CStr(v)), Convert.ChangeType(v, p.PropertyType)))
            Next
            Return o
        End Function

        ''' <summary>The subset of this code with its processes; Nothing when there is none.</summary>
        Public Function GetSubSetConfiguration(code As String) As CLS_SubsetInfo
            Ensure()
            Dim t = Table("select * from dbSUBSET where Code = @p0 order by ID_SUBSET", ConnectionString, code)
            If t.Rows.Count = 0 Then Return Nothing
            Dim info = Fill(Of CLS_SubsetInfo)(t.Rows(0))
            info.Id = CInt(t.Rows(0)("ID_SUBSET"))
            info.Processes = Table("select * from dbSUBSET_PROC where ID_SUBSET = @p0 order by ORDEN", ConnectionString, info.Id).Rows.Cast(Of DataRow).Select(Function(r) Fill(Of CLS_SubsetProcessInfo)(r)).ToList()
            Return info
        End Function

        ''' <summary>The subset of this id with its processes; Nothing when there is none.</summary>
        Public Function GetSubSetConfiguration(subsetId As Integer) As CLS_SubsetInfo
            Ensure()
            Dim t = Table("select * from dbSUBSET where ID_SUBSET = @p0", ConnectionString, subsetId)
            If t.Rows.Count = 0 Then Return Nothing
            Dim info = Fill(Of CLS_SubsetInfo)(t.Rows(0))
            info.Id = subsetId
            info.Processes = GetSubsetProcessList(subsetId)
            Return info
        End Function

        ''' <summary>The subset's processes, in order.</summary>
        Public Function GetSubsetProcessList(subsetId As Integer) As List(Of CLS_SubsetProcessInfo)
            Ensure()
            Return Table("select * from dbSUBSET_PROC where ID_SUBSET = @p0 order by ORDEN", ConnectionString, subsetId).Rows.Cast(Of DataRow).Select(Function(r) Fill(Of CLS_SubsetProcessInfo)(r)).ToList()
        End Function

        ''' <summary>Stores the subset (new when its Id is 0, else rewritten) with its processes; returns its id.</summary>
        Public Function Save(info As CLS_SubsetInfo) As Integer
            Ensure()
            If info.Id <= 0 Then info.Id = NextId("dbSUBSET", "ID_SUBSET", ConnectionString)
            Exec("delete from dbSUBSET where ID_SUBSET = @p0", ConnectionString, info.Id)
            Exec("delete from dbSUBSET_PROC where ID_SUBSET = @p0", ConnectionString, info.Id)
            Insert("dbSUBSET", "ID_SUBSET", {CObj(info.Id)}, info)
            For i = 0 To info.Processes.Count - 1
                Insert("dbSUBSET_PROC", "ID_SUBSET, ORDEN", {CObj(info.Id), CObj(i)}, info.Processes(i))
            Next
            Return info.Id
        End Function

        Private Sub Insert(table As String, keys As String, keyValues() As Object, o As Object)
            Dim ps = Props(o.GetType())
            Dim values = keyValues.Concat(ps.Select(Function(p) If(p.GetValue(o), CObj(DBNull.Value)).ToString())).ToArray()
            Exec(String.Format("insert into {0} ({1}{2}) values ({3})", table, keys, String.Concat(ps.Select(Function(p) ", [" & p.Name & "]")),
                               String.Join(", ", values.Select(Function(v, i) "@p" & i))), ConnectionString, values)
        End Sub
    End Class
End Namespace
