' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.xFrmProgress: shows the progress row (Maximum, Value,
' Message) that a process keeps in its progress table while it runs.
Namespace LORVAVEX.MINETRA.WinForms
    Public Class xFrmProgress
        Inherits DevExpress.XtraEditors.XtraForm

        Public ProgressBarControl1 As New DevExpress.XtraEditors.ProgressBarControl With {.Dock = DockStyle.Bottom}
        Private ReadOnly MessageLabel As New Label With {.Dock = DockStyle.Fill}

        Public Sub New(table As DataTable)
            Text = "Progreso" : Width = 420 : Height = 110 : StartPosition = FormStartPosition.CenterParent
            Controls.Add(MessageLabel) : Controls.Add(ProgressBarControl1)
            AddHandler table.ColumnChanged, Sub(s, e) Shown_(e.Row)
            AddHandler table.RowChanged, Sub(s, e) Shown_(e.Row)
        End Sub

        Private Sub Shown_(row As DataRow)
            If row.RowState = DataRowState.Detached OrElse row.RowState = DataRowState.Deleted Then Return
            If TypeOf row("Maximum") Is Integer Then ProgressBarControl1.Properties.Maximum = CInt(row("Maximum"))
            If TypeOf row("Value") Is Integer Then ProgressBarControl1.Position = CInt(row("Value"))
            MessageLabel.Text = Convert.ToString(row("Message"))
            Application.DoEvents()
        End Sub
    End Class
End Namespace
