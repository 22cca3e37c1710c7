' Stand-in for the maker's LORVAVEX.PROCNASA.CLS_Customization: the user's culture and theme, held in GLOBAL.Customization.
Namespace LORVAVEX.PROCNASA
    Public Class CLS_Customization
        Public Property CultureFormat As String
        Public Property Theme As String
    End Class
End Namespace
