' Load copies the two totals of the caller's EditingRow into spin editors, and Guardar writes the
' editors' values back into that same row and closes with OK. Saving the book is left to the
' caller, so EditingRow must be set before the form is shown.
Imports DevExpress.XtraEditors

' Editor of one row of a payment's taxes (xFEC1060010's book): total withheld and total transferred taxes.
Public Class xFEC1070010
    Inherits XtraForm

    Public Property EditingRow As DataRow
    Friend WithEvents RetenidosSpinEdit As New SpinEdit With {.Dock = DockStyle.Top}
    Friend WithEvents TrasladadosSpinEdit As New SpinEdit With {.Dock = DockStyle.Top}
    Friend WithEvents SaveSimpleButton As New SimpleButton With {.Text = "Guardar", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Impuestos del pago"
        ' Docked controls are laid out from the end of the collection, so each label, added after
        ' its editor, ends up above it, and the Retenidos pair comes out on top.
        Controls.AddRange({SaveSimpleButton, TrasladadosSpinEdit, New LabelControl With {.Text = "Total Impuestos Trasladados", .Dock = DockStyle.Top},
                           RetenidosSpinEdit, New LabelControl With {.Text = "Total Impuestos Retenidos", .Dock = DockStyle.Top}})
    End Sub

    Private Sub xFEC1070010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RetenidosSpinEdit.EditValue = EditingRow("TotalImpuestosRetenidos")
        TrasladadosSpinEdit.EditValue = EditingRow("TotalImpuestosTrasladados")
    End Sub

    Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
        EditingRow("TotalImpuestosRetenidos") = RetenidosSpinEdit.Value
        EditingRow("TotalImpuestosTrasladados") = TrasladadosSpinEdit.Value
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
