' Load fills the two editors from the caller's EditingRow, which must already be set. Guardar
' writes the tax code as typed and the spin value back into that row, then closes with OK, leaving
' the saving of the book to the caller.
Imports DevExpress.XtraEditors

' Editor of one withholding of a payment's taxes (xFEC1080010's book): the tax (SAT code) and its amount.
Public Class xFEC1090010
    Inherits XtraForm

    Public Property EditingRow As DataRow
    Friend WithEvents ImpuestoTextEdit As New TextEdit With {.Dock = DockStyle.Top}
    Friend WithEvents ImporteSpinEdit As New SpinEdit With {.Dock = DockStyle.Top}
    Friend WithEvents SaveSimpleButton As New SimpleButton With {.Text = "Guardar", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Retención"
        ' Top-docked controls stack from the end of the collection, so Impuesto's label and editor
        ' come first, then Importe's.
        Controls.AddRange({SaveSimpleButton, ImporteSpinEdit, New LabelControl With {.Text = "Importe", .Dock = DockStyle.Top},
                           ImpuestoTextEdit, New LabelControl With {.Text = "Impuesto", .Dock = DockStyle.Top}})
    End Sub

    Private Sub xFEC1090010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ImpuestoTextEdit.Text = EditingRow("Impuesto").ToString
        ImporteSpinEdit.EditValue = EditingRow("Importe")
    End Sub

    Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
        EditingRow("Impuesto") = ImpuestoTextEdit.Text
        EditingRow("Importe") = ImporteSpinEdit.Value
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
