<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XtraMinetraToolBar
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XtraMinetraToolBar))
		Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
		Me.Bar1 = New DevExpress.XtraBars.Bar()
		Me.bbtnAyuda = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.bbtnCalculadora = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.bbtnCalendario = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.bbtnCorreo = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.bbtnContactos = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.bbtnSoporte = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.bbtnAgenda = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.bbtnPassword = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
		Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
		Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
		Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
		Me.BarLargeButtonItem9 = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.BarLargeButtonItem10 = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.BarLargeButtonItem11 = New DevExpress.XtraBars.BarLargeButtonItem()
		Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
		Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
		CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'BarManager1
		'
		Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1})
		Me.BarManager1.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Tools", New System.Guid("0256d546-8018-4b9d-b233-27891e971f34"))})
		Me.BarManager1.DockControls.Add(Me.barDockControlTop)
		Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
		Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
		Me.BarManager1.DockControls.Add(Me.barDockControlRight)
		Me.BarManager1.Form = Me
		Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnAyuda, Me.bbtnCalculadora, Me.bbtnCalendario, Me.bbtnCorreo, Me.bbtnContactos, Me.bbtnSoporte, Me.bbtnAgenda, Me.bbtnPassword, Me.BarLargeButtonItem9, Me.BarLargeButtonItem10, Me.BarLargeButtonItem11})
		Me.BarManager1.LargeImages = Me.LargeImage
		Me.BarManager1.MaxItemId = 11
		'
		'Bar1
		'
		Me.Bar1.BarAppearance.Normal.Options.UseTextOptions = True
		Me.Bar1.BarAppearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
		Me.Bar1.BarName = "Herramientas"
		Me.Bar1.DockCol = 0
		Me.Bar1.DockRow = 0
		Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Left
		Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnAyuda), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnCalculadora), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnCalendario), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnCorreo), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnContactos), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnSoporte), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnAgenda), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnPassword)})
		Me.Bar1.OptionsBar.AllowQuickCustomization = False
		Me.Bar1.OptionsBar.DisableClose = True
		Me.Bar1.OptionsBar.UseWholeRow = True
		Me.Bar1.Text = "Tools"
		'
		'bbtnAyuda
		'
		Me.bbtnAyuda.Caption = "Ayuda"
		Me.bbtnAyuda.CategoryGuid = New System.Guid("0256d546-8018-4b9d-b233-27891e971f34")
		Me.bbtnAyuda.Id = 0
		Me.bbtnAyuda.LargeImageIndex = 0
		Me.bbtnAyuda.Name = "bbtnAyuda"
		Me.bbtnAyuda.ShowCaptionOnBar = False
		'
		'bbtnCalculadora
		'
		Me.bbtnCalculadora.Caption = "Calculadora"
		Me.bbtnCalculadora.CategoryGuid = New System.Guid("0256d546-8018-4b9d-b233-27891e971f34")
		Me.bbtnCalculadora.Id = 1
		Me.bbtnCalculadora.LargeImageIndex = 1
		Me.bbtnCalculadora.Name = "bbtnCalculadora"
		Me.bbtnCalculadora.ShowCaptionOnBar = False
		'
		'bbtnCalendario
		'
		Me.bbtnCalendario.Caption = "Calendario"
		Me.bbtnCalendario.CategoryGuid = New System.Guid("0256d546-8018-4b9d-b233-27891e971f34")
		Me.bbtnCalendario.Id = 2
		Me.bbtnCalendario.LargeImageIndex = 2
		Me.bbtnCalendario.Name = "bbtnCalendario"
		Me.bbtnCalendario.ShowCaptionOnBar = False
		'
		'bbtnCorreo
		'
		Me.bbtnCorreo.Caption = "Correo"
		Me.bbtnCorreo.CategoryGuid = New System.Guid("0256d546-8018-4b9d-b233-27891e971f34")
		Me.bbtnCorreo.Id = 3
		Me.bbtnCorreo.LargeImageIndex = 3
		Me.bbtnCorreo.Name = "bbtnCorreo"
		Me.bbtnCorreo.ShowCaptionOnBar = False
		'
		'bbtnContactos
		'
		Me.bbtnContactos.Caption = "Contactos"
		Me.bbtnContactos.CategoryGuid = New System.Guid("0256d546-8018-4b9d-b233-27891e971f34")
		Me.bbtnContactos.Id = 4
		Me.bbtnContactos.LargeImageIndex = 4
		Me.bbtnContactos.Name = "bbtnContactos"
		Me.bbtnContactos.ShowCaptionOnBar = False
		'
		'bbtnSoporte
		'
		Me.bbtnSoporte.Caption = "Soporte"
		Me.bbtnSoporte.CategoryGuid = New System.Guid("0256d546-8018-4b9d-b233-27891e971f34")
		Me.bbtnSoporte.Id = 5
		Me.bbtnSoporte.LargeImageIndex = 5
		Me.bbtnSoporte.Name = "bbtnSoporte"
		Me.bbtnSoporte.ShowCaptionOnBar = False
		'
		'bbtnAgenda
		'
		Me.bbtnAgenda.Caption = "Agenda"
		Me.bbtnAgenda.CategoryGuid = New System.Guid("0256d546-8018-4b9d-b233-27891e971f34")
		Me.bbtnAgenda.Id = 6
		Me.bbtnAgenda.LargeImageIndex = 6
		Me.bbtnAgenda.Name = "bbtnAgenda"
		Me.bbtnAgenda.ShowCaptionOnBar = False
		'
		'bbtnPassword
		'
		Me.bbtnPassword.Caption = "Cambio Contraseña"
		Me.bbtnPassword.Id = 7
		Me.bbtnPassword.LargeImageIndex = 7
		Me.bbtnPassword.Name = "bbtnPassword"
		Me.bbtnPassword.ShowCaptionOnBar = False
		'
		'barDockControlTop
		'
		Me.barDockControlTop.CausesValidation = False
		Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
		Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
		Me.barDockControlTop.Size = New System.Drawing.Size(47, 0)
		'
		'barDockControlBottom
		'
		Me.barDockControlBottom.CausesValidation = False
		Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.barDockControlBottom.Location = New System.Drawing.Point(0, 473)
		Me.barDockControlBottom.Size = New System.Drawing.Size(47, 0)
		'
		'barDockControlLeft
		'
		Me.barDockControlLeft.CausesValidation = False
		Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
		Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
		Me.barDockControlLeft.Size = New System.Drawing.Size(45, 473)
		'
		'barDockControlRight
		'
		Me.barDockControlRight.CausesValidation = False
		Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
		Me.barDockControlRight.Location = New System.Drawing.Point(47, 0)
		Me.barDockControlRight.Size = New System.Drawing.Size(0, 473)
		'
		'BarLargeButtonItem9
		'
		Me.BarLargeButtonItem9.Caption = "Ayuda"
		Me.BarLargeButtonItem9.Id = 8
		Me.BarLargeButtonItem9.Name = "BarLargeButtonItem9"
		'
		'BarLargeButtonItem10
		'
		Me.BarLargeButtonItem10.Caption = "Calculadora"
		Me.BarLargeButtonItem10.Id = 9
		Me.BarLargeButtonItem10.Name = "BarLargeButtonItem10"
		'
		'BarLargeButtonItem11
		'
		Me.BarLargeButtonItem11.Caption = "Calendario"
		Me.BarLargeButtonItem11.Id = 10
		Me.BarLargeButtonItem11.Name = "BarLargeButtonItem11"
		'
		'LargeImage
		'
		Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
		Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
		Me.LargeImage.Images.SetKeyName(0, "Help Dynamic_32x32.png")
		Me.LargeImage.Images.SetKeyName(1, "Calculator_32x32.png")
		Me.LargeImage.Images.SetKeyName(2, "Calender New_32x32.png")
		Me.LargeImage.Images.SetKeyName(3, "Email Edit 2_32x32.png")
		Me.LargeImage.Images.SetKeyName(4, "CardHolder 2_32x32.png")
		Me.LargeImage.Images.SetKeyName(5, "Help File_32x32.png")
		Me.LargeImage.Images.SetKeyName(6, "Task_32x32.png")
		Me.LargeImage.Images.SetKeyName(7, "Key 4_32x32.png")
		'
		'DefaultLookAndFeel1
		'
		Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
		'
		'XtraMinetraToolBar
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.barDockControlLeft)
		Me.Controls.Add(Me.barDockControlRight)
		Me.Controls.Add(Me.barDockControlBottom)
		Me.Controls.Add(Me.barDockControlTop)
		Me.Name = "XtraMinetraToolBar"
		Me.Size = New System.Drawing.Size(47, 473)
		CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
	Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
	Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
	Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
	Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
	Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
	Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
	Friend WithEvents bbtnAyuda As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents bbtnCalculadora As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents bbtnCalendario As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents bbtnCorreo As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents bbtnContactos As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents bbtnSoporte As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents bbtnAgenda As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents bbtnPassword As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents BarLargeButtonItem9 As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents BarLargeButtonItem10 As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents BarLargeButtonItem11 As DevExpress.XtraBars.BarLargeButtonItem
	Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
