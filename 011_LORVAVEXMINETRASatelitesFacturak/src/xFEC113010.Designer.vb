<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC113010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC113010))
        Me.GeneralRibbonPageCategory = New DevExpress.XtraBars.Ribbon.RibbonPageCategory()
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.GeneralRibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.EnviarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EmpresaGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NombreTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NombreContactoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TelefonoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CorreoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DistribuidorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ContactoGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LicenciaGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.IdProyectoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LicenciaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ImportanteGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.InformacionLabelControl = New DevExpress.XtraEditors.LabelControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmpresaGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EmpresaGroupControl.SuspendLayout()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombreContactoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TelefonoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CorreoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DistribuidorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContactoGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContactoGroupControl.SuspendLayout()
        CType(Me.LicenciaGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LicenciaGroupControl.SuspendLayout()
        CType(Me.IdProyectoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportanteGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportanteGroupControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.EnviarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.PageCategories.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageCategory() {Me.GeneralRibbonPageCategory})
        Me.RibbonControl.Size = New System.Drawing.Size(550, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ImportanteGroupControl)
        Me.ClientPanel.Controls.Add(Me.LicenciaGroupControl)
        Me.ClientPanel.Controls.Add(Me.ContactoGroupControl)
        Me.ClientPanel.Controls.Add(Me.EmpresaGroupControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(550, 418)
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
        'GeneralRibbonPageCategory
        '
        Me.GeneralRibbonPageCategory.Color = System.Drawing.Color.Empty
        Me.GeneralRibbonPageCategory.Name = "GeneralRibbonPageCategory"
        Me.GeneralRibbonPageCategory.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.GeneralRibbonPageCategory.Text = "General"
        '
        'GeneralRibbonPage
        '
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.GeneralRibbonPageGroup1})
        Me.GeneralRibbonPage.Name = "GeneralRibbonPage"
        Me.GeneralRibbonPage.Text = "General"
        '
        'GeneralRibbonPageGroup1
        '
        Me.GeneralRibbonPageGroup1.ItemLinks.Add(Me.EnviarBarButtonItem)
        Me.GeneralRibbonPageGroup1.Name = "GeneralRibbonPageGroup1"
        Me.GeneralRibbonPageGroup1.Text = "Opciones"
        '
        'EnviarBarButtonItem
        '
        Me.EnviarBarButtonItem.Caption = "Guardar"
        Me.EnviarBarButtonItem.Id = 9
        Me.EnviarBarButtonItem.LargeGlyph = Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.Ribbon_Save_32x32
        Me.EnviarBarButtonItem.Name = "EnviarBarButtonItem"
        Me.EnviarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'EmpresaGroupControl
        '
        Me.EmpresaGroupControl.Controls.Add(Me.LabelControl2)
        Me.EmpresaGroupControl.Controls.Add(Me.LabelControl1)
        Me.EmpresaGroupControl.Controls.Add(Me.RFCTextEdit)
        Me.EmpresaGroupControl.Controls.Add(Me.NombreTextEdit)
        Me.EmpresaGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.EmpresaGroupControl.Location = New System.Drawing.Point(0, 0)
        Me.EmpresaGroupControl.Name = "EmpresaGroupControl"
        Me.EmpresaGroupControl.Size = New System.Drawing.Size(550, 81)
        Me.EmpresaGroupControl.TabIndex = 0
        Me.EmpresaGroupControl.Text = "Empresa"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl2.Location = New System.Drawing.Point(93, 53)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl2.TabIndex = 6
        Me.LabelControl2.Text = "* Nombre:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl1.Location = New System.Drawing.Point(110, 27)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(33, 13)
        Me.LabelControl1.TabIndex = 5
        Me.LabelControl1.Text = "* RFC:"
        '
        'RFCTextEdit
        '
        Me.RFCTextEdit.Enabled = False
        Me.RFCTextEdit.Location = New System.Drawing.Point(149, 24)
        Me.RFCTextEdit.MenuManager = Me.RibbonControl
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.RFCTextEdit.TabIndex = 0
        '
        'NombreTextEdit
        '
        Me.NombreTextEdit.Enabled = False
        Me.NombreTextEdit.Location = New System.Drawing.Point(149, 50)
        Me.NombreTextEdit.MenuManager = Me.RibbonControl
        Me.NombreTextEdit.Name = "NombreTextEdit"
        Me.NombreTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.NombreTextEdit.TabIndex = 1
        '
        'NombreContactoTextEdit
        '
        Me.NombreContactoTextEdit.Location = New System.Drawing.Point(149, 24)
        Me.NombreContactoTextEdit.MenuManager = Me.RibbonControl
        Me.NombreContactoTextEdit.Name = "NombreContactoTextEdit"
        Me.NombreContactoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.NombreContactoTextEdit.TabIndex = 2
        '
        'TelefonoTextEdit
        '
        Me.TelefonoTextEdit.Location = New System.Drawing.Point(149, 50)
        Me.TelefonoTextEdit.MenuManager = Me.RibbonControl
        Me.TelefonoTextEdit.Name = "TelefonoTextEdit"
        Me.TelefonoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.TelefonoTextEdit.TabIndex = 3
        '
        'CorreoTextEdit
        '
        Me.CorreoTextEdit.Location = New System.Drawing.Point(149, 76)
        Me.CorreoTextEdit.MenuManager = Me.RibbonControl
        Me.CorreoTextEdit.Name = "CorreoTextEdit"
        Me.CorreoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.CorreoTextEdit.TabIndex = 4
        '
        'DistribuidorTextEdit
        '
        Me.DistribuidorTextEdit.Location = New System.Drawing.Point(149, 102)
        Me.DistribuidorTextEdit.MenuManager = Me.RibbonControl
        Me.DistribuidorTextEdit.Name = "DistribuidorTextEdit"
        Me.DistribuidorTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.DistribuidorTextEdit.TabIndex = 5
        '
        'ContactoGroupControl
        '
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl6)
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl3)
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl4)
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl5)
        Me.ContactoGroupControl.Controls.Add(Me.DistribuidorTextEdit)
        Me.ContactoGroupControl.Controls.Add(Me.CorreoTextEdit)
        Me.ContactoGroupControl.Controls.Add(Me.TelefonoTextEdit)
        Me.ContactoGroupControl.Controls.Add(Me.NombreContactoTextEdit)
        Me.ContactoGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContactoGroupControl.Location = New System.Drawing.Point(0, 81)
        Me.ContactoGroupControl.Name = "ContactoGroupControl"
        Me.ContactoGroupControl.Size = New System.Drawing.Size(550, 139)
        Me.ContactoGroupControl.TabIndex = 1
        Me.ContactoGroupControl.Text = "Contacto"
        '
        'LabelControl6
        '
        Me.LabelControl6.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl6.Location = New System.Drawing.Point(31, 27)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(112, 13)
        Me.LabelControl6.TabIndex = 10
        Me.LabelControl6.Text = "* Nombre de Contacto:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.ForeColor = System.Drawing.Color.Black
        Me.LabelControl3.Location = New System.Drawing.Point(97, 53)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(46, 13)
        Me.LabelControl3.TabIndex = 7
        Me.LabelControl3.Text = "Teléfono:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl4.Location = New System.Drawing.Point(97, 79)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(46, 13)
        Me.LabelControl4.TabIndex = 8
        Me.LabelControl4.Text = "* Correo:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.ForeColor = System.Drawing.Color.Maroon
        Me.LabelControl5.Location = New System.Drawing.Point(76, 105)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl5.TabIndex = 9
        Me.LabelControl5.Text = "* Distribuidor:"
        '
        'LicenciaGroupControl
        '
        Me.LicenciaGroupControl.Controls.Add(Me.LabelControl8)
        Me.LicenciaGroupControl.Controls.Add(Me.IdProyectoTextEdit)
        Me.LicenciaGroupControl.Controls.Add(Me.LabelControl7)
        Me.LicenciaGroupControl.Controls.Add(Me.LicenciaTextEdit)
        Me.LicenciaGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.LicenciaGroupControl.Location = New System.Drawing.Point(0, 220)
        Me.LicenciaGroupControl.Name = "LicenciaGroupControl"
        Me.LicenciaGroupControl.Size = New System.Drawing.Size(550, 88)
        Me.LicenciaGroupControl.TabIndex = 2
        Me.LicenciaGroupControl.Text = "Licencias"
        '
        'LabelControl8
        '
        Me.LabelControl8.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl8.Location = New System.Drawing.Point(87, 53)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(56, 13)
        Me.LabelControl8.TabIndex = 12
        Me.LabelControl8.Text = "* Proyecto:"
        '
        'IdProyectoTextEdit
        '
        Me.IdProyectoTextEdit.Enabled = False
        Me.IdProyectoTextEdit.Location = New System.Drawing.Point(149, 50)
        Me.IdProyectoTextEdit.MenuManager = Me.RibbonControl
        Me.IdProyectoTextEdit.Name = "IdProyectoTextEdit"
        Me.IdProyectoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.IdProyectoTextEdit.TabIndex = 11
        '
        'LabelControl7
        '
        Me.LabelControl7.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl7.Location = New System.Drawing.Point(93, 27)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl7.TabIndex = 10
        Me.LabelControl7.Text = "* Licencia:"
        '
        'LicenciaTextEdit
        '
        Me.LicenciaTextEdit.Enabled = False
        Me.LicenciaTextEdit.Location = New System.Drawing.Point(149, 24)
        Me.LicenciaTextEdit.MenuManager = Me.RibbonControl
        Me.LicenciaTextEdit.Name = "LicenciaTextEdit"
        Me.LicenciaTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.LicenciaTextEdit.TabIndex = 5
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents Search_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Mail Send Recieve 2_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Symbol Up 2.png")
        Me.LargeImage.Images.SetKeyName(6, "XML Data 1_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Copy.png")
        Me.LargeImage.Images.SetKeyName(8, "Table Row Add Before.png")
        Me.LargeImage.Images.SetKeyName(9, "iconoxml.jpg")
        Me.LargeImage.Images.SetKeyName(10, "exit_32_hot.png")
        Me.LargeImage.Images.SetKeyName(11, "Help.png")
        Me.LargeImage.Images.SetKeyName(12, "Printing-and-Publishing.png")
        Me.LargeImage.Images.SetKeyName(13, "Filter.png")
        Me.LargeImage.Images.SetKeyName(14, "Printer 2.png")
        Me.LargeImage.Images.SetKeyName(15, "1373486328_Microsoft Office 2007 Word.png")
        Me.LargeImage.Images.SetKeyName(16, "Calender New.png")
        Me.LargeImage.Images.SetKeyName(17, "Excel.png")
        Me.LargeImage.Images.SetKeyName(18, "Printer.png")
        Me.LargeImage.Images.SetKeyName(19, "Search.png")
        Me.LargeImage.Images.SetKeyName(20, "1383960032_Word_alt_1.png")
        Me.LargeImage.Images.SetKeyName(21, "1383959910_application-xml.png")
        Me.LargeImage.Images.SetKeyName(22, "1383959951_ACP_PDF 2_file_document.png")
        Me.LargeImage.Images.SetKeyName(23, "zalrevik-01.png")
        Me.LargeImage.Images.SetKeyName(24, "isat.png")
        Me.LargeImage.Images.SetKeyName(25, "Acuse.png")
        Me.LargeImage.Images.SetKeyName(26, "EDA_Icono.png")
        Me.LargeImage.Images.SetKeyName(27, "Check Check .png")
        '
        'ImportanteGroupControl
        '
        Me.ImportanteGroupControl.Controls.Add(Me.InformacionLabelControl)
        Me.ImportanteGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImportanteGroupControl.Location = New System.Drawing.Point(0, 308)
        Me.ImportanteGroupControl.Name = "ImportanteGroupControl"
        Me.ImportanteGroupControl.Size = New System.Drawing.Size(550, 104)
        Me.ImportanteGroupControl.TabIndex = 3
        Me.ImportanteGroupControl.Text = "Información Importante"
        '
        'InformacionLabelControl
        '
        Me.InformacionLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InformacionLabelControl.Appearance.ForeColor = System.Drawing.Color.Firebrick
        Me.InformacionLabelControl.Location = New System.Drawing.Point(12, 24)
        Me.InformacionLabelControl.Name = "InformacionLabelControl"
        Me.InformacionLabelControl.Size = New System.Drawing.Size(532, 28)
        Me.InformacionLabelControl.TabIndex = 0
        Me.InformacionLabelControl.Text = "Después de guardar la información, y que el proceso de actualización haya conclu" & _
    "ido," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "los datos del proceso serán enviados automáticamente por cuestio" & _
    "nes administrativas." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'xFEC113010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 580)
        Me.Name = "xFEC113010"
        Me.Text = "Captura de Información Sobre Versión CFDI 3.3"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmpresaGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EmpresaGroupControl.ResumeLayout(False)
        Me.EmpresaGroupControl.PerformLayout()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombreContactoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TelefonoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CorreoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DistribuidorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContactoGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContactoGroupControl.ResumeLayout(False)
        Me.ContactoGroupControl.PerformLayout()
        CType(Me.LicenciaGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LicenciaGroupControl.ResumeLayout(False)
        Me.LicenciaGroupControl.PerformLayout()
        CType(Me.IdProyectoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportanteGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportanteGroupControl.ResumeLayout(False)
        Me.ImportanteGroupControl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EnviarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralRibbonPageCategory As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Friend WithEvents GeneralRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents GeneralRibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LicenciaGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LicenciaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ContactoGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DistribuidorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CorreoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TelefonoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NombreContactoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmpresaGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NombreTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents IdProyectoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ImportanteGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents InformacionLabelControl As DevExpress.XtraEditors.LabelControl
End Class
