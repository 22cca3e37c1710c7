' Stand-in for DevExpress.Utils.FormatInfo: format type and string used to turn a value into display text.
Namespace DevExpress.Utils
    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
        Public Property Format As IFormatProvider

        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If FormatType <> FormatType.None AndAlso FormatString <> "" AndAlso TypeOf value Is IFormattable Then
                Dim f = FormatString
                If Not f.Contains("{") Then f = "{0:" & f & "}"
                Return String.Format(Format, f, value)
            End If
            Return value.ToString()
        End Function
    End Class
End Namespace
