Option Strict Off
Option Explicit On

Imports LORVAVEX.PROCNASA
Imports Ope = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports EO = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects


Namespace BusinessLayer.Interfaces
''' <summary>
''' Copies a generated invoice XML from the dated series folder into the output directory, under the
''' name chosen for the interface run.
''' </summary>
Public Class CLS_IntefazGrupoDalmelioBAL

    Public Shared Sub SaveFile_XML_InputDirectory(ByVal GenericSQLOperation As EO.CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try


            Dim BAL As New CLS_SerieBAL
            Dim ArchivoNombre, Path As String
            Dim SerieInfo As CLS_SerieInfo = BAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)


            ' Nothing is copied unless the series has a book (BookId above 0).
            If SerieInfo.BookId > 0 Then
                ' Output directory, "_", four-digit year, two-digit month, "\_", series; e.g.
                ' month 3 and series "A" give "..._<year>03\_A\".
                Path = String.Format(
                    "{0}_{1}{2}\_{3}\",
                    mod_path_(gSystemConfig.OutputDirectory),
                    Format(Year(ComprobanteInfo.InvoiceDate), "00##"),
                    Format(Month(ComprobanteInfo.InvoiceDate), "0#"),
                    SerieInfo.Serie
                )

                ' Trimmed series plus folio, e.g. "A" and 125 give "A125".
                ArchivoNombre = String.Format(
                    "{0}{1}",
                    SerieInfo.Serie.Trim(),
                    ComprobanteInfo.FolioNumber
                )

                If Not IO.Directory.Exists(Path) Then Throw New Exception("el 'directorio de salida' de la interfase, no existe.")

                Dim NombreArchPDF As String = GenericSQLOperation.FacturakFileNameTXT
                ' Drops the last four characters and adds ".xml", e.g. "F001.txt" becomes
                ' "F001.xml"; a name shorter than four characters fails here.
                NombreArchPDF = Mid(NombreArchPDF, 1, NombreArchPDF.Length - 4)
                NombreArchPDF = NombreArchPDF + ".xml"

                '1) Jalamos los archivos desde el directorio Temporal a el [directorio Destino] (con el nombre definido por el operador al momento de realizar la interfase)
                Dim FilePDF As String = Dir(Path.Trim + ArchivoNombre + "*.xml", FileAttribute.Normal)
                ' Skips names where the folio continues with more digits (e.g. "A125" for "A12").
                Do While FilePDF <> "" AndAlso Char.IsDigit(FilePDF(ArchivoNombre.Length))
                    FilePDF = Dir()
                Loop
                ' OutputDirectory is normalised by the path helper before the name is appended.
                FileCopy(Path + FilePDF, mod_path_(gSystemConfig.OutputDirectory) + NombreArchPDF)


            End If

        Catch ex As Exception
            Dim Msg = String.Format("CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try


    End Sub

End Class
End Namespace
