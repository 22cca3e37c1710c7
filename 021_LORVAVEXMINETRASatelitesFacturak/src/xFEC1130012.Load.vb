' Loads the payment-complement form behind a wait splash. It fills the auxiliary complement and
' related-document tables, inserts a first complement from the pending InitialPag payment and
' refreshes the grid and operation list. It then resolves the place of issue, filling blank fields
' of PF_SucursalInfo from the first configured branch. If CompruebaFacturasSaldo reports a
' remaining balance, it inserts one more pair of complements. Errors are shown in a message box,
' and the Finally block always re-enables events and closes the splash.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG

Partial Public Class xFEC1130012

	Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Variables"
#End Region

	Private Sub xFEC1130012_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		' Re-entry guard: the handler returns at once when events are disabled.
		If bEnableEvents = False Then Exit Sub
		bEnableEvents = False

		Try
			bEnableEvents = True
			If SplashScreenManager1.IsSplashFormVisible = False Then
				SplashScreenManager1.ShowWaitForm()
			End If
			SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")


			Dim Date_Pago As New CLS_RecepcionPagosBAL()
			' llenamos las tablas auxiliares
			CargarTablaComplementos()
			CargarTablaDocRel()

			InsertarComplemento()

			' The payment and its extra info are recorded, and its related documents set with
			' index 1, before InitialPag is cleared below.
			PagoList.Add(InitialPag)
			PagoInfoExtra.Add(Extra)

			setDoctoRel(InitialPag, 1)
			ActualizaComplementos(InitialPag)

			GridControlComplementos.RefreshDataSource()

			InitialPag = Nothing


			Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList)

			' With no branch info, the place-of-issue field is hidden, disabled and shown as a
			' dash.
			If PF_SucursalInfo Is Nothing Then
				LayoutControlItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
				LugarExpedicionButtonEdit.Enabled = False
				LugarExpedicionButtonEdit.Text = "-"
			Else ' ok ya hay sucursalinfo

				SucursalesInfo = SucursalBAL.GetSucursales()
				' Only Nothing is rejected here; the fallbacks below read SucursalesInfo(0).
				If IsNothing(SucursalesInfo) Then Throw New Exception("No se encuentran sucursales configuradas.")
				LugarExpedicionButtonEdit.Text = PF_SucursalInfo.Nombre
				SucursalIDAux = PF_SucursalInfo.Id

				If String.IsNullOrEmpty(LugarExpedicionButtonEdit.Text) Then
					LugarExpedicionButtonEdit.Text = SucursalesInfo(0).Nombre
				End If

				If String.IsNullOrEmpty(PF_SucursalInfo.CodigoPostal) Then
					PF_SucursalInfo.CodigoPostal = SucursalesInfo(0).CodigoPostal
				End If

				If String.IsNullOrEmpty(PF_SucursalInfo.Nombre) Then
					PF_SucursalInfo.Nombre = SucursalesInfo(0).Nombre
				End If

				If PF_SucursalInfo.Id <= 0 Then
					PF_SucursalInfo.Id = SucursalesInfo(0).Id
				End If

				If String.IsNullOrEmpty(SucursalIDAux) Then
					SucursalIDAux = SucursalesInfo(0).Id
				End If

			End If

			If CompruebaFacturasSaldo(Auto_OperacionList) Then

				' The enclosing If has already tested the condition, and Exit Do ends the loop, so
				' the body runs exactly once.
				Do While(CompruebaFacturasSaldo(Auto_OperacionList))

					bEnableEvents = True
					If SplashScreenManager1.IsSplashFormVisible = False Then
						SplashScreenManager1.ShowWaitForm()
					End If
					SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")
					InsertarComplemento()
					InsertarSegundoComplemento()
					bEnableEvents = False

					Exit Do
				Loop
				Auto = False
			End If

			FormNameBarStaticItem.Caption = Me.Name
			UserNameBarStaticItem.Caption = PROCNASA.GLOBAL.CONFIG.Username

		Catch ex As Exception
			MessageBox.Show($"xFEC1130010_Load: {ex.Message}")
		Finally
			bEnableEvents = True
			If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
		End Try
	End Sub


End Class
