' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA (book name -> physical tables).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_MAESTRA
        Public Property ConnectionString As String = ""

        Public Function GetHeaderTableName(bookName As String) As String
            Return TableOf(bookName, "TAB_ENC")
        End Function

        Public Function GetDetailTableName(bookName As String) As String
            Return TableOf(bookName, "TAB_DET")
        End Function

        Public Function GetHeaderTableName(bookId As Integer) As String
            Return TableOf(bookId, "TAB_ENC")
        End Function

        Public Function GetDetailTableName(bookId As Integer) As String
            Return TableOf(bookId, "TAB_DET")
        End Function

        ''' <summary>The header table of the book, looked up on the transaction's connection (plainly when it is Nothing).</summary>
        Public Function GetHeaderTableName(bookName As String, transaction As LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As String
            If transaction Is Nothing Then Return GetHeaderTableName(bookName)
            Using cmd As New System.Data.SqlClient.SqlCommand("select m.TAB_ENC from dbCONF_BLOQ b inner join dbMAESTRA m on (b.CVE_BLOQ = m.CVE_BLOQ) where b.DES_BLOQ = @p0",
                                                               transaction.Connection, transaction.Transaction)
                cmd.Parameters.AddWithValue("@p0", bookName)
                Dim o = cmd.ExecuteScalar()
                Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
            End Using
        End Function

        Private Function TableOf(book As Object, column As String) As String
            EnsureCatalog(ConnectionString)
            Dim where = If(TypeOf book Is String, "b.DES_BLOQ = @p0", "b.CVE_BLOQ = @p0")
            Dim o = Scalar(String.Format("select m.{0} from dbCONF_BLOQ b inner join dbMAESTRA m on (b.CVE_BLOQ = m.CVE_BLOQ) where {1}", column, where), ConnectionString, book)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function
        ''' <summary>The id of the book whose header table this is, 0 when none.</summary>
        Public Function GetBookIdbyTableName(tableName As String) As Integer
            EnsureCatalog(ConnectionString)
            Dim o = Scalar("select max(CVE_BLOQ) from dbMAESTRA where TAB_ENC = @p0", ConnectionString, tableName)
            Return If(o Is Nothing OrElse IsDBNull(o), 0, CInt(o))
        End Function
    End Class
End Namespace
