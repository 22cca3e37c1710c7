' Load builds one label and one text editor per column of the caller's EditingRow, skipping the
' key columns, and keeps the editors by column name. Guardar copies each editor's text back into
' its column and closes with OK, leaving the saving of the book to the caller. In the two-column
' panel each label lands beside its editor.
Imports DevExpress.XtraEditors

' Editor of one Comercio Exterior complement (a row of xFEC900010's book): every field of the row
' but the keys that tie it to the document and the pre-invoice.
Public Class xFEC910010
    Inherits XtraForm

    Public Property EditingRow As DataRow
    Private ReadOnly Editors As New Dictionary(Of String, TextEdit)
    Private ReadOnly FieldsPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
    Friend WithEvents SaveSimpleButton As New SimpleButton With {.Text = "Guardar", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Complemento de Comercio Exterior"
        Controls.AddRange({FieldsPanel, SaveSimpleButton})
    End Sub

    Private Sub xFEC910010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each column As DataColumn In EditingRow.Table.Columns
            ' The comparison ignores case, so a column named num_doc is skipped too.
            If {"NUM_DOC", "OperacionId", "OperacionBookId"}.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase) Then Continue For
            Editors(column.ColumnName) = New TextEdit With {.EditValue = EditingRow(column).ToString(), .Width = 300}
            FieldsPanel.Controls.AddRange({New LabelControl With {.Text = column.ColumnName}, Editors(column.ColumnName)})
        Next
    End Sub

    Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
        For Each editor In Editors
            ' An empty editor writes DBNull rather than an empty string. CObj gives both branches
            ' of If the type Object.
            EditingRow(editor.Key) = If(editor.Value.Text = "", DBNull.Value, CObj(editor.Value.Text))
        Next
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
