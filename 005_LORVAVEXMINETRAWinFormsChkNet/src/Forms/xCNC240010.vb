' A dialog for entering and registering a serial key, which forwards its settings (program code,
' license service proxy, validity flag, product URL) to an embedded validation control. The caller
' sets those properties and ProjectId before showing the dialog. Accept then asks the control to
' register the key and closes with OK only when registration succeeds.
Namespace Forms
Public Class xCNC240010

  Public Property ProgramCode() As String
    Set(ByVal value As String)
      ' The code is shown in the label and also passed to the control, and the getter reads the
      ' label text back.
      Me.ProductCodeLabelControl.Text = value
      Me.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = value
    End Set
    Get
      Return Me.ProductCodeLabelControl.Text
    End Get
  End Property

  Public Property LicenseServiceProxy() As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
    Set(ByVal value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
      Me.ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = value
    End Set
    Get
      Return Me.ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy
    End Get
  End Property

  Public Property IsValid() As Boolean
    Set(ByVal value As Boolean)
      Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid = value
    End Set
    Get
      Return Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid
    End Get
  End Property

  ''' <summary>
  ''' Only stored here and handed to RegisterSerialKey on Accept, so it must be set before the user
  ''' clicks Accept.
  ''' </summary>
  Public Property ProjectId As Integer

  Public Property ProductUrl As String
    Set(value As String)
      Me.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = value
    End Set
    Get
      Return Me.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl
    End Get
  End Property

  Private Sub xCNC240010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

  End Sub

  Private Sub AcceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AcceptSimpleButton.Click

    ' On failure the dialog stays open with no DialogResult, so the user can correct the key and
    ' retry.
    If Me.ValidateSatelliteSerialKeyXtraUserControl1.RegisterSerialKey(ProjectId) Then
      Me.DialogResult = DialogResult.OK
      Me.Close()
    End If


  End Sub

  Private Sub SetProgramMessage(Message As String)
    Dim form As eBookGeneralRibbonForm
    form = TryCast(Me.FindForm(), eBookGeneralRibbonForm)
    ' The message is dropped when the found form is not an eBookGeneralRibbonForm.
    If form IsNot Nothing Then form.SetProgramMessage(Message)
  End Sub


End Class
End Namespace
