' Stands in for SpreadsheetGear.IWorkbook: a workbook held by NPOI.
Namespace SpreadsheetGear
    Public Class IWorkbook
        Friend ReadOnly Book As NPOI.SS.UserModel.IWorkbook

        Friend Sub New(book As NPOI.SS.UserModel.IWorkbook)
            Me.Book = book
        End Sub

        Public ReadOnly Property Worksheets As IWorksheets
            Get
                Return New IWorksheets(Me)
            End Get
        End Property

        Public Sub SaveAs(fileName As String, format As FileFormat)
            ' Writes the file in the workbook's own format, never converting, unlike
            ' SpreadsheetGear's SaveAs.
            Dim target As NPOI.SS.UserModel.IWorkbook = Book
            If format = FileFormat.Excel8 AndAlso TypeOf Book IsNot NPOI.HSSF.UserModel.HSSFWorkbook Then
                Throw New NotSupportedException("Excel8 needs a workbook created as .xls")
            End If
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write)
                target.Write(fs)
            End Using
        End Sub

        Public Sub Close()
            Book.Close()
        End Sub
    End Class
End Namespace
