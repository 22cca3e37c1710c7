' Stand-in for DevExpress.XtraPrinting.XlsxExportMode: one workbook for the whole export, or one per page.
Namespace DevExpress.XtraPrinting
    Public Enum XlsxExportMode
        SingleFile = 0
        DifferentFiles = 1
        SingleFilePageByPage = 2
    End Enum
End Namespace
