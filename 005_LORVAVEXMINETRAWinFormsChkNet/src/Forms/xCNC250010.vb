' The demo option starts checked and the key control starts disabled. Checking the serial-key
' option enables the control, so the key can be edited and checked only when that choice is made.
' Accepting with the serial-key option requires the control's IsValid; otherwise a message is
' shown and the dialog stays open, while the demo option closes with OK at once.
' LicenseServiceProxy and SerialKey pass straight through to the key control.
Namespace Forms
''' <summary>
''' Asks how an add-on is installed: as a demo, or with its serial key (checked by
''' ValidateSatelliteSerialKeyXtraUserControl1). LimitarDemo leaves only the serial-key choice.
''' </summary>
Public Class xCNC250010
    Inherits DevExpress.XtraEditors.XtraForm

    Public InstructionsLabelControl As New DevExpress.XtraEditors.LabelControl With {.Location = New Point(12, 12), .AutoSize = True}
    Friend DemoRadioButton As New RadioButton With {.Text = "Instalar versión demo", .Location = New Point(12, 40), .AutoSize = True, .Checked = True}
    Friend WithEvents SerialKeyRadioButton As New RadioButton With {.Text = "Instalar con licencia", .Location = New Point(12, 64), .AutoSize = True}
    ''' <summary>
    ''' Starts disabled to match the demo option being checked by default;
    ''' SerialKeyRadioButton_CheckedChanged switches it on and off.
    ''' </summary>
    Public ValidateSatelliteSerialKeyXtraUserControl1 As New Controls.ValidateSatelliteSerialKeyXtraUserControl With {.Location = New Point(30, 88), .Size = New Size(301, 55), .Enabled = False}
    Friend WithEvents AcceptSimpleButton As New DevExpress.XtraEditors.SimpleButton With {.Text = "Aceptar", .Location = New Point(176, 156)}
    Friend CancelSimpleButton As New DevExpress.XtraEditors.SimpleButton With {.Text = "Cancelar", .Location = New Point(256, 156), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        ClientSize = New Size(350, 192)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange(New Control() {InstructionsLabelControl, DemoRadioButton, SerialKeyRadioButton, ValidateSatelliteSerialKeyXtraUserControl1, AcceptSimpleButton, CancelSimpleButton})
        CancelButton = CancelSimpleButton
    End Sub

    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Public ReadOnly Property SerialKey As String
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl1.SerialKey
        End Get
    End Property

    ''' <summary>
    ''' Setting True disables the demo option and checks the serial-key option. That unchecks the
    ''' demo option, since both sit in the same container, and enables the key control through the
    ''' CheckedChanged handler. Setting False re-enables the demo option but leaves the serial-key
    ''' choice checked.
    ''' </summary>
    Public Property LimitarDemo As Boolean
        Get
            Return Not DemoRadioButton.Enabled
        End Get
        Set(value As Boolean)
            DemoRadioButton.Enabled = Not value
            If value Then SerialKeyRadioButton.Checked = True
        End Set
    End Property

    Private Sub SerialKeyRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SerialKeyRadioButton.CheckedChanged
        ValidateSatelliteSerialKeyXtraUserControl1.Enabled = SerialKeyRadioButton.Checked
    End Sub

    Private Sub AcceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AcceptSimpleButton.Click
        ' IsValid is reset on every key edit. A key changed after a successful check must
        ' therefore be complete and found again before OK is allowed.
        If SerialKeyRadioButton.Checked AndAlso Not ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
            MessageBox.Show("La licencia no es válida.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
End Namespace
