Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>
        ''' Downloads the stamped XML of an invoice the Facturak service lists (a row with UUID,
        ''' Serie and Folio) from the blob storage account (its encrypted connection string, as the
        ''' resources keep it): blob lorvavex/XMLS/{issuer RFC}/{UUID}.xml of container lorvavex. It
        ''' is written into the folder as {Serie}{Folio}.xml, the name the import reads.
        ''' </summary>
        Public Async Function DescargarXmlBlob(ByVal Carpeta As String, ByVal ContenedorCifrado As String, ByVal EmisorRFC As String, ByVal Factura As DataRow) As Task
            Dim blob As New BlobStorage.BlobStorage
            Dim nombreBlob As String = String.Format("lorvavex/XMLS/{0}/{1}.xml", EmisorRFC, Factura("UUID"))
            Using xml As IO.MemoryStream = Await blob.GetBlob(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(ContenedorCifrado), "lorvavex", nombreBlob)
                IO.File.WriteAllBytes(IO.Path.Combine(Carpeta, String.Format("{0}{1}.xml", Factura("Serie"), Factura("Folio"))), xml.ToArray())
            End Using
        End Function

    End Class
End Namespace
