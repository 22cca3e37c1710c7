' Stand-in for DevExpress.Utils.Svg.SvgImage: an SVG image read from resources; holds its bytes.
Namespace DevExpress.Utils.Svg
    <Serializable>
    Public Class SvgImage
        Public Property Data As Byte()
    End Class
End Namespace
