''' <summary>
''' An MDI parent form routes navigation-bar clicks to invoice child views. Each loader first closes
''' every open child, then runs its gating checks, and only if they pass shows a new maximized child
''' and selects that child's ribbon page. The pending-to-emit view needs both an active certificate
''' and at least one series, while the other views need only a series. That view opens when the form
''' loads, and any exception during load is shown as an informational message.
''' </summary>
Public Class xFEC800010

    Private Sub xFEC800010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            LoadPendienteEmitir()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub NuevaFacturaNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles NuevaFacturaNavBarItem.LinkClicked
        Call LoadNevaFactura()
    End Sub

    Private Sub PendienteEmitirNavBarItem_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles PendienteEmitirNavBarItem.LinkClicked
        Call LoadPendienteEmitir()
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
        ' Unlike the other loaders, this neither closes open children nor validates; it hands off
        ' to the shared module with two empty strings.
        ModGlobal.PerformMenuNuevaOperacionClick("", "")
    End Sub

    ''' <summary>
    ''' Passes only when an active certificate for InvoiceDate exists and has not expired. On an
    ''' exception the message is shown and the function falls through without a Return, so the
    ''' Boolean default False blocks the caller.
    ''' </summary>
    Private Function ValidaCertificado(InvoiceDate As Date) As Boolean
        Try
            Dim _Certificado As CLS_CertificadoInfo = New CLS_CertificadoBAL().GetCertificadoActivo(InvoiceDate)
            If _Certificado IsNot Nothing Then
                ' Only the date parts are compared, so a certificate whose ValidTo is today still
                ' passes.
                If _Certificado.ValidTo.Date >= Now.Date Then
                    ' Month DateDiff counts month boundaries crossed, not whole months. For
                    ' example, from Jan 31 to Mar 1 it yields 2, so the warning appears with about
                    ' a month left. The certificate is still accepted after the warning.
                    If DateDiff(DateInterval.Month, Now.Date, _Certificado.ValidTo) <= 2 Then
                        MessageBox.Show("Le quedan menos de 2 meses de vigencia a su certificado. Considere solicitar y configurar un nuevo certificado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return True
                    End If

                    Return True
                Else
                    MessageBox.Show("Su certificado ha expirado. Favor de configurar nuevo certficado.", "Importnate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            Else
                MessageBox.Show("No cuenta con ningun certificado activo. Favor de configurar certficado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")

        End Try
    End Function

    ''' <summary>
    ''' A Nothing list and an empty list are treated the same. An exception also ends in the default
    ''' False after the message.
    ''' </summary>
    Private Function ValidaSeries() As Boolean
        Try
            Dim _series As List(Of CLS_SerieInfo) = New BusinessLayer.CLS_SerieBAL().GetSeries()
            If _series IsNot Nothing AndAlso _series.Count > 0 Then
                Return True
            Else
                MessageBox.Show("No cuenta con SERIE/FOLIOS configurados. Configure nueva serie y folios.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show($"{ ex.Message}")
        End Try
    End Function


    Private Sub LoadPendienteEmitir()
        ' Children are closed before validation, so a failed check leaves the workspace empty
        ' rather than keeping the previous view.
        Call CloseChildForms()
        ' AndAlso short-circuits, so when the certificate check fails, series are never queried
        ' and only one warning is shown. The certificate is checked against the current time.
        If ValidaCertificado(Now) AndAlso ValidaSeries() Then
            Dim PendienteEmitir As New xFEC500110
            PendienteEmitir.MdiParent = Me
            PendienteEmitir.WindowState = FormWindowState.Maximized
            PendienteEmitir.Show()
            ' Each child view exposes a differently named ribbon page, so every loader must select
            ' its own page after Show.
            RibbonControl.SelectedPage = PendienteEmitir.OpcionesRibbonPage
        End If

    End Sub

    Private Sub LoadPendienteEnviar()
        Call CloseChildForms()
        If ValidaSeries() Then
            Dim PendienteEmitir As New xFEC510010
            PendienteEmitir.MdiParent = Me
            PendienteEmitir.WindowState = FormWindowState.Maximized
            PendienteEmitir.Show()
            RibbonControl.SelectedPage = PendienteEmitir.RibbonPage1
        End If


    End Sub

    Private Sub LoadFacturasEmitidas()
        Call CloseChildForms()
        If ValidaSeries() Then
            Dim PendienteEmitir As New xFEC540011
            PendienteEmitir.MdiParent = Me
            PendienteEmitir.WindowState = FormWindowState.Maximized
            PendienteEmitir.Show()
            RibbonControl.SelectedPage = PendienteEmitir.GeneralRibbonPage
        End If


    End Sub

    Private Sub LoadFacturasCanceladas()
        Call CloseChildForms()
        If ValidaSeries() Then
            Dim PendienteEmitir As New xFEC550010
            PendienteEmitir.MdiParent = Me
            PendienteEmitir.WindowState = FormWindowState.Maximized
            PendienteEmitir.Show()
            RibbonControl.SelectedPage = PendienteEmitir.RibbonPageOptions
        End If
    End Sub

    ''' <summary>
    ''' The Boolean result is never assigned, and every caller ignores it.
    ''' </summary>
    Private Function CloseChildForms() As Boolean
        If Me.MdiChildren IsNot Nothing AndAlso Me.MdiChildren.Count > 0 Then
            For Each modal As Form In Me.MdiChildren
                modal.Close()
            Next
        End If
    End Function

End Class
