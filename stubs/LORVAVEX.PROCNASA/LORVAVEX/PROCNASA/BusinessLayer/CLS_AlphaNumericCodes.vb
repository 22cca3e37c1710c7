' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes: column-letter sequence A..Z, AA..AZ, BA...
Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_AlphaNumericCodes
        Public Shared Function GetNextLetter(Letter As String) As String
            Dim chars = If(Letter, "").Trim().ToUpperInvariant().ToCharArray()
            For i = chars.Length - 1 To 0 Step -1
                If chars(i) <> "Z"c Then
                    chars(i) = ChrW(AscW(chars(i)) + 1)
                    Return New String(chars)
                End If
                chars(i) = "A"c
            Next
            Return "A" & New String(chars)
        End Function
    End Class
End Namespace
