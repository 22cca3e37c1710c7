' Copies the XML generated for an invoice out of its series' monthly output folder into the root
' output folder, under a name taken from the operation's text file. It looks up the series with
' CLS_SerieBAL, builds the folder path from the invoice date and series, finds the file with the
' Visual Basic Dir search, and copies it. Any failure is printed to the console and rethrown with
' the method name in front.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.Funciones

Namespace BusinessLayer.Interfaces
#Region "Interfaz Grupo Dalmelio"
Public Class CLS_IntefazGrupoDalmelioBAL
    Public Shared Sub SaveFile_XML_InputDirectory(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ComprobanteInfo As CLS_ComprobanteInfo)
        Try

            Dim AddendaDirectory As String
            Dim FileNamePDFXML As String

            ' A series with BookId 0 or less skips the whole copy without raising an error.
            Dim Serie As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(ComprobanteInfo.FolioSeries)

            If Serie.BookId > 0 Then
                ' The path is the normalised output root, then "_" with the year and a two-digit
                ' month (month 3 becomes "03"), then "\_" with the series and a trailing
                ' backslash.
                AddendaDirectory = $"{mod_path_(gSystemConfig.OutputDirectory)}_{Format(Year(ComprobanteInfo.InvoiceDate), "00##")}{Format(Month(ComprobanteInfo.InvoiceDate), "0#")}\_{Serie.Serie}\"
                ' The file prefix is the trimmed series followed by the folio: series "A" and
                ' folio 12 give "A12".
                FileNamePDFXML = $"{Serie.Serie.Trim}{ComprobanteInfo.FolioNumber}"

                If Not IO.Directory.Exists(AddendaDirectory) Then
                    Throw New System.Exception("el 'directorio de salida' de la interfase, no existe.")
                End If

                Dim FacturakFileName As String = GenericSQLOperation.FacturakFileNameTXT
                ' Mid cuts the last four characters, so "X.txt" becomes "X" and then "X.xml". A
                ' name shorter than four characters makes Mid throw, and the catch below wraps
                ' that error.
                FacturakFileName = Mid(FacturakFileName, 1, FacturakFileName.Length - 4)
                FacturakFileName &= ".xml"

                ' Dir returns only the file name, not the folder, which is why the folder is added
                ' again when copying. Dir() with no arguments continues the same search.
                Dim SourceFile As String = Dir(AddendaDirectory.Trim & FileNamePDFXML & "*.xml")
                ' Names where a digit follows the folio belong to another folio (folio 12 and A123.xml).
                Do While SourceFile <> String.Empty AndAlso SourceFile.Length > FileNamePDFXML.Length AndAlso Char.IsDigit(SourceFile(FileNamePDFXML.Length))
                    SourceFile = Dir()
                Loop
                ' An empty result means no file matched after the skipping above.
                If SourceFile = String.Empty Then Throw New System.Exception($"no existe el archivo XML {FileNamePDFXML} en el directorio de salida.")

                ' OutputDirectory is normalised by the path helper before the file name is joined.
                FileSystem.FileCopy(AddendaDirectory & SourceFile, mod_path_(gSystemConfig.OutputDirectory) & FacturakFileName)
            End If

        Catch ex As System.Exception
            ' This also wraps the method's own "directory missing" and "file missing" exceptions,
            ' so callers always see the prefixed message.
            Dim strMessage As String = $"CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Sub

End Class
#End Region
End Namespace
