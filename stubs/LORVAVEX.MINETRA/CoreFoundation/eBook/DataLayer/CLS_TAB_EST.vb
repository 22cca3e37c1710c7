' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST: the helps (lookup lists over a
' book's table) stored in dbTAB_EST.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_TAB_EST
        Public Property ConnectionString As String = ""

        Private Shared ReadOnly Extra() As String = {"TABLA nvarchar(200)", "CODIGO nvarchar(100)", "FILTRO int", "CAMPO3 nvarchar(100)", "CAMPO4 nvarchar(100)",
            "CAMPO5 nvarchar(100)", "CAMPO6 nvarchar(100)", "TITULO1 nvarchar(100)", "TITULO2 nvarchar(100)", "TITULO3 nvarchar(100)",
            "TITULO4 nvarchar(100)", "TITULO5 nvarchar(100)", "TITULO6 nvarchar(100)"}
        Private Shared ReadOnly Cols() As String = {"DESCRIP", "TABLA", "CODIGO", "FILTRO", "CAMPO_CLAVE", "CAMPO_DESC", "CAMPO3", "CAMPO4", "CAMPO5", "CAMPO6",
            "TITULO1", "TITULO2", "TITULO3", "TITULO4", "TITULO5", "TITULO6"}

        ' The catalogue table with the columns a help's six fields and headers need.
        Private Sub Ensure()
            EnsureCatalog(ConnectionString)
            Dim have = Columns("dbTAB_EST", ConnectionString)
            For Each c In Extra
                If Not have.Contains(c.Split(" "c)(0)) Then Exec("alter table dbTAB_EST add " & c & " null", ConnectionString)
            Next
        End Sub

        Private Shared Function Values(h As CLS_TabEstInfo) As Object()
            Return {h.Description, h.TableName, h.Code, h.FilterId, h.Field1, h.Field2, h.Field3, h.Field4, h.Field5, h.Field6,
                    h.Header1, h.Header2, h.Header3, h.Header4, h.Header5, h.Header6}
        End Function

        ''' <summary>The helps matching the criteria's Id, Description, Code and TableName (those given).</summary>
        Public Function FindBy(criteria As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
            Ensure()
            Dim where As New List(Of String), vals As New List(Of Object)
            Dim add = Sub(col As String, v As Object)
                          where.Add(String.Format("{0} = @p{1}", col, vals.Count))
                          vals.Add(v)
                      End Sub
            If criteria.Id > 0 Then add("TAB_ID", criteria.Id)
            If Not String.IsNullOrEmpty(criteria.Description) Then add("DESCRIP", criteria.Description)
            If Not String.IsNullOrEmpty(criteria.Code) Then add("CODIGO", criteria.Code)
            If Not String.IsNullOrEmpty(criteria.TableName) Then add("TABLA", criteria.TableName)
            Dim sql = "select * from dbTAB_EST" & If(where.Count = 0, "", " where " & String.Join(" and ", where)) & " order by TAB_ID"
            Dim s = Function(r As DataRow, c As String) Convert.ToString(r(c))
            Return Table(sql, ConnectionString, vals.ToArray()).Rows.Cast(Of DataRow).Select(Function(r) New CLS_TabEstInfo With {
                .Id = CInt(r("TAB_ID")), .Description = s(r, "DESCRIP"), .TableName = s(r, "TABLA"), .Code = s(r, "CODIGO"),
                .FilterId = If(IsDBNull(r("FILTRO")), 0, CInt(r("FILTRO"))), .Field1 = s(r, "CAMPO_CLAVE"), .Field2 = s(r, "CAMPO_DESC"),
                .Field3 = s(r, "CAMPO3"), .Field4 = s(r, "CAMPO4"), .Field5 = s(r, "CAMPO5"), .Field6 = s(r, "CAMPO6"),
                .Header1 = s(r, "TITULO1"), .Header2 = s(r, "TITULO2"), .Header3 = s(r, "TITULO3"), .Header4 = s(r, "TITULO4"),
                .Header5 = s(r, "TITULO5"), .Header6 = s(r, "TITULO6"), .Status = CLS_TabEstInfo.eStatus.Okey}).ToList()
        End Function

        ''' <summary>The help of this id, Nothing when there is none.</summary>
        Public Function GetHelp(helpId As Integer) As CLS_TabEstInfo
            If helpId <= 0 Then Return Nothing
            Return FindBy(New CLS_TabEstInfo With {.Id = helpId}).FirstOrDefault()
        End Function

        ''' <summary>Stores a new help and returns its id.</summary>
        Public Function Insert(help As CLS_TabEstInfo) As Integer
            Ensure()
            help.Id = NextId("dbTAB_EST", "TAB_ID", ConnectionString)
            Exec(String.Format("insert into dbTAB_EST (TAB_ID, {0}) values (@p0, {1})", String.Join(", ", Cols),
                               String.Join(", ", Cols.Select(Function(c, i) "@p" & (i + 1)))), ConnectionString, {CObj(help.Id)}.Concat(Values(help)).ToArray())
            Return help.Id
        End Function

        ''' <summary>Rewrites the help stored under help.Id; returns the rows changed.</summary>
        Public Function Update(help As CLS_TabEstInfo) As Integer
            Ensure()
            Return Exec(String.Format("update dbTAB_EST set {0} where TAB_ID = @p{1}", String.Join(", ", Cols.Select(Function(c, i) c & " = @p" & i)), Cols.Length),
                        ConnectionString, Values(help).Concat({CObj(help.Id)}).ToArray())
        End Function

        Public Function Delete(helpId As Integer) As Integer
            Ensure()
            Return Exec("delete from dbTAB_EST where TAB_ID = @p0", ConnectionString, helpId)
        End Function
        ''' <summary>The help over the book's header table keyed by fieldName and showing fieldDescription; made when missing.
        ''' Returns its id, 0 when the book does not exist.</summary>
        Public Function GetBindingId(bookName As String, fieldName As String, fieldDescription As String) As Integer
            Dim tbl = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(bookName)
            If tbl = "" Then Return 0
            Dim found = FindBy(New CLS_TabEstInfo With {.TableName = tbl}).FirstOrDefault(Function(h) String.Equals(h.Field1, fieldName, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(h.Field2, fieldDescription, StringComparison.OrdinalIgnoreCase))
            If found IsNot Nothing Then Return found.Id
            Return Insert(New CLS_TabEstInfo With {.Description = bookName, .TableName = tbl, .Field1 = fieldName, .Field2 = fieldDescription, .Header1 = fieldName, .Header2 = fieldDescription})
        End Function
    End Class
End Namespace
