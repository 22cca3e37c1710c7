Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UserDesigner

' The report designer xFEC530011 and xFEC710011 open on a print format (defined nowhere): the design panel holds the
' report; Guardar raises SaveReportClick and the caller stores XrDesignPanel1.Report.
Public Class xFERV00010
    Inherits XtraForm

    Public Event SaveReportClick(sender As Object, e As EventArgs)
    Friend WithEvents XrDesignPanel1 As New XRDesignPanel With {.Dock = DockStyle.Fill}
    Friend WithEvents SaveSimpleButton As New SimpleButton With {.Text = "Guardar", .Dock = DockStyle.Top}

    Public Sub New()
        Text = "Diseñador de formato"
        Controls.AddRange({XrDesignPanel1, SaveSimpleButton})
    End Sub

    Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
        RaiseEvent SaveReportClick(Me, EventArgs.Empty)
    End Sub
End Class
