' Holds helper routines for an import class: text repair for XML strings, an RFC list lookup,
' per-row verification bookkeeping, and certificate retrieval. The text helpers rewrite strings
' through chained Replace calls, so each replacement sees the output of the ones before it, and
' their order decides the result. SetVerificationStatus is called with a step number: step 0
' resets a DataRow, and later steps fill in one column each while collecting messages in
' ResultMessage. Certificate retrieval reads a cached .cer file from TempPath and downloads it
' only when no cached copy exists.
Imports System.IO
Imports System.Windows.Forms

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBALVilla

    ''' <summary>
    ''' Null or empty input is returned as is, so callers get back exactly what they passed.
    ''' Otherwise only the two-character sequence of "C" plus ChrW(17) is turned into "Ñ".
    ''' </summary>
    Public Function EliminaCaracteresEspeciales(XMLString As String) As String
        Dim Result As String = XMLString
        If Not String.IsNullOrEmpty(XMLString) Then
            Result = Result.Replace("C" & ChrW(17), "Ñ")
        End If
        Return Result
    End Function
    ''' <summary>
    ''' A new proxy is created on each call, and LicenseServiceActive is called on it before the
    ''' lookup, so the lookup always runs after that activation call.
    ''' </summary>
    Public Function ListasRFC(RFC As String) As List(Of String)
        Dim lCLS_LicenseService As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        lCLS_LicenseService.LicenseServiceActive()
        Return lCLS_LicenseService.ListasRFC(RFC)
    End Function
    ''' <summary>
    ''' Turns multi-character sequences into single characters (for example "Ã±" becomes "ñ"), and
    ''' drops the sequences mapped to "". Because the calls are chained, a sequence removed early
    ''' can no longer be matched by a later pattern that contains it. A null argument throws, since
    ''' Replace is called on it directly.
    ''' </summary>
    Public Function ReplaceSpecialCharacters(OriginalString As String) As String
        Return OriginalString.Replace("Â" & ChrW(129), "").Replace("Ã±", "ñ").Replace("Âº", "º").Replace("Ã" & ChrW(129), "Á").Replace("Ã" & ChrW(137), "É").Replace("Ã" & ChrW(141), "Í").Replace("Ã" & ChrW(147), "Ó").Replace("Ã" & ChrW(148), "Ô").Replace("Ã" & ChrW(154), "Ú").Replace("Ã¡", "á").Replace("Ã©", "é").Replace("Ã¨", "è").Replace("Ã" & ChrW(173), "í").Replace("Ã³", "ó").Replace("Ãº", "ú").Replace("Ã" & ChrW(145), "Ñ").Replace("Ã" & ChrW(156), "Ü").Replace("Ã¼", "ü").Replace("â?º", "›").Replace("Âª" & ChrW(153), "ª").Replace("Â", "").Replace("Â°", "°").Replace("Ã" & ChrW(136), "È").Replace("Ã" & ChrW(153), "Ù").Replace("Ã" & ChrW(131) & ChrW(141), "Í").Replace("Ã" & ChrW(131) & ChrW(137), "É").Replace("Ã" & ChrW(131) & ChrW(147), "Ó")
    End Function
    ''' <summary>
    ''' Roughly reverses ReplaceSpecialCharacters by expanding single characters back into
    ''' sequences, for example "ñ" becomes "Ã±". Once a character has been replaced earlier in the
    ''' chain, a later Replace of the same character finds nothing.
    ''' </summary>
    Public Function ReplaceSpecialCharacters2(OriginalString As String) As String
        Return OriginalString.Replace("ñ", "Ã±").Replace("º", "Âº").Replace("Á", "Ã" & ChrW(129)).Replace("É", "Ã" & ChrW(137)).Replace("Í", "Ã" & ChrW(141)).Replace("Ó", "Ã" & ChrW(147)).Replace("Ô", "Ã" & ChrW(148)).Replace("Ú", "Ã" & ChrW(154)).Replace("á", "Ã¡").Replace("é", "Ã©").Replace("è", "Ã¨").Replace("í", "Ã" & ChrW(173)).Replace("ó", "Ã³").Replace("ú", "Ãº").Replace("Ñ", "Ã" & ChrW(145)).Replace("Ü", "Ã" & ChrW(156)).Replace("ü", "Ã¼").Replace("›", "â?º").Replace("°", "Â°").Replace("È", "Ã" & ChrW(136)).Replace("Ù", "Ã" & ChrW(153)).Replace("ª", "Âª" & ChrW(153)).Replace("Í", "Ã" & ChrW(131) & ChrW(141)).Replace("É", "Ã" & ChrW(131) & ChrW(137)).Replace("Ó", "Ã" & ChrW(131) & ChrW(147))
    End Function
    Public Function ReplaceSpecialCharacters3(OriginalString As String) As String
        ' "a</br>b" becomes "a&amp;lt;/br&amp;gt;b", which reads "&lt;/br&gt;" after one round of
        ' entity decoding.
        Return OriginalString.Replace("</" & ChrW(98) & ChrW(114) & ">", "&amp;" & "lt" & ";" & ChrW(47) & "br" & "&amp;" & "gt;")
    End Function
    ''' <summary>
    ''' Step 0 clears the tracked columns to DBNull. Steps 1–8 and 777 each write IsValid into one
    ''' column. Step 9 stores Message in Complemento. A column the row's table lacks is skipped
    ''' without error. For example, Step 3 with IsValid False and Message "x" sets Certificate to
    ''' False and appends "x" plus a newline to ResultMessage.
    ''' </summary>
    Public Sub SetVerificationStatus(ByVal row As DataRow, ByVal [Step] As Short, ByVal IsValid As Boolean, ByVal Message As String)
        Try
            Select Case [Step]
                Case 0
                    If row.Table.Columns.Contains("CFDStruct") Then
                        row("CFDStruct") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("OriginalString") Then
                        row("OriginalString") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("Certificate") Then
                        row("Certificate") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("Folios") Then
                        row("Folios") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("DigitalSeal") Then
                        row("DigitalSeal") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("BasicContent") Then
                        row("BasicContent") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("IsValid") Then
                        row("IsValid") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("IsResultSent") Then
                        row("IsResultSent") = DBNull.Value
                    End If
                    If row.Table.Columns.Contains("ResultMessage") Then
                        row("ResultMessage") = DBNull.Value
                    End If
                Case 1
                    If row.Table.Columns.Contains("CFDStruct") Then
                        row("CFDStruct") = IsValid
                    End If
                Case 2
                    If row.Table.Columns.Contains("OriginalString") Then
                        row("OriginalString") = IsValid
                    End If
                Case 3
                    If row.Table.Columns.Contains("Certificate") Then
                        row("Certificate") = IsValid
                    End If
                Case 4
                    If row.Table.Columns.Contains("Folios") Then
                        row("Folios") = IsValid
                    End If
                Case 5
                    If row.Table.Columns.Contains("DigitalSeal") Then
                        row("DigitalSeal") = IsValid
                    End If
                Case 6
                    If row.Table.Columns.Contains("BasicContent") Then
                        row("BasicContent") = IsValid
                    End If
                Case 7
                    If row.Table.Columns.Contains("Imported") Then
                        row("Imported") = IsValid
                    End If
                Case 8
                    If row.Table.Columns.Contains("IsResultSent") Then
                        row("IsResultSent") = IsValid
                    End If
                Case 9
                    If row.Table.Columns.Contains("Complemento") Then
                        row("Complemento") = Message
                    End If
                    ' For step 9, the message is appended to ResultMessage only when the step
                    ' failed, because Complemento already holds it in every case.
                    If Not IsValid Then
                        If row.Table.Columns.Contains("ResultMessage") AndAlso Not String.IsNullOrEmpty(Message) Then
                            row("ResultMessage") &= String.Format("{0}{1}", Message, vbNewLine)
                        End If
                    End If
                Case 777
                    If row.Table.Columns.Contains("IsValid") Then
                        row("IsValid") = IsValid
                    End If
            End Select
            ' Every step other than 9, including 0 and any unlisted number, appends a non-empty
            ' Message to ResultMessage.
            If [Step] <> 9 Then
                If row.Table.Columns.Contains("ResultMessage") AndAlso Not String.IsNullOrEmpty(Message) Then
                    row("ResultMessage") &= String.Format("{0}{1}", Message, vbNewLine)
                End If
            End If
            ' Lets the Windows Forms message loop run so the UI can update between verification
            ' steps.
            Application.DoEvents()
        Catch ex As Exception
            ' Any failure is written to the console and rethrown as a new Exception whose text is
            ' the prefix shown plus the original message.
            Dim Message4Throw As String = String.Format("CLS_ComprobanteBAL.SetVerificationStatus: {0}", ex.Message)
            Console.WriteLine(Message4Throw)
            Throw New Exception(Message4Throw)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the Base64 text that GetBase64Certificate produces from the local .cer file named
    ''' after CertificateNumber.
    ''' </summary>
    Private Function GetBase64CertificateFromSAT(CertificateNumber As String) As String
        Try
            If Not String.IsNullOrEmpty(CertificateNumber) Then
                Dim localFileName As String = Path.Combine(Me.TempPath, String.Format("{0}.cer", CertificateNumber))

                ' The download happens only on a cache miss, so an existing file in TempPath is
                ' reused without checking it.
                If Not File.Exists(localFileName) Then
                    ' The remote path is split from the number as characters 0–5, 6–11, 12–13,
                    ' 14–15 and 16–17, followed by the full number. For example,
                    ' "00001000000123456789" gives 000010/000001/23/45/67. A number shorter than
                    ' 18 characters makes Substring throw. The credentials are passed as empty
                    ' strings.
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_FTP.DownLoadFile(String.Format("ftp://ftp2.sat.gob.mx/Certificados/FEA/{0}/{1}/{2}/{3}/{4}/{5}.cer", CertificateNumber.Substring(0, 6), CertificateNumber.Substring(6, 6), CertificateNumber.Substring(12, 2), CertificateNumber.Substring(14, 2), CertificateNumber.Substring(16, 2), CertificateNumber), localFileName, "", "")
                End If

                Dim CertificadosBAL As New Cryptography.Components.FirebirdCryptography
                Return CertificadosBAL.GetBase64Certificate(localFileName)
            Else
                Throw New Exception("No es posible obtener el certificado debido a que no se tiene el número de certificado a utilizar.")
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("CLS_ComprobanteBAL.GetBase64CertificateFromSAT: {0}", ex.Message))
            Throw New Exception("No es posible obtener el certificado")
        End Try
    End Function
End Class
End Namespace
