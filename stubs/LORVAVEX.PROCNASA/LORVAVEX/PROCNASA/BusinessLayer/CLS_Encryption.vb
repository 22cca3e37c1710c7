' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption: AES-256 (CBC, PKCS7) with the
' stand-in's own key. Text it did not encrypt itself (the product's encrypted literals) decrypts to the empty text.
Imports System.Security.Cryptography
Imports System.Text

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Encryption
        Private Shared ReadOnly KeyMaterial As Byte() = New Rfc2898DeriveBytes("LORVAVEX.PROCNASA stand-in", Encoding.UTF8.GetBytes("stand-in salt"), 10000).GetBytes(48)

        Private Shared Function CreateAes() As Aes
            Dim a = Aes.Create()
            a.KeySize = 256
            a.Key = KeyMaterial.Take(32).ToArray()
            a.IV = KeyMaterial.Skip(32).Take(16).ToArray()
            Return a
        End Function

        Public Shared Function AES256_Encrypt(PlainText As String) As String
            If String.IsNullOrEmpty(PlainText) Then Return ""
            Using a = CreateAes(), t = a.CreateEncryptor()
                Dim b = Encoding.UTF8.GetBytes(PlainText)
                Return Convert.ToBase64String(t.TransformFinalBlock(b, 0, b.Length))
            End Using
        End Function

        Public Shared Function AES256_Decrypt(CipherText As String) As String
            If String.IsNullOrEmpty(CipherText) Then Return ""
            Try
                Using a = CreateAes(), t = a.CreateDecryptor()
                    Dim b = Convert.FromBase64String(CipherText)
                    Return Encoding.UTF8.GetString(t.TransformFinalBlock(b, 0, b.Length))
                End Using
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is CryptographicException
                Return ""
            End Try
        End Function

        Public Shared Function Encrypt(PlainText As String) As String
            Return AES256_Encrypt(PlainText)
        End Function

        Public Shared Function Decrypt(CipherText As String) As String
            Return AES256_Decrypt(CipherText)
        End Function
    End Class
End Namespace
