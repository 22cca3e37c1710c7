' Helper of the LORVAVEX.MINETRA.CoreFoundation stand-in (no framework type): stores the internal books' entity objects as rows,
' one column per simple property (Id is the key), for the integrator configuration classes.
Imports System.Reflection

Namespace LORVAVEX.MINETRA.CoreFoundation
    Friend Module EntityRows
        Private Function Props(t As Type) As PropertyInfo()
            Return t.GetProperties().Where(Function(p) p.Name <> "Id" AndAlso p.CanWrite AndAlso (p.PropertyType.IsEnum OrElse p.PropertyType.IsPrimitive OrElse p.PropertyType Is GetType(String))).ToArray()
        End Function

        ''' <summary>Creates the table of this entity type (key columns first) when it is missing.</summary>
        Friend Sub Ensure(table As String, t As Type, keys As String, cs As String)
            If TableExists(table, cs) Then Return
            Exec(String.Format("create table {0} ({1}{2})", table, keys, String.Concat(Props(t).Select(Function(p) ", [" & p.Name & "] nvarchar(max) null"))), cs)
        End Sub

        ''' <summary>The rows matching the where clause (values bound to @p0, ...), as entities; Id filled from the Id column when the type has one.</summary>
        Friend Function Load(Of T As New)(table As String, where As String, cs As String, ParamArray values() As Object) As List(Of T)
            Dim r As New List(Of T)
            Dim idProp = GetType(T).GetProperty("Id")
            For Each row As DataRow In BookDb.Table(String.Format("select * from {0} where {1}", table, where), cs, values).Rows
                Dim o As New T
                For Each p In Props(GetType(T))
                    Dim v = row(p.Name)
                    If IsDBNull(v) OrElse (CStr(v) = "" AndAlso p.PropertyType IsNot GetType(String)) Then Continue For
                    p.SetValue(o, If(p.PropertyType.IsEnum, [Enum].Parse(p.PropertyType, CStr(v)), Convert.ChangeType(v, p.PropertyType)))
                Next
                If idProp IsNot Nothing AndAlso row.Table.Columns.Contains("Id") Then idProp.SetValue(o, CInt(row("Id")))
                r.Add(o)
            Next
            Return r
        End Function

        ''' <summary>Inserts the entity with the given key columns and values.</summary>
        Friend Sub Insert(table As String, keys As String, keyValues() As Object, o As Object, cs As String)
            Dim ps = Props(o.GetType())
            Dim values = keyValues.Concat(ps.Select(Function(p) CObj(If(p.GetValue(o), "").ToString()))).ToArray()
            Exec(String.Format("insert into {0} ({1}{2}) values ({3})", table, keys, String.Concat(ps.Select(Function(p) ", [" & p.Name & "]")),
                               String.Join(", ", values.Select(Function(v, i) "@p" & i))), cs, values)
        End Sub

        ''' <summary>Stores the entity under its Id (a new one when 0), replacing the stored row; returns the Id.</summary>
        Friend Function Save(table As String, o As Object, cs As String) As Integer
            Ensure(table, o.GetType(), "Id int not null primary key", cs)
            Dim idProp = o.GetType().GetProperty("Id")
            Dim id = CInt(idProp.GetValue(o))
            If id <= 0 Then id = NextId(table, "Id", cs) : idProp.SetValue(o, id)
            Exec(String.Format("delete from {0} where Id = @p0", table), cs, id)
            Insert(table, "Id", {CObj(id)}, o, cs)
            Return id
        End Function
    End Module
End Namespace
