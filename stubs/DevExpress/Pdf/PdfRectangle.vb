' Stand-in for DevExpress.Pdf.PdfRectangle: a rectangle in PDF points (origin bottom-left).
Namespace DevExpress.Pdf
    Public Class PdfRectangle
        Public ReadOnly Property Left As Double
        Public ReadOnly Property Bottom As Double
        Public ReadOnly Property Right As Double
        Public ReadOnly Property Top As Double

        Public Sub New(left As Double, bottom As Double, right As Double, top As Double)
            Me.Left = left : Me.Bottom = bottom : Me.Right = right : Me.Top = top
        End Sub

        Public ReadOnly Property Width As Double
            Get
                Return Right - Left
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return Top - Bottom
            End Get
        End Property
    End Class
End Namespace
