' Stands in for the maker's framework enum LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums.ProcessStatus: the state of a module's update process.
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums
    Public Enum ProcessStatus
        NoNecesario
    End Enum
End Namespace
