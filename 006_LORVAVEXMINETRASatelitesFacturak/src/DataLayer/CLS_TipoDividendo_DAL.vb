' Pairs the dividend-type book name with a connection string set from the global configuration in
' the constructor.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_TipoDividendo_DAL
        Public Const BookName As String = "eTipoDividendo"

        Public Property ConnectionString

        Public Sub New()
            ' A missing CONFIG or an empty system string both leave ConnectionString as an empty
            ' string.
            ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso
                                  Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString),
                                  [GLOBAL].CONFIG.SystemConnectionString,
                                  "")
        End Sub

    End Class
End Namespace
