' Sends a change-capture record to the license web service's SaveInfoCambioCFDI33 operation. The
' constructor prepares both credentials once per instance. SendInfo packs eleven fields of
' CLS_CapturaCambioV33INFO into one pipe-delimited string, sends it under a SOAP authentication
' header and maps the integer reply to a Boolean.
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class CLS_CapturaCambioV33DAO
    Private EncryptUser As String
    Private EncryptPass As String

    Sub New()
        ' Each stored credential is first decrypted with AES256_Decrypt, then passed through
        ' CLS_Encryption.Encrypt. The result is kept for the SOAP header's UserName and Password.
        EncryptUser = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("1gDNeexae/cAKiKakE3Oig=="))
        EncryptPass = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("gU9A+teqrlsawkYqHSRP7Q=="))
    End Sub

    Public Function SendInfo(ByVal CapturaInfo As CLS_CapturaCambioV33INFO) As Boolean
        Try
            Dim Inputs As String = ""
            ' The field order is fixed and Mensaje is last with no trailing separator, giving ten
            ' '|' in total. A value containing '|' would shift every later field.
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.Usuario)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.RFC)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.Nombre)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.NombreContacto)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.Telefono)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.Correo)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.Distribuidor)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.IdLicencia)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.Licencia)
            Inputs = String.Format("{0}{1}|", Inputs, CapturaInfo.IdProyecto)
            Inputs = String.Format("{0}{1}", Inputs, CapturaInfo.Mensaje)

            Dim WS As New CoreFoundation.MinetraLicenseService.Service
            WS.AuthSoapHdValue = New CoreFoundation.MinetraLicenseService.AuthSoapHd With {.UserName = EncryptUser,
                                                                                        .Password = EncryptPass}
            Dim Result As Integer = 0

            Result = WS.SaveInfoCambioCFDI33(Inputs)
            ' Only a positive reply counts as success; zero or negative returns False.
            If Result > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The message is written to the console and then rethrown as a new exception without
            ' the original attached.
            Dim MessageEx As String = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
            Console.WriteLine(MessageEx)
            Throw New Exception(MessageEx)
        End Try
        Return Nothing
    End Function

End Class
