' Stand-in for DevExpress.XtraEditors.ButtonEdit: a text box with the buttons of Properties.Buttons; a click raises ButtonClick.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class ButtonEdit
        Inherits TextEdit

        Private ReadOnly ButtonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Right, .AutoSize = True, .WrapContents = False, .Margin = Padding.Empty}
        Public Event ButtonClick As EventHandler(Of ButtonPressedEventArgs)
        Public Event ButtonPressed As EventHandler(Of ButtonPressedEventArgs)

        Public Sub New()
            Controls.Add(ButtonPanel)
        End Sub

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemButtonEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return CType(PropertiesCore, RepositoryItemButtonEdit)
            End Get
        End Property

        Protected Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            If Properties.TextEditStyle <> TextEditStyles.Standard AndAlso TypeOf Inner Is TextBox Then CType(Inner, TextBox).ReadOnly = True
            ButtonPanel.Controls.Clear()
            For Each eb In Properties.Buttons
                If Not eb.Visible Then Continue For
                If TypeOf Inner Is ComboBox AndAlso (eb.Kind = ButtonPredefines.Combo OrElse eb.Kind = ButtonPredefines.DropDown) Then Continue For
                Dim b As New Button With {.Text = eb.DisplayText, .TabStop = False, .Image = eb.Image, .Enabled = eb.Enabled, .Width = If(eb.Width > 0, eb.Width, 22), .Height = Height, .Margin = Padding.Empty, .Tag = eb}
                AddHandler b.Click, Sub(s, e) PerformClick(CType(CType(s, Button).Tag, EditorButton))
                ButtonPanel.Controls.Add(b)
            Next
            Inner.BringToFront()
        End Sub

        Public Sub PerformClick(button As EditorButton)
            Dim e As New ButtonPressedEventArgs(button)
            OnButtonClick(e)
        End Sub

        Protected Overridable Sub OnButtonClick(e As ButtonPressedEventArgs)
            ' ButtonPressed is raised here on the click, just before ButtonClick; DevExpress
            ' raises it when the button is pressed down.
            RaiseEvent ButtonPressed(Me, e)
            RaiseEvent ButtonClick(Me, e)
            Properties.RaiseButtonClick(Me, e)
        End Sub
    End Class
End Namespace
