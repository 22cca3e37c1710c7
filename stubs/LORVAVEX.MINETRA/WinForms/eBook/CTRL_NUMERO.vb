' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.eBook.CTRL_NUMERO: the editor of a numeric field of a
' book's document (its text box txtField).
Namespace LORVAVEX.MINETRA.WinForms.eBook
    Public Class CTRL_NUMERO
        Inherits UserControl

        Public ReadOnly txtField As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Fill}

        Public Sub New()
            Height = 24
            Controls.Add(txtField)
        End Sub
    End Class
End Namespace
