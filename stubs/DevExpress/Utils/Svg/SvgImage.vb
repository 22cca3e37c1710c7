' Stand-in for DevExpress.Utils.Svg.SvgImage: an SVG image read from resources; holds its bytes.
Namespace DevExpress.Utils.Svg
    <Serializable>
    Public Class SvgImage
        Public Property Data As Byte()

        Public Sub New()
        End Sub

        ''' <summary>The image in a stream, as a resource file reference (a .svg file) hands it in.</summary>
        Public Sub New(stream As IO.Stream)
            Using ms As New IO.MemoryStream()
                stream.CopyTo(ms)
                Data = ms.ToArray()
            End Using
        End Sub
    End Class
End Namespace
