' Stands in for a printer (a device; none is installed here). With no printer installed, ReportDocument.PrintToPrinter
' hands each print job to this stand-in, which writes it as a PDF (the stand-in's PDF export, PdfTextWriter) into the
' printer folder <CommonApplicationData>/Minetra/Printer (under Mono: /usr/share/Minetra/Printer), named
' <printer>_<report>_<yyyyMMddHHmmssfff>.pdf ("default" for the default printer); the program goes on as after printing.
Namespace CrystalDecisions.CrystalReports.Engine
    Friend NotInheritable Class Printer
        ''' <summary>The folder each print job is written to.</summary>
        Public Shared ReadOnly Property Folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Minetra", "Printer")

        ''' <summary>True when the machine has no printer: print jobs then go to the folder.</summary>
        Public Shared ReadOnly Property NoneInstalled As Boolean
            Get
                Return Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0
            End Get
        End Property

        ''' <summary>Writes one print job; returns the file written.</summary>
        Public Shared Function Print(printerName As String, reportName As String, lines As List(Of String)) As String
            Dim name = String.Format("{0}_{1}_{2:yyyyMMddHHmmssfff}.pdf", If(String.IsNullOrEmpty(printerName), "default", printerName), reportName, Now)
            For Each c In IO.Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            IO.Directory.CreateDirectory(Folder)
            Dim file = IO.Path.Combine(Folder, name)
            PdfTextWriter.Write(file, lines)
            Return file
        End Function
    End Class
End Namespace
