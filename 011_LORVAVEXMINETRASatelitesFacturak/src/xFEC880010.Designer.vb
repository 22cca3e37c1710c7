<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC880010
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
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC880010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.codigopostalTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.estadoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.municipioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.localidadTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.coloniaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.noInteriorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.noExteriorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.calleTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NumPerLicoAutTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.versionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.referenciaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.codigopostalTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.estadoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.municipioTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.localidadTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.coloniaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.noInteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.noExteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.calleTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumPerLicoAutTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.versionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.referenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 417)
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
        Me.SaveBarButtonItem.LargeImageIndex = 1
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.codigopostalTextEdit)
        Me.LayoutControl1.Controls.Add(Me.estadoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.municipioTextEdit)
        Me.LayoutControl1.Controls.Add(Me.localidadTextEdit)
        Me.LayoutControl1.Controls.Add(Me.coloniaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.noInteriorTextEdit)
        Me.LayoutControl1.Controls.Add(Me.noExteriorTextEdit)
        Me.LayoutControl1.Controls.Add(Me.calleTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NumPerLicoAutTextEdit)
        Me.LayoutControl1.Controls.Add(Me.versionTextEdit)
        Me.LayoutControl1.Controls.Add(Me.referenciaTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(780, 417)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'codigopostalTextEdit
        '
        Me.codigopostalTextEdit.Location = New System.Drawing.Point(131, 252)
        Me.codigopostalTextEdit.MenuManager = Me.RibbonControl
        Me.codigopostalTextEdit.Name = "codigopostalTextEdit"
        Me.codigopostalTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.codigopostalTextEdit.StyleController = Me.LayoutControl1
        Me.codigopostalTextEdit.TabIndex = 14
        '
        'estadoTextEdit
        '
        Me.estadoTextEdit.Location = New System.Drawing.Point(131, 228)
        Me.estadoTextEdit.MenuManager = Me.RibbonControl
        Me.estadoTextEdit.Name = "estadoTextEdit"
        Me.estadoTextEdit.Properties.Mask.BeepOnError = True
        Me.estadoTextEdit.Properties.MaxLength = 2
        Me.estadoTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.estadoTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Estado"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Entidad Federativa donde se ubica el inmueble conforme al catálogo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "publicado en el por" &
    "tal del SAT en Internet."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Soluciones Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.estadoTextEdit.SuperTip = SuperToolTip1
        Me.estadoTextEdit.TabIndex = 13
        '
        'municipioTextEdit
        '
        Me.municipioTextEdit.Location = New System.Drawing.Point(131, 204)
        Me.municipioTextEdit.MenuManager = Me.RibbonControl
        Me.municipioTextEdit.Name = "municipioTextEdit"
        Me.municipioTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.municipioTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "Municipio"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Atributo requerido que sirve para precisar el municipio o delegación (en" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "el caso del Dist" &
    "rito Federal) en donde se da la ubicación del inmueble."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Soluciones Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.municipioTextEdit.SuperTip = SuperToolTip2
        Me.municipioTextEdit.TabIndex = 12
        '
        'localidadTextEdit
        '
        Me.localidadTextEdit.Location = New System.Drawing.Point(131, 156)
        Me.localidadTextEdit.MenuManager = Me.RibbonControl
        Me.localidadTextEdit.Name = "localidadTextEdit"
        Me.localidadTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.localidadTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "Localidad"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Atributo opcional que sirve para precisar la ciudad o población donde" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "se da la ubicación del " &
    "inmueble"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Soluciones Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.localidadTextEdit.SuperTip = SuperToolTip3
        Me.localidadTextEdit.TabIndex = 11
        '
        'coloniaTextEdit
        '
        Me.coloniaTextEdit.Location = New System.Drawing.Point(131, 132)
        Me.coloniaTextEdit.MenuManager = Me.RibbonControl
        Me.coloniaTextEdit.Name = "coloniaTextEdit"
        Me.coloniaTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.coloniaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Colonia"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Este atributo opcional sirve para precisar la colonia en donde se da la" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ubicación del inmueble " &
    "cuando se desea ser más específico en casos" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de ubicaciones urbanas."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Soluciones Ejemplo"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.coloniaTextEdit.SuperTip = SuperToolTip4
        Me.coloniaTextEdit.TabIndex = 10
        '
        'noInteriorTextEdit
        '
        Me.noInteriorTextEdit.Location = New System.Drawing.Point(131, 108)
        Me.noInteriorTextEdit.MenuManager = Me.RibbonControl
        Me.noInteriorTextEdit.Name = "noInteriorTextEdit"
        Me.noInteriorTextEdit.Size = New System.Drawing.Size(154, 20)
        Me.noInteriorTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = "NoInterior"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = resources.GetString("ToolTipItem5.Text")
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Soluciones Ejemplo"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.noInteriorTextEdit.SuperTip = SuperToolTip5
        Me.noInteriorTextEdit.TabIndex = 9
        '
        'noExteriorTextEdit
        '
        Me.noExteriorTextEdit.Location = New System.Drawing.Point(131, 84)
        Me.noExteriorTextEdit.MenuManager = Me.RibbonControl
        Me.noExteriorTextEdit.Name = "noExteriorTextEdit"
        Me.noExteriorTextEdit.Size = New System.Drawing.Size(154, 20)
        Me.noExteriorTextEdit.StyleController = Me.LayoutControl1
        Me.noExteriorTextEdit.TabIndex = 8
        '
        'calleTextEdit
        '
        Me.calleTextEdit.Location = New System.Drawing.Point(131, 60)
        Me.calleTextEdit.MenuManager = Me.RibbonControl
        Me.calleTextEdit.Name = "calleTextEdit"
        Me.calleTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.calleTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = "Calle"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Este atributo requerido sirve para precisar la avenida, calle, camino o" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "carretera del inmueb" &
    "le"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Soluciones Ejemplo"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.calleTextEdit.SuperTip = SuperToolTip6
        Me.calleTextEdit.TabIndex = 7
        '
        'NumPerLicoAutTextEdit
        '
        Me.NumPerLicoAutTextEdit.Location = New System.Drawing.Point(131, 36)
        Me.NumPerLicoAutTextEdit.MenuManager = Me.RibbonControl
        Me.NumPerLicoAutTextEdit.Name = "NumPerLicoAutTextEdit"
        Me.NumPerLicoAutTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.NumPerLicoAutTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = "NumPerLicoAut"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Atributo requerido para expresar el número de permiso, licencia o" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "autorización de constr" &
    "ucción proporcionado por el prestatario de los" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "servicios parciales de construc" &
    "ción"
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Soluciones Ejemplo"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.NumPerLicoAutTextEdit.SuperTip = SuperToolTip7
        Me.NumPerLicoAutTextEdit.TabIndex = 6
        '
        'versionTextEdit
        '
        Me.versionTextEdit.EditValue = "1.0"
        Me.versionTextEdit.Location = New System.Drawing.Point(131, 12)
        Me.versionTextEdit.MenuManager = Me.RibbonControl
        Me.versionTextEdit.Name = "versionTextEdit"
        Me.versionTextEdit.Size = New System.Drawing.Size(61, 20)
        Me.versionTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem15.Text = "Version"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Atributo requerido que indica la versión del complemento."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Soluciones Ejemplo"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.versionTextEdit.SuperTip = SuperToolTip8
        Me.versionTextEdit.TabIndex = 5
        '
        'referenciaTextEdit
        '
        Me.referenciaTextEdit.Location = New System.Drawing.Point(131, 180)
        Me.referenciaTextEdit.MenuManager = Me.RibbonControl
        Me.referenciaTextEdit.Name = "referenciaTextEdit"
        Me.referenciaTextEdit.Size = New System.Drawing.Size(328, 20)
        Me.referenciaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem17.Text = "Referencia"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Atributo opcional para expresar una referencia adicional de ubicación" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "del inmueble."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Soluciones Ejemplo"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.referenciaTextEdit.SuperTip = SuperToolTip9
        Me.referenciaTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.LayoutControlItem8, Me.EmptySpaceItem2, Me.EmptySpaceItem1, Me.LayoutControlItem9, Me.LayoutControlItem10, Me.LayoutControlItem11, Me.LayoutControlItem3, Me.EmptySpaceItem3, Me.EmptySpaceItem5})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(780, 417)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.referenciaTextEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 168)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem1.Text = "Referencia: "
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.versionTextEdit
        Me.LayoutControlItem2.CustomizationFormText = "Version: "
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(184, 24)
        Me.LayoutControlItem2.Text = "Version: "
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem4.Control = Me.calleTextEdit
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem4.Text = "Calle: "
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.noExteriorTextEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(277, 24)
        Me.LayoutControlItem5.Text = "NoExterior: "
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.noInteriorTextEdit
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(277, 24)
        Me.LayoutControlItem6.Text = "NoInterior: "
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.coloniaTextEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem7.Text = "Colonia: "
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.localidadTextEdit
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem8.Text = "Localidad: "
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(116, 13)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 264)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(451, 133)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(184, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(576, 24)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem9.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem9.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem9.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem9.Control = Me.municipioTextEdit
        Me.LayoutControlItem9.CustomizationFormText = "Municipio: "
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 192)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem9.Text = "Municipio: "
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem10.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem10.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem10.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem10.Control = Me.estadoTextEdit
        Me.LayoutControlItem10.CustomizationFormText = "Estado: "
        Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 216)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem10.Text = "Estado: "
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem11.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem11.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem11.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem11.Control = Me.codigopostalTextEdit
        Me.LayoutControlItem11.CustomizationFormText = "CodigoPostal: "
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 240)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem11.Text = "CodigoPostal: "
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(116, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.Control = Me.NumPerLicoAutTextEdit
        Me.LayoutControlItem3.CustomizationFormText = "Numero de permiso: "
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem3.Text = "Numero de permiso: "
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(116, 13)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(277, 72)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(174, 48)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(451, 24)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(309, 373)
        Me.EmptySpaceItem5.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        '
        'xFEC880010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC880010"
        Me.Text = "Servicios parciales de construcción"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.codigopostalTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.estadoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.municipioTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.localidadTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.coloniaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.noInteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.noExteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.calleTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumPerLicoAutTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.versionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.referenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents localidadTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents coloniaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents noInteriorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents noExteriorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents calleTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NumPerLicoAutTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents versionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents referenciaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents municipioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents estadoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents codigopostalTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
End Class
