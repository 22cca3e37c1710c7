' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.Executable: a process or
' Windows service of a module that the updater stops and restarts.
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities
    Public Class Executable
        Public Property Name As String
        Public Property ExecutableType As ExecutableType
    End Class
End Namespace
