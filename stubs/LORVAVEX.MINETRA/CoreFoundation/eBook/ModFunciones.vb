' Stands in for the maker's framework module LORVAVEX.MINETRA.CoreFoundation.eBook.ModFunciones (text helpers of the books).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook
    Public Module ModFunciones
        ''' <summary>The text with only the characters a book or SAT field accepts: letters (accented ones kept), digits, blanks and
        ''' . , - _ / ( ) &amp; # : ; %; the others are dropped and runs of blanks become one.</summary>
        Public Function CaracteresPermitidos(value As String) As String
            If String.IsNullOrEmpty(value) Then Return ""
            Dim sb As New System.Text.StringBuilder
            For Each c In value
                If Char.IsLetterOrDigit(c) OrElse ".,-_/()&#:;% ".IndexOf(c) >= 0 Then
                    sb.Append(c)
                ElseIf Char.IsWhiteSpace(c) Then
                    sb.Append(" "c)
                End If
            Next
            Return System.Text.RegularExpressions.Regex.Replace(sb.ToString(), " {2,}", " ").Trim()
        End Function

        ''' <summary>True when the system database (GLOBAL.CONFIG) has a table of that name, e.g. a book's header table.</summary>
        Public Function chkifTableExists(table_name As String) As Boolean
            Return BookDb.TableExists(table_name, "")
        End Function
    End Module
End Namespace
