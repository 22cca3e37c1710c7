' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL:
' the programs' variables, kept by (program, section, name) as rows of dbProjectVariables.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_ProjectVariableBAL
        Private Const TableName As String = "dbProjectVariables"
        Public Property ConnectionString As String = ""

        Private Sub EnsureTable()
            If Not TableExists(TableName, ConnectionString) Then Exec("create table " & TableName & " (Id int not null primary key, ProgramName nvarchar(100), SectionName nvarchar(100), VariableName nvarchar(100), ValueType nvarchar(20), FechaValue datetime null, NumeroValue decimal(18,4) null)", ConnectionString)
        End Sub

        ''' <summary>The variable, Nothing when it was never saved.</summary>
        Public Function GetProjectVariable(programName As String, sectionName As String, variableName As String) As CLS_ProjectVariableInfo
            EnsureTable()
            Dim t = Table("select * from " & TableName & " where ProgramName = @p0 and SectionName = @p1 and VariableName = @p2", ConnectionString, programName, sectionName, variableName)
            If t.Rows.Count = 0 Then Return Nothing
            Dim r = t.Rows(0)
            Return New CLS_ProjectVariableInfo With {.Id = CInt(r("Id")), .ProgramName = CStr(r("ProgramName")), .SectionName = CStr(r("SectionName")),
                .VariableName = CStr(r("VariableName")), .ValueType = If(IsDBNull(r("ValueType")), "", CStr(r("ValueType"))),
                .FechaValue = If(IsDBNull(r("FechaValue")), Nothing, CDate(r("FechaValue"))), .NumeroValue = If(IsDBNull(r("NumeroValue")), 0D, CDec(r("NumeroValue")))}
        End Function

        ''' <summary>Stores the variable (new when its Id is 0); returns its id.</summary>
        Public Function Save(info As CLS_ProjectVariableInfo) As Integer
            EnsureTable()
            If info.Id <= 0 Then info.Id = NextId(TableName, "Id", ConnectionString)
            Exec("delete from " & TableName & " where Id = @p0", ConnectionString, info.Id)
            Exec("insert into " & TableName & " (Id, ProgramName, SectionName, VariableName, ValueType, FechaValue, NumeroValue) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                 ConnectionString, info.Id, info.ProgramName, info.SectionName, info.VariableName, info.ValueType,
                 If(info.FechaValue = Nothing, DBNull.Value, CObj(info.FechaValue)), info.NumeroValue)
            Return info.Id
        End Function
    End Class
End Namespace
