<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValidationResultsXtraReport
    Inherits DevExpress.XtraReports.UI.XtraReport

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
        Me.Detail = New DevExpress.XtraReports.UI.DetailBand()
        Me.XrLabel1 = New DevExpress.XtraReports.UI.XRLabel()
        Me.CFDStructXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        Me.OriginalStringXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        Me.CertificateXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        Me.FoliosXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        Me.DigitalSealXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        Me.BasicContentXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        Me.XrLabel2 = New DevExpress.XtraReports.UI.XRLabel()
        Me.PageHeader = New DevExpress.XtraReports.UI.PageHeaderBand()
        Me.PageFooter = New DevExpress.XtraReports.UI.PageFooterBand()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.TitleXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.FileNameXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.CFDStructXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.OriginalStringXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.CertificateXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.FoliosXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.DigitalSealXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.BasicContentXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.IsValidXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.ImportedXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.ResultMessageXrLabel = New DevExpress.XtraReports.UI.XRLabel()
        Me.IsValidXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        Me.ImportedXrCheckBox = New DevExpress.XtraReports.UI.XRCheckBox()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrLabel1, Me.CFDStructXrCheckBox, Me.OriginalStringXrCheckBox, Me.CertificateXrCheckBox, Me.FoliosXrCheckBox, Me.DigitalSealXrCheckBox, Me.BasicContentXrCheckBox, Me.XrLabel2, Me.IsValidXrCheckBox, Me.ImportedXrCheckBox})
        Me.Detail.Height = 25
        Me.Detail.Name = "Detail"
        Me.Detail.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
        Me.Detail.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'XrLabel1
        '
        Me.XrLabel1.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "CfdFileName", "")})
        Me.XrLabel1.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XrLabel1.Location = New System.Drawing.Point(8, 0)
        Me.XrLabel1.Name = "XrLabel1"
        Me.XrLabel1.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel1.Size = New System.Drawing.Size(225, 25)
        Me.XrLabel1.StylePriority.UseFont = False
        Me.XrLabel1.Text = "XrLabel1"
        '
        'CFDStructXrCheckBox
        '
        Me.CFDStructXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "CFDStruct", "")})
        Me.CFDStructXrCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CFDStructXrCheckBox.Location = New System.Drawing.Point(257, 0)
        Me.CFDStructXrCheckBox.Name = "CFDStructXrCheckBox"
        Me.CFDStructXrCheckBox.Size = New System.Drawing.Size(25, 25)
        Me.CFDStructXrCheckBox.StylePriority.UseFont = False
        Me.CFDStructXrCheckBox.StylePriority.UseTextAlignment = False
        Me.CFDStructXrCheckBox.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'OriginalStringXrCheckBox
        '
        Me.OriginalStringXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "OriginalString", "")})
        Me.OriginalStringXrCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OriginalStringXrCheckBox.Location = New System.Drawing.Point(316, 0)
        Me.OriginalStringXrCheckBox.Name = "OriginalStringXrCheckBox"
        Me.OriginalStringXrCheckBox.Size = New System.Drawing.Size(25, 25)
        Me.OriginalStringXrCheckBox.StylePriority.UseFont = False
        '
        'CertificateXrCheckBox
        '
        Me.CertificateXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "Certificate", "")})
        Me.CertificateXrCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CertificateXrCheckBox.Location = New System.Drawing.Point(374, 0)
        Me.CertificateXrCheckBox.Name = "CertificateXrCheckBox"
        Me.CertificateXrCheckBox.Size = New System.Drawing.Size(25, 25)
        Me.CertificateXrCheckBox.StylePriority.UseFont = False
        '
        'FoliosXrCheckBox
        '
        Me.FoliosXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "Folios", "")})
        Me.FoliosXrCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FoliosXrCheckBox.Location = New System.Drawing.Point(434, 0)
        Me.FoliosXrCheckBox.Name = "FoliosXrCheckBox"
        Me.FoliosXrCheckBox.Size = New System.Drawing.Size(33, 25)
        Me.FoliosXrCheckBox.StylePriority.UseFont = False
        '
        'DigitalSealXrCheckBox
        '
        Me.DigitalSealXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "DigitalSeal", "")})
        Me.DigitalSealXrCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DigitalSealXrCheckBox.Location = New System.Drawing.Point(492, 0)
        Me.DigitalSealXrCheckBox.Name = "DigitalSealXrCheckBox"
        Me.DigitalSealXrCheckBox.Size = New System.Drawing.Size(25, 25)
        Me.DigitalSealXrCheckBox.StylePriority.UseFont = False
        '
        'BasicContentXrCheckBox
        '
        Me.BasicContentXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "BasicContent", "")})
        Me.BasicContentXrCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BasicContentXrCheckBox.Location = New System.Drawing.Point(553, 0)
        Me.BasicContentXrCheckBox.Name = "BasicContentXrCheckBox"
        Me.BasicContentXrCheckBox.Size = New System.Drawing.Size(25, 25)
        Me.BasicContentXrCheckBox.StylePriority.UseFont = False
        Me.BasicContentXrCheckBox.StylePriority.UseTextAlignment = False
        Me.BasicContentXrCheckBox.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'XrLabel2
        '
        Me.XrLabel2.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, "ResultMessage", "")})
        Me.XrLabel2.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XrLabel2.Location = New System.Drawing.Point(646, 0)
        Me.XrLabel2.Name = "XrLabel2"
        Me.XrLabel2.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabel2.Size = New System.Drawing.Size(288, 25)
        Me.XrLabel2.StylePriority.UseFont = False
        Me.XrLabel2.Text = "XrLabel2"
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.TitleXrLabel, Me.FileNameXrLabel, Me.CFDStructXrLabel, Me.OriginalStringXrLabel, Me.CertificateXrLabel, Me.FoliosXrLabel, Me.DigitalSealXrLabel, Me.BasicContentXrLabel, Me.IsValidXrLabel, Me.ImportedXrLabel, Me.ResultMessageXrLabel})
        Me.PageHeader.Height = 93
        Me.PageHeader.Name = "PageHeader"
        Me.PageHeader.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
        Me.PageHeader.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'PageFooter
        '
        Me.PageFooter.Height = 30
        Me.PageFooter.Name = "PageFooter"
        Me.PageFooter.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
        Me.PageFooter.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'BindingSource1
        '
        Me.BindingSource1.DataSource = GetType(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.dsPredefinedTables.ValidateCFDsDataTable)
        '
        'TitleXrLabel
        '
        Me.TitleXrLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleXrLabel.ForeColor = System.Drawing.Color.Navy
        Me.TitleXrLabel.Location = New System.Drawing.Point(100, 17)
        Me.TitleXrLabel.Name = "TitleXrLabel"
        Me.TitleXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.TitleXrLabel.Size = New System.Drawing.Size(800, 25)
        Me.TitleXrLabel.StylePriority.UseFont = False
        Me.TitleXrLabel.StylePriority.UseForeColor = False
        Me.TitleXrLabel.StylePriority.UseTextAlignment = False
        Me.TitleXrLabel.Text = "RESULTADOS DE LA VALIDACION"
        Me.TitleXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'FileNameXrLabel
        '
        Me.FileNameXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNameXrLabel.Location = New System.Drawing.Point(8, 75)
        Me.FileNameXrLabel.Name = "FileNameXrLabel"
        Me.FileNameXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.FileNameXrLabel.Size = New System.Drawing.Size(225, 17)
        Me.FileNameXrLabel.StylePriority.UseFont = False
        Me.FileNameXrLabel.Text = "Archivo"
        '
        'CFDStructXrLabel
        '
        Me.CFDStructXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.CFDStructXrLabel.Location = New System.Drawing.Point(234, 75)
        Me.CFDStructXrLabel.Name = "CFDStructXrLabel"
        Me.CFDStructXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.CFDStructXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.CFDStructXrLabel.StylePriority.UseFont = False
        Me.CFDStructXrLabel.StylePriority.UseTextAlignment = False
        Me.CFDStructXrLabel.Text = "Estructura"
        Me.CFDStructXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'OriginalStringXrLabel
        '
        Me.OriginalStringXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.OriginalStringXrLabel.Location = New System.Drawing.Point(293, 75)
        Me.OriginalStringXrLabel.Name = "OriginalStringXrLabel"
        Me.OriginalStringXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.OriginalStringXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.OriginalStringXrLabel.StylePriority.UseFont = False
        Me.OriginalStringXrLabel.StylePriority.UseTextAlignment = False
        Me.OriginalStringXrLabel.Text = "Cadena"
        Me.OriginalStringXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'CertificateXrLabel
        '
        Me.CertificateXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.CertificateXrLabel.Location = New System.Drawing.Point(352, 75)
        Me.CertificateXrLabel.Name = "CertificateXrLabel"
        Me.CertificateXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.CertificateXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.CertificateXrLabel.StylePriority.UseFont = False
        Me.CertificateXrLabel.StylePriority.UseTextAlignment = False
        Me.CertificateXrLabel.Text = "Certificado"
        Me.CertificateXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'FoliosXrLabel
        '
        Me.FoliosXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.FoliosXrLabel.Location = New System.Drawing.Point(411, 75)
        Me.FoliosXrLabel.Name = "FoliosXrLabel"
        Me.FoliosXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.FoliosXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.FoliosXrLabel.StylePriority.UseFont = False
        Me.FoliosXrLabel.StylePriority.UseTextAlignment = False
        Me.FoliosXrLabel.Text = "Folios"
        Me.FoliosXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'DigitalSealXrLabel
        '
        Me.DigitalSealXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.DigitalSealXrLabel.Location = New System.Drawing.Point(470, 75)
        Me.DigitalSealXrLabel.Name = "DigitalSealXrLabel"
        Me.DigitalSealXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.DigitalSealXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.DigitalSealXrLabel.StylePriority.UseFont = False
        Me.DigitalSealXrLabel.StylePriority.UseTextAlignment = False
        Me.DigitalSealXrLabel.Text = "Sello"
        Me.DigitalSealXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'BasicContentXrLabel
        '
        Me.BasicContentXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.BasicContentXrLabel.Location = New System.Drawing.Point(529, 75)
        Me.BasicContentXrLabel.Name = "BasicContentXrLabel"
        Me.BasicContentXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.BasicContentXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.BasicContentXrLabel.StylePriority.UseFont = False
        Me.BasicContentXrLabel.StylePriority.UseTextAlignment = False
        Me.BasicContentXrLabel.Text = "Contenido"
        Me.BasicContentXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'IsValidXrLabel
        '
        Me.IsValidXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.IsValidXrLabel.Location = New System.Drawing.Point(588, 75)
        Me.IsValidXrLabel.Name = "IsValidXrLabel"
        Me.IsValidXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.IsValidXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.IsValidXrLabel.StylePriority.UseFont = False
        Me.IsValidXrLabel.StylePriority.UseTextAlignment = False
        Me.IsValidXrLabel.Text = "Valida"
        Me.IsValidXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'ImportedXrLabel
        '
        Me.ImportedXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.ImportedXrLabel.Location = New System.Drawing.Point(941, 75)
        Me.ImportedXrLabel.Name = "ImportedXrLabel"
        Me.ImportedXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.ImportedXrLabel.Size = New System.Drawing.Size(58, 17)
        Me.ImportedXrLabel.StylePriority.UseFont = False
        Me.ImportedXrLabel.StylePriority.UseTextAlignment = False
        Me.ImportedXrLabel.Text = "Importada"
        Me.ImportedXrLabel.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
        '
        'ResultMessageXrLabel
        '
        Me.ResultMessageXrLabel.Font = New System.Drawing.Font("Arial Narrow", 9.75!)
        Me.ResultMessageXrLabel.Location = New System.Drawing.Point(647, 75)
        Me.ResultMessageXrLabel.Name = "ResultMessageXrLabel"
        Me.ResultMessageXrLabel.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 96.0!)
        Me.ResultMessageXrLabel.Size = New System.Drawing.Size(286, 17)
        Me.ResultMessageXrLabel.StylePriority.UseFont = False
        Me.ResultMessageXrLabel.Text = "Mensaje"
        '
        'IsValidXrCheckBox
        '
        Me.IsValidXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "IsValid", "")})
        Me.IsValidXrCheckBox.Location = New System.Drawing.Point(612, 0)
        Me.IsValidXrCheckBox.Name = "IsValidXrCheckBox"
        Me.IsValidXrCheckBox.Size = New System.Drawing.Size(29, 25)
        '
        'ImportedXrCheckBox
        '
        Me.ImportedXrCheckBox.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("CheckState", Nothing, "Imported", "")})
        Me.ImportedXrCheckBox.Location = New System.Drawing.Point(964, 0)
        Me.ImportedXrCheckBox.Name = "ImportedXrCheckBox"
        Me.ImportedXrCheckBox.Size = New System.Drawing.Size(25, 25)
        '
        'ValidationResultsXtraReport
        '
        Me.Bands.AddRange(New DevExpress.XtraReports.UI.Band() {Me.Detail, Me.PageHeader, Me.PageFooter})
        Me.DataSource = Me.BindingSource1
        Me.Landscape = True
        Me.Margins = New System.Drawing.Printing.Margins(50, 50, 50, 50)
        Me.PageHeight = 850
        Me.PageWidth = 1100
        Me.Version = "9.2"
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    Friend WithEvents Detail As DevExpress.XtraReports.UI.DetailBand
    Friend WithEvents PageHeader As DevExpress.XtraReports.UI.PageHeaderBand
    Friend WithEvents PageFooter As DevExpress.XtraReports.UI.PageFooterBand
    Friend WithEvents XrLabel1 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents CFDStructXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
    Friend WithEvents OriginalStringXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
    Friend WithEvents CertificateXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
    Friend WithEvents FoliosXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents DigitalSealXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
    Friend WithEvents BasicContentXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
    Friend WithEvents XrLabel2 As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents TitleXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents FileNameXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents CFDStructXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents OriginalStringXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents CertificateXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents FoliosXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents DigitalSealXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents BasicContentXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents IsValidXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents ImportedXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents ResultMessageXrLabel As DevExpress.XtraReports.UI.XRLabel
    Friend WithEvents IsValidXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
    Friend WithEvents ImportedXrCheckBox As DevExpress.XtraReports.UI.XRCheckBox
End Class
