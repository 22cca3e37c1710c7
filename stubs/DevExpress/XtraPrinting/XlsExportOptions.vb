' Stand-in for DevExpress.XtraPrinting.XlsExportOptions: settings of an Excel 97-2003 export (cells as values or text).
Namespace DevExpress.XtraPrinting
    Public Class XlsExportOptions
        Public Property TextExportMode As TextExportMode

        Public Sub New()
        End Sub

        Public Sub New(textExportMode As TextExportMode)
            Me.TextExportMode = textExportMode
        End Sub
    End Class
End Namespace
