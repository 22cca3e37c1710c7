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
            Return DevExpress.XtraPrinting.PrintedPage.PreviewForm(report.CreatePages(), If(report.DisplayName, report.Name))
        End Function
    End Module
End Namespace
