' Runs an MDI parent window whose navigation-bar links each open one child form inside it, and the
' pending-to-issue view opens first when the window loads. Each Load routine closes every open
' child and runs its checks in order. Only when the checks pass does it create the child, maximize
' it and select that child's ribbon page on this form's RibbonControl. All views require at least
' one registered series. Only the pending-to-issue view also checks the active certificate.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Public Class xFEC800010
    ''' <summary>
    ''' Any exception while opening the first view is shown as an information message, so the window
    ''' still opens.
    ''' </summary>
    Private Sub xFEC800010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            LoadPendienteEmitir()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub NuevaFacturaNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles NuevaFacturaNavBarItem.LinkClicked
        LoadNevaFactura()
    End Sub
    Private Sub PendienteEmitirNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles PendienteEmitirNavBarItem.LinkClicked
        LoadPendienteEmitir()
    End Sub

    Private Sub PendienteEnviarNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles PendienteEnviarNavBarItem.LinkClicked
        LoadPendienteEnviar()
    End Sub

    Private Sub FacturasEmitidasNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles FacturasEmitidasNavBarItem.LinkClicked
        LoadFacturasEmitidas()
    End Sub

    Private Sub FacturasCanceladasNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles FacturasCanceladasNavBarItem.LinkClicked
        LoadFacturasCanceladas()
    End Sub

    Private Sub ExitNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles ExitNavBarItem.LinkClicked
        Me.Close()
    End Sub
    Private Sub LoadNevaFactura()
        ' Delegates with two empty arguments and does no close or validation step.
        PerformMenuNuevaOperacionClick("", "")
    End Sub
    ''' <summary>
    ''' Returns False when there is no certificate for InvoiceDate or its ValidTo day is before
    ''' today. It returns True otherwise, and warns when expiry is near. If an exception is caught,
    ''' the function falls through and returns the Boolean default, False.
    ''' </summary>
    Private Function ValidaCertificado(ByVal InvoiceDate As Date) As Boolean
        Try
            Dim objBll As New CLS_CertificadoBAL
            'Obtiene el certificado activo
            Dim certificadoActivo As CLS_CertificadoInfo = objBll.GetCertificadoActivo(InvoiceDate)
            If Not certificadoActivo Is Nothing Then
                ' Only the date parts are compared, so a certificate is still accepted on its
                ' ValidTo day itself.
                If Date.Compare(certificadoActivo.ValidTo.Date, Now.Date) < 0 Then
                    MessageBox.Show("Su certificado ha expirado. Favor de configurar nuevo certficado.", "Importnate", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                Else
                    ' DateDiff by month counts calendar-month boundaries, not elapsed days. With
                    ' today on 10 Jan and ValidTo on 5 Mar, the count is 2, so the warning shows.
                    ' With today on 31 Jan and ValidTo on 1 Apr, the count is 3, so no warning
                    ' shows.
                    If DateDiff(DateInterval.Month, Now.Date, certificadoActivo.ValidTo) <= 2 Then
                        MessageBox.Show("Le quedan menos de 2 meses de vigencia a su certificado. Considere solicitar y configurar un nuevo certificado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return True
                    Else
                        Return True
                    End If

                End If
            Else
                MessageBox.Show("No cuenta con ningun certificado activo. Favor de configurar certficado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        End Try
    End Function
    Private Function ValidaSeries() As Boolean
        Try
            'valida series y folios
            Dim objBllSerie As New CLS_SerieBAL
            Dim series_registradas As List(Of CLS_SerieInfo) = objBllSerie.GetSeries
            ' Both a Nothing result and an empty list count as having no series.
            If Not series_registradas Is Nothing AndAlso series_registradas.Count > 0 Then
                Return True
            Else
                MessageBox.Show("No cuenta con SERIE/FOLIOS configurados. Configure nueva serie y folios.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Function
    Private Sub LoadPendienteEmitir()
        ' Children are closed before validating, so a failed check leaves the MDI area empty.
        CloseChildForms()
        ' The certificate is checked against the current moment, not against any invoice date.
        If Not ValidaCertificado(Now) Then
            Exit Sub
        End If
        If Not ValidaSeries() Then
            Exit Sub
        End If
        Dim frm_FacturacionOperacion As New xFEC500110
        frm_FacturacionOperacion.MdiParent = Me
        frm_FacturacionOperacion.WindowState = FormWindowState.Maximized
        frm_FacturacionOperacion.Show()
        ' Set after Show so the child's ribbon page is selected once the child is displayed.
        RibbonControl.SelectedPage = frm_FacturacionOperacion.OpcionesRibbonPage
    End Sub
    Private Sub LoadPendienteEnviar()
        CloseChildForms()
        If Not ValidaSeries() Then
            Exit Sub
        End If
        Dim frm_FacturacionOperacion As New xFEC510010
        frm_FacturacionOperacion.MdiParent = Me
        frm_FacturacionOperacion.WindowState = FormWindowState.Maximized
        frm_FacturacionOperacion.Show()
        ' Each view exposes a differently named ribbon page, so this line must match the child
        ' form type.
        RibbonControl.SelectedPage = frm_FacturacionOperacion.RibbonPage1
    End Sub
    Private Sub LoadFacturasEmitidas()
        CloseChildForms()
        If Not ValidaSeries() Then
            Exit Sub
        End If
        Dim frm_FacturasEmitidas As New xFEC540011
        frm_FacturasEmitidas.MdiParent = Me
        frm_FacturasEmitidas.WindowState = FormWindowState.Maximized
        frm_FacturasEmitidas.Show()
        RibbonControl.SelectedPage = frm_FacturasEmitidas.GeneralRibbonPage
    End Sub
    Private Sub LoadFacturasCanceladas()
        CloseChildForms()
        If Not ValidaSeries() Then
            Exit Sub
        End If
        Dim frm_FacturasCanceladas As New xFEC550010
        frm_FacturasCanceladas.MdiParent = Me
        frm_FacturasCanceladas.WindowState = FormWindowState.Maximized
        frm_FacturasCanceladas.Show()
        RibbonControl.SelectedPage = frm_FacturasCanceladas.RibbonPageOptions
    End Sub

    ''' <summary>
    ''' The function never assigns a result, so it returns False, and callers ignore it.
    ''' </summary>
    Private Function CloseChildForms() As Boolean
        If Not MdiChildren Is Nothing AndAlso MdiChildren.Count > 0 Then
            ' MdiChildren returns an array snapshot, so closing forms inside the loop does not
            ' disturb the enumeration.
            For Each frm As Form In MdiChildren
                frm.Close()
            Next
        End If
    End Function
End Class
