' Stand-in for the maker's LORVAVEX.OCR.Iron_ocr (text recognition with the IronOcr engine): no OCR engine is
' installed with this build, so reading an image fails; callers fall back to the next reader.
Namespace LORVAVEX.OCR
    Public NotInheritable Class Iron_ocr
        Public Shared Function GetText(image As Image, improve As Boolean) As String
            Throw New NotSupportedException("No OCR engine is installed: the IronOcr reader is not available.")
        End Function
    End Class
End Namespace
