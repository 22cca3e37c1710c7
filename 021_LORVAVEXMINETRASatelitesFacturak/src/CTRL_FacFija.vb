' The fixed-invoice description editor that the Prefacturas fijas screens drop into a popup:
' it shows the current text, takes the new one and raises Acept or Cancel.
Public Class CTRL_FacFija
    Inherits UserControl

    Public Event Acept As EventHandler
    Public Event Cancel As EventHandler

    Private ReadOnly OldText As New Label With {.Dock = DockStyle.Top, .Height = 60, .AutoEllipsis = True}
    Private ReadOnly NewText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Private ReadOnly Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}

    Public Sub New()
        Dim cancelButton As New Button With {.Text = "Cancelar"}
        Dim aceptButton As New Button With {.Text = "Aceptar"}
        AddHandler aceptButton.Click, Sub(s, e) RaiseEvent Acept(Me, EventArgs.Empty)
        AddHandler cancelButton.Click, Sub(s, e) RaiseEvent Cancel(Me, EventArgs.Empty)
        Buttons.Controls.AddRange({cancelButton, aceptButton})
        Controls.AddRange({NewText, OldText, Buttons})
    End Sub

    ''' <summary>The descriptions as they are now; the new text starts from them.</summary>
    Public Sub SetOldText(text As String)
        OldText.Text = text
        NewText.Text = text
    End Sub

    Public Function getNewtext() As String
        Return NewText.Text
    End Function

    ''' <summary>A new description has been written.</summary>
    Public ReadOnly Property ConfigurationIsValid As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(NewText.Text)
        End Get
    End Property
End Class
