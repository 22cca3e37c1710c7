' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Class CLS_MenuOptionInfo
        Public Property FileFullPath As String = ""
        Public Property Parameters As String = ""
        Public Property ShortDescription As String = ""
        Public Property ItemType As String = ""
        Public Property LongDescription As String = ""
        Public Property Id As Integer
        Public Property OptionTypeId As Integer
    End Class
End Namespace
