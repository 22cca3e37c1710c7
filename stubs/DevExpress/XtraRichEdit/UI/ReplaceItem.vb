' Stand-in for DevExpress.XtraRichEdit.UI.ReplaceItem: asks for a text and its replacement and replaces every occurrence.
Namespace DevExpress.XtraRichEdit.UI
    Public Class ReplaceItem
        Inherits RichEditCommandItem

        Protected Overrides Sub Execute(box As RichEditControl)
            Dim find = Interaction.InputBox("Buscar:", Caption)
            If find = "" Then Return
            Dim repl = Interaction.InputBox("Reemplazar con:", Caption)
            Dim i = box.Find(find, 0, RichTextBoxFinds.None)
            While i >= 0
                box.SelectedText = repl
                i = box.Find(find, i + repl.Length, RichTextBoxFinds.None)
            End While
        End Sub
    End Class
End Namespace
