' Sends a captured change request to a SOAP web service's SaveInfoCambioCFDI33 operation as one
' pipe-delimited string. The SOAP header carries credentials held in instance fields. The call
' counts as successful only when the service returns a positive number. Any exception is written
' to the console and rethrown as a new Exception that carries only a prefixed message.
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService
Imports LORVAVEX.PROCNASA.BusinessLayer
Public Class CLS_CapturaCambioV33DAO
    ''' <summary>
    ''' Both credential fields are computed once per instance, when the object is created, by
    ''' decrypting a stored value and passing the result through CLS_Encryption.Encrypt.
    ''' </summary>
    Dim EncryptUser As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("1gDNeexae/cAKiKakE3Oig=="))
    Dim EncryptPass As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("gU9A+teqrlsawkYqHSRP7Q=="))

    Public Function SendInfo(CapturaInfo As CLS_CapturaCambioV33INFO) As Boolean
        Try
            Dim oService As New Service
            Dim oCredentials As New AuthSoapHd
            Dim sData As String = ""

            ' Eleven fields are concatenated in this fixed order, each followed by "|" except the
            ' last. For example, Usuario "u1" through Mensaje "m" gives "u1|...|m", which has ten
            ' separators.
            sData = $"{sData}{CapturaInfo.Usuario}|"
            sData = $"{sData}{CapturaInfo.RFC}|"
            sData = $"{sData}{CapturaInfo.Nombre}|"
            sData = $"{sData}{CapturaInfo.NombreContacto}|"
            sData = $"{sData}{CapturaInfo.Telefono}|"
            sData = $"{sData}{CapturaInfo.Correo}|"
            sData = $"{sData}{CapturaInfo.Distribuidor}|"
            sData = $"{sData}{CapturaInfo.IdLicencia}|"
            sData = $"{sData}{CapturaInfo.Licencia}|"
            sData = $"{sData}{CapturaInfo.IdProyecto}|"
            sData = $"{sData}{CapturaInfo.Mensaje}"

            oCredentials.UserName = EncryptUser
            oCredentials.Password = EncryptPass
            oService.AuthSoapHdValue = oCredentials

            Dim iResp = oService.SaveInfoCambioCFDI33(sData)

            ' Zero and negative responses both map to False. No exception is raised for them.
            If iResp > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Dim sMsg As String = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function
End Class
