' Stands in for CrystalDecisions.CrystalReports.Engine.ReportDocument: loads a report, takes its data and
' parameters, and exports or prints them (the data source's rows as text lines; .rpt layouts are not rendered).
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Inherits System.ComponentModel.Component

        Private _source As Object
        Public Property FileName As String
        Public ReadOnly Property ExportOptions As New ExportOptions
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public ReadOnly Property ParameterFields As New ParameterFields
        Public ReadOnly Property Database As New Database

        ''' <summary>Opens a report file; it must exist.</summary>
        Public Overridable Sub Load(fileName As String)
            If Not IO.File.Exists(fileName) Then Throw New IO.FileNotFoundException("Report file not found", fileName)
            ' Only the file name is kept, and the report's tables stay empty until SetDataSource,
            ' whereas Crystal reads them from the report file on Load.
            Me.FileName = fileName
        End Sub

        ''' <summary>The report's data: a DataSet, a DataTable or a list of objects. Its tables become the report's tables.</summary>
        Public Sub SetDataSource(source As Object)
            _source = source
            Database.Tables.Clear()
            For Each t As DataTable In SourceTables()
                Database.Tables.Add(New Table With {.Name = t.TableName, .Location = t.TableName})
            Next
        End Sub

        Public Sub SetParameterValue(name As String, value As Object)
            Dim p As ParameterField = ParameterFields(name)
            ' A name the report does not have is added here as a new parameter, whereas Crystal
            ' fails for a parameter the report does not define.
            If p Is Nothing Then
                p = New ParameterField With {.Name = name}
                ParameterFields.Add(p)
            End If
            p.CurrentValue = value
        End Sub

        ''' <summary>Exports to the file and format given in ExportOptions.</summary>
        Public Sub Export()
            Dim dest = TryCast(ExportOptions.DestinationOptions, DiskFileDestinationOptions)
            If ExportOptions.ExportDestinationType <> ExportDestinationType.DiskFile OrElse dest Is Nothing Then
                Throw New InvalidOperationException("Only disk-file export is set up")
            End If
            ExportToDisk(ExportOptions.ExportFormatType, dest.DiskFileName)
        End Sub

        Public Sub ExportToDisk(format As ExportFormatType, fileName As String)
            Select Case format
                Case ExportFormatType.PortableDocFormat
                    PdfTextWriter.Write(fileName, Lines())
                Case ExportFormatType.WordForWindows
                    IO.File.WriteAllText(fileName, "{\rtf1\ansi " & String.Join("\par ", Lines().Select(Function(l) l.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}"))) & "}")
                ' Any format other than PDF or Word throws here, though Crystal also exports other
                ' formats such as Excel.
                Case Else
                    Throw New NotSupportedException(format.ToString())
            End Select
        End Sub

        ''' <summary>Prints the report's lines to PrintOptions.PrinterName (the default printer when empty); with no printer
        ''' installed, the job goes to the printer stand-in's folder (Printer).</summary>
        Public Sub PrintToPrinter(nCopies As Integer, collated As Boolean, startPageN As Integer, endPageN As Integer)
            ' The page range is ignored and every line is printed, where Crystal prints only pages
            ' startPageN to endPageN; with no printer installed, the copy count and collation are
            ' ignored as well.
            Dim text As List(Of String) = Lines()
            If Printer.NoneInstalled Then
                Printer.Print(PrintOptions.PrinterName, IO.Path.GetFileNameWithoutExtension(If(FileName, GetType(ReportDocument).Name)), text)
                Return
            End If
            Using doc As New Drawing.Printing.PrintDocument()
                If PrintOptions.PrinterName <> "" Then doc.PrinterSettings.PrinterName = PrintOptions.PrinterName
                doc.PrinterSettings.Copies = CShort(Math.Max(1, nCopies))
                doc.PrinterSettings.Collate = collated
                doc.DefaultPageSettings.Landscape = PrintOptions.PaperOrientation = PaperOrientation.Landscape
                Dim i As Integer = 0
                AddHandler doc.PrintPage, Sub(s, e)
                                              Using f As New Drawing.Font("Courier New", 9)
                                                  Dim y As Single = e.MarginBounds.Top
                                                  While i < text.Count AndAlso y + f.Height <= e.MarginBounds.Bottom
                                                      e.Graphics.DrawString(text(i), f, Drawing.Brushes.Black, e.MarginBounds.Left, y)
                                                      y += f.Height : i += 1
                                                  End While
                                              End Using
                                              e.HasMorePages = i < text.Count
                                          End Sub
                doc.Print()
            End Using
        End Sub

        Public Sub Close()
            _source = Nothing
            FileName = Nothing
        End Sub

        Private Function SourceTables() As List(Of DataTable)
            Dim result As New List(Of DataTable)
            If TypeOf _source Is DataSet Then
                result.AddRange(DirectCast(_source, DataSet).Tables.Cast(Of DataTable)())
            ElseIf TypeOf _source Is DataTable Then
                result.Add(DirectCast(_source, DataTable))
            ElseIf TypeOf _source Is IEnumerable Then
                Dim t As New DataTable("Data")
                For Each item In DirectCast(_source, IEnumerable)
                    Dim props = item.GetType().GetProperties()
                    If t.Columns.Count = 0 Then props.ToList().ForEach(Sub(p) t.Columns.Add(p.Name))
                    t.Rows.Add(props.Select(Function(p) If(p.GetValue(item, Nothing), DBNull.Value)).ToArray())
                Next
                result.Add(t)
            End If
            Return result
        End Function

        ''' <summary>The report as text: the parameters, then each table's columns and rows.</summary>
        Friend Function Lines() As List(Of String)
            Dim result As New List(Of String) From {IO.Path.GetFileNameWithoutExtension(If(FileName, GetType(ReportDocument).Name))}
            For Each p In ParameterFields
                result.Add(String.Format("{0} = {1}", p.Name, p.CurrentValue))
            Next
            For Each t In SourceTables()
                result.Add("")
                result.Add(t.TableName)
                result.Add(String.Join(" | ", t.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName)))
                For Each r As DataRow In t.Rows
                    result.Add(String.Join(" | ", r.ItemArray.Select(Function(v) Convert.ToString(v))))
                Next
            Next
            Return result
        End Function
    End Class

    ''' <summary>Base of the typed report classes built from a report layout.</summary>
    Public Class ReportClass
        Inherits ReportDocument
    End Class
End Namespace
