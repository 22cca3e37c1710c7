' Stand-in for DevExpress.XtraEditors.SimpleButton: a push button.
Namespace DevExpress.XtraEditors
    Public Class SimpleButton
        Inherits Button

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property AppearanceDisabled As Object = New OptionBag()
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property ImageLocation As ImageLocation
        ''' <summary>
        ''' Hides Button.ImageIndex and only stores the number, so no image from a list is shown,
        ''' unlike DevExpress.
        ''' </summary>
        Public Property ImageIndex As Integer = -1
        Public Property ImageList As Object
        Public Property AllowFocus As Boolean = True
        Public Property ButtonStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property PaintStyle As Object
        Public Property StyleController As Object
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public Property AllowHtmlDraw As DevExpress.Utils.DefaultBoolean
    End Class
End Namespace
