' Stand-in for the maker's dialogs LORVAVEX.PROCNASA.Forms.Generic.xFrmSimple*: their common layout
' (instructions, one labelled editor, Aceptar/Cancelar).
Imports DevExpress.XtraEditors

Namespace LORVAVEX.PROCNASA.Forms.Generic
    Public MustInherit Class xFrmSimpleSelectorBase
        Inherits XtraForm

        Public ReadOnly Property InstructionsLabelControl As New LabelControl With {.Dock = DockStyle.Top, .Height = 40}
        Public ReadOnly Property LabelControl As New LabelControl With {.Dock = DockStyle.Left, .Width = 90}

        Protected Sub New(Editor As Control, EditorHeight As Integer)
            Text = ""
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(420, 90 + EditorHeight)
            Dim ok As New SimpleButton With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Width = 90}
            Dim cancel As New SimpleButton With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Width = 90}
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.AddRange(New Control() {cancel, ok})
            Dim row As New Panel With {.Dock = DockStyle.Top, .Height = EditorHeight}
            Editor.Dock = DockStyle.Fill
            row.Controls.AddRange(New Control() {Editor, LabelControl})
            Controls.AddRange(New Control() {buttons, row, InstructionsLabelControl})
            AcceptButton = ok : CancelButton = cancel
        End Sub
    End Class
End Namespace
