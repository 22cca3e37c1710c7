' Stand-in for the maker's LORVAVEX.OCR.OcrGeneral: the OCR engines a caller can pick.
Namespace LORVAVEX.OCR
    Public Class OcrGeneral
        Public Enum OcrType
            IronOcr
            GoogleCloudVision
            GoogleVision
        End Enum
    End Class
End Namespace
