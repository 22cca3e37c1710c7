' Stands in for the maker's framework enum LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums.ExecutableType: whether an executable runs as a process or a service.
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums
    Public Enum ExecutableType
        Process
        Service
    End Enum
End Namespace
