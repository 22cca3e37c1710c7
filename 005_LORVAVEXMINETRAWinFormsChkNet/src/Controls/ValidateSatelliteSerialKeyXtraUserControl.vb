' Every edit of the serial-key box resets IsValid. Once the trimmed key is 19 characters and a
' proxy is set, the key is looked up through LicenseServiceProxy; a found licence marks it valid
' and copies its ExpirationDate. RegisterSerialKey goes ahead only for a valid key: it registers
' the key for the project with the service, and only when the service accepts it does it record
' the key locally under ProgramCode. ProgramCode is passed to both registrations as it stands.
Namespace Controls
''' <summary>
''' Takes an add-on's serial key: a complete key (19 characters) is checked with the licence service
''' (IsValid, ExpirationDate); RegisterSerialKey records it for a project with the service and locally.
''' </summary>
Public Class ValidateSatelliteSerialKeyXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    Friend WithEvents SerialKeyTextEdit As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Top}
    Friend WithEvents ProductLinkLabel As New LinkLabel With {.Dock = DockStyle.Fill}

    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
    Public Property ProgramCode As String
    Public Property IsValid As Boolean
    Public Property ExpirationDate As Date

    Public Property ProductUrl As String
        Get
            Return ProductLinkLabel.Text
        End Get
        Set(value As String)
            ProductLinkLabel.Text = value
        End Set
    End Property

    Public Property SerialKey As String
        Get
            Return SerialKeyTextEdit.Text.Trim()
        End Get
        Set(value As String)
            SerialKeyTextEdit.Text = value
        End Set
    End Property

    Public Sub New()
        Controls.Add(ProductLinkLabel)
        Controls.Add(SerialKeyTextEdit)
    End Sub

    Private Sub SerialKeyTextEdit_TextChanged(sender As Object, e As EventArgs) Handles SerialKeyTextEdit.TextChanged
        ' Cleared first so that any edit, even one that leaves the key incomplete, cancels an
        ' earlier successful check. ExpirationDate, by contrast, keeps its last value.
        IsValid = False
        If SerialKey.Length <> 19 OrElse LicenseServiceProxy Is Nothing Then Return
        Try
            Dim Info As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo = LicenseServiceProxy.GetLicense(SerialKey)
            IsValid = Info IsNot Nothing
            If IsValid Then ExpirationDate = Info.ExpirationDate
        Catch ex As Exception
            ' A failed lookup only shows a message; IsValid stays False from the reset above.
            MessageBox.Show(String.Format("SerialKeyTextEdit_TextChanged: {0}", ex.Message))
        End Try
    End Sub

    Private Sub ProductLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ProductLinkLabel.LinkClicked
        If Not String.IsNullOrWhiteSpace(ProductUrl) Then Process.Start(ProductUrl)
    End Sub

    Public Function RegisterSerialKey(ByVal ProjectId As Integer) As Boolean
        ' OrElse short-circuits. An invalid key never reaches the service, and a refused
        ' registration returns False before anything is stored locally.
        If Not IsValid OrElse Not LicenseServiceProxy.RegisterSatelliteSerialKey(ProjectId, ProgramCode, SerialKey) Then Return False
        Call New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL().RegisterSatelliteSerialKey(ProgramCode, SerialKey)
        Return True
    End Function
End Class
End Namespace
