' Stand-in for DevExpress.XtraEditors.PictureEdit: shows an image; EditValue is the Image (or its bytes).
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class PictureEdit
        Inherits BaseEdit

        Protected Overrides Function CreateInner() As Control
            Return New PictureBox()
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemPictureEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemPictureEdit
            Get
                Return CType(PropertiesCore, RepositoryItemPictureEdit)
            End Get
        End Property

        Public Property Image As Image
            Get
                Return CType(Inner, PictureBox).Image
            End Get
            Set(value As Image)
                EditValue = value
            End Set
        End Property

        Protected Overrides Sub ShowValueCore(value As Object)
            Dim img = TryCast(value, Image)
            If img Is Nothing AndAlso TypeOf value Is Byte() Then
                Using ms As New IO.MemoryStream(CType(value, Byte()))
                    img = New Bitmap(Image.FromStream(ms))
                End Using
            End If
            CType(Inner, PictureBox).Image = img
        End Sub

        Protected Overrides Sub ApplyProperties()
            Dim pb = CType(Inner, PictureBox)
            Select Case Properties.SizeMode
                Case DevExpress.XtraEditors.Controls.PictureSizeMode.Stretch : pb.SizeMode = PictureBoxSizeMode.StretchImage
                ' Squeeze is treated as Zoom, so small images are enlarged, whereas DevExpress's
                ' Squeeze only shrinks images too large to fit; StretchHorizontal and
                ' StretchVertical fall to Normal.
                Case DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom, DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze : pb.SizeMode = PictureBoxSizeMode.Zoom
                Case Else : pb.SizeMode = PictureBoxSizeMode.Normal
            End Select
            MyBase.ApplyProperties()
        End Sub
    End Class
End Namespace
