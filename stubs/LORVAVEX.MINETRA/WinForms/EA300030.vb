' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.EA300030: a dialog that lists options with check boxes
' (clbOptions) under a title (lblTitle); Aceptar closes it with OK, Cancelar with Cancel.
Namespace LORVAVEX.MINETRA.WinForms
    Public Class EA300030
        Inherits Form

        Public ReadOnly lblTitle As New Label With {.Dock = DockStyle.Top, .Height = 28, .TextAlign = ContentAlignment.MiddleCenter}
        Public ReadOnly clbOptions As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
        Private ReadOnly Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}

        Public Sub New()
            Text = "Selección"
            StartPosition = FormStartPosition.CenterParent
            Size = New Size(420, 360)
            Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK}
            Buttons.Controls.AddRange({cancel, ok})
            Controls.AddRange({clbOptions, Buttons, lblTitle})
            AcceptButton = ok
            CancelButton = cancel
        End Sub
    End Class
End Namespace
