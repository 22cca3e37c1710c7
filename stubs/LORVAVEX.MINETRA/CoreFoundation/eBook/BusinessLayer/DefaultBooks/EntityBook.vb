' Helper of the LORVAVEX.MINETRA stand-in (no framework type): reads and writes a default book's documents as entity
' objects, a property to the book column of the same name (ColumnOf) and Id to NUM_DOC.
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Friend Module EntityBook
        Private Function Props(t As Type) As IEnumerable(Of PropertyInfo)
            Return t.GetProperties().Where(Function(p) p.CanWrite AndAlso (p.PropertyType.IsPrimitive OrElse p.PropertyType Is GetType(String) OrElse p.PropertyType Is GetType(Decimal) OrElse p.PropertyType Is GetType(Date)))
        End Function

        ' The book column of a property: Id is NUM_DOC; a product's ObjetoImpuesto and Tax are eProduct's ObjetoImp and Impuesto,
        ' the names the parts' product fields and bindings use.
        Private Function ColumnOf(p As PropertyInfo) As String
            If p.Name.Equals("Id", StringComparison.OrdinalIgnoreCase) Then Return "NUM_DOC"
            If p.Name = "Tax" AndAlso p.DeclaringType Is GetType(Global.LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo) Then Return "Impuesto"
            Return If(p.Name = "ObjetoImpuesto", "ObjetoImp", p.Name)
        End Function

        ''' <summary>The documents whose columns equal the filter's non-empty text properties (and Id when given).</summary>
        Friend Function FindBy(Of T As New)(bookName As String, filter As T, connectionString As String) As List(Of T)
            Dim tbl = New CLS_Book(connectionString).GetBook(bookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return New List(Of T)
            Dim cols = Columns(tbl, connectionString)
            Dim where As New List(Of String), values As New List(Of Object)
            For Each p In Props(GetType(T))
                Dim v = p.GetValue(filter)
                Dim col = ColumnOf(p)
                If Not cols.Contains(col) Then Continue For
                If (TypeOf v Is String AndAlso CStr(v) <> "") OrElse (col = "NUM_DOC" AndAlso CInt(v) > 0) Then
                    where.Add(String.Format("[{0}] = @p{1}", col, values.Count))
                    values.Add(v)
                End If
            Next
            Dim sql = String.Format("select * from {0} where NUM_DOC > 0{1}", tbl, String.Concat(where.Select(Function(w) " and " & w)))
            Return Table(sql, connectionString, values.ToArray()).Rows.Cast(Of DataRow)().Select(Function(r) ToEntity(Of T)(r)).ToList()
        End Function

        Friend Function ToEntity(Of T As New)(r As DataRow) As T
            Dim e As New T
            For Each p In Props(GetType(T))
                Dim col = ColumnOf(p)
                If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Continue For
                Try
                    p.SetValue(e, Convert.ChangeType(r(col), p.PropertyType))
                Catch ex As FormatException
                End Try
            Next
            Return e
        End Function

        ''' <summary>Inserts the entity as a new document (Id 0) or updates document Id; returns its NUM_DOC.</summary>
        Friend Function Save(Of T)(bookName As String, info As T, connectionString As String) As Integer
            Dim tbl = New CLS_Book(connectionString).GetBook(bookName).HeaderTableName
            Dim cols = Columns(tbl, connectionString)
            Dim fields = Props(GetType(T)).Where(Function(p) cols.Contains(ColumnOf(p)) AndAlso Not CLS_Book.Reserved(ColumnOf(p))).Select(Function(p) New CLS_FieldValues(ColumnOf(p), p.GetValue(info), TypeOf2(p.PropertyType))).ToList()
            Dim idProp = GetType(T).GetProperty("Id")
            Dim id = If(idProp Is Nothing, 0, CInt(idProp.GetValue(info)))
            If id > 0 Then
                eBOOK.DataLayer.Functions.UpdateinBook(bookName, fields, Nothing, id, connectionString)
                Return id
            End If
            id = eBOOK.DataLayer.Functions.InsertinBook(bookName, fields, Nothing, connectionString)
            If idProp IsNot Nothing Then idProp.SetValue(info, id)
            Return id
        End Function

        Private Function TypeOf2(t As Type) As eBOOK.DataLayer.ModEnums.FieldType
            If t Is GetType(Date) Then Return eBOOK.DataLayer.ModEnums.FieldType.Fecha
            If t Is GetType(Boolean) Then Return eBOOK.DataLayer.ModEnums.FieldType.SiNo
            If t Is GetType(String) Then Return eBOOK.DataLayer.ModEnums.FieldType.Texto
            Return eBOOK.DataLayer.ModEnums.FieldType.Numero
        End Function
        ''' <summary>Writes one column of document id (NUM_DOC).</summary>
        Friend Sub UpdateColumn(bookName As String, id As Integer, column As String, value As Object, connectionString As String)
            Dim tbl = New CLS_Book(connectionString).GetBook(bookName).HeaderTableName
            Exec(String.Format("update {0} set [{1}] = @p0 where NUM_DOC = @p1", tbl, column), connectionString, value, id)
        End Sub
        ''' <summary>The structure of a default book: its header fields are the given names, typed after the entity's properties of
        ''' the same name (text when it has none).</summary>
        Friend Function BookStructure(bookName As String, description As String, assemblyName As String, entity As Type, fieldNames As IEnumerable(Of String)) As CLS_BookStructure
            Dim tpl As New CLS_Template With {.Description = bookName}
            Dim i = 0
            For Each n In fieldNames
                Dim p = entity.GetProperty(n, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                Dim kind = If(p Is Nothing, eBOOK.DataLayer.ModEnums.FieldType.Texto, TypeOf2(p.PropertyType))
                i += 1
                tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = n, .Description = n, .TabIndex = i, .SectionType = "E"c,
                               .FieldType = If(kind = eBOOK.DataLayer.ModEnums.FieldType.Numero, "NUMERO", If(kind = eBOOK.DataLayer.ModEnums.FieldType.Fecha, "FECHA", If(kind = eBOOK.DataLayer.ModEnums.FieldType.SiNo, "SINO", "TEXTO")))})
            Next
            Return New CLS_BookStructure(assemblyName, New EntityObjects.CLS_BookInfo With {.Name = bookName, .Description = description}, description, tpl)
        End Function

        ''' <summary>The entity's simple properties (Id aside), as field names.</summary>
        Friend Function FieldsOf(entity As Type) As IEnumerable(Of String)
            Return Props(entity).Where(Function(p) Not p.Name.Equals("Id", StringComparison.OrdinalIgnoreCase)).Select(Function(p) ColumnOf(p))
        End Function
    End Module
End Namespace
