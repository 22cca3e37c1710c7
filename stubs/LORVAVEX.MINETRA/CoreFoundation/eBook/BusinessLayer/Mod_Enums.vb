' Stands in for the maker's framework module LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Mod_Enums: the sections of a book
' template (header, detail).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Module Mod_Enums
        Public Enum eSectionType
            Header
            Detail
        End Enum
    End Module
End Namespace
