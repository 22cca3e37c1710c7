<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC501011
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC501011))
        Me.RFCLabel = New System.Windows.Forms.Label()
        Me.FormaPagoLabel = New System.Windows.Forms.Label()
        Me.MetodoPagoLabel = New System.Windows.Forms.Label()
        Me.ImporteLabel = New System.Windows.Forms.Label()
        Me.FormaPagoButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ImporteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MetodoPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.DescripcionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ReferenciaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.SucNombreTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SucRFCLabel = New System.Windows.Forms.Label()
        Me.SucRFCButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.IDClienteButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CorreoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RazonSocialTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NombreComercialTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CorreoLabel = New System.Windows.Forms.Label()
        Me.RazonSocialLabel = New System.Windows.Forms.Label()
        Me.NombreComercialLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DesglosarISHCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.TotalTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.IVATextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.IVALabel = New System.Windows.Forms.Label()
        Me.SubtotalTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DesglosarIVACheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.TipoCambioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.HelperButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.UsoCFDIButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MonedaButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GuardarDocumentoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.CapturaRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OpcionesRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OpcionesRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.FieldsErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormaPagoButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImporteTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MetodoPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DescripcionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReferenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.SucNombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SucRFCButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.IDClienteButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CorreoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RazonSocialTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombreComercialTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DesglosarISHCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TotalTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IVATextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubtotalTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DesglosarIVACheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoCambioTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelperButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UsoCFDIButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonedaButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldsErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarDocumentoBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OpcionesRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(532, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GroupControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(532, 489)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'RFCLabel
        '
        Me.RFCLabel.AutoSize = True
        Me.RFCLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RFCLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RFCLabel.Location = New System.Drawing.Point(271, 20)
        Me.RFCLabel.Name = "RFCLabel"
        Me.RFCLabel.Size = New System.Drawing.Size(31, 13)
        Me.RFCLabel.TabIndex = 0
        Me.RFCLabel.Text = "RFC:"
        '
        'FormaPagoLabel
        '
        Me.FormaPagoLabel.AutoSize = True
        Me.FormaPagoLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.FormaPagoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FormaPagoLabel.Location = New System.Drawing.Point(24, 73)
        Me.FormaPagoLabel.Name = "FormaPagoLabel"
        Me.FormaPagoLabel.Size = New System.Drawing.Size(94, 13)
        Me.FormaPagoLabel.TabIndex = 4
        Me.FormaPagoLabel.Text = "Forma de pago:"
        '
        'MetodoPagoLabel
        '
        Me.MetodoPagoLabel.AutoSize = True
        Me.MetodoPagoLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MetodoPagoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetodoPagoLabel.Location = New System.Drawing.Point(17, 21)
        Me.MetodoPagoLabel.Name = "MetodoPagoLabel"
        Me.MetodoPagoLabel.Size = New System.Drawing.Size(101, 13)
        Me.MetodoPagoLabel.TabIndex = 2
        Me.MetodoPagoLabel.Text = "Método de pago:"
        '
        'ImporteLabel
        '
        Me.ImporteLabel.AutoSize = True
        Me.ImporteLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ImporteLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ImporteLabel.Location = New System.Drawing.Point(300, 17)
        Me.ImporteLabel.Name = "ImporteLabel"
        Me.ImporteLabel.Size = New System.Drawing.Size(57, 13)
        Me.ImporteLabel.TabIndex = 10
        Me.ImporteLabel.Text = "Importe:"
        '
        'FormaPagoButtonEdit
        '
        Me.FormaPagoButtonEdit.Location = New System.Drawing.Point(124, 70)
        Me.FormaPagoButtonEdit.MenuManager = Me.RibbonControl
        Me.FormaPagoButtonEdit.Name = "FormaPagoButtonEdit"
        Me.FormaPagoButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FormaPagoButtonEdit.Properties.ReadOnly = True
        Me.FormaPagoButtonEdit.Size = New System.Drawing.Size(100, 20)
        Me.FormaPagoButtonEdit.TabIndex = 5
        Me.FormaPagoButtonEdit.Tag = "FORMAPAGO"
        '
        'ImporteTextEdit
        '
        Me.ImporteTextEdit.Location = New System.Drawing.Point(363, 14)
        Me.ImporteTextEdit.MenuManager = Me.RibbonControl
        Me.ImporteTextEdit.Name = "ImporteTextEdit"
        Me.ImporteTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ImporteTextEdit.Properties.Appearance.Options.UseFont = True
        Me.ImporteTextEdit.Properties.Mask.EditMask = "n2"
        Me.ImporteTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.ImporteTextEdit.Properties.NullText = "0"
        Me.ImporteTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.ImporteTextEdit.TabIndex = 11
        '
        'MetodoPagoTextEdit
        '
        Me.MetodoPagoTextEdit.Enabled = False
        Me.MetodoPagoTextEdit.Location = New System.Drawing.Point(124, 18)
        Me.MetodoPagoTextEdit.MenuManager = Me.RibbonControl
        Me.MetodoPagoTextEdit.Name = "MetodoPagoTextEdit"
        Me.MetodoPagoTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.MetodoPagoTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.MetodoPagoTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.MetodoPagoTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.MetodoPagoTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.MetodoPagoTextEdit.Properties.ReadOnly = True
        Me.MetodoPagoTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.MetodoPagoTextEdit.TabIndex = 3
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.RFCTextEdit)
        Me.GroupControl1.Controls.Add(Me.GroupBox4)
        Me.GroupControl1.Controls.Add(Me.GroupBox3)
        Me.GroupControl1.Controls.Add(Me.GroupBox2)
        Me.GroupControl1.Controls.Add(Me.GroupBox1)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(532, 489)
        Me.GroupControl1.TabIndex = 0
        '
        'RFCTextEdit
        '
        Me.RFCTextEdit.Location = New System.Drawing.Point(324, 129)
        Me.RFCTextEdit.MenuManager = Me.RibbonControl
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.RFCTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.RFCTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.RFCTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.RFCTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.RFCTextEdit.Properties.ReadOnly = True
        Me.RFCTextEdit.Size = New System.Drawing.Size(160, 20)
        Me.RFCTextEdit.TabIndex = 10
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.DescripcionTextEdit)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.ReferenciaTextEdit)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Location = New System.Drawing.Point(21, 243)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(491, 76)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Información general"
        '
        'DescripcionTextEdit
        '
        Me.DescripcionTextEdit.Location = New System.Drawing.Point(124, 45)
        Me.DescripcionTextEdit.MenuManager = Me.RibbonControl
        Me.DescripcionTextEdit.Name = "DescripcionTextEdit"
        Me.DescripcionTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.DescripcionTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.DescripcionTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.DescripcionTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.DescripcionTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.DescripcionTextEdit.Properties.MaxLength = 500
        Me.DescripcionTextEdit.Size = New System.Drawing.Size(339, 20)
        Me.DescripcionTextEdit.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(43, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Descripción:"
        '
        'ReferenciaTextEdit
        '
        Me.ReferenciaTextEdit.Location = New System.Drawing.Point(124, 19)
        Me.ReferenciaTextEdit.MenuManager = Me.RibbonControl
        Me.ReferenciaTextEdit.Name = "ReferenciaTextEdit"
        Me.ReferenciaTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.ReferenciaTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.ReferenciaTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.ReferenciaTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.ReferenciaTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.ReferenciaTextEdit.Properties.MaxLength = 500
        Me.ReferenciaTextEdit.Size = New System.Drawing.Size(339, 20)
        Me.ReferenciaTextEdit.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(47, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(71, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Referencia:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.SucNombreTextEdit)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.SucRFCLabel)
        Me.GroupBox3.Controls.Add(Me.SucRFCButtonEdit)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 30)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(491, 76)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Expedido en"
        '
        'SucNombreTextEdit
        '
        Me.SucNombreTextEdit.Enabled = False
        Me.SucNombreTextEdit.Location = New System.Drawing.Point(124, 44)
        Me.SucNombreTextEdit.MenuManager = Me.RibbonControl
        Me.SucNombreTextEdit.Name = "SucNombreTextEdit"
        Me.SucNombreTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.SucNombreTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.SucNombreTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.SucNombreTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.SucNombreTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.SucNombreTextEdit.Properties.ReadOnly = True
        Me.SucNombreTextEdit.Size = New System.Drawing.Size(339, 20)
        Me.SucNombreTextEdit.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(6, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Nombre comercial: "
        '
        'SucRFCLabel
        '
        Me.SucRFCLabel.AutoSize = True
        Me.SucRFCLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SucRFCLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SucRFCLabel.Location = New System.Drawing.Point(87, 21)
        Me.SucRFCLabel.Name = "SucRFCLabel"
        Me.SucRFCLabel.Size = New System.Drawing.Size(31, 13)
        Me.SucRFCLabel.TabIndex = 0
        Me.SucRFCLabel.Text = "RFC:"
        '
        'SucRFCButtonEdit
        '
        Me.SucRFCButtonEdit.Location = New System.Drawing.Point(124, 18)
        Me.SucRFCButtonEdit.MenuManager = Me.RibbonControl
        Me.SucRFCButtonEdit.Name = "SucRFCButtonEdit"
        Me.SucRFCButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SucRFCButtonEdit.Properties.ReadOnly = True
        Me.SucRFCButtonEdit.Size = New System.Drawing.Size(155, 20)
        Me.SucRFCButtonEdit.TabIndex = 1
        Me.SucRFCButtonEdit.Tag = "SUCURSAL"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.IDClienteButtonEdit)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.CorreoTextEdit)
        Me.GroupBox2.Controls.Add(Me.RazonSocialTextEdit)
        Me.GroupBox2.Controls.Add(Me.NombreComercialTextEdit)
        Me.GroupBox2.Controls.Add(Me.CorreoLabel)
        Me.GroupBox2.Controls.Add(Me.RazonSocialLabel)
        Me.GroupBox2.Controls.Add(Me.NombreComercialLabel)
        Me.GroupBox2.Controls.Add(Me.RFCLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(21, 112)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(491, 125)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cliente"
        '
        'IDClienteButtonEdit
        '
        Me.IDClienteButtonEdit.Location = New System.Drawing.Point(124, 17)
        Me.IDClienteButtonEdit.MenuManager = Me.RibbonControl
        Me.IDClienteButtonEdit.Name = "IDClienteButtonEdit"
        Me.IDClienteButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.IDClienteButtonEdit.Properties.ReadOnly = True
        Me.IDClienteButtonEdit.Size = New System.Drawing.Size(122, 20)
        Me.IDClienteButtonEdit.TabIndex = 9
        Me.IDClienteButtonEdit.Tag = "CLIENTE"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(53, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "ID Cliente:"
        '
        'CorreoTextEdit
        '
        Me.CorreoTextEdit.Location = New System.Drawing.Point(124, 95)
        Me.CorreoTextEdit.MenuManager = Me.RibbonControl
        Me.CorreoTextEdit.Name = "CorreoTextEdit"
        Me.CorreoTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.CorreoTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.CorreoTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.CorreoTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.CorreoTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.CorreoTextEdit.Properties.MaxLength = 500
        Me.CorreoTextEdit.Size = New System.Drawing.Size(339, 20)
        Me.CorreoTextEdit.TabIndex = 7
        '
        'RazonSocialTextEdit
        '
        Me.RazonSocialTextEdit.Enabled = False
        Me.RazonSocialTextEdit.Location = New System.Drawing.Point(124, 69)
        Me.RazonSocialTextEdit.MenuManager = Me.RibbonControl
        Me.RazonSocialTextEdit.Name = "RazonSocialTextEdit"
        Me.RazonSocialTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.RazonSocialTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.RazonSocialTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.RazonSocialTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.RazonSocialTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.RazonSocialTextEdit.Properties.ReadOnly = True
        Me.RazonSocialTextEdit.Size = New System.Drawing.Size(339, 20)
        Me.RazonSocialTextEdit.TabIndex = 5
        '
        'NombreComercialTextEdit
        '
        Me.NombreComercialTextEdit.Enabled = False
        Me.NombreComercialTextEdit.Location = New System.Drawing.Point(124, 43)
        Me.NombreComercialTextEdit.MenuManager = Me.RibbonControl
        Me.NombreComercialTextEdit.Name = "NombreComercialTextEdit"
        Me.NombreComercialTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.NombreComercialTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.NombreComercialTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.NombreComercialTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.NombreComercialTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.NombreComercialTextEdit.Properties.ReadOnly = True
        Me.NombreComercialTextEdit.Size = New System.Drawing.Size(339, 20)
        Me.NombreComercialTextEdit.TabIndex = 3
        '
        'CorreoLabel
        '
        Me.CorreoLabel.AutoSize = True
        Me.CorreoLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CorreoLabel.Location = New System.Drawing.Point(70, 98)
        Me.CorreoLabel.Name = "CorreoLabel"
        Me.CorreoLabel.Size = New System.Drawing.Size(48, 13)
        Me.CorreoLabel.TabIndex = 6
        Me.CorreoLabel.Text = "Correo:"
        '
        'RazonSocialLabel
        '
        Me.RazonSocialLabel.AutoSize = True
        Me.RazonSocialLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RazonSocialLabel.Location = New System.Drawing.Point(38, 72)
        Me.RazonSocialLabel.Name = "RazonSocialLabel"
        Me.RazonSocialLabel.Size = New System.Drawing.Size(80, 13)
        Me.RazonSocialLabel.TabIndex = 4
        Me.RazonSocialLabel.Text = "Razón social:"
        '
        'NombreComercialLabel
        '
        Me.NombreComercialLabel.AutoSize = True
        Me.NombreComercialLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.NombreComercialLabel.Location = New System.Drawing.Point(6, 46)
        Me.NombreComercialLabel.Name = "NombreComercialLabel"
        Me.NombreComercialLabel.Size = New System.Drawing.Size(112, 13)
        Me.NombreComercialLabel.TabIndex = 2
        Me.NombreComercialLabel.Text = "Nombre comercial:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DesglosarISHCheckEdit)
        Me.GroupBox1.Controls.Add(Me.TotalTextEdit)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.IVATextEdit)
        Me.GroupBox1.Controls.Add(Me.IVALabel)
        Me.GroupBox1.Controls.Add(Me.SubtotalTextEdit)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.DesglosarIVACheckEdit)
        Me.GroupBox1.Controls.Add(Me.TipoCambioTextEdit)
        Me.GroupBox1.Controls.Add(Me.HelperButtonEdit)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.UsoCFDIButtonEdit)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.MonedaButtonEdit)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.FormaPagoButtonEdit)
        Me.GroupBox1.Controls.Add(Me.ImporteLabel)
        Me.GroupBox1.Controls.Add(Me.MetodoPagoTextEdit)
        Me.GroupBox1.Controls.Add(Me.MetodoPagoLabel)
        Me.GroupBox1.Controls.Add(Me.FormaPagoLabel)
        Me.GroupBox1.Controls.Add(Me.ImporteTextEdit)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 325)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(491, 154)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Anticipo"
        '
        'DesglosarISHCheckEdit
        '
        Me.DesglosarISHCheckEdit.EditValue = True
        Me.DesglosarISHCheckEdit.Location = New System.Drawing.Point(241, 41)
        Me.DesglosarISHCheckEdit.MenuManager = Me.RibbonControl
        Me.DesglosarISHCheckEdit.Name = "DesglosarISHCheckEdit"
        Me.DesglosarISHCheckEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DesglosarISHCheckEdit.Properties.Appearance.Options.UseFont = True
        Me.DesglosarISHCheckEdit.Properties.Caption = "Desglosar ISH"
        Me.DesglosarISHCheckEdit.Size = New System.Drawing.Size(108, 19)
        Me.DesglosarISHCheckEdit.TabIndex = 20
        Me.DesglosarISHCheckEdit.Visible = False
        '
        'TotalTextEdit
        '
        Me.TotalTextEdit.EditValue = "$0.00"
        Me.TotalTextEdit.Enabled = False
        Me.TotalTextEdit.Location = New System.Drawing.Point(363, 122)
        Me.TotalTextEdit.MenuManager = Me.RibbonControl
        Me.TotalTextEdit.Name = "TotalTextEdit"
        Me.TotalTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TotalTextEdit.Properties.Appearance.Options.UseFont = True
        Me.TotalTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.TotalTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.TotalTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.TotalTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.TotalTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.TotalTextEdit.Properties.Mask.EditMask = "n2"
        Me.TotalTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TotalTextEdit.Properties.ReadOnly = True
        Me.TotalTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.TotalTextEdit.TabIndex = 19
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label9.Location = New System.Drawing.Point(318, 125)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Total:"
        '
        'IVATextEdit
        '
        Me.IVATextEdit.EditValue = "$0.00"
        Me.IVATextEdit.Enabled = False
        Me.IVATextEdit.Location = New System.Drawing.Point(363, 96)
        Me.IVATextEdit.MenuManager = Me.RibbonControl
        Me.IVATextEdit.Name = "IVATextEdit"
        Me.IVATextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.IVATextEdit.Properties.Appearance.Options.UseFont = True
        Me.IVATextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.IVATextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.IVATextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.IVATextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.IVATextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.IVATextEdit.Properties.Mask.EditMask = "n2"
        Me.IVATextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.IVATextEdit.Properties.ReadOnly = True
        Me.IVATextEdit.Size = New System.Drawing.Size(100, 20)
        Me.IVATextEdit.TabIndex = 17
        '
        'IVALabel
        '
        Me.IVALabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.IVALabel.Location = New System.Drawing.Point(230, 99)
        Me.IVALabel.Name = "IVALabel"
        Me.IVALabel.Size = New System.Drawing.Size(127, 13)
        Me.IVALabel.TabIndex = 16
        Me.IVALabel.Text = "Impuestos:"
        Me.IVALabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SubtotalTextEdit
        '
        Me.SubtotalTextEdit.EditValue = "$0.00"
        Me.SubtotalTextEdit.Enabled = False
        Me.SubtotalTextEdit.Location = New System.Drawing.Point(363, 70)
        Me.SubtotalTextEdit.MenuManager = Me.RibbonControl
        Me.SubtotalTextEdit.Name = "SubtotalTextEdit"
        Me.SubtotalTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SubtotalTextEdit.Properties.Appearance.Options.UseFont = True
        Me.SubtotalTextEdit.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.SubtotalTextEdit.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.White
        Me.SubtotalTextEdit.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Gray
        Me.SubtotalTextEdit.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.SubtotalTextEdit.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.SubtotalTextEdit.Properties.Mask.EditMask = "C2"
        Me.SubtotalTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.SubtotalTextEdit.Properties.ReadOnly = True
        Me.SubtotalTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.SubtotalTextEdit.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(299, 73)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(58, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Subtotal:"
        '
        'DesglosarIVACheckEdit
        '
        Me.DesglosarIVACheckEdit.EditValue = True
        Me.DesglosarIVACheckEdit.Location = New System.Drawing.Point(355, 40)
        Me.DesglosarIVACheckEdit.MenuManager = Me.RibbonControl
        Me.DesglosarIVACheckEdit.Name = "DesglosarIVACheckEdit"
        Me.DesglosarIVACheckEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DesglosarIVACheckEdit.Properties.Appearance.Options.UseFont = True
        Me.DesglosarIVACheckEdit.Properties.Caption = "Desglosar IVA"
        Me.DesglosarIVACheckEdit.Size = New System.Drawing.Size(108, 19)
        Me.DesglosarIVACheckEdit.TabIndex = 13
        '
        'TipoCambioTextEdit
        '
        Me.TipoCambioTextEdit.EditValue = "1"
        Me.TipoCambioTextEdit.Location = New System.Drawing.Point(124, 122)
        Me.TipoCambioTextEdit.MenuManager = Me.RibbonControl
        Me.TipoCambioTextEdit.Name = "TipoCambioTextEdit"
        Me.TipoCambioTextEdit.Properties.DisplayFormat.FormatString = "N2"
        Me.TipoCambioTextEdit.Properties.EditFormat.FormatString = "N2"
        Me.TipoCambioTextEdit.Properties.Mask.EditMask = "N2"
        Me.TipoCambioTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TipoCambioTextEdit.Properties.NullText = "1"
        Me.TipoCambioTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.TipoCambioTextEdit.TabIndex = 9
        '
        'HelperButtonEdit
        '
        Me.HelperButtonEdit.Location = New System.Drawing.Point(0, 14)
        Me.HelperButtonEdit.MenuManager = Me.RibbonControl
        Me.HelperButtonEdit.Name = "HelperButtonEdit"
        Me.HelperButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.HelperButtonEdit.Properties.ReadOnly = True
        Me.HelperButtonEdit.Size = New System.Drawing.Size(18, 20)
        Me.HelperButtonEdit.TabIndex = 12
        Me.HelperButtonEdit.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(23, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Tipo de cambio:"
        '
        'UsoCFDIButtonEdit
        '
        Me.UsoCFDIButtonEdit.Location = New System.Drawing.Point(124, 96)
        Me.UsoCFDIButtonEdit.MenuManager = Me.RibbonControl
        Me.UsoCFDIButtonEdit.Name = "UsoCFDIButtonEdit"
        Me.UsoCFDIButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.UsoCFDIButtonEdit.Properties.ReadOnly = True
        Me.UsoCFDIButtonEdit.Size = New System.Drawing.Size(100, 20)
        Me.UsoCFDIButtonEdit.TabIndex = 7
        Me.UsoCFDIButtonEdit.Tag = "USOCFDI"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(58, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Uso CFDI:"
        '
        'MonedaButtonEdit
        '
        Me.MonedaButtonEdit.EditValue = "MXN"
        Me.MonedaButtonEdit.Location = New System.Drawing.Point(124, 44)
        Me.MonedaButtonEdit.MenuManager = Me.RibbonControl
        Me.MonedaButtonEdit.Name = "MonedaButtonEdit"
        Me.MonedaButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.MonedaButtonEdit.Properties.ReadOnly = True
        Me.MonedaButtonEdit.Size = New System.Drawing.Size(100, 20)
        Me.MonedaButtonEdit.TabIndex = 1
        Me.MonedaButtonEdit.Tag = "MONEDA"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(63, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Moneda:"
        '
        'GuardarDocumentoBarButtonItem
        '
        Me.GuardarDocumentoBarButtonItem.Caption = "Guardar el documento"
        Me.GuardarDocumentoBarButtonItem.Id = 9
        Me.GuardarDocumentoBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.GuardarDocumentoBarButtonItem.Name = "GuardarDocumentoBarButtonItem"
        Me.GuardarDocumentoBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Ribbon_Save_32x32.png")
        '
        'CapturaRibbonPage
        '
        Me.CapturaRibbonPage.Name = "CapturaRibbonPage"
        Me.CapturaRibbonPage.Text = "Captura"
        '
        'OpcionesRibbonPage
        '
        Me.OpcionesRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OpcionesRibbonPageGroup})
        Me.OpcionesRibbonPage.Name = "OpcionesRibbonPage"
        Me.OpcionesRibbonPage.Text = "Opciones"
        '
        'OpcionesRibbonPageGroup
        '
        Me.OpcionesRibbonPageGroup.ItemLinks.Add(Me.GuardarDocumentoBarButtonItem)
        Me.OpcionesRibbonPageGroup.Name = "OpcionesRibbonPageGroup"
        Me.OpcionesRibbonPageGroup.Text = "Opciones"
        '
        'FieldsErrorProvider
        '
        Me.FieldsErrorProvider.ContainerControl = Me
        '
        'xFEC501011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 650)
        Me.DescripcionFormulario = "Formulario que permite capturar un anticipo"
        Me.FechaCreacionFormulario = New Date(2018, 5, 17, 0, 0, 0, 0)
        Me.KeyPreview = True
        Me.Name = "xFEC501011"
        Me.ProgramadorAutor = "Ing. Juan Pérez"
        Me.Text = "Captura de anticipos"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormaPagoButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImporteTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MetodoPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.DescripcionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReferenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.SucNombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SucRFCButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.IDClienteButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CorreoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RazonSocialTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombreComercialTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DesglosarISHCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TotalTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IVATextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubtotalTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DesglosarIVACheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoCambioTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelperButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UsoCFDIButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonedaButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldsErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RFCLabel As Label
    Friend WithEvents MetodoPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ImporteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents FormaPagoButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImporteLabel As Label
    Friend WithEvents MetodoPagoLabel As Label
    Friend WithEvents FormaPagoLabel As Label
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RazonSocialLabel As Label
    Friend WithEvents NombreComercialLabel As Label
    Friend WithEvents CorreoLabel As Label
    Friend WithEvents CorreoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RazonSocialTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NombreComercialTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GuardarDocumentoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents OpcionesRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OpcionesRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CapturaRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents FieldsErrorProvider As ErrorProvider
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents SucRFCLabel As Label
    Friend WithEvents SucRFCButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents SucNombreTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label1 As Label
    Friend WithEvents UsoCFDIButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Label3 As Label
    Friend WithEvents MonedaButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents HelperButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents TipoCambioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents DescripcionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label6 As Label
    Friend WithEvents ReferenciaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label5 As Label
    Friend WithEvents DesglosarIVACheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents TotalTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label9 As Label
    Friend WithEvents IVATextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents IVALabel As Label
    Friend WithEvents SubtotalTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label7 As Label
    Friend WithEvents DesglosarISHCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents IDClienteButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Label8 As Label
End Class
