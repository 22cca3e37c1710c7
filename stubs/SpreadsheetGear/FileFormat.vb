' Stands in for SpreadsheetGear.FileFormat: the file formats a workbook is saved in.
Namespace SpreadsheetGear
    Public Enum FileFormat
        Excel8 = 0
        OpenXMLWorkbook = 1
    End Enum
End Namespace
