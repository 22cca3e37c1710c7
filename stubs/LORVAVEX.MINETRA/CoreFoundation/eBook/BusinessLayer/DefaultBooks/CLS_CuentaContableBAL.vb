' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL:
' reads the chart of accounts, the default book eCuentaContable.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_CuentaContableBAL
        Public Const BookName As String = "eCuentaContable"
        Public Property ConnectionString As String = ""

        ''' <summary>The account of this key, Nothing when there is none.</summary>
        Public Function GetCuentaInfo(cveCtaContable As String) As CLS_CuentaContableInfo
            If String.IsNullOrWhiteSpace(cveCtaContable) Then Return Nothing
            Return EntityBook.FindBy(BookName, New CLS_CuentaContableInfo With {.CveCtaContable = cveCtaContable.Trim()}, ConnectionString).FirstOrDefault()
        End Function
    End Class
End Namespace
