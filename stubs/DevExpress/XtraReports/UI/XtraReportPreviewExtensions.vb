' Stand-in for DevExpress.XtraReports.UI.XtraReportPreviewExtensions: shows a report's pages in a preview window.
Imports System.Runtime.CompilerServices

Namespace DevExpress.XtraReports.UI
    Public Module XtraReportPreviewExtensions
        <Extension>
        Public Sub ShowPreview(report As XtraReport)
            CreatePreview(report).Show()
        End Sub

        <Extension>
        Public Function ShowPreviewDialog(report As XtraReport) As DialogResult
            Using f = CreatePreview(report)
                Return f.ShowDialog()
            End Using
        End Function

        Private Function CreatePreview(report As XtraReport) As Form
            Dim pages = report.CreatePages()
            Dim f As New Form With {.Text = If(report.DisplayName, report.Name), .Width = 900, .Height = 700, .StartPosition = FormStartPosition.CenterScreen}
            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .BackColor = Color.Gray}
            For Each p In pages
                Dim page = p
                Dim box As New PictureBox With {.Size = New Size(CInt(p.Size.Width * 0.96F), CInt(p.Size.Height * 0.96F)), .Margin = New Padding(10)}
                AddHandler box.Paint, Sub(s, e) page.Draw(e.Graphics, 0.96F)
                flow.Controls.Add(box)
            Next
            f.Controls.Add(flow)
            Return f
        End Function
    End Module
End Namespace
