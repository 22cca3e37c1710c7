' Helpers for importing electronic invoice (CFD) files: they repair or re-encode accented
' characters in XML text, fetch RFC lists through the license service proxy, record the per-step
' results of invoice verification on a DataRow, and obtain a certificate as Base64.
' ReplaceSpecialCharacters and ReplaceSpecialCharacters2 mirror each other: the first maps two- or
' three-character sequences back to accented letters, and the second turns those letters into the
' same sequences. SetVerificationStatus is meant to be called once per verification step on the
' same row. Step 0 clears the row, later steps fill their own columns, and every step may add a
' line to ResultMessage.
Imports System.IO
Imports System.Windows.Forms
Imports Cryptography
Imports Cryptography.Components
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

#Region "Nuevas Funciones"
        ''' <summary>
        ''' Only the "C" plus ChrW(17) pair is rewritten, to "Ñ"; every other character is returned
        ''' as received.
        ''' </summary>
        Public Function EliminaCaracteresEspeciales(ByVal XMLString As String) As String
            Dim CFD As String = XMLString

            ' A null or empty input is handed back unchanged, so Nothing in gives Nothing out
            ' instead of an exception from Replace.
            If Not String.IsNullOrEmpty(XMLString) Then
                CFD = CFD.Replace("C" & ChrW(17), "Ñ")
            End If

            Return CFD
        End Function

        ''' <summary>
        ''' A new proxy is created on every call, and LicenseServiceActive is called on it before
        ''' the RFC lookup runs.
        ''' </summary>
        Public Function ListasRFC(ByVal RFC As String) As List(Of String)
            Dim LicenseServiceProxy As New CLS_LicenseServiceProxy
            LicenseServiceProxy.LicenseServiceActive()
            Return LicenseServiceProxy.ListasRFC(RFC)
        End Function

        ''' <summary>
        ''' The replacements run left to right, each on the result of the one before, so earlier
        ''' pairs are applied before later ones see the text; for example "EspaÃ±a" becomes
        ''' "España". A Nothing argument throws, because Replace is called on it directly.
        ''' </summary>
        Public Function ReplaceSpecialCharacters(ByVal OriginalString As String) As String
            Return OriginalString.Replace("Â" & ChrW(129), "").
                                  Replace("Ã±", "ñ").
                                  Replace("Âº", "º").
                                  Replace("Ã" & ChrW(129), "Á").
                                  Replace("Ã" & ChrW(137), "É").
                                  Replace("Ã" & ChrW(141), "Í").
                                  Replace("Ã" & ChrW(147), "Ó").
                                  Replace("Ã" & ChrW(148), "Ô").
                                  Replace("Ã" & ChrW(154), "Ú").
                                  Replace("Ã¡", "á").
                                  Replace("Ã©", "é").
                                  Replace("Ã¨", "è").
                                  Replace("Ã" & ChrW(173), "í").
                                  Replace("Ã³", "ó").
                                  Replace("Ãº", "ú").
                                  Replace("Ã" & ChrW(145), "Ñ").
                                  Replace("Ã" & ChrW(156), "Ü").
                                  Replace("Ã¼", "ü").
                                  Replace("â?º", "›").
                                  Replace("Âª" & ChrW(153), "ª").
                                  Replace("Â", "").
                                  Replace("Â°", "°").
                                  Replace("Ã" & ChrW(136), "È").
                                  Replace("Ã" & ChrW(153), "Ù").
                                  Replace("Ã" & ChrW(131) & ChrW(141), "Í").
                                  Replace("Ã" & ChrW(131) & ChrW(137), "É").
                                  Replace("Ã" & ChrW(131) & ChrW(147), "Ó")
        End Function

        ''' <summary>
        ''' Reverse of ReplaceSpecialCharacters: each accented letter becomes the sequence that
        ''' method turns back into it, so "España" becomes "EspaÃ±a". As in that method, order
        ''' matters, because once a letter is replaced the later pairs for the same letter no longer
        ''' find it.
        ''' </summary>
        Public Function ReplaceSpecialCharacters2(ByVal OriginalString As String) As String
            Return OriginalString.Replace("ñ", "Ã±").
                                  Replace("º", "Âº").
                                  Replace("Á", "Ã" & ChrW(129)).
                                  Replace("É", "Ã" & ChrW(137)).
                                  Replace("Í", "Ã" & ChrW(141)).
                                  Replace("Ó", "Ã" & ChrW(147)).
                                  Replace("Ô", "Ã" & ChrW(148)).
                                  Replace("Ú", "Ã" & ChrW(154)).
                                  Replace("á", "Ã¡").
                                  Replace("é", "Ã©").
                                  Replace("è", "Ã¨").
                                  Replace("í", "Ã" & ChrW(173)).
                                  Replace("ó", "Ã³").
                                  Replace("ú", "Ãº").
                                  Replace("Ñ", "Ã" & ChrW(145)).
                                  Replace("Ü", "Ã" & ChrW(156)).
                                  Replace("ü", "Ã¼").
                                  Replace("›", "â?º").
                                  Replace("°", "Â°").
                                  Replace("È", "Ã" & ChrW(136)).
                                  Replace("Ù", "Ã" & ChrW(153)).
                                  Replace("ª", "Âª" & ChrW(153)).
                                  Replace("Í", "Ã" & ChrW(131) & ChrW(141)).
                                  Replace("É", "Ã" & ChrW(131) & ChrW(137)).
                                  Replace("Ó", "Ã" & ChrW(131) & ChrW(147))
        End Function

        ''' <summary>
        ''' Only the exact text "&lt;/br&gt;" is changed; after one round of entity decoding, the
        ''' inserted text reads as "&amp;lt;/br&amp;gt;" rather than as a tag.
        ''' </summary>
        Public Function ReplaceSpecialCharacters3(ByVal OriginalString As String) As String
            'Nota para DES: Se tuvo q poner 4 veces &lt; porque la instrucción la evalua y remplaza y genera un error con la cadena &lt;/br&gt;
            Return OriginalString.Replace("</br>", "&amp;lt;/br&amp;gt;")
        End Function

        ''' <summary>
        ''' Step selects which verification column gets IsValid: 1 to 8 map to one flag each, 9
        ''' stores Message in Complemento, and 777 sets the overall IsValid. Each column is written
        ''' only if the row's table has it, so tables with fewer columns are accepted.
        ''' </summary>
        Public Sub SetVerificationStatus(ByVal row As DataRow, ByVal [Step] As Short, ByVal IsValid As Boolean, ByVal Message As String)
            Try
                Select Case [Step]
                    ' Step 0 resets the step flags, IsValid, IsResultSent and ResultMessage to
                    ' DBNull before a new run of checks on the row.
                    Case 0
                        If row.Table.Columns.Contains("CFDStruct") Then row.Item("CFDStruct") = DBNull.Value
                        If row.Table.Columns.Contains("OriginalString") Then row.Item("OriginalString") = DBNull.Value
                        If row.Table.Columns.Contains("Certificate") Then row.Item("Certificate") = DBNull.Value
                        If row.Table.Columns.Contains("Folios") Then row.Item("Folios") = DBNull.Value
                        If row.Table.Columns.Contains("DigitalSeal") Then row.Item("DigitalSeal") = DBNull.Value
                        If row.Table.Columns.Contains("BasicContent") Then row.Item("BasicContent") = DBNull.Value
                        If row.Table.Columns.Contains("IsValid") Then row.Item("IsValid") = DBNull.Value
                        If row.Table.Columns.Contains("IsResultSent") Then row.Item("IsResultSent") = DBNull.Value
                        If row.Table.Columns.Contains("ResultMessage") Then row.Item("ResultMessage") = DBNull.Value

                    Case 1 ' -> Estructura del archivo
                        If row.Table.Columns.Contains("CFDStruct") Then row.Item("CFDStruct") = IsValid

                    Case 2 ' -> Cadena original
                        If row.Table.Columns.Contains("OriginalString") Then row.Item("OriginalString") = IsValid

                    Case 3 ' -> Certificado
                        If row.Table.Columns.Contains("Certificate") Then row.Item("Certificate") = IsValid

                    Case 4 ' -> Folios
                        If row.Table.Columns.Contains("Folios") Then row.Item("Folios") = IsValid

                    Case 5 ' -> Sello digital
                        If row.Table.Columns.Contains("DigitalSeal") Then row.Item("DigitalSeal") = IsValid

                    Case 6 ' -> Contenido básico
                        If row.Table.Columns.Contains("BasicContent") Then row.Item("BasicContent") = IsValid

                    Case 7 ' -> Importado
                        If row.Table.Columns.Contains("Imported") Then row.Item("Imported") = IsValid

                    Case 8 ' -> Resultado enviado
                        If row.Table.Columns.Contains("IsResultSent") Then row.Item("IsResultSent") = IsValid

                    ' Here Message is the complement text itself. It is stored whether or not the
                    ' step passed, and it is added to ResultMessage only when IsValid is False.
                    Case 9 ' -> Complemento
                        If row.Table.Columns.Contains("Complemento") Then row.Item("Complemento") = Message
                        If Not IsValid Then
                            If row.Table.Columns.Contains("ResultMessage") AndAlso Not String.IsNullOrEmpty(Message) Then
                                row!ResultMessage &= String.Format("{0}{1}", Message, vbNewLine)
                            End If
                        End If

                    ' A Step value outside the listed cases changes no column, but its Message is
                    ' still appended below.
                    Case 777
                        If row.Table.Columns.Contains("IsValid") Then row.Item("IsValid") = IsValid

                End Select

                ' For every step except 9, a non-empty Message is appended with a trailing
                ' newline; step 3 failing with "Sin certificado", for example, adds "Sin
                ' certificado" plus vbNewLine to the text already there.
                If [Step] <> 9 Then
                    If row.Table.Columns.Contains("ResultMessage") AndAlso Not String.IsNullOrEmpty(Message) Then
                        row!ResultMessage &= String.Format("{0}{1}", Message, vbNewLine)
                    End If
                End If

                ' Lets the Windows Forms message loop process pending events, so a bound grid can
                ' redraw while many rows are checked in one pass.
                Application.DoEvents()
            Catch ex As Exception
                ' Any failure is written to the console and rethrown with the same prefixed text,
                ' so the caller gets the message but not the original exception type.
                Dim msgError = String.Format("CLS_ComprobanteBAL.SetVerificationStatus: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End Sub

        ''' <summary>
        ''' The local file acts as a cache: a certificate already saved in TempPath under its number
        ''' is read directly and not downloaded again.
        ''' </summary>
        Private Function GetBase64CertificateFromSAT(ByVal CertificateNumber As String) As String
            Dim LocalFile As String

            Try
                If Not String.IsNullOrEmpty(CertificateNumber) Then
                    ' The file is named after the certificate number, so each number maps to
                    ' exactly one local .cer file.
                    LocalFile = Path.Combine(TempPath, String.Format("{0}.cer", CertificateNumber))

                    If Not IO.File.Exists(LocalFile) Then
                        ' The remote folder is built from slices of the number: characters 0-5,
                        ' 6-11, 12-13, 14-15 and 16-17, then the full number as the file name.
                        ' "00001000000301234567" gives
                        ' 000010/000003/01/23/45/00001000000301234567.cer. A number shorter than
                        ' 18 characters makes Substring throw.
                        LORVAVEX.PROCNASA.BusinessLayer.CLS_FTP.DownLoadFile(String.Format("ftp://ftp2.sat.gob.mx/Certificados/FEA/{0}/{1}/{2}/{3}/{4}/{5}.cer", CertificateNumber.Substring(0, 6), CertificateNumber.Substring(6, 6), CertificateNumber.Substring(12, 2), CertificateNumber.Substring(14, 2), CertificateNumber.Substring(16, 2), CertificateNumber),
                                                                                     LocalFile, "", "")
                    End If

                    ' Reads the cached or newly downloaded file and returns its contents in Base64
                    ' form.
                    Return New FirebirdCryptography().GetBase64Certificate(LocalFile)
                Else
                    ' This specific text reaches only the console, because the Catch below logs it
                    ' and replaces it with a generic exception.
                    Throw New Exception("No es posible obtener el certificado debido a que no se tiene el número de certificado a utilizar.")
                End If
            Catch ex As Exception
                ' Every failure here ends with the same generic message, whether the number is
                ' empty or too short or the download or read fails, and the detail is only written
                ' to the console.
                Console.WriteLine(String.Format("CLS_ComprobanteBAL.GetBase64CertificateFromSAT: {0}", ex.Message))
                Throw New Exception("No es posible obtener el certificado")
            End Try
        End Function

#End Region

    End Class

End Namespace
