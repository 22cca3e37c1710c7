<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1030010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.FechaPagoTextEdit = New DevExpress.XtraEditors.DateEdit()
        Me.FechaPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FormaPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.FormaPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MonedaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MonedaLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TipoCambioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TipoCambioLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MontoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MontoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NumOperacionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NumOperacionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RfcEmisorCtaOrdTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RfcEmisorCtaOrdLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NomBancoOrdExtTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NomBancoOrdExtLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CtaOrdenanteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CtaOrdenanteLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RfcEmisorCtaBenTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RfcEmisorCtaBenLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CtaBeneficiarioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CtaBeneficiarioLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TipoCadPagoTextEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.TipoCadPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CertPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CertPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CadPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CadPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SelloPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SelloPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.FechaPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormaPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonedaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoCambioTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MontoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumOperacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RfcEmisorCtaOrdTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NomBancoOrdExtTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CtaOrdenanteTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RfcEmisorCtaBenTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CtaBeneficiarioTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoCadPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CertPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CadPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelloPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FechaPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormaPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonedaLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoCambioLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MontoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumOperacionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RfcEmisorCtaOrdLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NomBancoOrdExtLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CtaOrdenanteLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RfcEmisorCtaBenLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CtaBeneficiarioLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoCadPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CertPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CadPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelloPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(560, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(560, 380)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 9
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.FechaPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.FormaPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MonedaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoCambioTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MontoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NumOperacionTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RfcEmisorCtaOrdTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NomBancoOrdExtTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CtaOrdenanteTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RfcEmisorCtaBenTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CtaBeneficiarioTextEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoCadPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CertPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CadPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.SelloPagoTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(556, 376)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'FechaPagoTextEdit
        '
        Me.FechaPagoTextEdit.Location = New System.Drawing.Point(130, 12)
        Me.FechaPagoTextEdit.Name = "FechaPagoTextEdit"
        Me.FechaPagoTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FechaPagoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.FechaPagoTextEdit.StyleController = Me.LayoutControl1
        Me.FechaPagoTextEdit.TabIndex = 1
        '
        'FormaPagoTextEdit
        '
        Me.FormaPagoTextEdit.Location = New System.Drawing.Point(130, 36)
        Me.FormaPagoTextEdit.Name = "FormaPagoTextEdit"
        Me.FormaPagoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.FormaPagoTextEdit.StyleController = Me.LayoutControl1
        Me.FormaPagoTextEdit.TabIndex = 2
        '
        'MonedaTextEdit
        '
        Me.MonedaTextEdit.Location = New System.Drawing.Point(130, 60)
        Me.MonedaTextEdit.Name = "MonedaTextEdit"
        Me.MonedaTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.MonedaTextEdit.StyleController = Me.LayoutControl1
        Me.MonedaTextEdit.TabIndex = 3
        '
        'TipoCambioTextEdit
        '
        Me.TipoCambioTextEdit.Location = New System.Drawing.Point(130, 84)
        Me.TipoCambioTextEdit.Name = "TipoCambioTextEdit"
        Me.TipoCambioTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.TipoCambioTextEdit.StyleController = Me.LayoutControl1
        Me.TipoCambioTextEdit.TabIndex = 4
        '
        'MontoTextEdit
        '
        Me.MontoTextEdit.Location = New System.Drawing.Point(130, 108)
        Me.MontoTextEdit.Name = "MontoTextEdit"
        Me.MontoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.MontoTextEdit.StyleController = Me.LayoutControl1
        Me.MontoTextEdit.TabIndex = 5
        '
        'NumOperacionTextEdit
        '
        Me.NumOperacionTextEdit.Location = New System.Drawing.Point(130, 132)
        Me.NumOperacionTextEdit.Name = "NumOperacionTextEdit"
        Me.NumOperacionTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.NumOperacionTextEdit.StyleController = Me.LayoutControl1
        Me.NumOperacionTextEdit.TabIndex = 6
        '
        'RfcEmisorCtaOrdTextEdit
        '
        Me.RfcEmisorCtaOrdTextEdit.Location = New System.Drawing.Point(130, 156)
        Me.RfcEmisorCtaOrdTextEdit.Name = "RfcEmisorCtaOrdTextEdit"
        Me.RfcEmisorCtaOrdTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.RfcEmisorCtaOrdTextEdit.StyleController = Me.LayoutControl1
        Me.RfcEmisorCtaOrdTextEdit.TabIndex = 7
        '
        'NomBancoOrdExtTextEdit
        '
        Me.NomBancoOrdExtTextEdit.Location = New System.Drawing.Point(130, 180)
        Me.NomBancoOrdExtTextEdit.Name = "NomBancoOrdExtTextEdit"
        Me.NomBancoOrdExtTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.NomBancoOrdExtTextEdit.StyleController = Me.LayoutControl1
        Me.NomBancoOrdExtTextEdit.TabIndex = 8
        '
        'CtaOrdenanteTextEdit
        '
        Me.CtaOrdenanteTextEdit.Location = New System.Drawing.Point(130, 204)
        Me.CtaOrdenanteTextEdit.Name = "CtaOrdenanteTextEdit"
        Me.CtaOrdenanteTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.CtaOrdenanteTextEdit.StyleController = Me.LayoutControl1
        Me.CtaOrdenanteTextEdit.TabIndex = 9
        '
        'RfcEmisorCtaBenTextEdit
        '
        Me.RfcEmisorCtaBenTextEdit.Location = New System.Drawing.Point(130, 228)
        Me.RfcEmisorCtaBenTextEdit.Name = "RfcEmisorCtaBenTextEdit"
        Me.RfcEmisorCtaBenTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.RfcEmisorCtaBenTextEdit.StyleController = Me.LayoutControl1
        Me.RfcEmisorCtaBenTextEdit.TabIndex = 10
        '
        'CtaBeneficiarioTextEdit
        '
        Me.CtaBeneficiarioTextEdit.Location = New System.Drawing.Point(130, 252)
        Me.CtaBeneficiarioTextEdit.Name = "CtaBeneficiarioTextEdit"
        Me.CtaBeneficiarioTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.CtaBeneficiarioTextEdit.StyleController = Me.LayoutControl1
        Me.CtaBeneficiarioTextEdit.TabIndex = 11
        '
        'TipoCadPagoTextEdit
        '
        Me.TipoCadPagoTextEdit.Location = New System.Drawing.Point(130, 276)
        Me.TipoCadPagoTextEdit.Name = "TipoCadPagoTextEdit"
        Me.TipoCadPagoTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoCadPagoTextEdit.Properties.Items.AddRange(New Object() {"01"})
        Me.TipoCadPagoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.TipoCadPagoTextEdit.StyleController = Me.LayoutControl1
        Me.TipoCadPagoTextEdit.TabIndex = 12
        '
        'CertPagoTextEdit
        '
        Me.CertPagoTextEdit.Location = New System.Drawing.Point(130, 300)
        Me.CertPagoTextEdit.Name = "CertPagoTextEdit"
        Me.CertPagoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.CertPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CertPagoTextEdit.TabIndex = 13
        '
        'CadPagoTextEdit
        '
        Me.CadPagoTextEdit.Location = New System.Drawing.Point(130, 324)
        Me.CadPagoTextEdit.Name = "CadPagoTextEdit"
        Me.CadPagoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.CadPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CadPagoTextEdit.TabIndex = 14
        '
        'SelloPagoTextEdit
        '
        Me.SelloPagoTextEdit.Location = New System.Drawing.Point(130, 348)
        Me.SelloPagoTextEdit.Name = "SelloPagoTextEdit"
        Me.SelloPagoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.SelloPagoTextEdit.StyleController = Me.LayoutControl1
        Me.SelloPagoTextEdit.TabIndex = 15
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.FechaPagoLayoutControlItem, Me.FormaPagoLayoutControlItem, Me.MonedaLayoutControlItem, Me.TipoCambioLayoutControlItem, Me.MontoLayoutControlItem, Me.NumOperacionLayoutControlItem, Me.RfcEmisorCtaOrdLayoutControlItem, Me.NomBancoOrdExtLayoutControlItem, Me.CtaOrdenanteLayoutControlItem, Me.RfcEmisorCtaBenLayoutControlItem, Me.CtaBeneficiarioLayoutControlItem, Me.TipoCadPagoLayoutControlItem, Me.CertPagoLayoutControlItem, Me.CadPagoLayoutControlItem, Me.SelloPagoLayoutControlItem})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(556, 376)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'FechaPagoLayoutControlItem
        '
        Me.FechaPagoLayoutControlItem.Control = Me.FechaPagoTextEdit
        Me.FechaPagoLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.FechaPagoLayoutControlItem.Name = "FechaPagoLayoutControlItem"
        Me.FechaPagoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.FechaPagoLayoutControlItem.Text = "Fecha de pago"
        Me.FechaPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'FormaPagoLayoutControlItem
        '
        Me.FormaPagoLayoutControlItem.Control = Me.FormaPagoTextEdit
        Me.FormaPagoLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.FormaPagoLayoutControlItem.Name = "FormaPagoLayoutControlItem"
        Me.FormaPagoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.FormaPagoLayoutControlItem.Text = "Forma de pago"
        Me.FormaPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'MonedaLayoutControlItem
        '
        Me.MonedaLayoutControlItem.Control = Me.MonedaTextEdit
        Me.MonedaLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.MonedaLayoutControlItem.Name = "MonedaLayoutControlItem"
        Me.MonedaLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.MonedaLayoutControlItem.Text = "Moneda"
        Me.MonedaLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'TipoCambioLayoutControlItem
        '
        Me.TipoCambioLayoutControlItem.Control = Me.TipoCambioTextEdit
        Me.TipoCambioLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.TipoCambioLayoutControlItem.Name = "TipoCambioLayoutControlItem"
        Me.TipoCambioLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.TipoCambioLayoutControlItem.Text = "Tipo de cambio"
        Me.TipoCambioLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'MontoLayoutControlItem
        '
        Me.MontoLayoutControlItem.Control = Me.MontoTextEdit
        Me.MontoLayoutControlItem.Location = New System.Drawing.Point(0, 96)
        Me.MontoLayoutControlItem.Name = "MontoLayoutControlItem"
        Me.MontoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.MontoLayoutControlItem.Text = "Monto"
        Me.MontoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'NumOperacionLayoutControlItem
        '
        Me.NumOperacionLayoutControlItem.Control = Me.NumOperacionTextEdit
        Me.NumOperacionLayoutControlItem.Location = New System.Drawing.Point(0, 120)
        Me.NumOperacionLayoutControlItem.Name = "NumOperacionLayoutControlItem"
        Me.NumOperacionLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.NumOperacionLayoutControlItem.Text = "Núm. operación"
        Me.NumOperacionLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'RfcEmisorCtaOrdLayoutControlItem
        '
        Me.RfcEmisorCtaOrdLayoutControlItem.Control = Me.RfcEmisorCtaOrdTextEdit
        Me.RfcEmisorCtaOrdLayoutControlItem.Location = New System.Drawing.Point(0, 144)
        Me.RfcEmisorCtaOrdLayoutControlItem.Name = "RfcEmisorCtaOrdLayoutControlItem"
        Me.RfcEmisorCtaOrdLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.RfcEmisorCtaOrdLayoutControlItem.Text = "RFC emisor cta. ord."
        Me.RfcEmisorCtaOrdLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'NomBancoOrdExtLayoutControlItem
        '
        Me.NomBancoOrdExtLayoutControlItem.Control = Me.NomBancoOrdExtTextEdit
        Me.NomBancoOrdExtLayoutControlItem.Location = New System.Drawing.Point(0, 168)
        Me.NomBancoOrdExtLayoutControlItem.Name = "NomBancoOrdExtLayoutControlItem"
        Me.NomBancoOrdExtLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.NomBancoOrdExtLayoutControlItem.Text = "Banco ordenante ext."
        Me.NomBancoOrdExtLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CtaOrdenanteLayoutControlItem
        '
        Me.CtaOrdenanteLayoutControlItem.Control = Me.CtaOrdenanteTextEdit
        Me.CtaOrdenanteLayoutControlItem.Location = New System.Drawing.Point(0, 192)
        Me.CtaOrdenanteLayoutControlItem.Name = "CtaOrdenanteLayoutControlItem"
        Me.CtaOrdenanteLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.CtaOrdenanteLayoutControlItem.Text = "Cuenta ordenante"
        Me.CtaOrdenanteLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'RfcEmisorCtaBenLayoutControlItem
        '
        Me.RfcEmisorCtaBenLayoutControlItem.Control = Me.RfcEmisorCtaBenTextEdit
        Me.RfcEmisorCtaBenLayoutControlItem.Location = New System.Drawing.Point(0, 216)
        Me.RfcEmisorCtaBenLayoutControlItem.Name = "RfcEmisorCtaBenLayoutControlItem"
        Me.RfcEmisorCtaBenLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.RfcEmisorCtaBenLayoutControlItem.Text = "RFC emisor cta. ben."
        Me.RfcEmisorCtaBenLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CtaBeneficiarioLayoutControlItem
        '
        Me.CtaBeneficiarioLayoutControlItem.Control = Me.CtaBeneficiarioTextEdit
        Me.CtaBeneficiarioLayoutControlItem.Location = New System.Drawing.Point(0, 240)
        Me.CtaBeneficiarioLayoutControlItem.Name = "CtaBeneficiarioLayoutControlItem"
        Me.CtaBeneficiarioLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.CtaBeneficiarioLayoutControlItem.Text = "Cuenta beneficiario"
        Me.CtaBeneficiarioLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'TipoCadPagoLayoutControlItem
        '
        Me.TipoCadPagoLayoutControlItem.Control = Me.TipoCadPagoTextEdit
        Me.TipoCadPagoLayoutControlItem.Location = New System.Drawing.Point(0, 264)
        Me.TipoCadPagoLayoutControlItem.Name = "TipoCadPagoLayoutControlItem"
        Me.TipoCadPagoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.TipoCadPagoLayoutControlItem.Text = "Tipo cadena de pago"
        Me.TipoCadPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CertPagoLayoutControlItem
        '
        Me.CertPagoLayoutControlItem.Control = Me.CertPagoTextEdit
        Me.CertPagoLayoutControlItem.Location = New System.Drawing.Point(0, 288)
        Me.CertPagoLayoutControlItem.Name = "CertPagoLayoutControlItem"
        Me.CertPagoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.CertPagoLayoutControlItem.Text = "Certificado de pago"
        Me.CertPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CadPagoLayoutControlItem
        '
        Me.CadPagoLayoutControlItem.Control = Me.CadPagoTextEdit
        Me.CadPagoLayoutControlItem.Location = New System.Drawing.Point(0, 312)
        Me.CadPagoLayoutControlItem.Name = "CadPagoLayoutControlItem"
        Me.CadPagoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.CadPagoLayoutControlItem.Text = "Cadena de pago"
        Me.CadPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'SelloPagoLayoutControlItem
        '
        Me.SelloPagoLayoutControlItem.Control = Me.SelloPagoTextEdit
        Me.SelloPagoLayoutControlItem.Location = New System.Drawing.Point(0, 336)
        Me.SelloPagoLayoutControlItem.Name = "SelloPagoLayoutControlItem"
        Me.SelloPagoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.SelloPagoLayoutControlItem.Text = "Sello de pago"
        Me.SelloPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'xFEC1030010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 542)
        Me.Name = "xFEC1030010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pago"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.FechaPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormaPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonedaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoCambioTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MontoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumOperacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RfcEmisorCtaOrdTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NomBancoOrdExtTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CtaOrdenanteTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RfcEmisorCtaBenTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CtaBeneficiarioTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoCadPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CertPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CadPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelloPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FechaPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormaPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonedaLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoCambioLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MontoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumOperacionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RfcEmisorCtaOrdLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NomBancoOrdExtLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CtaOrdenanteLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RfcEmisorCtaBenLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CtaBeneficiarioLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoCadPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CertPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CadPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelloPagoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents FechaPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FormaPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MonedaLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TipoCambioLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MontoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumOperacionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RfcEmisorCtaOrdLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NomBancoOrdExtLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CtaOrdenanteLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RfcEmisorCtaBenLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CtaBeneficiarioLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TipoCadPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CertPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CadPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SelloPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
End Class
