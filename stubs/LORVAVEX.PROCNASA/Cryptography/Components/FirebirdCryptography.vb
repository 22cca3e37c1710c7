' Stand-in for the maker's Cryptography.Components.FirebirdCryptography: the seal (sello) signing.
' ExtractAndEncryptPrivateKeyEx opens the SAT .key (PKCS#8, encrypted with its password) and the .cer, and writes the
' signing-key file: XML with the certificate, its expiry and the RSA key encrypted with CLS_Encryption.
' The EncryptData* methods sign the original string with RSA (MD5, SHA-1, SHA-256) from that file, in base 64.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports Cryptography.Entities
Imports Cryptography.Enums
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security

Namespace Cryptography.Components
    Public Class FirebirdCryptography
        Public Property PrivateKeySize As Integer

        Public Function ExtractAndEncryptPrivateKeyEx(KeyFile As String, Password As String, CertificateFile As String, OutputFolder As String) As CertificateInfo
            Dim info As New CertificateInfo With {.State = ProcessStatus.ProblemWhileReadingFile}
            Dim keyBytes As Byte(), cert As X509Certificate2
            Try
                keyBytes = File.ReadAllBytes(KeyFile)
                cert = New X509Certificate2(File.ReadAllBytes(CertificateFile))
            Catch
                Return info
            End Try
            Dim key As RsaPrivateCrtKeyParameters
            Try
                key = CType(PrivateKeyFactory.DecryptKey(Password.ToCharArray(), keyBytes), RsaPrivateCrtKeyParameters)
            Catch
                info.State = ProcessStatus.PasswordIncorrect
                Return info
            End Try
            Dim rsa = DotNetUtilities.ToRSA(key)
            Dim pub = CType(cert.PublicKey.Key, RSA).ExportParameters(False)
            If Not pub.Modulus.SequenceEqual(rsa.ExportParameters(False).Modulus) Then
                info.State = ProcessStatus.PublicAndPrivateKeyNotMatch
                Return info
            End If
            Dim folder = If(String.IsNullOrEmpty(OutputFolder), Path.GetDirectoryName(Path.GetFullPath(KeyFile)), OutputFolder)
            Dim baseName = Path.Combine(folder, Path.GetFileNameWithoutExtension(KeyFile))
            With info
                .SerialNumber = SatSerialNumber(cert)
                .ValidFrom = cert.NotBefore
                .ValidTo = cert.NotAfter
                .Data = Convert.ToBase64String(cert.RawData)
                .Active = DateTime.Now >= cert.NotBefore AndAlso DateTime.Now < cert.NotAfter
                .PrivateKeyLength = rsa.KeySize
                .ResultKeyFile = baseName & ".fbk"
            End With
            Try
                Dim doc = New XElement("FirebirdKey",
                    New XElement("ValidTo", cert.NotAfter.ToString("o")),
                    New XElement("Certificate", info.Data),
                    New XElement("PrivateKey", CLS_Encryption.AES256_Encrypt(rsa.ToXmlString(True))))
                doc.Save(info.ResultKeyFile)
            Catch
                info.State = ProcessStatus.ProblemInGeneratingConfigFile
                Return info
            End Try
            Try
                Dim store = New Pkcs12StoreBuilder().Build()
                Dim bcCert = DotNetUtilities.FromX509Certificate(cert)
                store.SetKeyEntry("key", New AsymmetricKeyEntry(key), {New X509CertificateEntry(bcCert)})
                Using ms As New MemoryStream()
                    store.Save(ms, Password.ToCharArray(), New SecureRandom())
                    info.PfxFile = ms.ToArray()
                End Using
            Catch
                info.State = ProcessStatus.ProblemCreatingPfxFileWithCertificateAndPrivateKey
                Return info
            End Try
            info.State = ProcessStatus.Completed
            Return info
        End Function

        ''' <summary>The SAT certificate number: the serial's bytes read as ASCII digits (else the serial in hex).</summary>
        Private Shared Function SatSerialNumber(Cert As X509Certificate2) As String
            Dim hex = Cert.SerialNumber
            Dim sb As New StringBuilder()
            For i = 0 To hex.Length - 2 Step 2
                sb.Append(ChrW(Convert.ToInt32(hex.Substring(i, 2), 16)))
            Next
            Dim s = sb.ToString()
            Return If(s.Length > 0 AndAlso s.All(AddressOf Char.IsDigit), s, hex)
        End Function

        ' The file as the certificates' book gives it back may end in the NUL byte the lib's Insert stores after it.
        Private Shared Function LoadKeyFile(PrivateKeyPath As String) As XElement
            Return XElement.Parse(System.IO.File.ReadAllText(PrivateKeyPath).TrimEnd(ChrW(0)))
        End Function

        ''' <summary>The instant the certificate of the signing-key file expires.</summary>
        Public Function GetDateOfExpiry(PrivateKeyPath As String) As DateTime
            Return DateTime.Parse(LoadKeyFile(PrivateKeyPath).Element("ValidTo").Value, Nothing, Globalization.DateTimeStyles.RoundtripKind)
        End Function

        Private Function Sign(Data As String, PrivateKeyPath As String, HashName As String) As String
            Using rsa As New RSACryptoServiceProvider()
                rsa.FromXmlString(CLS_Encryption.AES256_Decrypt(LoadKeyFile(PrivateKeyPath).Element("PrivateKey").Value))
                Return Convert.ToBase64String(rsa.SignData(Encoding.UTF8.GetBytes(Data), CryptoConfig.MapNameToOID(HashName)))
            End Using
        End Function

        ''' <summary>RSA-MD5 seal (CFD before 2011).</summary>
        Public Function EncryptData(Data As String, PrivateKeyPath As String) As String
            Return Sign(Data, PrivateKeyPath, "MD5")
        End Function

        Public Function EncryptDataSHA1(Data As String, PrivateKeyPath As String) As String
            Return Sign(Data, PrivateKeyPath, "SHA1")
        End Function

        Public Function EncryptDataSHA256(Data As String, PrivateKeyPath As String) As String
            Return Sign(Data, PrivateKeyPath, "SHA256")
        End Function

        Public Function GetPublicKeyFromX509Certificate(Certificate As X509Certificate) As RSACryptoServiceProvider
            Dim rsa As New RSACryptoServiceProvider()
            rsa.ImportParameters(CType(New X509Certificate2(Certificate).PublicKey.Key, RSA).ExportParameters(False))
            Return rsa
        End Function

        ''' <summary>The certificate file's DER bytes in base 64 (PEM files are read as such).</summary>
        Public Function GetBase64Certificate(CertificateFile As String) As String
            Return Convert.ToBase64String(New X509Certificate2(File.ReadAllBytes(CertificateFile)).RawData)
        End Function
    End Class
End Namespace
