' Stand-in for ThoughtWorks.QRCode.Codec.QRCodeEncoder: draws the QR code with the QRCoder package.
Imports QRCoder

Namespace ThoughtWorks.QRCode.Codec
    Public Class QRCodeEncoder
        Public Enum ENCODE_MODE
            ALPHA_NUMERIC
            NUMERIC
            [BYTE]
        End Enum

        Public Enum ERROR_CORRECTION
            L
            M
            Q
            H
        End Enum

        Public Property QRCodeEncodeMode As ENCODE_MODE
        Public Property QRCodeErrorCorrect As ERROR_CORRECTION
        ' 0 lets the size follow the text; 1 to 40 fixes the symbol version.
        Public Property QRCodeVersion As Integer
        ' Pixels per module.
        Public Property QRCodeScale As Integer

        Public Function Encode(content As String, encoding As System.Text.Encoding) As Bitmap
            Dim level = CType([Enum].Parse(GetType(QRCodeGenerator.ECCLevel), QRCodeErrorCorrect.ToString()), QRCodeGenerator.ECCLevel)
            Dim utf8 = encoding IsNot Nothing AndAlso encoding.WebName = "utf-8"
            Using gen As New QRCodeGenerator()
                ' QRCodeEncodeMode is never read here, so QRCoder picks the mode from the text.
                ' ThoughtWorks encodes in the mode that was set.
                Using data = gen.CreateQrCode(content, level, utf8, False, QRCodeGenerator.EciMode.Default, If(QRCodeVersion <= 0, -1, QRCodeVersion))
                    Using code As New QRCoder.QRCode(data)
                        Return code.GetGraphic(QRCodeScale)
                    End Using
                End Using
            End Using
        End Function
    End Class
End Namespace
