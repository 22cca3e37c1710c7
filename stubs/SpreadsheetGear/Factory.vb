' Stands in for SpreadsheetGear.Factory: opens or creates a workbook, handing the work to NPOI.
Imports NPOI.SS.UserModel

Namespace SpreadsheetGear
    Public NotInheritable Class Factory
        ''' <summary>A new workbook with one sheet, "Sheet1".</summary>
        Public Shared Function GetWorkbook(culture As Globalization.CultureInfo) As IWorkbook
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            wb.CreateSheet("Sheet1")
            Return New IWorkbook(wb)
        End Function

        ''' <summary>Opens an existing .xls or .xlsx file.</summary>
        Public Shared Function GetWorkbook(fileName As String) As IWorkbook
            Using fs As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Return New IWorkbook(WorkbookFactory.Create(fs))
            End Using
        End Function
    End Class
End Namespace
