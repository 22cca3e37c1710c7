' Stands in for SpreadsheetGear.ISheet: a named sheet.
Namespace SpreadsheetGear
    Public Class ISheet
        Friend ReadOnly Sheet As NPOI.SS.UserModel.ISheet

        Friend Sub New(sheet As NPOI.SS.UserModel.ISheet)
            Me.Sheet = sheet
        End Sub

        Public Property Name As String
            Get
                Return Sheet.SheetName
            End Get
            Set(value As String)
                Sheet.Workbook.SetSheetName(Sheet.Workbook.GetSheetIndex(Sheet), value)
            End Set
        End Property
    End Class
End Namespace
