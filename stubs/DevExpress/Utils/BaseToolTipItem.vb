' Stand-in for DevExpress.Utils.BaseToolTipItem: one line of a SuperToolTip.
Namespace DevExpress.Utils
    ''' <summary>
    ''' An AllowHtmlText that is never set reads True, because True is 0.
    ''' </summary>
    Public Class BaseToolTipItem
        Public Property Text As String = ""
        Public Property LeftIndent As Integer
        Public Property Image As Image
        Public Property AllowHtmlText As DefaultBoolean
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
    End Class
End Namespace
