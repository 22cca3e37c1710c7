' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_TrainingSatelliteInfo: a
' satellite program's training material, as the licence service lists it.
Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
    Public Class CLS_TrainingSatelliteInfo
        Public Property ProgramCode As String = ""
        Public Property UrlTrainingVideo As String = ""
    End Class
End Namespace
