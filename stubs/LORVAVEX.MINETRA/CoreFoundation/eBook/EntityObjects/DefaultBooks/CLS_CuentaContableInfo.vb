' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo:
' an account of the chart of accounts (book eCuentaContable).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_CuentaContableInfo
        Public Property Id As Integer
        Public Property CveCtaContable As String = ""
        Public Property Descripcion As String = ""
        Public Property NivelSum As String = ""
        Public Property TipoCuenta As String = ""
        Public Property CveCtaEquivalencia As String = ""
        Public Property CategoriaCuenta As String = ""
        ''' <summary>The level of the account in the chart (8: a posting account).</summary>
        Public Property Nivel As Integer
        ''' <summary>The bank account (CLABE) payments to this account are received in, for the payment complement.</summary>
        Public Property CtaBeneficiario As String = ""
    End Class
End Namespace
