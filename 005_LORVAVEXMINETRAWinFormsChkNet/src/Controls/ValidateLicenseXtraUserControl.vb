' Each edit of the key box is trimmed, and once it is 19 characters long it is looked up through
' LicenseServiceProxy. The result sets LicenseInfo, IsValid and the ErrorLabel text, and then
' LicenseValidated is raised so the host can react. If no proxy is set, the lookup fails into the
' Catch branch and the key counts as invalid.
Namespace Controls
''' <summary>
''' Takes a licence key and checks it with the licence service. A complete key (19 characters, as
''' in CC120010) is sent; the answer fills LicenseInfo and IsValid and raises LicenseValidated.
''' </summary>
Public Class ValidateLicenseXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Raised after every lookup, whether it found a licence, found none or failed. Handlers read
    ''' IsValid and LicenseInfo, because the event arguments are always empty.
    ''' </summary>
    Public Event LicenseValidated(ByVal Sender As Object, ByVal e As EventArgs)

    Friend WithEvents LicenseTextEdit As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Top}
    Friend ErrorLabel As New Label With {.Dock = DockStyle.Fill}

    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
    Public Property LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
    Public Property IsValid As Boolean

    Public Property ErrorMessage As String
        Get
            Return ErrorLabel.Text
        End Get
        Set(value As String)
            ErrorLabel.Text = value
        End Set
    End Property

    Public Sub New()
        Controls.Add(ErrorLabel)
        Controls.Add(LicenseTextEdit)
    End Sub

    Private Sub LicenseTextEdit_TextChanged(sender As Object, e As EventArgs) Handles LicenseTextEdit.TextChanged
        ' A key of any other length, such as a partly typed key of 18 characters, leaves
        ' LicenseInfo, IsValid and the previous message unchanged and raises no event.
        If LicenseTextEdit.Text.Trim().Length <> 19 Then Return
        Try
            LicenseInfo = LicenseServiceProxy.GetLicense(LicenseTextEdit.Text.Trim())
            IsValid = LicenseInfo IsNot Nothing
            ErrorMessage = If(IsValid, "", "La licencia no es válida.")
        Catch ex As Exception
            LicenseInfo = Nothing
            IsValid = False
            ErrorMessage = ex.Message
        End Try
        RaiseEvent LicenseValidated(Me, EventArgs.Empty)
    End Sub
End Class
End Namespace
