' Stand-in for the maker's Cryptography.Entities.CertificateInfo: what ExtractAndEncryptPrivateKeyEx gives back.
Namespace Cryptography.Entities
    Public Class CertificateInfo
        Public Property State As Enums.ProcessStatus
        Public Property SerialNumber As String
        Public Property ValidFrom As DateTime
        Public Property ValidTo As DateTime
        ''' <summary>The certificate (DER) in base 64.</summary>
        Public Property Data As String
        Public Property Active As Boolean
        ''' <summary>The signing-key file that EncryptData*/GetDateOfExpiry read.</summary>
        Public Property ResultKeyFile As String
        ''' <summary>The PFX (certificate + private key) content.</summary>
        Public Property PfxFile As Byte()
        Public Property PrivateKeyLength As Integer
    End Class
End Namespace
