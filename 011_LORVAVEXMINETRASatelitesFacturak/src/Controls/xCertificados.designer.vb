Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xCertificados
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCertificados))
        Me.LageImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.CertificatesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.CertificatesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFrom = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnActive = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.LageImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CertificatesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CertificatesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LageImageCollection
        '
        Me.LageImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LageImageCollection.ImageStream = CType(resources.GetObject("LageImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LageImageCollection.Images.SetKeyName(0, "1360976396_plus_64.png")
        '
        'CertificatesGridControl
        '
        Me.CertificatesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CertificatesGridControl.Location = New System.Drawing.Point(0, 0)
        Me.CertificatesGridControl.MainView = Me.CertificatesGridView
        Me.CertificatesGridControl.Name = "CertificatesGridControl"
        Me.CertificatesGridControl.Size = New System.Drawing.Size(692, 287)
        Me.CertificatesGridControl.TabIndex = 5
        Me.CertificatesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.CertificatesGridView})
        '
        'CertificatesGridView
        '
        Me.CertificatesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnSerial, Me.GridColumnFrom, Me.GridColumnTo, Me.GridColumnActive})
        Me.CertificatesGridView.GridControl = Me.CertificatesGridControl
        Me.CertificatesGridView.Name = "CertificatesGridView"
        Me.CertificatesGridView.OptionsBehavior.Editable = False
        Me.CertificatesGridView.OptionsMenu.EnableFooterMenu = False
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        Me.GridColumnId.Visible = True
        Me.GridColumnId.VisibleIndex = 0
        '
        'GridColumnSerial
        '
        Me.GridColumnSerial.Caption = "Serial"
        Me.GridColumnSerial.FieldName = "SerialNumber"
        Me.GridColumnSerial.Name = "GridColumnSerial"
        Me.GridColumnSerial.OptionsColumn.AllowEdit = False
        Me.GridColumnSerial.OptionsColumn.ReadOnly = True
        Me.GridColumnSerial.Visible = True
        Me.GridColumnSerial.VisibleIndex = 1
        '
        'GridColumnFrom
        '
        Me.GridColumnFrom.Caption = "Valido de :"
        Me.GridColumnFrom.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFrom.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFrom.FieldName = "ValidFrom"
        Me.GridColumnFrom.Name = "GridColumnFrom"
        Me.GridColumnFrom.OptionsColumn.AllowEdit = False
        Me.GridColumnFrom.OptionsColumn.ReadOnly = True
        Me.GridColumnFrom.Visible = True
        Me.GridColumnFrom.VisibleIndex = 2
        '
        'GridColumnTo
        '
        Me.GridColumnTo.Caption = "Valido hasta :"
        Me.GridColumnTo.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnTo.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnTo.FieldName = "ValidTo"
        Me.GridColumnTo.Name = "GridColumnTo"
        Me.GridColumnTo.OptionsColumn.AllowEdit = False
        Me.GridColumnTo.OptionsColumn.ReadOnly = True
        Me.GridColumnTo.Visible = True
        Me.GridColumnTo.VisibleIndex = 3
        '
        'GridColumnActive
        '
        Me.GridColumnActive.Caption = "Activo"
        Me.GridColumnActive.FieldName = "Active"
        Me.GridColumnActive.Name = "GridColumnActive"
        Me.GridColumnActive.OptionsColumn.AllowEdit = False
        Me.GridColumnActive.OptionsColumn.ReadOnly = True
        Me.GridColumnActive.Visible = True
        Me.GridColumnActive.VisibleIndex = 4
        '
        'xCertificados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CertificatesGridControl)
        Me.Name = "xCertificados"
        Me.Size = New System.Drawing.Size(692, 287)
        CType(Me.LageImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CertificatesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CertificatesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LageImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents CertificatesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents CertificatesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFrom As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnActive As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
