' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel: asks where to save an Excel
' file and exports a grid to it, then opens it.
Namespace LORVAVEX.MINETRA.WinForms.Common.Classes
    Public Class CLS_Excel
        ''' <summary>An Excel 97-2003 (.xls) file name, "" when cancelled.</summary>
        Public Shared Function AskForExcelFileNameToSave() As String
            Return CLS_FileAccess.PerformSaveFileDialog("Guardar Como", "Excel 97-2003 (*.xls)|*.xls", "xls")
        End Function

        ''' <summary>An Excel (.xlsx) file name, "" when cancelled.</summary>
        Public Shared Function AskForExcelFileNameToSave2() As String
            Return CLS_FileAccess.PerformSaveFileDialog("Guardar Como", "Excel (*.xlsx)|*.xlsx", "xlsx")
        End Function

        ''' <summary>Exports the grid to the Excel file the user names and opens it.</summary>
        Public Shared Sub ExportAndOpenExcelFile(grid As DevExpress.XtraGrid.GridControl)
            Dim fileName = AskForExcelFileNameToSave2()
            If fileName = "" Then Return
            grid.ExportToXlsx(fileName)
            Process.Start(New ProcessStartInfo(fileName) With {.UseShellExecute = True})
        End Sub

        ''' <summary>Exports the grid to that Excel file (.xlsx by its extension, .xls otherwise), creating its folder when missing.</summary>
        Public Shared Sub ExportDx2ExcelFile(grid As DevExpress.XtraGrid.GridControl, fileName As String)
            Dim folder = IO.Path.GetDirectoryName(fileName)
            If folder <> "" AndAlso Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
            If fileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then grid.ExportToXlsx(fileName) Else grid.ExportToXls(fileName)
        End Sub
    End Class
End Namespace
