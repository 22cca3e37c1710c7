' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset: a book's
' header rows (filtered) as a DataSet; Update writes added, changed and deleted rows back to the book's table.
Imports System.Data.SqlClient

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_BookDataset
        Inherits DataSet

        Public Property ConnectionString As String
        Public ReadOnly Property Book As EntityObjects.CLS_BookInfo
        Private ReadOnly Transaction As Object

        Public Sub New(bookName As String, Optional filter As String = "", Optional transaction As Object = Nothing, Optional connectionString As String = "")
            Me.New(New CLS_Book(connectionString).GetBook(bookName), filter, transaction, connectionString, bookName)
        End Sub

        ''' <summary>A template of the given category by name; Book is the only category: the book so named.</summary>
        Public Sub New(category As TemplateDs_Category, bookName As String, Optional filter As String = "")
            Me.New(bookName, filter)
        End Sub

        Public Sub New(bookId As Integer, Optional filter As String = "", Optional transaction As Object = Nothing, Optional connectionString As String = "")
            Me.New(New CLS_Book(connectionString).GetBook(bookId), filter, transaction, connectionString, bookId)
        End Sub

        Private Sub New(book As EntityObjects.CLS_BookInfo, filter As String, transaction As Object, connectionString As String, asked As Object)
            Me.ConnectionString = connectionString
            Me.Transaction = transaction
            Me.Book = book
            If book Is Nothing Then Throw New Exception(String.Format("No existe el libro {0}.", asked))
            Dim sql = String.Format("select * from {0}", Book.HeaderTableName)
            If Not String.IsNullOrWhiteSpace(filter) Then sql &= " where " & filter
            Dim t = Table(sql, connectionString)
            t.TableName = Book.HeaderTableName
            Tables.Add(t)
        End Sub

        ''' <summary>The header rows; a table set here (e.g. the rows of a view of the book) takes their place.</summary>
        Public Property HeaderTable As DataTable
            Get
                Return Tables(0)
            End Get
            Set(value As DataTable)
                Tables.RemoveAt(0)
                If value.DataSet IsNot Nothing Then value = value.Copy()
                value.TableName = Book.HeaderTableName
                Tables.Add(value)
            End Set
        End Property

        ''' <summary>The header table (the framework's other name for it).</summary>
        Public ReadOnly Property dtEnc As DataTable
            Get
                Return HeaderTable
            End Get
        End Property

        Public ReadOnly Property TemplateId As Integer
            Get
                Return Book.TemplateId
            End Get
        End Property

        Public ReadOnly Property HeaderTableName As String
            Get
                Return Book.HeaderTableName
            End Get
        End Property

        ''' <summary>Writes the header table's changes to the book (a deleted document takes its detail rows along); new rows get CVE_BLOQ and,
        ''' when missing, NUM_DOC = CVE_ENC, and keep their keys. Returns the rows written.</summary>
        Public Overloads Function Update(Optional transaction As Object = Nothing) As Integer
            Dim n = 0
            Dim cols = HeaderTable.Columns.Cast(Of DataColumn)().Where(Function(c) Not c.ColumnName.Equals("CVE_ENC", StringComparison.OrdinalIgnoreCase)).ToList()
            For Each row As DataRow In HeaderTable.Rows.Cast(Of DataRow)().ToList()
                Select Case row.RowState
                    Case DataRowState.Added
                        If HeaderTable.Columns.Contains("CVE_BLOQ") AndAlso IsDBNull(row("CVE_BLOQ")) Then row("CVE_BLOQ") = Book.Id
                        ' Who made it and when, as a document inserted into the book (InsertinBook) has them.
                        For Each s In {"USUARIO", "FECHA", "FHA_ALTA"}.Where(Function(c) HeaderTable.Columns.Contains(c) AndAlso IsDBNull(row(c)))
                            row(s) = If(s = "USUARIO", CObj(If(CoreFoundation.Common.CurrentUser.Login(), "")), Now)
                        Next
                        Dim given = cols.Where(Function(c) Not IsDBNull(row(c))).ToList()
                        Dim key = CInt(Scalar(String.Format("insert into {0} ({1}) values ({2}); select cast(scope_identity() as int)", Book.HeaderTableName,
                                          String.Join(", ", given.Select(Function(c) "[" & c.ColumnName & "]")), String.Join(", ", given.Select(Function(c, i) "@p" & i))),
                                          ConnectionString, given.Select(Function(c) row(c)).ToArray()))
                        If HeaderTable.Columns.Contains("NUM_DOC") AndAlso (IsDBNull(row("NUM_DOC")) OrElse CInt(row("NUM_DOC")) = 0) Then
                            Exec(String.Format("update {0} set NUM_DOC = CVE_ENC where CVE_ENC = @p0", Book.HeaderTableName), ConnectionString, key)
                            row("NUM_DOC") = key
                        End If
                        If HeaderTable.Columns.Contains("CVE_ENC") Then HeaderTable.Columns("CVE_ENC").ReadOnly = False : row("CVE_ENC") = key
                        n += 1
                    Case DataRowState.Modified
                        Dim vals = cols.Select(Function(c) row(c)).Concat({row("CVE_ENC", DataRowVersion.Original)}).ToArray()
                        n += Exec(String.Format("update {0} set {1} where CVE_ENC = @p{2}", Book.HeaderTableName,
                                  String.Join(", ", cols.Select(Function(c, i) String.Format("[{0}] = @p{1}", c.ColumnName, i))), cols.Count), ConnectionString, vals)
                    Case DataRowState.Deleted
                        If TableExists(Book.DetailTableName, ConnectionString) Then Exec(String.Format("delete from {0} where CVE_ENC = @p0", Book.DetailTableName), ConnectionString, row("CVE_ENC", DataRowVersion.Original))
                        n += Exec(String.Format("delete from {0} where CVE_ENC = @p0", Book.HeaderTableName), ConnectionString, row("CVE_ENC", DataRowVersion.Original))
                End Select
            Next
            AcceptChanges()
            Return n
        End Function
    End Class
End Namespace
