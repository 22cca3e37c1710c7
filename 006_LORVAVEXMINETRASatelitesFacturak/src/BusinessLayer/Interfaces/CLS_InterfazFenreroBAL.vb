' Copies the XML and PDF of an issued document from the dated, per-series output folder into a
' folder under gSystemConfig.PrinterNameNotas. SaveFiles_PDF_XML_Repository looks up the series
' with CLS_SerieBAL and builds the source folder and the series-plus-folio file prefix. It then
' picks the destination: a non-empty NumeroOrden adds a subfolder, and for series PAG a
' '|'-separated NumeroOrden copies the pair into one subfolder per order. FindInvoiceFile locates
' each file by prefix. Nothing happens when the series BookId is not above zero.
Option Strict Off
Option Explicit On

Imports LORVAVEX.PROCNASA
Imports Ope = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports EO = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects


Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazFenreroBAL

    Public Shared Sub SaveFiles_PDF_XML_Repository(ByVal GenericSQLOperation As EO.CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try


            Dim BAL As New CLS_SerieBAL
            Dim ArchivoNombre, Path As String
            Dim SerieInfo As CLS_SerieInfo = BAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)


            ' A series with BookId 0 or less is skipped silently, with no folder check, no copy
            ' and no error.
            If SerieInfo.BookId > 0 Then
                ' The source folder is the output directory, then '_' plus a four-digit year and
                ' two-digit month, then '\_' plus the untrimmed series, e.g. a month-3 invoice in
                ' series A ends in _YYYY03\_A\.
                Path = String.Format(
                    "{0}_{1}{2}\_{3}\",
                    mod_path_(gSystemConfig.OutputDirectory),
                    Format(Year(ComprobanteInfo.InvoiceDate), "00##"),
                    Format(Month(ComprobanteInfo.InvoiceDate), "0#"),
                    SerieInfo.Serie
                )

                ' Only here is the series trimmed, e.g. series 'A ' and folio 12 give the prefix
                ' 'A12'.
                ArchivoNombre = String.Format(
                    "{0}{1}",
                    SerieInfo.Serie.Trim(),
                    ComprobanteInfo.FolioNumber
                )

                ' Only the source folder has to exist; destination folders are created on demand
                ' below.
                If Not IO.Directory.Exists(Path) Then Throw New Exception("el 'directorio de salida' de la interfase, no existe.")

                ' Order numbers are appended to this setting directly, so it needs a trailing
                ' separator for them to become subfolders.
                Dim PrinterName As String = gSystemConfig.PrinterNameNotas


                'Evalua que tipo de documento se trata para determinar donde va a ir el archivo.
                If SerieInfo.Serie = "PAG" Then

                    'Evalua si el Pago esta ligado a una o varias ordenes de Servicio
                    If Not String.IsNullOrEmpty(GenericSQLOperation.NumeroOrden) Then

                        'Si el Pago tiene mas de una orden de servicio asociada.
                        If GenericSQLOperation.NumeroOrden.Contains("|") Then
                            Dim PathOS As String
                            ' Each piece becomes its own subfolder, and the same source pair is
                            ' found and copied again for each, e.g. '10|11' fills both ...10\ and
                            ' ...11\.
                            Dim ParticionesO = Split(GenericSQLOperation.NumeroOrden, "|")

                            For Each Orden In ParticionesO

                                PathOS = PrinterName & Orden & "\"
                                If Not IO.Directory.Exists(PathOS) Then
                                    IO.Directory.CreateDirectory(PathOS)
                                End If

                                ' Dir returns only the first file whose name starts with the
                                ' series-and-folio prefix that is not followed by another digit.
                                Dim FileXML As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".xml")
                                Dim FilePDF As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".pdf")

                                FileCopy(Path + FileXML, PathOS + FileXML)
                                FileCopy(Path + FilePDF, PathOS + FilePDF)

                            Next
                        Else

                            ' PrinterName itself is reassigned, so the copies below go into the
                            ' single order subfolder.
                            PrinterName = PrinterName & GenericSQLOperation.NumeroOrden & "\"

                            If Not IO.Directory.Exists(PrinterName) Then
                                IO.Directory.CreateDirectory(PrinterName)
                            End If

                            Dim FileXML As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".xml")
                            Dim FilePDF As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".pdf")

                            FileCopy(Path + FileXML, PrinterName + FileXML)
                            FileCopy(Path + FilePDF, PrinterName + FilePDF)

                        End If

                    Else

                        ' A PAG document with no order number is copied straight into the base
                        ' folder.
                        If Not IO.Directory.Exists(PrinterName) Then
                            IO.Directory.CreateDirectory(PrinterName)
                        End If

                        Dim FileXML As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".xml")
                        Dim FilePDF As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".pdf")

                        FileCopy(Path + FileXML, PrinterName + FileXML)
                        FileCopy(Path + FilePDF, PrinterName + FilePDF)

                    End If

                Else 'Otro tipo de documento.
                    '1) Jalamos los archivos desde el directorio Temporal a el [directorio Destino] (con el nombre definido por el operador al momento de realizar la interfase)

                    If Not String.IsNullOrEmpty(GenericSQLOperation.NumeroOrden) Then PrinterName = PrinterName & GenericSQLOperation.NumeroOrden & "\"

                    ' For any other series, the order subfolder was added above only when
                    ' NumeroOrden is non-empty.
                    If Not IO.Directory.Exists(PrinterName) Then
                        IO.Directory.CreateDirectory(PrinterName)
                    End If

                    Dim FileXML As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".xml")
                    Dim FilePDF As String = FindInvoiceFile(Path.Trim, ArchivoNombre, ".pdf")

                    FileCopy(Path + FileXML, PrinterName + FileXML)
                    FileCopy(Path + FilePDF, PrinterName + FilePDF)

                End If


            End If 'Se Cierra el If SerieInfo.BookId > 0 Then


        Catch ex As Exception
            ' The rethrown Exception carries only this labelled message, not the original
            ' exception.
            Dim Msg = String.Format("CLS_InterfazFenreroBAL.SaveFiles_PDF_XML_Repository: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try


    End Sub

    ''' <summary>
    ''' Returns the first name Dir lists for Prefix*Extension whose character after the prefix is
    ''' not a digit, so 'A12' accepts A12.xml but skips A125.xml; it returns "" when nothing
    ''' matches. Dir() without arguments continues the last search, so each search finishes inside
    ''' this call before the next starts.
    ''' </summary>
    Private Shared Function FindInvoiceFile(ByVal Folder As String, ByVal Prefix As String, ByVal Extension As String) As String
        Dim Found As String = Dir(Folder + Prefix + "*" + Extension, FileAttribute.Normal)
        ' The Length test keeps the index inside the name before the digit check.
        Do While Found <> "" AndAlso Found.Length > Prefix.Length AndAlso Char.IsDigit(Found(Prefix.Length))
            Found = Dir()
        Loop
        Return Found
    End Function

End Class
End Namespace
