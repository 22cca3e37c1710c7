' Stand-in for the maker's LORVAVEX.OCR.Google_vision (text recognition through the Google Cloud Vision
' service): the service is not reachable from this build, so reading an image fails.
Namespace LORVAVEX.OCR
    Public NotInheritable Class Google_vision
        Public Shared Function GetText(image As Image) As String
            Throw New NotSupportedException("The Google Cloud Vision service is not available.")
        End Function
    End Class
End Namespace
