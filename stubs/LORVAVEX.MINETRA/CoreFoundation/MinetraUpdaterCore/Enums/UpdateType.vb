' Stands in for the maker's framework enum LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums.UpdateType: how a module is to be updated.
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums
    Public Enum UpdateType
        NoNecesario
    End Enum
End Namespace
