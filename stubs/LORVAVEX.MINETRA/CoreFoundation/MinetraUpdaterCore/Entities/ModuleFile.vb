' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.ModuleFile: a file of a module.
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities
    Public Class ModuleFile
        Public Property Name As String
        Public Property Version As String
    End Class
End Namespace
