' Stamps one typed status onto several fixed pre-invoice rows at once. The click handler reads
' only the rows listed in IdFactura from that book, gives each the text, writes them all back with
' one Update and closes with OK. Both properties must be set before Guardar is pressed.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace Forms
    ' Sets the status (StatusFFija) of the fixed pre-invoices checked in xFEC840111: IdFactura lists their NUM_DOC
    ' ("12,15,20") in the book IDFacturaFija (eFact_FacturasFijas).
    Public Class frmGrabaCampo
        Inherits XtraForm

        Public Property IdFactura As String
        Public Property IDFacturaFija As Integer
        Friend WithEvents StatusTextEdit As New TextEdit With {.Dock = DockStyle.Top}
        Friend WithEvents SaveSimpleButton As New SimpleButton With {.Text = "Guardar", .Dock = DockStyle.Bottom}

        Public Sub New()
            Text = "Estatus de las prefacturas fijas"
            Controls.AddRange({StatusTextEdit, New LabelControl With {.Text = "Estatus", .Dock = DockStyle.Top}, SaveSimpleButton})
        End Sub

        Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
            ' Each comma-separated piece goes through CInt, so "12, 15,20" becomes "12,15,20" and
            ' the filter holds only numbers. An empty or non-numeric piece throws, and nothing is
            ' saved.
            Dim docs = String.Join(",", IdFactura.Split(","c).Select(Function(d) CInt(d)))
            Dim book As New CLS_BookDataset(New CLS_Book().GetBook(IDFacturaFija).Name, String.Format("NUM_DOC in ({0})", docs))
            For Each row As DataRow In book.HeaderTable.Rows
                row("StatusFFija") = StatusTextEdit.Text
            Next
            book.Update()
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class
End Namespace
