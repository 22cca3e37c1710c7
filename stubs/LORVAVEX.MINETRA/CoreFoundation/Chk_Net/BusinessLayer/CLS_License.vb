' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_License (xCNC180010 only creates it).
Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    Public Class CLS_License
    End Class
End Namespace
