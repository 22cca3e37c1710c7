' Stands in for SpreadsheetGear.IFont: the font of a range (bold only).
Namespace SpreadsheetGear
    Public Class IFont
        Private ReadOnly _range As IRange

        Friend Sub New(range As IRange)
            _range = range
        End Sub

        Public Property Bold As Boolean
            Get
                Dim c = _range.CellAt(_range.Row1, _range.Col1, False)
                Return c IsNot Nothing AndAlso c.Sheet.Workbook.GetFontAt(c.CellStyle.FontIndex).IsBold
            End Get
            Set(value As Boolean)
                Dim wb = _range.Sheet.Workbook
                Dim font = wb.CreateFont()
                font.IsBold = value
                ' Replaces each cell's whole style, dropping its number format, unlike
                ' SpreadsheetGear's bold-only change.
                Dim style = wb.CreateCellStyle()
                style.SetFont(font)
                For Each c In _range.ExistingCells()
                    c.CellStyle = style
                Next
            End Set
        End Property
    End Class
End Namespace
