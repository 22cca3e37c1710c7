' Stands in for SpreadsheetGear.IRange: a block of cells, read and written through NPOI.
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace SpreadsheetGear
    Public Class IRange
        Friend ReadOnly Sheet As NPOI.SS.UserModel.ISheet
        Friend ReadOnly Row1, Col1, Row2, Col2 As Integer
        Private ReadOnly _wholeColumns As Boolean

        Friend Sub New(sheet As NPOI.SS.UserModel.ISheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, Optional wholeColumns As Boolean = False)
            Me.Sheet = sheet : Me.Row1 = row1 : Me.Col1 = col1 : Me.Row2 = row2 : Me.Col2 = col2
            _wholeColumns = wholeColumns
        End Sub

        ''' <summary>The range at an A1-style address taken relative to this range's top-left cell.</summary>
        Default Public ReadOnly Property Item(address As String) As IRange
            Get
                Dim parts = address.Split(":"c)
                Dim a As New CellReference(parts(0))
                Dim b As CellReference = If(parts.Length > 1, New CellReference(parts(1)), a)
                Return New IRange(Sheet, Row1 + a.Row, Col1 + a.Col, Row1 + b.Row, Col1 + b.Col)
            End Get
        End Property

        Public ReadOnly Property Font As IFont
            Get
                Return New IFont(Me)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As IRange
            Get
                ' The column ends at the sheet's last row now in use, where SpreadsheetGear's runs
                ' to the worksheet's last row; only NumberFormat reaches rows added later, through
                ' the default column style.
                Return New IRange(Sheet, 0, Col1, Math.Max(Sheet.LastRowNum, 0), Col2, True)
            End Get
        End Property

        Public ReadOnly Property Columns As IRange
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Applies an Excel number format to the cells (and, for whole columns, to cells added later).</summary>
        Public Property NumberFormat As String
            Get
                Dim c = CellAt(Row1, Col1, False)
                Return If(c Is Nothing, "General", c.CellStyle.GetDataFormatString())
            End Get
            Set(value As String)
                Dim wb = Sheet.Workbook
                ' A new style carrying only this number format replaces each cell's whole style,
                ' so bold and any other formatting are lost; SpreadsheetGear changes only the
                ' format.
                Dim style = wb.CreateCellStyle()
                style.DataFormat = wb.CreateDataFormat().GetFormat(value)
                For Each c In ExistingCells()
                    c.CellStyle = style
                Next
                If _wholeColumns Then
                    For col As Integer = Col1 To Col2
                        Sheet.SetDefaultColumnStyle(col, style)
                    Next
                End If
            End Set
        End Property

        Public Sub AutoFit()
            For col As Integer = Col1 To Col2
                Sheet.AutoSizeColumn(col)
            Next
        End Sub

        ''' <summary>Writes the table from the top-left cell: a header row of column names unless NoColumnHeaders, then the rows.</summary>
        Public Sub CopyFromDataTable(table As System.Data.DataTable, flags As Data.SetDataFlags)
            Dim r As Integer = Row1
            If (flags And Data.SetDataFlags.NoColumnHeaders) = 0 Then
                For i As Integer = 0 To table.Columns.Count - 1
                    CellAt(r, Col1 + i, True).SetCellValue(table.Columns(i).ColumnName)
                Next
                r += 1
            End If
            Dim dateStyle As ICellStyle = Nothing
            For Each dr As System.Data.DataRow In table.Rows
                For i As Integer = 0 To table.Columns.Count - 1
                    Dim cell = CellAt(r, Col1 + i, True)
                    Dim v = dr(i)
                    If v Is DBNull.Value OrElse v Is Nothing Then Continue For
                    Select Case Type.GetTypeCode(v.GetType())
                        Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.SByte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                            cell.SetCellValue(Convert.ToDouble(v))
                        Case TypeCode.Boolean
                            cell.SetCellValue(CBool(v))
                        Case TypeCode.DateTime
                            If dateStyle Is Nothing Then
                                dateStyle = Sheet.Workbook.CreateCellStyle()
                                dateStyle.DataFormat = Sheet.Workbook.CreateDataFormat().GetFormat("m/d/yyyy")
                            End If
                            cell.SetCellValue(CDate(v))
                            cell.CellStyle = dateStyle
                        Case Else
                            cell.SetCellValue(v.ToString())
                    End Select
                Next
                r += 1
            Next
        End Sub

        ''' <summary>Reads the range into a table: the first row names the columns unless NoColumnHeaders; FormattedText reads the text as shown.</summary>
        Public Function GetDataTable(flags As Data.GetDataFlags) As System.Data.DataTable
            Dim dt As New System.Data.DataTable()
            Dim fmt As New DataFormatter()
            Dim ev = Sheet.Workbook.GetCreationHelper().CreateFormulaEvaluator()
            Dim headers As Boolean = (flags And Data.GetDataFlags.NoColumnHeaders) = 0
            For col As Integer = Col1 To Col2
                Dim name As String = If(headers, fmt.FormatCellValue(CellAt(Row1, col, False), ev), "")
                If String.IsNullOrEmpty(name) OrElse dt.Columns.Contains(name) Then name = "Column" & (col - Col1 + 1)
                dt.Columns.Add(name)
            Next
            For r As Integer = If(headers, Row1 + 1, Row1) To Row2
                Dim values(Col2 - Col1) As Object
                For col As Integer = Col1 To Col2
                    Dim c = CellAt(r, col, False)
                    If c Is Nothing Then
                        values(col - Col1) = DBNull.Value
                    ElseIf (flags And Data.GetDataFlags.FormattedText) <> 0 OrElse c.CellType <> CellType.Numeric Then
                        values(col - Col1) = fmt.FormatCellValue(c, ev)
                    Else
                        values(col - Col1) = c.NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture)
                    End If
                Next
                dt.Rows.Add(values)
            Next
            Return dt
        End Function

        Friend Function CellAt(r As Integer, c As Integer, create As Boolean) As ICell
            Dim row = Sheet.GetRow(r)
            If row Is Nothing Then
                If Not create Then Return Nothing
                row = Sheet.CreateRow(r)
            End If
            Dim cell = row.GetCell(c)
            If cell Is Nothing AndAlso create Then cell = row.CreateCell(c)
            Return cell
        End Function

        Friend Iterator Function ExistingCells() As IEnumerable(Of ICell)
            For r As Integer = Row1 To Row2
                For c As Integer = Col1 To Col2
                    Dim cell = CellAt(r, c, Not _wholeColumns)
                    If cell IsNot Nothing Then Yield cell
                Next
            Next
        End Function
    End Class
End Namespace
