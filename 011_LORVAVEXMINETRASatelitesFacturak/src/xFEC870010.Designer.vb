<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC870010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC870010))
        Me.RibbonPageCategory1 = New DevExpress.XtraBars.Ribbon.RibbonPageCategory()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.NuevoDocumentoButton = New DevExpress.XtraBars.BarButtonItem()
        Me.GuardarButton = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneraXMLButton = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageCategory2 = New DevExpress.XtraBars.Ribbon.RibbonPageCategory()
        Me.NumeroDocumentoLabel = New DevExpress.XtraEditors.LabelControl()
        Me.NumeroDocumentoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ComplementosGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.ComplementosTabControl = New DevExpress.XtraTab.XtraTabControl()
        Me.EnajenaciondeAccionesTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.DividendosTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.InteresesTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.arrendamientoenFideicomisoTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.PagosaExtranjerosTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.PremiosTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.FideicomisoNoEmpresarialTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.PlanesDeRetiroTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.InteresesHipotecariosTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.OperacionesConDerivadosTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.SectorFinancieroTabPage = New DevExpress.XtraTab.XtraTabPage()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumeroDocumentoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComplementosGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ComplementosGroupControl.SuspendLayout()
        CType(Me.ComplementosTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ComplementosTabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.NuevoDocumentoButton, Me.GuardarButton, Me.GeneraXMLButton})
        Me.RibbonControl.LargeImages = Me.GeneralSmallImageCollection
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.PageCategories.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageCategory() {Me.RibbonPageCategory1, Me.RibbonPageCategory2})
        Me.RibbonControl.Size = New System.Drawing.Size(724, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ComplementosGroupControl)
        Me.ClientPanel.Controls.Add(Me.NumeroDocumentoTextEdit)
        Me.ClientPanel.Controls.Add(Me.NumeroDocumentoLabel)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(724, 349)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'RibbonPageCategory1
        '
        Me.RibbonPageCategory1.Color = System.Drawing.Color.Empty
        Me.RibbonPageCategory1.Name = "RibbonPageCategory1"
        Me.RibbonPageCategory1.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonPageCategory1.Text = "RibbonPageCategory1"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Retenciones"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.NuevoDocumentoButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GuardarButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GeneraXMLButton)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "General"
        '
        'NuevoDocumentoButton
        '
        Me.NuevoDocumentoButton.Caption = "Nuevo Documento"
        Me.NuevoDocumentoButton.Id = 9
        Me.NuevoDocumentoButton.Name = "NuevoDocumentoButton"
        '
        'GuardarButton
        '
        Me.GuardarButton.Caption = "Guardar Documento"
        Me.GuardarButton.Id = 10
        Me.GuardarButton.Name = "GuardarButton"
        '
        'GeneraXMLButton
        '
        Me.GeneraXMLButton.Caption = "Generar XML"
        Me.GeneraXMLButton.Id = 11
        Me.GeneraXMLButton.Name = "GeneraXMLButton"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Miscelaneos"
        '
        'RibbonPageCategory2
        '
        Me.RibbonPageCategory2.Name = "RibbonPageCategory2"
        Me.RibbonPageCategory2.Text = "RibbonPageCategory2"
        '
        'NumeroDocumentoLabel
        '
        Me.NumeroDocumentoLabel.Location = New System.Drawing.Point(12, 6)
        Me.NumeroDocumentoLabel.Name = "NumeroDocumentoLabel"
        Me.NumeroDocumentoLabel.Size = New System.Drawing.Size(108, 13)
        Me.NumeroDocumentoLabel.TabIndex = 1
        Me.NumeroDocumentoLabel.Text = "Número de documento"
        '
        'NumeroDocumentoTextEdit
        '
        Me.NumeroDocumentoTextEdit.Location = New System.Drawing.Point(126, 3)
        Me.NumeroDocumentoTextEdit.MenuManager = Me.RibbonControl
        Me.NumeroDocumentoTextEdit.Name = "NumeroDocumentoTextEdit"
        Me.NumeroDocumentoTextEdit.Size = New System.Drawing.Size(63, 20)
        Me.NumeroDocumentoTextEdit.TabIndex = 2
        '
        'ComplementosGroupControl
        '
        Me.ComplementosGroupControl.Controls.Add(Me.ComplementosTabControl)
        Me.ComplementosGroupControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ComplementosGroupControl.Location = New System.Drawing.Point(0, 191)
        Me.ComplementosGroupControl.Name = "ComplementosGroupControl"
        Me.ComplementosGroupControl.Size = New System.Drawing.Size(724, 158)
        Me.ComplementosGroupControl.TabIndex = 3
        Me.ComplementosGroupControl.Text = "Complementos"
        '
        'ComplementosTabControl
        '
        Me.ComplementosTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComplementosTabControl.Location = New System.Drawing.Point(2, 21)
        Me.ComplementosTabControl.Name = "ComplementosTabControl"
        Me.ComplementosTabControl.SelectedTabPage = Me.EnajenaciondeAccionesTabPage
        Me.ComplementosTabControl.Size = New System.Drawing.Size(720, 135)
        Me.ComplementosTabControl.TabIndex = 0
        Me.ComplementosTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.EnajenaciondeAccionesTabPage, Me.DividendosTabPage, Me.InteresesTabPage, Me.arrendamientoenFideicomisoTabPage, Me.PagosaExtranjerosTabPage, Me.PremiosTabPage, Me.FideicomisoNoEmpresarialTabPage, Me.PlanesDeRetiroTabPage, Me.InteresesHipotecariosTabPage, Me.OperacionesConDerivadosTabPage, Me.SectorFinancieroTabPage})
        '
        'EnajenaciondeAccionesTabPage
        '
        Me.EnajenaciondeAccionesTabPage.Name = "EnajenaciondeAccionesTabPage"
        Me.EnajenaciondeAccionesTabPage.Size = New System.Drawing.Size(714, 107)
        Me.EnajenaciondeAccionesTabPage.Text = "Enajenación de acciones"
        '
        'DividendosTabPage
        '
        Me.DividendosTabPage.Name = "DividendosTabPage"
        Me.DividendosTabPage.Size = New System.Drawing.Size(770, 107)
        Me.DividendosTabPage.Text = "Dividendos"
        '
        'InteresesTabPage
        '
        Me.InteresesTabPage.Name = "InteresesTabPage"
        Me.InteresesTabPage.Size = New System.Drawing.Size(770, 107)
        Me.InteresesTabPage.Text = "Intereses"
        '
        'arrendamientoenFideicomisoTabPage
        '
        Me.arrendamientoenFideicomisoTabPage.Name = "arrendamientoenFideicomisoTabPage"
        Me.arrendamientoenFideicomisoTabPage.Size = New System.Drawing.Size(770, 107)
        Me.arrendamientoenFideicomisoTabPage.Text = "Arrendamiento en fideicomiso"
        '
        'PagosaExtranjerosTabPage
        '
        Me.PagosaExtranjerosTabPage.Name = "PagosaExtranjerosTabPage"
        Me.PagosaExtranjerosTabPage.Size = New System.Drawing.Size(770, 107)
        Me.PagosaExtranjerosTabPage.Text = "Pagos a extranjeros"
        '
        'PremiosTabPage
        '
        Me.PremiosTabPage.Name = "PremiosTabPage"
        Me.PremiosTabPage.Size = New System.Drawing.Size(770, 107)
        Me.PremiosTabPage.Text = "Premios"
        '
        'FideicomisoNoEmpresarialTabPage
        '
        Me.FideicomisoNoEmpresarialTabPage.Name = "FideicomisoNoEmpresarialTabPage"
        Me.FideicomisoNoEmpresarialTabPage.Size = New System.Drawing.Size(770, 107)
        Me.FideicomisoNoEmpresarialTabPage.Text = "Fideicomiso no empresarial"
        '
        'PlanesDeRetiroTabPage
        '
        Me.PlanesDeRetiroTabPage.Name = "PlanesDeRetiroTabPage"
        Me.PlanesDeRetiroTabPage.Size = New System.Drawing.Size(770, 107)
        Me.PlanesDeRetiroTabPage.Text = "Planes de retiro"
        '
        'InteresesHipotecariosTabPage
        '
        Me.InteresesHipotecariosTabPage.Name = "InteresesHipotecariosTabPage"
        Me.InteresesHipotecariosTabPage.Size = New System.Drawing.Size(770, 107)
        Me.InteresesHipotecariosTabPage.Text = "Intereses hipotecarios"
        '
        'OperacionesConDerivadosTabPage
        '
        Me.OperacionesConDerivadosTabPage.Name = "OperacionesConDerivadosTabPage"
        Me.OperacionesConDerivadosTabPage.Size = New System.Drawing.Size(770, 107)
        Me.OperacionesConDerivadosTabPage.Text = "Operaciones con derivados"
        '
        'SectorFinancieroTabPage
        '
        Me.SectorFinancieroTabPage.Name = "SectorFinancieroTabPage"
        Me.SectorFinancieroTabPage.Size = New System.Drawing.Size(770, 107)
        Me.SectorFinancieroTabPage.Text = "Sector financiero"
        '
        'xFEC870010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 511)
        Me.Name = "xFEC870010"
        Me.Text = "RETENCIONES E INFORMACIÓN DE PAGOS"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumeroDocumentoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComplementosGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ComplementosGroupControl.ResumeLayout(False)
        CType(Me.ComplementosTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ComplementosTabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RibbonPageCategory1 As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents NuevoDocumentoButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageCategory2 As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Friend WithEvents NumeroDocumentoLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents NumeroDocumentoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ComplementosGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ComplementosTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents EnajenaciondeAccionesTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents DividendosTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents InteresesTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents arrendamientoenFideicomisoTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents PagosaExtranjerosTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents PremiosTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents FideicomisoNoEmpresarialTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents PlanesDeRetiroTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents InteresesHipotecariosTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents OperacionesConDerivadosTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents SectorFinancieroTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GuardarButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneraXMLButton As DevExpress.XtraBars.BarButtonItem
End Class
