' Stand-in for DevExpress.XtraBars.LinkPersistInfo: a designer-saved link of a bar item (with begin-group and user caption).
Namespace DevExpress.XtraBars
    Public Class LinkPersistInfo
        Public Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public Property UserDefine As BarLinkUserDefines
        Public Property UserCaption As String

        Public Sub New()
        End Sub

        Public Sub New(item As BarItem, Optional beginGroup As Boolean = False)
            Me.Item = item : Me.BeginGroup = beginGroup
        End Sub

        ''' <summary>
        ''' The visible argument is dropped here; DevExpress keeps it on the link.
        ''' </summary>
        Public Sub New(userDefine As BarLinkUserDefines, beginGroup As Boolean, item As BarItem, visible As Boolean)
            Me.UserDefine = userDefine : Me.Item = item : Me.BeginGroup = beginGroup
        End Sub

        ''' <summary>
        ''' The paintStyle argument is dropped here, unlike DevExpress.
        ''' </summary>
        Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, paintStyle As BarItemPaintStyle)
            Me.UserDefine = userDefine : Me.Item = item
        End Sub

        ' (userDefines, item, caption, beginGroup, visible, ..., width, glyph, paintStyle...)
        Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, caption As String, ParamArray rest() As Object)
            Me.UserDefine = userDefine : Me.Item = item
            If (userDefine And BarLinkUserDefines.Caption) <> 0 Then UserCaption = caption
            If rest.Length > 0 AndAlso TypeOf rest(0) Is Boolean Then BeginGroup = CBool(rest(0))
        End Sub
    End Class
End Namespace
