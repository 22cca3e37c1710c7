' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Class CLS_RibbonConfigurationInfo
        Public Enum eItemTypes
            Category
            Child
            Grp
        End Enum
        Public Property ProgramCode As String = ""
        Public Property Descripcion As String = ""
        Public Property ItemType As eItemTypes
        Public Property ParentId As Integer
        Public Property Order As String = ""
        Public Property MenuOptionId As Integer
        Public Property OptionName As String = ""
    End Class
End Namespace
