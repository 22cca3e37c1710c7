' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL: writes an
' accounting policy's movements as documents of its book (ePoliza).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_PolizaBAL
        Public Property BookName As String = "ePoliza"
        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(bookName As String)
            Me.BookName = bookName
        End Sub

        ''' <summary>Stores each movement as a document of the book; returns "" when all are stored, else the error's text.</summary>
        Public Function Save(movements As List(Of CLS_PolizaInfo), transaction As Object) As String
            Try
                For Each m In movements
                    EntityBook.Save(BookName, m, ConnectionString)
                Next
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>The entry capture configuration of this key (e.g. PolizaCxC) for this book, kept in dbPolicyConfig; Nothing when
        ''' none is configured.</summary>
        Public Function GetCapturaPolizaCxC_CxP(clave As String) As EntityObjects.InternalBooks.CLS_PolicyConfigInfo
            Ensure("dbPolicyConfig", GetType(EntityObjects.InternalBooks.CLS_PolicyConfigInfo), "Id int not null primary key", ConnectionString)
            Return Load(Of EntityObjects.InternalBooks.CLS_PolicyConfigInfo)("dbPolicyConfig", "Clave = @p0 and (BookName = @p1 or BookName = '')", ConnectionString, clave, BookName).FirstOrDefault()
        End Function
        ''' <summary>The balance of an invoice on a client's account: its movements' charges minus credits in the book, matched by
        ''' the folio (NumReferencia) and, when given, the series (SerieReferencia). 0 when the book has none.</summary>
        Public Function GetSaldoFactura(cveCtaContable As String, folio As Object) As Double
            Return Saldo(cveCtaContable, Nothing, folio)
        End Function

        Public Function GetSaldoFactura(cveCtaContable As String, serie As String, folio As Object) As Double
            Return Saldo(cveCtaContable, If(serie, ""), folio)
        End Function

        Private Function Saldo(cveCtaContable As String, serie As String, folio As Object) As Double
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) OrElse Not TableExists(tbl, ConnectionString) Then Return 0
            Dim sql = String.Format("select isnull(sum(isnull(Cargo, 0)), 0) - isnull(sum(isnull(Credito, 0)), 0) from {0} where NUM_DOC > 0 and CveCtaContable = @p0 and NumReferencia = @p1", tbl)
            Dim r As Object
            If serie Is Nothing Then
                r = Scalar(sql, ConnectionString, If(cveCtaContable, "").Trim(), Convert.ToString(folio))
            Else
                r = Scalar(sql & " and isnull(SerieReferencia, '') = @p2", ConnectionString, If(cveCtaContable, "").Trim(), Convert.ToString(folio), serie)
            End If
            Return If(r Is Nothing OrElse IsDBNull(r), 0, Convert.ToDouble(r))
        End Function
    End Class
End Namespace
