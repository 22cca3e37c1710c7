' Stands in for SpreadsheetGear.IWorksheets: the sheets of a workbook, by index.
Namespace SpreadsheetGear
    Public Class IWorksheets
        Implements IEnumerable(Of IWorksheet)
        Private ReadOnly _wb As IWorkbook

        Friend Sub New(wb As IWorkbook)
            _wb = wb
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As IWorksheet
            Get
                Return New IWorksheet(_wb.Book.GetSheetAt(index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _wb.Book.NumberOfSheets
            End Get
        End Property

        ''' <summary>Adds a sheet after the last one, named "SheetN".</summary>
        Public Function Add() As IWorksheet
            Dim n As Integer = _wb.Book.NumberOfSheets + 1
            While _wb.Book.GetSheet("Sheet" & n) IsNot Nothing
                n += 1
            End While
            Return New IWorksheet(_wb.Book.CreateSheet("Sheet" & n))
        End Function

        Public Function GetEnumerator() As IEnumerator(Of IWorksheet) Implements IEnumerable(Of IWorksheet).GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
