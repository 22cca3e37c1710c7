' Helper members of the partial class: two text rewrites that convert between accented characters
' and fixed two- or three-character sequences, an escape of "</br>" for CDATA content, a recorder
' of per-step verification results into a caller's DataRow, and a loader of a certificate as
' Base64. None of these members calls another. SetVerificationStatus changes only the row it is
' given. The certificate loader relies on the class's TempPath as a file cache shared across
' calls.
Imports System.IO
Imports System.Security.Cryptography

Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CFDlib.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CFDlib.Properties
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities

Imports Cryptography.Components
Imports System.ServiceModel
'-----------------------------------------------------
Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL
    ''' <summary>
    ''' Obtiene el texto original
    ''' </summary>
    ''' <param name="OriginalString">Cadena a reemplazar con caracteres especiales</param>
    ''' <returns>Cadena de texto</returns>
    Public Function ReplaceSpecialCharacters(ByVal OriginalString As String) As String
        ' Each Replace runs on the output of the previous one over the whole string, so rule order
        ' decides the result. For example, "EspaÃ±a" matches the rule for "Ã±" and becomes
        ' "España". Text containing none of the patterns comes back unchanged, and a Nothing
        ' argument throws on the first Replace.
        Dim Resultado As String = OriginalString
        ' This pair is dropped outright rather than translated into a character.
        Resultado = Resultado.Replace("Â" & ChrW(129), "")
        Resultado = Resultado.Replace("Ã±", "ñ")
        Resultado = Resultado.Replace("Âº", "º")

        Resultado = Resultado.Replace("Ã" & ChrW(129), "Á")
        Resultado = Resultado.Replace("Ã" & ChrW(137), "É")
        Resultado = Resultado.Replace("Ã" & ChrW(141), "Í")
        Resultado = Resultado.Replace("Ã" & ChrW(147), "Ó")
        Resultado = Resultado.Replace("Ã" & ChrW(148), "Ô")
        Resultado = Resultado.Replace("Ã" & ChrW(154), "Ú")

        Resultado = Resultado.Replace("Ã¡", "á")
        Resultado = Resultado.Replace("Ã©", "é")
        Resultado = Resultado.Replace("Ã¨", "è")
        Resultado = Resultado.Replace("Ã" & ChrW(173), "í")
        Resultado = Resultado.Replace("Ã³", "ó")
        Resultado = Resultado.Replace("Ãº", "ú")

        Resultado = Resultado.Replace("Ã" & ChrW(145), "Ñ")
        Resultado = Resultado.Replace("Ã" & ChrW(156), "Ü")
        Resultado = Resultado.Replace("Ã¼", "ü")
        Resultado = Resultado.Replace("â?º", "›")
        Resultado = Resultado.Replace("Âª" & ChrW(153), "ª")
        Resultado = Resultado.Replace("Â", "")
        Resultado = Resultado.Replace("Â°", "°")
        Resultado = Resultado.Replace("Ã" & ChrW(136), "È")
        Resultado = Resultado.Replace("Ã" & ChrW(153), "Ù")

        ' ya hubo un caso de tipo de comprobante no valido para pagos= NO E, NO I, NO P
        Resultado = Resultado.Replace("Ã" & ChrW(131) & ChrW(141), "Í")
        ' No earlier rule matches "Ã" followed by ChrW(131), so these three-character sequences
        ' reach this point intact.
        Resultado = Resultado.Replace("Ã" & ChrW(131) & ChrW(137), "É")
        Resultado = Resultado.Replace("Ã" & ChrW(131) & ChrW(147), "Ó")

        Return Resultado
    End Function

    ''' <summary>
    ''' Maps the listed accented characters to the sequences that ReplaceSpecialCharacters
    ''' recognises, mostly the same pairs in reverse. For example, "Niño" becomes "NiÃ±o".
    ''' </summary>
    Public Function ReplaceSpecialCharacters2(ByVal OriginalString As String) As String
        Dim Resultado As String = OriginalString
        Resultado = Resultado.Replace("ñ", "Ã±")
        ' "º" is rewritten before the rules for "ú" and "›" insert sequences ending in "º". Those
        ' inserted characters are therefore not expanded again into "Âº".
        Resultado = Resultado.Replace("º", "Âº")

        Resultado = Resultado.Replace("Á", "Ã" & ChrW(129))
        Resultado = Resultado.Replace("É", "Ã" & ChrW(137))
        Resultado = Resultado.Replace("Í", "Ã" & ChrW(141))
        Resultado = Resultado.Replace("Ó", "Ã" & ChrW(147))
        Resultado = Resultado.Replace("Ô", "Ã" & ChrW(148))
        Resultado = Resultado.Replace("Ú", "Ã" & ChrW(154))

        Resultado = Resultado.Replace("á", "Ã¡")
        Resultado = Resultado.Replace("é", "Ã©")
        Resultado = Resultado.Replace("è", "Ã¨")
        Resultado = Resultado.Replace("í", "Ã" & ChrW(173))
        Resultado = Resultado.Replace("ó", "Ã³")
        Resultado = Resultado.Replace("ú", "Ãº")

        Resultado = Resultado.Replace("Ñ", "Ã" & ChrW(145))
        Resultado = Resultado.Replace("Ü", "Ã" & ChrW(156))
        Resultado = Resultado.Replace("ü", "Ã¼")
        Resultado = Resultado.Replace("›", "â?º")
        Resultado = Resultado.Replace("°", "Â°")
        Resultado = Resultado.Replace("È", "Ã" & ChrW(136))
        Resultado = Resultado.Replace("Ù", "Ã" & ChrW(153))
        Resultado = Resultado.Replace("ª", "Âª" & ChrW(153))

        Resultado = Resultado.Replace("Í", "Ã" & ChrW(131) & ChrW(141))
        Resultado = Resultado.Replace("É", "Ã" & ChrW(131) & ChrW(137))
        Resultado = Resultado.Replace("Ó", "Ã" & ChrW(131) & ChrW(147))

        Return Resultado
    End Function
    ''' <summary>
    ''' Reemplazar los caracteres invalidos para nodo CDATA
    ''' </summary>
    ''' <param name="OriginalString">Cadena a reemplazar con caracteres especiales</param>
    ''' <returns>Cadena de texto reemplazada</returns>
    Public Function ReplaceSpecialCharacters3(ByVal OriginalString As String) As String
        ' Only the exact lowercase text "</br>" is changed. Variants such as "<br/>" or "</BR>"
        ' pass through as they are.
        Dim Resultado As String = OriginalString
        ' The result is escaped twice, so an XML reader yields the literal text "&lt;/br&gt;"
        ' rather than a tag.
        Resultado = Resultado.Replace("</br>", "&amp;lt;/br&amp;gt;")
        Return Resultado
    End Function

    ''' <summary>
    ''' Establece el estado del proceso de certificación para alguno de los pasos
    ''' </summary>
    ''' <param name="row"> Fila correspondiente al CFD </param>
    ''' <param name="Step"> Tipo de certificación a aplicar </param>
    ''' <param name="IsValid"> Resultado de la validación </param>
    ''' <param name="Message"> Mensaje para guardar la validación </param>
    Public Sub SetVerificationStatus(ByVal row As DataRow, ByVal [Step] As Short, ByVal IsValid As Boolean, ByVal Message As String)
        ' Each step code writes IsValid into its own column of the row. A missing column is
        ' skipped silently, and an unrecognised code writes no column but still appends the
        ' message below.
        Try
            Select Case [Step]
                ' Step 0 clears these nine columns, including ResultMessage, but leaves Imported
                ' and Complemento untouched. Because the append below also runs for step 0, any
                ' message passed with the reset becomes the first entry of the new ResultMessage.
                Case 0 'PASO 0.- Reinicializar todos los pasos
                    If row.Table.Columns.Contains("CFDStruct") Then row.Item("CFDStruct") = System.DBNull.Value
                    If row.Table.Columns.Contains("OriginalString") Then row.Item("OriginalString") = System.DBNull.Value
                    If row.Table.Columns.Contains("Certificate") Then row.Item("Certificate") = System.DBNull.Value
                    If row.Table.Columns.Contains("Folios") Then row.Item("Folios") = System.DBNull.Value
                    If row.Table.Columns.Contains("DigitalSeal") Then row.Item("DigitalSeal") = System.DBNull.Value
                    If row.Table.Columns.Contains("BasicContent") Then row.Item("BasicContent") = System.DBNull.Value
                    If row.Table.Columns.Contains("IsValid") Then row.Item("IsValid") = System.DBNull.Value
                    If row.Table.Columns.Contains("IsResultSent") Then row.Item("IsResultSent") = System.DBNull.Value
                    If row.Table.Columns.Contains("ResultMessage") Then row.Item("ResultMessage") = System.DBNull.Value

                Case 1 'PASO 1.- Estructura del CFD
                    If row.Table.Columns.Contains("CFDStruct") Then row.Item("CFDStruct") = IsValid

                Case 2 'PASO 2.- Obtención de la cadena original
                    If row.Table.Columns.Contains("OriginalString") Then row.Item("OriginalString") = IsValid

                Case 3 'PASO 3.- Verificir vigencia del certificado
                    If row.Table.Columns.Contains("Certificate") Then row.Item("Certificate") = IsValid

                Case 4 'PASO 4.- Verificar folios
                    If row.Table.Columns.Contains("Folios") Then row.Item("Folios") = IsValid

                Case 5 'PASO 5.- Verificar el sello digital
                    If row.Table.Columns.Contains("DigitalSeal") Then row.Item("DigitalSeal") = IsValid

                Case 6 'PASO 6.- Datos básico (consistencia montos)
                    If row.Table.Columns.Contains("BasicContent") Then row.Item("BasicContent") = IsValid

                Case 7 'PASO 7.- Cancelaciones
                    If row.Table.Columns.Contains("Imported") Then row.Item("Imported") = IsValid

                Case 8 'PASO 8.- ACK enviado del CFD
                    If row.Table.Columns.Contains("IsResultSent") Then row.Item("IsResultSent") = IsValid

                Case 9 'PASO Complemento
                    ' Step 9 stores the message text itself in Complemento. It adds that text to
                    ' ResultMessage only when the result is invalid, so a valid complement leaves
                    ' no line there.
                    If row.Table.Columns.Contains("Complemento") Then row.Item("Complemento") = Message
                    If Not IsValid Then
                        If row.Table.Columns.Contains("ResultMessage") Then
                            If Not String.IsNullOrEmpty(Message) Then _
                                row.Item("ResultMessage") &= String.Format("{0}{1}", Message, vbCrLf)
                        End If
                    End If

                Case 777 'PASO 777.- Ack Procesado
                    If row.Table.Columns.Contains("IsValid") Then row.Item("IsValid") = IsValid
            End Select

            ' For every step except 9, a non-empty message is appended with a CRLF, so
            ' ResultMessage builds up one line per call across the steps.
            If [Step] <> 9 Then
                If row.Table.Columns.Contains("ResultMessage") Then
                    If Not String.IsNullOrEmpty(Message) Then _
                        row.Item("ResultMessage") &= String.Format("{0}{1}", Message, vbCrLf)
                End If
            End If
            ' Pending Windows Forms messages are processed here, so the interface can refresh
            ' between steps.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            ' The failure is printed and rethrown as a new Exception that carries the same
            ' prefixed text.
            Dim ErrorMessage As String = String.Format("CLS_ComprobanteBAL.SetVerificationStatus: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene el certificado en su forma de BASE64 desde el SAT
    ''' </summary>
    Private Function GetBase64CertificateFromSAT(ByVal CertificateNumber As String) As String

        Try
            If Not String.IsNullOrEmpty(CertificateNumber) Then

                ' The downloaded file is cached as "<number>.cer" under TempPath. When that file
                ' already exists, it is reused and nothing is downloaded.
                Dim _ruta_temp As String = Path.Combine(Me.TempPath, String.Format("{0}.cer", CertificateNumber))

                If Not File.Exists(_ruta_temp) Then
                    ' The remote path splits the number into folders of 6, 6, 2, 2 and 2
                    ' characters. For example, "ABCDEFGHIJKLMNOPQRST" gives
                    ' ABCDEF/GHIJKL/MN/OP/QR/ABCDEFGHIJKLMNOPQRST.cer. A number shorter than 18
                    ' characters makes Substring throw.
                    Dim RutaPorTipoConfig As String = String.Format("ftp://ftp2.sat.gob.mx/Certificados/FEA/{0}/{1}/{2}/{3}/{4}/{5}.cer", CertificateNumber.Substring(0, 6), CertificateNumber.Substring(6, 6), CertificateNumber.Substring(12, 2), CertificateNumber.Substring(14, 2), CertificateNumber.Substring(16, 2), CertificateNumber)
                    CLS_FTP.DownLoadFile(RutaPorTipoConfig, _ruta_temp, "", "")
                End If

                ' The Base64 text is produced from the local file, whether it came from the cache
                ' or from the download just made.
                Dim cert As New FirebirdCryptography
                Return cert.GetBase64Certificate(_ruta_temp)
            Else
                Throw New Exception("No es posible obtener el certificado debido a que no se tiene el número de certificado a utilizar.")
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ComprobanteBAL.GetBase64CertificateFromSAT: {0}", ex.Message)

            Console.WriteLine(Message)
            ' Every failure, including an empty number, a short number, a failed download or a
            ' failed read, reaches the caller as the same generic message. Only the console
            ' receives the detail.
            Throw New Exception("No es posible obtener el certificado")

        End Try
    End Function
End Class

End Namespace
