' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_GZip: GZip compression of UTF-8 text.
Imports System.IO
Imports System.IO.Compression

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_GZip
        Public Shared Function CompressString(Text As String) As Byte()
            Dim bytes = System.Text.Encoding.UTF8.GetBytes(Text)
            Using ms As New MemoryStream()
                Using gz As New GZipStream(ms, CompressionMode.Compress)
                    gz.Write(bytes, 0, bytes.Length)
                End Using
                Return ms.ToArray()
            End Using
        End Function
    End Class
End Namespace
