' A toolbar form whose button click handlers forward to routines in PROCNASA.Funciones. The
' calculator and calendar buttons call their routines with no arguments, while the mail and
' password buttons pass the user held in the shared PROCNASA.[GLOBAL].gUsuario value.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Alerter
Public Class XtraMinetraToolBar
	Private Sub XtraMinetraToolBar_Load(sender As Object, e As EventArgs) Handles MyBase.Load

	End Sub

	Private Sub bbtnAyuda_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAyuda.ItemClick

	End Sub


	Private Sub bbtnCalculadora_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCalculadora.ItemClick
		PROCNASA.Funciones.Calculadora_()
	End Sub

	Private Sub bbtnCalendario_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCalendario.ItemClick
		PROCNASA.Funciones.Calendario_()
	End Sub

	Private Sub bbtnCorreo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCorreo.ItemClick
		' gUsuario is read each time the button is clicked, so the messages routine gets whichever
		' user is stored there at that moment.
		PROCNASA.Funciones.Mensajes_(PROCNASA.[GLOBAL].gUsuario)
	End Sub

	Private Sub bbtnContactos_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnContactos.ItemClick

	End Sub

	Private Sub bbtnSoporte_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSoporte.ItemClick

	End Sub

	Private Sub bbtnAgenda_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAgenda.ItemClick

	End Sub

	Private Sub bbtnPassword_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnPassword.ItemClick
		' The password change works on the same shared gUsuario value as the mail button, read
		' when the button is clicked.
		PROCNASA.Funciones.ChPass_(PROCNASA.[GLOBAL].gUsuario)
	End Sub
End Class
