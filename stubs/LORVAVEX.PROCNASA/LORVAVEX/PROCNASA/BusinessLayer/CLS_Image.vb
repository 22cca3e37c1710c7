' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Image: image encoding.
Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Image
        Public Shared Function ConvertImageToByteArray(Image As Image, Format As Imaging.ImageFormat) As Byte()
            Using ms As New IO.MemoryStream()
                Image.Save(ms, Format)
                Return ms.ToArray()
            End Using
        End Function
    End Class
End Namespace
