' Stand-in for DevExpress.XtraEditors.Controls.EditorButton: a button shown in a button editor.
Namespace DevExpress.XtraEditors.Controls
    Public Class EditorButton
        Public Property Kind As ButtonPredefines = ButtonPredefines.Ellipsis
        Public Property Caption As String = ""
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Tag As Object
        Public Property Width As Integer = -1
        Public Property IsLeft As Boolean
        Public Property Image As Image
        Public Property ToolTip As String
        Public Property Shortcut As Object
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property ImageOptions As Object = New OptionBag()

        Public Sub New()
        End Sub

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        ' Designer form: (kind, caption, width, enabled, visible, isLeft, imageLocation/alignment, image, shortcut, appearance..., toolTip, tag, superTip, enableImageTransparency)
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean, ParamArray rest() As Object)
            Me.Kind = kind : Me.Caption = caption : Me.Width = width : Me.Enabled = enabled : Me.Visible = visible : Me.IsLeft = isLeft
            ' Only an Image, the first String and a SuperToolTip found among the rest are kept,
            ' picked by type rather than position, so a string ahead of the tool tip would become
            ' ToolTip; the shortcut, appearance and tag that DevExpress's own constructor applies
            ' are dropped here.
            For Each o In rest
                If TypeOf o Is Image Then Image = CType(o, Image)
                If TypeOf o Is String AndAlso ToolTip Is Nothing Then ToolTip = CStr(o)
                If TypeOf o Is DevExpress.Utils.SuperToolTip Then SuperTip = CType(o, DevExpress.Utils.SuperToolTip)
            Next
        End Sub

        Friend ReadOnly Property DisplayText As String
            Get
                If Caption <> "" Then Return Caption
                Select Case Kind
                    Case ButtonPredefines.Ellipsis : Return "..."
                    Case ButtonPredefines.Combo, ButtonPredefines.DropDown, ButtonPredefines.Down : Return "▼"
                    Case ButtonPredefines.Close, ButtonPredefines.Delete, ButtonPredefines.Clear : Return "X"
                    Case ButtonPredefines.Plus : Return "+"
                    Case ButtonPredefines.Minus : Return "-"
                    Case ButtonPredefines.OK : Return "OK"
                    Case ButtonPredefines.Search : Return "?"
                    Case ButtonPredefines.Up : Return "▲"
                    Case ButtonPredefines.Left : Return "<"
                    Case ButtonPredefines.Right : Return ">"
                    Case Else : Return ""
                End Select
            End Get
        End Property
    End Class
End Namespace
