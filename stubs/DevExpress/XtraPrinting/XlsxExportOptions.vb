' Stand-in for DevExpress.XtraPrinting.XlsxExportOptions: settings of an .xlsx export (cells as values or text;
' the grid's table is always one workbook, whatever ExportMode holds).
Namespace DevExpress.XtraPrinting
    Public Class XlsxExportOptions
        Public Property TextExportMode As TextExportMode
        Public Property ExportMode As XlsxExportMode

        Public Sub New()
        End Sub

        Public Sub New(textExportMode As TextExportMode)
            Me.TextExportMode = textExportMode
        End Sub
    End Class
End Namespace
