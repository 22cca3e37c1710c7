Imports Minetra.Procnasa.AddIn
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEP170010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEP170010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FilterPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.MonthComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MonthLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.YearSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.YearLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.GenerarRelacionPagosSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FilterPanelControl.SuspendLayout()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem})
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(778, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.FilterPanelControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(778, 421)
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
        Me.RibbonPage1.Text = "Opciones"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GuardarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "ABC"
        '
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Finalizar"
        Me.GuardarBarButtonItem.Id = 9
        Me.GuardarBarButtonItem.ImageOptions.Image = CType(resources.GetObject("GuardarBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.GuardarBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("GuardarBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
        '
        'FilterPanelControl
        '
        Me.FilterPanelControl.Controls.Add(Me.MonthComboBoxEdit)
        Me.FilterPanelControl.Controls.Add(Me.MonthLabelControl)
        Me.FilterPanelControl.Controls.Add(Me.YearSpinEdit)
        Me.FilterPanelControl.Controls.Add(Me.YearLabelControl)
        Me.FilterPanelControl.Controls.Add(Me.GenerarRelacionPagosSimpleButton)
        Me.FilterPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilterPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.FilterPanelControl.Name = "FilterPanelControl"
        Me.FilterPanelControl.Size = New System.Drawing.Size(778, 27)
        Me.FilterPanelControl.TabIndex = 11
        '
        'MonthComboBoxEdit
        '
        Me.MonthComboBoxEdit.Location = New System.Drawing.Point(150, 2)
        Me.MonthComboBoxEdit.MenuManager = Me.RibbonControl
        Me.MonthComboBoxEdit.Name = "MonthComboBoxEdit"
        Me.MonthComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthComboBoxEdit.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthComboBoxEdit.Size = New System.Drawing.Size(100, 20)
        Me.MonthComboBoxEdit.TabIndex = 6
        '
        'MonthLabelControl
        '
        Me.MonthLabelControl.Location = New System.Drawing.Point(123, 6)
        Me.MonthLabelControl.Name = "MonthLabelControl"
        Me.MonthLabelControl.Size = New System.Drawing.Size(23, 13)
        Me.MonthLabelControl.TabIndex = 5
        Me.MonthLabelControl.Text = "Mes:"
        '
        'YearSpinEdit
        '
        Me.YearSpinEdit.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearSpinEdit.Location = New System.Drawing.Point(41, 2)
        Me.YearSpinEdit.MenuManager = Me.RibbonControl
        Me.YearSpinEdit.Name = "YearSpinEdit"
        Me.YearSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearSpinEdit.Properties.IsFloatValue = False
        Me.YearSpinEdit.Properties.Mask.EditMask = "N00"
        Me.YearSpinEdit.Properties.MaxLength = 4
        Me.YearSpinEdit.Properties.MaxValue = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.YearSpinEdit.Properties.MinValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearSpinEdit.Size = New System.Drawing.Size(61, 20)
        Me.YearSpinEdit.TabIndex = 4
        '
        'YearLabelControl
        '
        Me.YearLabelControl.Location = New System.Drawing.Point(12, 6)
        Me.YearLabelControl.Name = "YearLabelControl"
        Me.YearLabelControl.Size = New System.Drawing.Size(23, 13)
        Me.YearLabelControl.TabIndex = 3
        Me.YearLabelControl.Text = "Año:"
        '
        'GenerarRelacionPagosSimpleButton
        '
        Me.GenerarRelacionPagosSimpleButton.Location = New System.Drawing.Point(268, 1)
        Me.GenerarRelacionPagosSimpleButton.Name = "GenerarRelacionPagosSimpleButton"
        Me.GenerarRelacionPagosSimpleButton.Size = New System.Drawing.Size(144, 23)
        Me.GenerarRelacionPagosSimpleButton.TabIndex = 2
        Me.GenerarRelacionPagosSimpleButton.Text = "Generar Relación de Pagos"
        '
        'SplashScreenManager1
        '
        Me.SplashScreenManager1.ClosingDelay = 500
        '
        'xFEP170010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 582)
        Me.Name = "xFEP170010"
        Me.Text = "xFEP170010"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FilterPanelControl.ResumeLayout(False)
        Me.FilterPanelControl.PerformLayout()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GuardarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents FilterPanelControl As DevExpress.XtraEditors.PanelControl
    Friend WithEvents MonthComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents MonthLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents YearSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents YearLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GenerarRelacionPagosSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
End Class
