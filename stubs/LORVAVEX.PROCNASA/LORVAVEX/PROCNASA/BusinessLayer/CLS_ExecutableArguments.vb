' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments: named command-line arguments.
Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_ExecutableArguments
        ''' <summary>The value of the argument NAME=value (or /NAME=value, -NAME=value), compared without case; "" when absent.</summary>
        Public Shared Function ArgumentRequest(Arguments As IEnumerable(Of String), Name As String) As String
            If Arguments Is Nothing Then Return ""
            For Each a In Arguments
                Dim s = a.TrimStart("/"c, "-"c)
                If s.StartsWith(Name & "=", StringComparison.OrdinalIgnoreCase) Then Return s.Substring(Name.Length + 1)
            Next
            Return ""
        End Function
    End Class
End Namespace
