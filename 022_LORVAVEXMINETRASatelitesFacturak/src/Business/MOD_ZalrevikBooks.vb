Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Business
    ''' <summary>
    ''' The Zalrevik configuration and catalogue books: their layout (one field per column constant of
    ''' the entity, typed as its property), their default rows and their lookup helps.
    ''' </summary>
    Friend Module MOD_ZalrevikBooks

        ' The column constants of a nested class (DataBaseFieldName, FieldName, FieldNames or Fields) of t.
        Friend Function EntityFields(t As Type) As List(Of KeyValuePair(Of String, String))
            For Each n In {"DataBaseFieldName", "FieldName", "FieldNames", "Fields"}
                Dim nested = t.GetNestedType(n)
                If nested Is Nothing Then Continue For
                Dim consts = nested.GetFields(BindingFlags.Public Or BindingFlags.Static).Where(Function(f) f.IsLiteral AndAlso f.FieldType Is GetType(String)).ToList()
                If consts.Count > 0 Then Return consts.Select(Function(f) New KeyValuePair(Of String, String)(f.Name, CStr(f.GetValue(Nothing)))).ToList()
            Next
            Return New List(Of KeyValuePair(Of String, String))
        End Function

        ' The template type of the entity property Name: NUMERO, FECHA, SINO or TEXTO.
        Private Function FieldType(t As Type, Name As String) As String
            Dim p = t.GetProperty(Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Dim pt = If(p Is Nothing, GetType(String), If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType))
            If pt Is GetType(Date) Then Return "FECHA"
            If pt Is GetType(Boolean) Then Return "SINO"
            If pt.IsPrimitive OrElse pt Is GetType(Decimal) Then Return "NUMERO"
            Return "TEXTO"
        End Function

        Private Sub AddFields(fields As CLS_Template_Field_Collection, t As Type, Section As Char)
            Dim i = 0
            For Each f In EntityFields(t).Where(Function(x) Not x.Value.Equals("NUM_DOC", StringComparison.OrdinalIgnoreCase))
                Dim kind = FieldType(t, f.Key)
                fields.Add(New CLS_Template_Fields With {.FieldName = f.Value, .FieldType = kind, .Description = f.Value, .Documentation = f.Value,
                    .Length = If(kind = "TEXTO", 250, 50), .SectionType = Section, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i})
                i += 1
            Next
        End Sub

        ''' <summary>The book BookName with one field per column of Entity (and of DetailEntity, in its detail section).</summary>
        Friend Function BuildBook(AssemblyName As String, BookName As String, Description As String, Version As String, Entity As Type, Optional DetailEntity As Type = Nothing) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = BookName, .HeaderTableName = BookName, .IsForModule = True, .Description = Description, .Status = CLS_BookInfo.eStatus.Active}
            Dim fields As New CLS_Template_Field_Collection
            AddFields(fields, Entity, "E"c)
            If DetailEntity IsNot Nothing Then
                book.DetailTableName = BookName & "DET"
                AddFields(fields, DetailEntity, "D"c)
            End If
            Return New CLS_BookStructure(AssemblyName, book, Description, New CLS_Template With {.Description = BookName, .Fields = fields, .Version = Version})
        End Function

        ''' <summary>The book's rows meeting Where (a condition on Field = @Value); an empty table while the book does not exist.</summary>
        Friend Function Rows(BookName As String, Field As String, Value As Object) As DataTable
            Dim table = New CLS_MAESTRA().GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(table) Then Return New DataTable
            Dim sql = String.Format("select * from {0} where NUM_DOC > 0{1}", table, If(Field Is Nothing, "", String.Format(" and [{0}] = @Value", Field)))
            Using cn As New SqlClient.SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString), da As New SqlClient.SqlDataAdapter(sql, cn)
                If Field IsNot Nothing Then da.SelectCommand.Parameters.AddWithValue("@Value", If(Value, DBNull.Value))
                Dim dt As New DataTable
                da.Fill(dt)
                Return dt
            End Using
        End Function

        ''' <summary>Adds each row (field name, value pairs) whose KeyField value the book lacks.</summary>
        Friend Sub InsertMissing(BookName As String, KeyField As String, ParamArray Values()() As Object)
            For Each v In Values
                If Rows(BookName, KeyField, v(1)).Rows.Count > 0 Then Continue For
                Dim list As New List(Of CLS_FieldValues)
                For i = 0 To v.Length - 1 Step 2
                    list.Add(New CLS_FieldValues(CStr(v(i)), v(i + 1), If(TypeOf v(i + 1) Is String, ModEnums.FieldType._Char, ModEnums.FieldType._Number)))
                Next
                Functions.InsertinBook(BookName, list, Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Next
        End Sub

        ''' <summary>The help named Description over the book's two columns; created when missing. 0 while the book does not exist.</summary>
        Friend Function GetOrCreateHelp(BookName As String, Description As String, Field1 As String, Field2 As String) As Integer
            Dim bookId = (New CLS_Book).GetId(BookName)
            If bookId <= 0 Then Return 0
            Dim helpDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP
            Dim help As New CLS_TabEstInfo With {.Description = Description}
            Dim found = helpDAL.FindBy(help)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            With help
                .Field1 = Field1
                .Header1 = Field1
                .Field2 = Field2
                .Header2 = Field2
                .Code = String.Format("{0}-{1}", "AF4", bookId)
                .TableName = New CLS_MAESTRA().GetHeaderTableName(BookName)
            End With
            Return helpDAL.Insert(help)
        End Function
    End Module
End Namespace
