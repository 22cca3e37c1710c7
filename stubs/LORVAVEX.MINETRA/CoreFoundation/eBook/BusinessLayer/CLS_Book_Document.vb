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
            ' No document yet: the header and detail tables with their columns and no rows, until SetNumDocto loads one.
            SetNumDocto(0, "1 = 0")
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

        ''' <summary>Writes the loaded header row's values back to the book; a row added to an empty document is inserted as a new
        ''' document, whose NUM_DOC it then holds.</summary>
        Public Function Save() As Boolean
            If dtEnc Is Nothing OrElse dtEnc.Rows.Count = 0 Then Return False
            Dim r = dtEnc.Rows(0)
            If r.RowState = DataRowState.Added Then
                Dim given = dtEnc.Columns.Cast(Of DataColumn)().Where(Function(c) Not CLS_Book.Reserved(c.ColumnName) AndAlso Not IsDBNull(r(c)))
                NumDocto = DataLayer.Functions.InsertinBook(Book.Id, given.Select(Function(c) New Common.DataLayer.CLS_FieldValues(c.ColumnName, r(c))).ToList(), Nothing, ConnectionString)
                For Each c In {"CVE_ENC", "NUM_DOC"}.Where(Function(x) dtEnc.Columns.Contains(x))
                    dtEnc.Columns(c).ReadOnly = False
                    r(c) = Scalar(String.Format("select {0} from {1} where NUM_DOC = @p0", c, Book.HeaderTableName), ConnectionString, NumDocto)
                Next
                dtEnc.AcceptChanges()
                Return True
            End If
            Dim cols = dtEnc.Columns.Cast(Of DataColumn)().Where(Function(c) Not c.ColumnName.Equals("CVE_ENC", StringComparison.OrdinalIgnoreCase)).ToList()
            Exec(String.Format("update {0} set {1} where CVE_ENC = @p{2}", Book.HeaderTableName,
                 String.Join(", ", cols.Select(Function(c, i) String.Format("[{0}] = @p{1}", c.ColumnName, i))), cols.Count), ConnectionString,
                 cols.Select(Function(c) r(c)).Concat({r("CVE_ENC")}).ToArray())
            dtEnc.AcceptChanges()
            Return True
        End Function

        ''' <summary>Writes the loaded header row and the detail rows' changes (added, changed, deleted) back to the book.</summary>
        Public Function Update() As Boolean
            If Not Save() Then Return False
            If dtDet Is Nothing Then Return True
            Dim cols = dtDet.Columns.Cast(Of DataColumn)().Where(Function(c) Not c.ColumnName.Equals("idDet", StringComparison.OrdinalIgnoreCase)).ToList()
            For Each r As DataRow In dtDet.Rows.Cast(Of DataRow)().ToList()
                Select Case r.RowState
                    Case DataRowState.Added
                        If dtDet.Columns.Contains("CVE_ENC") AndAlso IsDBNull(r("CVE_ENC")) Then r("CVE_ENC") = dtEnc.Rows(0)("CVE_ENC")
                        If dtDet.Columns.Contains("NUM_DOC") AndAlso IsDBNull(r("NUM_DOC")) Then r("NUM_DOC") = NumDocto
                        Dim given = cols.Where(Function(c) Not IsDBNull(r(c))).ToList()
                        Exec(String.Format("insert into {0} ({1}) values ({2})", Book.DetailTableName, String.Join(", ", given.Select(Function(c) "[" & c.ColumnName & "]")),
                                           String.Join(", ", given.Select(Function(c, i) "@p" & i))), ConnectionString, given.Select(Function(c) r(c)).ToArray())
                    Case DataRowState.Modified
                        Exec(String.Format("update {0} set {1} where idDet = @p{2}", Book.DetailTableName,
                             String.Join(", ", cols.Select(Function(c, i) String.Format("[{0}] = @p{1}", c.ColumnName, i))), cols.Count), ConnectionString,
                             cols.Select(Function(c) r(c)).Concat({r("idDet")}).ToArray())
                    Case DataRowState.Deleted
                        Exec(String.Format("delete from {0} where idDet = @p0", Book.DetailTableName), ConnectionString, r("idDet", DataRowVersion.Original))
                End Select
            Next
            dtDet.AcceptChanges()
            Return True
        End Function

        ''' <summary>Deletes the loaded document: its header and detail rows.</summary>
        Public Sub Delete()
            If dtEnc Is Nothing Then Return
            For Each r As DataRow In dtEnc.Rows
                Exec(String.Format("delete from {0} where CVE_ENC = @p0", Book.DetailTableName), ConnectionString, r("CVE_ENC"))
                Exec(String.Format("delete from {0} where CVE_ENC = @p0", Book.HeaderTableName), ConnectionString, r("CVE_ENC"))
            Next
            dtEnc.Clear()
            If dtDet IsNot Nothing Then dtDet.Clear()
        End Sub

        ''' <summary>Copies document numDocto of book bookId into this document's book as a new document, and loads the copy.</summary>
        Public Sub ImportDocument(bookId As Integer, numDocto As Integer)
            Dim source As New CLS_Book_Document(New CLS_Book(ConnectionString).GetBook(bookId), ConnectionString)
            source.SetNumDocto(numDocto)
            SetNumDocto(source.CopyDocumentTo(Book.Id))
        End Sub

        ''' <summary>Copies the loaded document (header and details, the columns both books have) into another book as a new
        ''' document; returns its NUM_DOC.</summary>
        Public Function CopyDocumentTo(bookId As Integer) As Integer
            Dim target = New CLS_Book(ConnectionString).GetBook(bookId)
            If target Is Nothing Then Throw New Exception(String.Format("No existe el libro {0}.", bookId))
            If dtEnc Is Nothing OrElse dtEnc.Rows.Count = 0 Then Return 0
            Dim h = dtEnc.Rows(0)
            Dim hCols = Columns(target.HeaderTableName, ConnectionString)
            Dim given = dtEnc.Columns.Cast(Of DataColumn)().Where(Function(c) hCols.Contains(c.ColumnName) AndAlso Not {"CVE_ENC", "NUM_DOC", "CVE_BLOQ"}.Contains(c.ColumnName.ToUpperInvariant()) AndAlso Not IsDBNull(h(c))).ToList()
            Dim numDoc = CInt(Scalar(String.Format("select isnull(max(NUM_DOC), 0) + 1 from {0}", target.HeaderTableName), ConnectionString))
            Dim key = CInt(Scalar(String.Format("insert into {0} (NUM_DOC, CVE_BLOQ{1}) values (@p0, @p1{2}); select cast(scope_identity() as int)", target.HeaderTableName,
                                  String.Concat(given.Select(Function(c) ", [" & c.ColumnName & "]")), String.Concat(given.Select(Function(c, i) ", @p" & (i + 2)))),
                                  ConnectionString, {CObj(numDoc), target.Id}.Concat(given.Select(Function(c) h(c))).ToArray()))
            If dtDet IsNot Nothing Then
                Dim dCols = Columns(target.DetailTableName, ConnectionString)
                For Each d As DataRow In dtDet.Rows
                    If d.RowState = DataRowState.Deleted Then Continue For
                    Dim dg = dtDet.Columns.Cast(Of DataColumn)().Where(Function(c) dCols.Contains(c.ColumnName) AndAlso Not {"IDDET", "CVE_ENC", "NUM_DOC"}.Contains(c.ColumnName.ToUpperInvariant()) AndAlso Not IsDBNull(d(c))).ToList()
                    Exec(String.Format("insert into {0} (CVE_ENC, NUM_DOC{1}) values (@p0, @p1{2})", target.DetailTableName,
                         String.Concat(dg.Select(Function(c) ", [" & c.ColumnName & "]")), String.Concat(dg.Select(Function(c, i) ", @p" & (i + 2)))),
                         ConnectionString, {CObj(key), numDoc}.Concat(dg.Select(Function(c) d(c))).ToArray())
                Next
            End If
            Return numDoc
        End Function
        ''' <summary>The loaded document's number (its header's NUM_DOC), 0 while none is loaded.</summary>
        Public ReadOnly Property HDRId As Integer
            Get
                If dtEnc Is Nothing OrElse dtEnc.Rows.Count = 0 OrElse Not dtEnc.Columns.Contains("NUM_DOC") OrElse IsDBNull(dtEnc.Rows(0)("NUM_DOC")) Then Return NumDocto
                Return CInt(dtEnc.Rows(0)("NUM_DOC"))
            End Get
        End Property
    End Class
End Namespace
