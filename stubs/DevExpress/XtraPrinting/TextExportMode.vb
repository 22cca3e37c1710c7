' Stand-in for DevExpress.XtraPrinting.TextExportMode: spreadsheet cells take the values or the shown text.
Namespace DevExpress.XtraPrinting
    Public Enum TextExportMode
        Value = 0
        Text = 1
    End Enum
End Namespace
