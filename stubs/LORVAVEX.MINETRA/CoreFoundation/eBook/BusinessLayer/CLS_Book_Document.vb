' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document: one
' document of a book (its header row dtEnc and detail rows dtDet).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_Book_Document
        Public Property Book As CLS_BookInfo
        Public Property ConnectionString As String
        Public Property dtEnc As DataTable
        Public Property dtDet As DataTable
        Public Property NumDocto As Integer

        Public Sub New(book As CLS_BookInfo, Optional connectionString As String = "")
            If book Is Nothing Then Throw New ArgumentNullException(NameOf(book), "El libro no existe.")
            Me.Book = book
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property HeaderTable As DataTable
            Get
                Return dtEnc
            End Get
        End Property

        Public ReadOnly Property TemplateId As Integer
            Get
                Return Book.TemplateId
            End Get
        End Property

        ''' <summary>Loads document NUM_DOC = numDocto; optional filters narrow the header and the detail rows.</summary>
        Public Sub SetNumDocto(numDocto As Integer, Optional headerFilter As String = "", Optional detailFilter As String = "")
            NumDocto = numDocto
            dtEnc = Table(String.Format("select * from {0} where NUM_DOC = @p0{1}", Book.HeaderTableName, If(headerFilter = "", "", " and " & headerFilter)), ConnectionString, numDocto)
            dtEnc.TableName = Book.HeaderTableName
            Dim keys = dtEnc.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("CVE_ENC"))).ToList()
            Dim where = If(keys.Count = 0, "1 = 0", "CVE_ENC in (" & String.Join(",", keys) & ")")
            dtDet = Table(String.Format("select * from {0} where {1}{2} order by RENGLON", Book.DetailTableName, where, If(detailFilter = "", "", " and " & detailFilter)), ConnectionString)
            dtDet.TableName = Book.DetailTableName
        End Sub

        ''' <summary>Writes the loaded header row's values back to the book.</summary>
        Public Function Save() As Boolean
            If dtEnc Is Nothing OrElse dtEnc.Rows.Count = 0 Then Return False
            Dim r = dtEnc.Rows(0)
            Dim cols = dtEnc.Columns.Cast(Of DataColumn)().Where(Function(c) Not c.ColumnName.Equals("CVE_ENC", StringComparison.OrdinalIgnoreCase)).ToList()
            Exec(String.Format("update {0} set {1} where CVE_ENC = @p{2}", Book.HeaderTableName,
                 String.Join(", ", cols.Select(Function(c, i) String.Format("[{0}] = @p{1}", c.ColumnName, i))), cols.Count), ConnectionString,
                 cols.Select(Function(c) r(c)).Concat({r("CVE_ENC")}).ToArray())
            dtEnc.AcceptChanges()
            Return True
        End Function
    End Class
End Namespace
