' Stand-in for DevExpress.XtraLayout.LayoutControlItem: a layout cell holding a control, with its caption to the left
' (or on top); the control fills the rest of the cell.
Namespace DevExpress.XtraLayout
    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        Private _control As Control
        Public Property ContentVisible As Boolean = True
        Public Property FillControlToClientArea As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(parent As LayoutControl, control As Control)
            Me.Control = control
            parent?.Root.Items.Add(Me)
        End Sub

        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                OnChanged()
            End Set
        End Property

        Friend Overrides Sub Arrange(bounds As Rectangle, shown As Boolean, captions As List(Of Tuple(Of String, Rectangle)), owner As Control)
            Dim captionShown = shown AndAlso TextVisible AndAlso Text <> ""
            Dim textW = If(captionShown, If(TextSize.Width > 0, TextSize.Width, TextRenderer.MeasureText(Text, owner.Font).Width), 0)
            Dim textH = If(captionShown, If(TextSize.Height > 0, TextSize.Height, owner.Font.Height), 0)
            Dim r = bounds
            If captionShown Then
                ' Only Top is handled on its own; every other TextLocation puts the caption on the
                ' left, while DevExpress also places captions at the bottom or on the right.
                If TextLocation = DevExpress.Utils.Locations.Top Then
                    captions.Add(Tuple.Create(Text, New Rectangle(bounds.X, bounds.Y, bounds.Width, textH)))
                    r = New Rectangle(bounds.X, bounds.Y + textH + 2, bounds.Width, Math.Max(0, bounds.Height - textH - 2))
                Else
                    captions.Add(Tuple.Create(Text, New Rectangle(bounds.X, bounds.Y, textW, bounds.Height)))
                    r = New Rectangle(bounds.X + textW + TextToControlDistance, bounds.Y, Math.Max(0, bounds.Width - textW - TextToControlDistance), bounds.Height)
                End If
            End If
            If _control Is Nothing Then Return
            If _control.Parent IsNot owner Then owner.Controls.Add(_control)
            _control.Visible = shown AndAlso ContentVisible
            If shown Then _control.Bounds = New Rectangle(r.X + 2, r.Y + 2, Math.Max(0, r.Width - 4), Math.Max(0, r.Height - 4))
        End Sub
    End Class
End Namespace
