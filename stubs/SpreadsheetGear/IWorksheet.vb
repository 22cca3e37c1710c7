' Stands in for SpreadsheetGear.IWorksheet: a worksheet's cells and used range.
Namespace SpreadsheetGear
    Public Class IWorksheet
        Inherits ISheet

        Friend Sub New(sheet As NPOI.SS.UserModel.ISheet)
            MyBase.New(sheet)
        End Sub

        ''' <summary>The range at an A1-style address, e.g. "A1" or "A1:H1".</summary>
        Public ReadOnly Property Cells(address As String) As IRange
            Get
                Return New IRange(Sheet, 0, 0, 0, 0).Item(address)
            End Get
        End Property

        ''' <summary>From the first to the last row and column holding cells.</summary>
        Public ReadOnly Property UsedRange As IRange
            Get
                Dim lastCol As Integer = 0
                For r As Integer = Sheet.FirstRowNum To Sheet.LastRowNum
                    Dim row = Sheet.GetRow(r)
                    If row IsNot Nothing AndAlso row.LastCellNum > lastCol Then lastCol = row.LastCellNum
                Next
                Return New IRange(Sheet, Sheet.FirstRowNum, 0, Sheet.LastRowNum, Math.Max(lastCol - 1, 0))
            End Get
        End Property
    End Class
End Namespace
