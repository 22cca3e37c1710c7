' Stands in for the maker's framework module LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions (writes rows into books).
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Module Functions
        Public Function GetHeaderTableName(book As Object, Optional connectionString As String = "") As String
            Dim m As New CLS_MAESTRA With {.ConnectionString = connectionString}
            Return If(TypeOf book Is String, m.GetHeaderTableName(CStr(book)), m.GetHeaderTableName(CInt(book)))
        End Function

        Public Function GetDetailTableName(book As Object, Optional connectionString As String = "") As String
            Dim m As New CLS_MAESTRA With {.ConnectionString = connectionString}
            Return If(TypeOf book Is String, m.GetDetailTableName(CStr(book)), m.GetDetailTableName(CInt(book)))
        End Function

        Private Function BookOf(book As Object, connectionString As String) As EntityObjects.CLS_BookInfo
            Dim b As New CLS_Book(connectionString)
            Dim info = If(TypeOf book Is String, b.GetBook(CStr(book)), b.GetBook(CInt(book)))
            If info Is Nothing Then Throw New Exception(String.Format("No existe el libro {0}.", book))
            Return info
        End Function

        ''' <summary>Inserts a document (header and detail rows) into the book; its NUM_DOC is its key unless the fields give one. Returns the NUM_DOC.</summary>
        Public Function InsertinBook(book As Object, header As List(Of CLS_FieldValues), Optional details As List(Of List(Of CLS_FieldValues)) = Nothing, Optional connectionString As String = "") As Integer
            Dim info = BookOf(book, connectionString)
            Dim given = header.FirstOrDefault(Function(f) f.FieldName.Equals("num_doc", StringComparison.OrdinalIgnoreCase))
            Dim fields = header.Where(Function(f) Not CLS_Book.Reserved(f.FieldName)).ToList()
            Dim user = If(CoreFoundation.Common.CurrentUser.Login(), "")
            Dim key = InsertRow(info.HeaderTableName, {"CVE_BLOQ", "USUARIO", "FECHA", "FHA_ALTA"}, {CObj(info.Id), CObj(user), CObj(Now), CObj(Now)}, fields, connectionString)
            Dim id = If(given Is Nothing, key, CInt(given.Value))
            Exec(String.Format("update {0} set NUM_DOC = @p0 where CVE_ENC = @p1", info.HeaderTableName), connectionString, id, key)
            WriteDetails(info, key, id, details, connectionString)
            Exec("update dbCONF_BLOQ set FOL_ACT = @p0 where CVE_BLOQ = @p1 and (FOL_ACT is null or FOL_ACT <= @p2)", connectionString, id + 1, info.Id, id)
            Return id
        End Function

        ''' <summary>Updates the header fields of document NUM_DOC = id; detail rows, when given, replace the stored ones. Returns the rows changed.</summary>
        Public Function UpdateinBook(book As Object, header As List(Of CLS_FieldValues), Optional details As List(Of List(Of CLS_FieldValues)) = Nothing, Optional id As Long = 0, Optional connectionString As String = "") As Integer
            Dim info = BookOf(book, connectionString)
            Dim fields = header.Where(Function(f) Not CLS_Book.Reserved(f.FieldName)).ToList()
            Dim n = 1
            If fields.Count > 0 Then
                Dim sets = String.Join(", ", fields.Select(Function(f, i) String.Format("[{0}] = @p{1}", f.FieldName, i)))
                Dim values = fields.Select(Function(f) ToDb(f)).Concat({CObj(id)}).ToArray()
                n = Exec(String.Format("update {0} set {1} where NUM_DOC = @p{2}", info.HeaderTableName, sets, fields.Count), connectionString, values)
            End If
            If details IsNot Nothing Then
                Dim key = Scalar(String.Format("select max(CVE_ENC) from {0} where NUM_DOC = @p0", info.HeaderTableName), connectionString, id)
                If key IsNot Nothing AndAlso Not IsDBNull(key) Then
                    Exec(String.Format("delete from {0} where CVE_ENC = @p0", info.DetailTableName), connectionString, key)
                    WriteDetails(info, CInt(key), CInt(id), details, connectionString)
                End If
            End If
            Return n
        End Function

        Private Sub WriteDetails(info As EntityObjects.CLS_BookInfo, key As Integer, id As Integer, details As List(Of List(Of CLS_FieldValues)), connectionString As String)
            If details Is Nothing Then Return
            Dim ren = 0
            For Each row In details
                ren += 1
                InsertRow(info.DetailTableName, {"CVE_ENC", "NUM_DOC", "RENGLON"}, {CObj(key), CObj(id), CObj(ren)},
                          row.Where(Function(f) Not CLS_Book.Reserved(f.FieldName)).ToList(), connectionString)
            Next
        End Sub

        ' Inserts one row and returns its identity key.
        Private Function InsertRow(tableName As String, keys() As String, keyValues() As Object, fields As List(Of CLS_FieldValues), connectionString As String) As Integer
            Dim names = keys.Concat(fields.Select(Function(f) "[" & f.FieldName & "]")).ToList()
            Dim values = keyValues.Concat(fields.Select(Function(f) ToDb(f))).ToArray()
            Return CInt(Scalar(String.Format("insert into {0} ({1}) values ({2}); select cast(scope_identity() as int)", tableName, String.Join(", ", names),
                                             String.Join(", ", names.Select(Function(x, i) "@p" & i))), connectionString, values))
        End Function

        ' A value as the column of its field type takes it.
        Private Function ToDb(f As CLS_FieldValues) As Object
            Dim v = f.Value
            If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
            Select Case f.FieldType
                Case ModEnums.FieldType.Fecha
                    Dim d As Date
                    If TypeOf v Is Date Then Return v
                    Return If(Date.TryParse(CStr(v), d), CObj(d), DBNull.Value)
                Case ModEnums.FieldType.Numero, ModEnums.FieldType.SiNo
                    If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
                    Dim b As Boolean
                    If f.FieldType = ModEnums.FieldType.SiNo AndAlso Boolean.TryParse(CStr(v), b) Then Return If(b, 1, 0)
                    Return If(IsNumeric(v), CObj(CDbl(v)), DBNull.Value)
                Case Else
                    Return v
            End Select
        End Function
    End Module
End Namespace
