' Stand-in for DevExpress.XtraPrinting.PaddingInfo (padding of report controls, in report units).
Namespace DevExpress.XtraPrinting
    Public Structure PaddingInfo
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
        Public Property Dpi As Single

        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer, Optional dpi As Single = 100.0F)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom : Me.Dpi = dpi
        End Sub
    End Structure
End Namespace
