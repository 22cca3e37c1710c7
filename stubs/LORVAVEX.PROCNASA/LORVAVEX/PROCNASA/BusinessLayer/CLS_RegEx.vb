' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_RegEx: format checks.
Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_RegEx
        ''' <summary>True for an RFC of a company (3 letters) or a person (4): letters, yymmdd, 3-character homoclave.</summary>
        Public Shared Function IsRFCValid(Rfc As String) As Boolean
            Return Text.RegularExpressions.Regex.IsMatch(If(Rfc, "").Trim().ToUpperInvariant(), "^[A-ZÑ&]{3,4}[0-9]{6}[A-Z0-9]{3}$")
        End Function
    End Class
End Namespace
