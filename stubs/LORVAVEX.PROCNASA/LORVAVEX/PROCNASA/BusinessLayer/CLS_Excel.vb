' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel: spreadsheet and CSV data in and out,
' reading .xls/.xlsx through ExcelDataReader and writing workbooks (Office Open XML content) through ClosedXML.
' The first row of a sheet holds the column names; an empty cell is DBNull, as the workbook drivers give it.
Imports System.IO
Imports ClosedXML.Excel
Imports ExcelDataReader

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Excel
        ''' <summary>Every sheet of the workbook as a table named as the sheet.</summary>
        Public Shared Function GetExcelData(FileName As String) As DataSet
            Dim ds As New DataSet()
            Using fs = File.Open(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), r = ExcelReaderFactory.CreateReader(fs)
                Do
                    Dim dt = ds.Tables.Add(r.Name)
                    If r.Read() Then
                        For c = 0 To r.FieldCount - 1
                            Dim name = Convert.ToString(r.GetValue(c)).Trim()
                            If name = "" OrElse dt.Columns.Contains(name) Then name = "F" & (c + 1)
                            dt.Columns.Add(name)
                        Next
                        While r.Read()
                            Dim values(dt.Columns.Count - 1) As Object
                            For c = 0 To values.Length - 1
                                Dim text = If(c < r.FieldCount, Convert.ToString(r.GetValue(c)), "")
                                values(c) = If(text = "", CObj(DBNull.Value), text)
                            Next
                            If values.Any(Function(v) Not IsDBNull(v)) Then dt.Rows.Add(values)
                        End While
                    End If
                Loop While r.NextResult()
            End Using
            Return ds
        End Function

        Public Shared Function GetExcelDataXLSX(FileName As String) As DataSet
            Return GetExcelData(FileName)
        End Function

        Public Shared Function GetExcelDataSet(FileName As String) As DataSet
            Return GetExcelData(FileName)
        End Function

        ''' <summary>A comma-separated file (quoted fields allowed) as a table; the first line holds the column names.</summary>
        Public Shared Function GetCSVFileData(FileName As String) As DataTable
            Dim dt As New DataTable(Path.GetFileNameWithoutExtension(FileName))
            Using p As New FileIO.TextFieldParser(FileName) With {.TextFieldType = FileIO.FieldType.Delimited, .HasFieldsEnclosedInQuotes = True}
                p.SetDelimiters(",")
                If p.EndOfData Then Return dt
                For Each h In p.ReadFields()
                    dt.Columns.Add(If(dt.Columns.Contains(h), h & dt.Columns.Count, h))
                Next
                While Not p.EndOfData
                    dt.Rows.Add(p.ReadFields().Take(dt.Columns.Count).Cast(Of Object).ToArray())
                End While
            End Using
            Return dt
        End Function

        ''' <summary>Writes the table to FileName (".xls" appended when it has no extension).</summary>
        Public Shared Sub Save2ExcelFile(Table As DataTable, FileName As String)
            Dim ds As New DataSet()
            ds.Tables.Add(Table.Copy())
            Save(ds, FileName)
        End Sub

        ''' <summary>Writes the table, or every table of the DataSet, to Folder\Name.xls.</summary>
        Public Shared Sub Save2ExcelFile(Data As Object, Folder As String, Name As String)
            Dim ds As DataSet = TryCast(Data, DataSet)
            If ds Is Nothing Then
                ds = New DataSet()
                ds.Tables.Add(CType(Data, DataTable).Copy())
            End If
            Save(ds, Path.Combine(Folder, Name & ".xls"))
        End Sub

        Private Shared Sub Save(ds As DataSet, FileName As String)
            If Path.GetExtension(FileName) = "" Then FileName &= ".xls"
            Using wb As New XLWorkbook()
                For Each dt As DataTable In ds.Tables
                    wb.Worksheets.Add(dt, If(String.IsNullOrEmpty(dt.TableName), "Hoja" & (wb.Worksheets.Count + 1), dt.TableName))
                Next
                Using fs = File.Create(FileName)
                    wb.SaveAs(fs)
                End Using
            End Using
        End Sub

        ''' <summary>Opens the file with the program the system associates with it.</summary>
        Public Shared Sub OpenExcelFile(FileName As String)
            Process.Start(New ProcessStartInfo(FileName) With {.UseShellExecute = True})
        End Sub
    End Class
End Namespace
