' Stand-in for DevExpress.XtraReports.UserDesigner.XRDesignPanel: the report design surface; OpenReport shows the
' report's bands and their controls at their places (the report object itself is what the caller saves back).
Imports DevExpress.XtraReports.UI

Namespace DevExpress.XtraReports.UserDesigner
    Public Class XRDesignPanel
        Inherits Panel

        Public ReadOnly Property Report As XtraReport

        Public Sub New()
            AutoScroll = True
            BackColor = Color.White
        End Sub

        Public Sub OpenReport(report As XtraReport)
            _Report = report
            Controls.Clear()
            Dim y = 0
            For Each band In report.Bands
                Dim strip As New Panel With {.Location = New Point(0, y), .Size = New Size(report.PageWidth, Math.Max(band.Height, 20)), .BorderStyle = BorderStyle.FixedSingle}
                strip.Controls.Add(New Label With {.Text = band.GetType().Name, .AutoSize = True, .ForeColor = Color.Gray})
                For Each c In band.Controls
                    strip.Controls.Add(New Label With {.Text = c.Text, .Location = c.Location, .Size = c.Size, .BorderStyle = BorderStyle.FixedSingle})
                Next
                Controls.Add(strip)
                y += strip.Height
            Next
        End Sub
    End Class
End Namespace
