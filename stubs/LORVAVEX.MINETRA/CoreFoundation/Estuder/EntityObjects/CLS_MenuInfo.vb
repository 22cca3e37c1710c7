' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Class CLS_MenuInfo
        Public Property ProgramCode As String = ""
        Public Property OptionName As String = ""
        Public Property ParentId As Integer
        Public Property Descripcion As String = ""
        Public Property ItemType As String = ""
        Public Property MenuOptionId As Integer
        Public Property Order As String = ""
        Public Property Id As Integer
    End Class
End Namespace
