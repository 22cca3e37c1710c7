Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC240010
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents AcceptSimpleButton As DevExpress.XtraEditors.SimpleButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim CLS_LicenseServiceProxy1 As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
      Me.AcceptSimpleButton = New DevExpress.XtraEditors.SimpleButton()
      Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
      Me.ProductCodeLabelControl = New DevExpress.XtraEditors.LabelControl()
      Me.SerialKeyDxErrorProvider = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
      Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
      Me.ValidateSatelliteSerialKeyXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl()
      CType(Me.SerialKeyDxErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'AcceptSimpleButton
      '
      Me.AcceptSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.AcceptSimpleButton.Image = My.Resources.Resources.Symbol_Check
      Me.AcceptSimpleButton.Location = New System.Drawing.Point(151, 78)
      Me.AcceptSimpleButton.Name = "AcceptSimpleButton"
      Me.AcceptSimpleButton.Size = New System.Drawing.Size(75, 23)
      Me.AcceptSimpleButton.TabIndex = 16
      Me.AcceptSimpleButton.Text = "Aceptar"
      '
      'CancelSimpleButton
      '
      Me.CancelSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.CancelSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.CancelSimpleButton.Image = My.Resources.Resources.Symbol_Restricted_12x12
      Me.CancelSimpleButton.Location = New System.Drawing.Point(232, 78)
      Me.CancelSimpleButton.Name = "CancelSimpleButton"
      Me.CancelSimpleButton.Size = New System.Drawing.Size(75, 23)
      Me.CancelSimpleButton.TabIndex = 17
      Me.CancelSimpleButton.Text = "Cancelar"
      '
      'ProductCodeLabelControl
      '
      Me.ProductCodeLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
      Me.ProductCodeLabelControl.Location = New System.Drawing.Point(117, 4)
      Me.ProductCodeLabelControl.Name = "ProductCodeLabelControl"
      Me.ProductCodeLabelControl.Size = New System.Drawing.Size(76, 13)
      Me.ProductCodeLabelControl.TabIndex = 18
      Me.ProductCodeLabelControl.Text = "ProductName"
      '
      'SerialKeyDxErrorProvider
      '
      Me.SerialKeyDxErrorProvider.ContainerControl = Me
      '
      'LabelControl1
      '
      Me.LabelControl1.Location = New System.Drawing.Point(13, 4)
      Me.LabelControl1.Name = "LabelControl1"
      Me.LabelControl1.Size = New System.Drawing.Size(100, 13)
      Me.LabelControl1.TabIndex = 19
      Me.LabelControl1.Text = "Teclee la Licencia de "
      '
      'ValidateSatelliteSerialKeyXtraUserControl1
      '
      Me.ValidateSatelliteSerialKeyXtraUserControl1.ExpirationDate = New Date(CType(0, Long))
      Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid = False
      CLS_LicenseServiceProxy1.ActiveService = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService.Fast
      Me.ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = CLS_LicenseServiceProxy1
      Me.ValidateSatelliteSerialKeyXtraUserControl1.Location = New System.Drawing.Point(9, 16)
      Me.ValidateSatelliteSerialKeyXtraUserControl1.Name = "ValidateSatelliteSerialKeyXtraUserControl1"
      Me.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = Nothing
      Me.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = Nothing
      Me.ValidateSatelliteSerialKeyXtraUserControl1.SerialKey = ""
      Me.ValidateSatelliteSerialKeyXtraUserControl1.Size = New System.Drawing.Size(301, 55)
      Me.ValidateSatelliteSerialKeyXtraUserControl1.TabIndex = 20
      '
      'xCNC240010
      '
      Me.AcceptButton = Me.AcceptSimpleButton
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.CancelButton = Me.CancelSimpleButton
      Me.ClientSize = New System.Drawing.Size(318, 109)
      Me.Controls.Add(Me.ValidateSatelliteSerialKeyXtraUserControl1)
      Me.Controls.Add(Me.LabelControl1)
      Me.Controls.Add(Me.ProductCodeLabelControl)
      Me.Controls.Add(Me.CancelSimpleButton)
      Me.Controls.Add(Me.AcceptSimpleButton)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
      Me.Name = "xCNC240010"
      Me.ShowIcon = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "Licencia de Producto"
      CType(Me.SerialKeyDxErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProductCodeLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SerialKeyDxErrorProvider As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ValidateSatelliteSerialKeyXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl
  End Class
End Namespace
