<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC680110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC680110))
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.PrincipalRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.AttachResultFileCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.OrdenarProcesadosPorComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SendResultsToSuppliersCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.CloseWhenFinishCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AutoStartCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.EmailForResultsTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SendEmailResultsCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ProcessedPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ImportPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportPathLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProcessedPathLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmailForResultsLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.OrdenarProcesadosPorLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GenericPdfCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.AttachResultFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OrdenarProcesadosPorComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendResultsToSuppliersCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CloseWhenFinishCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailForResultsTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendEmailResultsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportPathLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcessedPathLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailForResultsLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OrdenarProcesadosPorLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GenericPdfCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarLargeButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Books 3 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "exit_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Data 0 Sitemap.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Search-Engines.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "ExcelIcon64.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Printer Search.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Document 2 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Document 2 Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Security Security.png")
        Me.LargeImageCollection.Images.SetKeyName(12, "Security Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(13, "add_24.png")
        Me.LargeImageCollection.Images.SetKeyName(14, "Documents Forward.png")
        Me.LargeImageCollection.Images.SetKeyName(15, "Documents Down.png")
        Me.LargeImageCollection.Images.SetKeyName(16, "Save.png")
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        '
        'GeneralRibbonPage
        '
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PrincipalRibbonPageGroup})
        Me.GeneralRibbonPage.Name = "GeneralRibbonPage"
        Me.GeneralRibbonPage.Text = "General"
        '
        'PrincipalRibbonPageGroup
        '
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.SaveBarLargeButtonItem)
        Me.PrincipalRibbonPageGroup.Name = "PrincipalRibbonPageGroup"
        Me.PrincipalRibbonPageGroup.Text = "Principal"
        '
        'SaveBarLargeButtonItem
        '
        Me.SaveBarLargeButtonItem.Caption = "Guardar"
        Me.SaveBarLargeButtonItem.Id = 7
        Me.SaveBarLargeButtonItem.LargeImageIndex = 16
        Me.SaveBarLargeButtonItem.Name = "SaveBarLargeButtonItem"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GenericPdfCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.AttachResultFileCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.OrdenarProcesadosPorComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.SendResultsToSuppliersCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.CloseWhenFinishCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.AutoStartCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.EmailForResultsTextEdit)
        Me.LayoutControl1.Controls.Add(Me.SendEmailResultsCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.ProcessedPathButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportPathButtonEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(578, 215, 250, 350)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(782, 417)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'AttachResultFileCheckEdit
        '
        Me.AttachResultFileCheckEdit.Location = New System.Drawing.Point(12, 223)
        Me.AttachResultFileCheckEdit.MenuManager = Me.RibbonControl
        Me.AttachResultFileCheckEdit.Name = "AttachResultFileCheckEdit"
        Me.AttachResultFileCheckEdit.Properties.Caption = "Adjuntar acuse por cada comprobante "
        Me.AttachResultFileCheckEdit.Size = New System.Drawing.Size(758, 19)
        Me.AttachResultFileCheckEdit.StyleController = Me.LayoutControl1
        Me.AttachResultFileCheckEdit.TabIndex = 12
        '
        'OrdenarProcesadosPorComboBoxEdit
        '
        Me.OrdenarProcesadosPorComboBoxEdit.Location = New System.Drawing.Point(141, 60)
        Me.OrdenarProcesadosPorComboBoxEdit.MenuManager = Me.RibbonControl
        Me.OrdenarProcesadosPorComboBoxEdit.Name = "OrdenarProcesadosPorComboBoxEdit"
        Me.OrdenarProcesadosPorComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.OrdenarProcesadosPorComboBoxEdit.Size = New System.Drawing.Size(629, 20)
        Me.OrdenarProcesadosPorComboBoxEdit.StyleController = Me.LayoutControl1
        Me.OrdenarProcesadosPorComboBoxEdit.TabIndex = 11
        '
        'SendResultsToSuppliersCheckEdit
        '
        Me.SendResultsToSuppliersCheckEdit.Location = New System.Drawing.Point(12, 177)
        Me.SendResultsToSuppliersCheckEdit.MenuManager = Me.RibbonControl
        Me.SendResultsToSuppliersCheckEdit.Name = "SendResultsToSuppliersCheckEdit"
        Me.SendResultsToSuppliersCheckEdit.Properties.Caption = "Enviar resultado a proveedores"
        Me.SendResultsToSuppliersCheckEdit.Size = New System.Drawing.Size(436, 19)
        Me.SendResultsToSuppliersCheckEdit.StyleController = Me.LayoutControl1
        Me.SendResultsToSuppliersCheckEdit.TabIndex = 10
        '
        'CloseWhenFinishCheckEdit
        '
        Me.CloseWhenFinishCheckEdit.Location = New System.Drawing.Point(12, 154)
        Me.CloseWhenFinishCheckEdit.MenuManager = Me.RibbonControl
        Me.CloseWhenFinishCheckEdit.Name = "CloseWhenFinishCheckEdit"
        Me.CloseWhenFinishCheckEdit.Properties.Caption = "Salir al terminar"
        Me.CloseWhenFinishCheckEdit.Size = New System.Drawing.Size(436, 19)
        Me.CloseWhenFinishCheckEdit.StyleController = Me.LayoutControl1
        Me.CloseWhenFinishCheckEdit.TabIndex = 9
        '
        'AutoStartCheckEdit
        '
        Me.AutoStartCheckEdit.Location = New System.Drawing.Point(12, 131)
        Me.AutoStartCheckEdit.MenuManager = Me.RibbonControl
        Me.AutoStartCheckEdit.Name = "AutoStartCheckEdit"
        Me.AutoStartCheckEdit.Properties.Caption = "Autoiniciar"
        Me.AutoStartCheckEdit.Size = New System.Drawing.Size(436, 19)
        Me.AutoStartCheckEdit.StyleController = Me.LayoutControl1
        Me.AutoStartCheckEdit.TabIndex = 8
        '
        'EmailForResultsTextEdit
        '
        Me.EmailForResultsTextEdit.Location = New System.Drawing.Point(141, 107)
        Me.EmailForResultsTextEdit.MenuManager = Me.RibbonControl
        Me.EmailForResultsTextEdit.Name = "EmailForResultsTextEdit"
        Me.EmailForResultsTextEdit.Size = New System.Drawing.Size(629, 20)
        Me.EmailForResultsTextEdit.StyleController = Me.LayoutControl1
        Me.EmailForResultsTextEdit.TabIndex = 7
        '
        'SendEmailResultsCheckEdit
        '
        Me.SendEmailResultsCheckEdit.Location = New System.Drawing.Point(12, 84)
        Me.SendEmailResultsCheckEdit.MenuManager = Me.RibbonControl
        Me.SendEmailResultsCheckEdit.Name = "SendEmailResultsCheckEdit"
        Me.SendEmailResultsCheckEdit.Properties.Caption = "Enviar e-mail de resultados"
        Me.SendEmailResultsCheckEdit.Size = New System.Drawing.Size(758, 19)
        Me.SendEmailResultsCheckEdit.StyleController = Me.LayoutControl1
        Me.SendEmailResultsCheckEdit.TabIndex = 6
        '
        'ProcessedPathButtonEdit
        '
        Me.ProcessedPathButtonEdit.Location = New System.Drawing.Point(141, 36)
        Me.ProcessedPathButtonEdit.MenuManager = Me.RibbonControl
        Me.ProcessedPathButtonEdit.Name = "ProcessedPathButtonEdit"
        Me.ProcessedPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ProcessedPathButtonEdit.Size = New System.Drawing.Size(629, 20)
        Me.ProcessedPathButtonEdit.StyleController = Me.LayoutControl1
        Me.ProcessedPathButtonEdit.TabIndex = 5
        '
        'ImportPathButtonEdit
        '
        Me.ImportPathButtonEdit.Location = New System.Drawing.Point(141, 12)
        Me.ImportPathButtonEdit.MenuManager = Me.RibbonControl
        Me.ImportPathButtonEdit.Name = "ImportPathButtonEdit"
        Me.ImportPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportPathButtonEdit.Size = New System.Drawing.Size(629, 20)
        Me.ImportPathButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportPathButtonEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportPathLayoutControlItem, Me.ProcessedPathLayoutControlItem, Me.LayoutControlItem3, Me.EmailForResultsLayoutControlItem, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.OrdenarProcesadosPorLayoutControlItem, Me.EmptySpaceItem1, Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(782, 417)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ImportPathLayoutControlItem
        '
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ImportPathLayoutControlItem.Control = Me.ImportPathButtonEdit
        Me.ImportPathLayoutControlItem.CustomizationFormText = "Directorio de entrada :"
        Me.ImportPathLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ImportPathLayoutControlItem.Name = "ImportPathLayoutControlItem"
        Me.ImportPathLayoutControlItem.Size = New System.Drawing.Size(762, 24)
        Me.ImportPathLayoutControlItem.Text = "Directorio de entrada :"
        Me.ImportPathLayoutControlItem.TextSize = New System.Drawing.Size(127, 13)
        '
        'ProcessedPathLayoutControlItem
        '
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ProcessedPathLayoutControlItem.Control = Me.ProcessedPathButtonEdit
        Me.ProcessedPathLayoutControlItem.CustomizationFormText = "Directorio de salida :"
        Me.ProcessedPathLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ProcessedPathLayoutControlItem.Name = "ProcessedPathLayoutControlItem"
        Me.ProcessedPathLayoutControlItem.Size = New System.Drawing.Size(762, 24)
        Me.ProcessedPathLayoutControlItem.Text = "Directorio de salida :"
        Me.ProcessedPathLayoutControlItem.TextSize = New System.Drawing.Size(127, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.SendEmailResultsCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(762, 23)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'EmailForResultsLayoutControlItem
        '
        Me.EmailForResultsLayoutControlItem.Control = Me.EmailForResultsTextEdit
        Me.EmailForResultsLayoutControlItem.CustomizationFormText = "E-mail para resultados :"
        Me.EmailForResultsLayoutControlItem.Location = New System.Drawing.Point(0, 95)
        Me.EmailForResultsLayoutControlItem.Name = "EmailForResultsLayoutControlItem"
        Me.EmailForResultsLayoutControlItem.Size = New System.Drawing.Size(762, 24)
        Me.EmailForResultsLayoutControlItem.Text = "E-mail para resultados :"
        Me.EmailForResultsLayoutControlItem.TextSize = New System.Drawing.Size(127, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.AutoStartCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 119)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(440, 23)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.CloseWhenFinishCheckEdit
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 142)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(440, 23)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.SendResultsToSuppliersCheckEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 165)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(440, 23)
        Me.LayoutControlItem7.Text = "LayoutControlItem7"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextToControlDistance = 0
        Me.LayoutControlItem7.TextVisible = False
        '
        'OrdenarProcesadosPorLayoutControlItem
        '
        Me.OrdenarProcesadosPorLayoutControlItem.Control = Me.OrdenarProcesadosPorComboBoxEdit
        Me.OrdenarProcesadosPorLayoutControlItem.CustomizationFormText = "Ordenar Procesados Por:"
        Me.OrdenarProcesadosPorLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.OrdenarProcesadosPorLayoutControlItem.Name = "OrdenarProcesadosPorLayoutControlItem"
        Me.OrdenarProcesadosPorLayoutControlItem.Size = New System.Drawing.Size(762, 24)
        Me.OrdenarProcesadosPorLayoutControlItem.Text = "Ordenar Procesados Por:"
        Me.OrdenarProcesadosPorLayoutControlItem.TextSize = New System.Drawing.Size(127, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(440, 119)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(322, 92)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.AttachResultFileCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 211)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(762, 186)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'GenericPdfCheckEdit
        '
        Me.GenericPdfCheckEdit.Location = New System.Drawing.Point(12, 200)
        Me.GenericPdfCheckEdit.MenuManager = Me.RibbonControl
        Me.GenericPdfCheckEdit.Name = "GenericPdfCheckEdit"
        Me.GenericPdfCheckEdit.Properties.Caption = "Crear PDF genérico"
        Me.GenericPdfCheckEdit.Size = New System.Drawing.Size(436, 19)
        Me.GenericPdfCheckEdit.StyleController = Me.LayoutControl1
        Me.GenericPdfCheckEdit.TabIndex = 13
        Me.GenericPdfCheckEdit.ToolTip = "Sirve para crear un  PDF genérico,  simpre y cuando el XML no tenga el PDF corres" &
    "pondiente." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Se aplica automaticamente despues de validar un CFD."
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.GenericPdfCheckEdit
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 188)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(440, 23)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'xFEC680110
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xFEC680110"
        Me.Text = "Configuración de la interfaz de recepción de facturas"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.AttachResultFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OrdenarProcesadosPorComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendResultsToSuppliersCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CloseWhenFinishCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailForResultsTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendEmailResultsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportPathLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcessedPathLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailForResultsLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OrdenarProcesadosPorLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GenericPdfCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GeneralRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PrincipalRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SaveBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ImportPathButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImportPathLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendEmailResultsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProcessedPathButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ProcessedPathLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmailForResultsTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmailForResultsLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendResultsToSuppliersCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CloseWhenFinishCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents AutoStartCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OrdenarProcesadosPorComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents OrdenarProcesadosPorLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents AttachResultFileCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GenericPdfCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
End Class
