' Copies an invoice's XML and PDF from the series' monthly output folder into a repository folder
' rooted at the PrinterNameNotas setting. For series "PAG", an order number containing "|" sends a
' copy of both files into one subfolder per order. A single order number uses one order subfolder,
' and an empty one uses the root itself. Missing target folders are created. FindInvoiceFile
' locates each file, and errors are printed and rethrown with the method name.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.Funciones

Namespace BusinessLayer.Interfaces

#Region "Interfaz FENRERO"
Public Class CLS_InterfazFenreroBAL
    Public Shared Sub SaveFiles_PDF_XML_Repository(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            Dim AddendaDirectory As String
            Dim FileNamePDFXML As String

            Dim Serie As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(ComprobanteInfo.FolioSeries)

            ' A series with BookId 0 or less skips all copying without raising an error.
            If Serie.BookId > 0 Then
                ' The source path is built exactly as in the Dalmelio interface: the root, then
                ' "_" with year and two-digit month, then "\_" with the series and a backslash.
                AddendaDirectory = $"{mod_path_(gSystemConfig.OutputDirectory)}_{Format(Year(ComprobanteInfo.InvoiceDate), "00##")}{Format(Month(ComprobanteInfo.InvoiceDate), "0#")}\_{Serie.Serie}\"
                FileNamePDFXML = $"{Serie.Serie.Trim}{ComprobanteInfo.FolioNumber}"

                If Not IO.Directory.Exists(AddendaDirectory) Then
                    Throw New System.Exception("el 'directorio de salida' de la interfase, no existe.")
                End If
                ' The order number is concatenated directly onto this root, so the root needs a
                ' trailing backslash for the order to become a subfolder.
                Dim InvoicedFilesSourceDirectory As String = gSystemConfig.PrinterNameNotas

                ' This compares the untrimmed series text exactly with "PAG".
                If Serie.Serie = "PAG" Then
                    'configuracion Particular de la interfaz 
                    'procesar la orden

                    If Not String.IsNullOrEmpty(GenericSQLOperation.NumeroOrden) Then
                        If GenericSQLOperation.NumeroOrden.Contains("|") Then
                            'Multiples ordenes
                            Dim Ordenes As String() = Split(GenericSQLOperation.NumeroOrden, "|")
                            Dim ActualizedInvoicedFilesSourceDirectory As String
                            For Each Orden As String In Ordenes
                                ActualizedInvoicedFilesSourceDirectory = InvoicedFilesSourceDirectory & Orden & "\"

                                If Not IO.Directory.Exists(ActualizedInvoicedFilesSourceDirectory) Then
                                    IO.Directory.CreateDirectory(ActualizedInvoicedFilesSourceDirectory)
                                End If

                                ' Both searches run again on each pass and find the same files,
                                ' which are then copied into every order folder.
                                Dim SourceFileXML As String = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".xml")
                                Dim SourceFilePDF As String = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".pdf")

                                ' There is no not-found check here. An empty name leaves the
                                ' folder as the copy source, FileCopy fails, and that error
                                ' reaches the catch.
                                FileSystem.FileCopy(AddendaDirectory & SourceFileXML, ActualizedInvoicedFilesSourceDirectory & SourceFileXML)
                                FileSystem.FileCopy(AddendaDirectory & SourceFilePDF, ActualizedInvoicedFilesSourceDirectory & SourceFilePDF)
                            Next
                        Else
                            'Solo una Orden
                            InvoicedFilesSourceDirectory = InvoicedFilesSourceDirectory & GenericSQLOperation.NumeroOrden & "\"

                            If Not IO.Directory.Exists(InvoicedFilesSourceDirectory) Then
                                IO.Directory.CreateDirectory(InvoicedFilesSourceDirectory)
                            End If
                            Dim SourceFileXML As String = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".xml")
                            Dim SourceFilePDF As String = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".pdf")

                            FileSystem.FileCopy(AddendaDirectory & SourceFileXML, InvoicedFilesSourceDirectory & SourceFileXML)
                            FileSystem.FileCopy(AddendaDirectory & SourceFilePDF, InvoicedFilesSourceDirectory & SourceFilePDF)
                        End If
                    Else
                        'Las ordenes no existen

                        If Not IO.Directory.Exists(InvoicedFilesSourceDirectory) Then
                            IO.Directory.CreateDirectory(InvoicedFilesSourceDirectory)
                        End If
                        Dim SourceFileXML As String = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".xml")
                        Dim SourceFilePDF As String = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".pdf")

                        FileSystem.FileCopy(AddendaDirectory & SourceFileXML, InvoicedFilesSourceDirectory & SourceFileXML)
                        FileSystem.FileCopy(AddendaDirectory & SourceFilePDF, InvoicedFilesSourceDirectory & SourceFilePDF)
                    End If
                Else
                    'Configuracion Particular de la interfaz NO SON PAGARES

                    If Not String.IsNullOrEmpty(GenericSQLOperation.NumeroOrden) Then
                        ' For series other than "PAG", the order number is used whole as one
                        ' subfolder name, without splitting on "|".
                        InvoicedFilesSourceDirectory = InvoicedFilesSourceDirectory & GenericSQLOperation.NumeroOrden & "\"

                    End If

                    If Not IO.Directory.Exists(InvoicedFilesSourceDirectory) Then
                        IO.Directory.CreateDirectory(InvoicedFilesSourceDirectory)
                    End If
                    Dim SourceFileXML As String
                    Dim SourceFilePDF As String

                    SourceFileXML = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".xml")
                    SourceFilePDF = FindInvoiceFile(AddendaDirectory.Trim, FileNamePDFXML, ".pdf")

                    FileSystem.FileCopy(AddendaDirectory & SourceFileXML, InvoicedFilesSourceDirectory & SourceFileXML)
                    FileSystem.FileCopy(AddendaDirectory & SourceFilePDF, InvoicedFilesSourceDirectory & SourceFilePDF)
                End If
            End If

        Catch ex As System.Exception
            Dim strMessage As String = $"CLS_InterfazFenreroBAL.SaveFiles_PDF_XML_Repository: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Sub

    ''' <summary>
    ''' First file in Folder named Prefix, then anything, then Extension, skipping names where a digit
    ''' follows the prefix (they belong to another folio: folio 12 and A123.xml).
    ''' </summary>
    Private Shared Function FindInvoiceFile(ByVal Folder As String, ByVal Prefix As String, ByVal Extension As String) As String
        ' The pattern is the prefix, any text, then the extension: prefix "A12" with ".pdf"
        ' searches "A12*.pdf".
        Dim Found As String = Dir(Folder & Prefix & "*" & Extension)
        ' With prefix "A12", "A123.xml" is skipped because '3' follows the prefix, and "A12.xml"
        ' is accepted because '.' follows it. The length check keeps the index inside the name.
        ' Dir() continues the latest search, so each call must finish before the next starts, as
        ' the calls above do.
        Do While Found <> String.Empty AndAlso Found.Length > Prefix.Length AndAlso Char.IsDigit(Found(Prefix.Length))
            Found = Dir()
        Loop
        ' This returns an empty string when nothing is left after skipping.
        Return Found
    End Function

End Class
#End Region
End Namespace
