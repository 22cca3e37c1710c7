' Stand-in for DevExpress.XtraRichEdit.UI.FindItem: asks for a text and selects its next occurrence in the editor.
Namespace DevExpress.XtraRichEdit.UI
    Public Class FindItem
        Inherits RichEditCommandItem

        Protected Overrides Sub Execute(box As RichEditControl)
            Dim text = Interaction.InputBox("Buscar:", Caption)
            If text = "" Then Return
            Dim i = box.Find(text, box.SelectionStart + box.SelectionLength, RichTextBoxFinds.None)
            If i < 0 Then i = box.Find(text, 0, RichTextBoxFinds.None)
            If i >= 0 Then box.Focus()
        End Sub
    End Class
End Namespace
