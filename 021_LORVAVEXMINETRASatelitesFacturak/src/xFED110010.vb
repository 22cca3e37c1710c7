Imports DevExpress.XtraEditors

' Editor of one third-party payment complement of a concept (a row of xFED100010's book, "Por cuenta
' de terceros"): the third party's RFC, name, fiscal address, property account and customs data.
Public Class xFED110010
    Inherits XtraForm

    Public Property EditingRow As DataRow
    ''' <summary>The complement's NUM_DOC, set by the caller when an existing complement is edited.</summary>
    Public Property IdPagoTercero As Integer
    Private ReadOnly Editors As New Dictionary(Of String, TextEdit)
    Private ReadOnly FieldsPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
    Friend WithEvents SaveSimpleButton As New SimpleButton With {.Text = "Guardar", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Complemento Por Cuenta de Terceros"
        Controls.AddRange({FieldsPanel, SaveSimpleButton})
    End Sub

    Private Sub xFED110010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each column As DataColumn In EditingRow.Table.Columns
            If {"NUM_DOC", "OperacionId", "OperacionBookId", "ConceptoId", "Version"}.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase) Then Continue For
            Editors(column.ColumnName) = New TextEdit With {.EditValue = EditingRow(column).ToString(), .Width = 300}
            FieldsPanel.Controls.AddRange({New LabelControl With {.Text = column.ColumnName}, Editors(column.ColumnName)})
        Next
    End Sub

    Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
        For Each editor In Editors
            EditingRow(editor.Key) = If(editor.Value.Text = "", DBNull.Value, CObj(editor.Value.Text))
        Next
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
