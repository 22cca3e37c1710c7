' Moves folios between a remote license service and a local folio counter, either downloading them
' into the counter or returning unused ones, depending on IsDownload. Load makes sure a license
' code is stored, then sets the labels, the spin limit and the one visible action button for the
' chosen mode. Each button handler builds a fresh service client with the credential header and
' checks the amount against a balance it reads again at click time. It then posts a movement
' record through SetFoliosLicense and updates the local counter with AddFolios only when the reply
' is empty.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.XtraEditors


Public Class xFEC270010

    ''' <summary>
    ''' Each credential field decrypts a stored AES-256 value and re-encrypts it with
    ''' CLS_Encryption.Encrypt. The results become the SOAP header user name and password before
    ''' every license service call in this form.
    ''' </summary>
    Dim EncryptUser As String = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("1gDNeexae/cAKiKakE3Oig=="))
    Dim EncryptPass As String = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("gU9A+teqrlsawkYqHSRP7Q=="))

    ''' <summary>
    ''' The caller sets this before the form loads: True sets up the download path and False the
    ''' return path. Load reads it once to choose the labels, the spin limit and which bar button is
    ''' visible.
    ''' </summary>
    Property IsDownload As Boolean

    Private Sub xFEC270010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Invocacion al Servicio de Licencias

        Dim ServiceLicencia As New CoreFoundation.MinetraLicenseService.Service
        ServiceLicencia.AuthSoapHdValue = New CoreFoundation.MinetraLicenseService.AuthSoapHd
        ServiceLicencia.AuthSoapHdValue.UserName = EncryptUser
        ServiceLicencia.AuthSoapHdValue.Password = EncryptPass

        ' A missing or "0" license code is replaced by the Id the service returns for the
        ' configured serial, then saved. The folio query below and both handlers can then use that
        ' code.
        If String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.LicenseCode) Or PROCNASA.GLOBAL.CONFIG.LicenseCode = "0" Then
            PROCNASA.GLOBAL.CONFIG.LicenseCode = ServiceLicencia.GetLicense(PROCNASA.GLOBAL.CONFIG.LicenseSerial).Id
            PROCNASA.GLOBAL.CONFIG.Save()
        End If


        'Invocacion para obtener los Folios Disponibles de la licencia

        Dim Folios As Integer = ServiceLicencia.GetFoliosLicense(PROCNASA.GLOBAL.CONFIG.LicenseCode)


        LicenciaLabelControl1.Text = PROCNASA.GLOBAL.CONFIG.LicenseSerial
        If IsDownload Then
            LabelControl2.Text = "Folios disponibles:"
            LabelControl3.Text = "Folios a descargar:"
            FoliosDisponiblesLabelControl1.Text = Folios.ToString
            FoliosSpinEdit.Properties.MaxValue = Folios
            AgregarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            DevolverBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            Me.Text = "Descarga de Folios"
        Else
            ' On the return path the limit comes from the local record instead. For example, 100
            ' bought and 30 consumed gives 70 available and a spin maximum of 70.
            Dim DAL As New CLS_FoliosControlBAL
            Dim foliocontrol As New CLS_FoliosControlInfo
            foliocontrol = DAL.GetEntityObject
            LabelControl2.Text = "Folios disponibles:"
            LabelControl3.Text = "Folios a devolver:"

            FoliosDisponiblesLabelControl1.Text = (foliocontrol.FoliosComprados - foliocontrol.FolioConsumidos).ToString
            FoliosSpinEdit.Properties.MaxValue = foliocontrol.FoliosComprados - foliocontrol.FolioConsumidos
            AgregarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            DevolverBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Me.Text = "Devolución de Folios"
        End If

    End Sub


    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        Dim Folios As Integer
        'Invocacion al Servicio de Licencias

        Dim ServiceLicencia As New CoreFoundation.MinetraLicenseService.Service
        ServiceLicencia.AuthSoapHdValue = New CoreFoundation.MinetraLicenseService.AuthSoapHd
        ServiceLicencia.AuthSoapHdValue.UserName = EncryptUser
        ServiceLicencia.AuthSoapHdValue.Password = EncryptPass

        ' The remote balance is fetched again here rather than reused from Load, so the check
        ' below uses the current value. For example, a balance of 50 with 60 requested shows the
        ' message and stops.
        Folios = ServiceLicencia.GetFoliosLicense(PROCNASA.GLOBAL.CONFIG.LicenseCode)

        If FoliosSpinEdit.Value > Folios Then
            MessageBox.Show(String.Format("Folios disponibles: {0}" & " para descargar más folios primero realice una compra.", Folios.ToString), "Descarga de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf FoliosSpinEdit.Value <= 0 Then
            ' Zero or negative amounts are refused, and focus returns to the spin edit with its
            ' text selected so the user can retype.
            MessageBox.Show(String.Format("Favor de captura un valor mayor a cero en folios a descargar.", Folios.ToString), "Descarga de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            FoliosSpinEdit.Focus()
            FoliosSpinEdit.SelectAll()
            Exit Sub
        End If

        Dim datos As New CoreFoundation.MinetraLicenseService.CLS_FoliosControlInfo
        Dim respServicio As String
        'Invocacion al Servicio de Licencias
        ServiceLicencia.AuthSoapHdValue = New CoreFoundation.MinetraLicenseService.AuthSoapHd
        ServiceLicencia.AuthSoapHdValue.UserName = EncryptUser
        ServiceLicencia.AuthSoapHdValue.Password = EncryptPass

        ' In the movement record, a download is posted as a credit with zero charge and a return
        ' (below) as a charge with zero credit. Both are tagged with the license, project and
        ' current user login.
        datos.IdLicencia = PROCNASA.GLOBAL.CONFIG.LicenseCode
        datos.DescLicencia = PROCNASA.GLOBAL.CONFIG.LicenseSerial
        datos.IdProducto = 1
        datos.DescProducto = "Descarga de Folios"
        datos.Cargo = 0
        datos.Credito = FoliosSpinEdit.Value
        datos.Referencia = String.Format("Descarga de {0} Licencia: {1}" & _
                                         " Proyecto: {2}", FoliosSpinEdit.Value, PROCNASA.GLOBAL.CONFIG.LicenseCode.ToString, PROCNASA.GLOBAL.CONFIG.ProjectCode)
        datos.Origen = "Facturak"
        datos.UsrMovimiento = PROCNASA.GLOBAL.gUsuario.Login
        datos.OrderId = PROCNASA.GLOBAL.CONFIG.ProjectCode

        ' An empty or null reply counts as success, and only then is the local counter raised by
        ' the credited amount. Any other text is shown as the error, and the local count stays
        ' unchanged.
        respServicio = ServiceLicencia.SetFoliosLicense(datos)

        If String.IsNullOrEmpty(respServicio) Then

            Dim DAL As New CLS_FoliosControlBAL
            Dim foliocontrol As New CLS_FoliosControlInfo

            DAL.AddFolios(datos.Credito)

            MessageBox.Show("Folios descargados correctamente.", "Descarga de Folios", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else

            MessageBox.Show(String.Format("Problemas al descargar los folios" & vbCrLf & "Error: {0} ", respServicio), "Descarga de Folios", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

        ' The form closes after every attempt that reaches the service call, whether it succeeded
        ' or not.
        Me.Close()

    End Sub

    Private Sub DevolverBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DevolverBarButtonItem.ItemClick

        'Invocacion al Servicio de Licencias
        Dim ServiceLicencia As New CoreFoundation.MinetraLicenseService.Service
        ServiceLicencia.AuthSoapHdValue = New CoreFoundation.MinetraLicenseService.AuthSoapHd
        ServiceLicencia.AuthSoapHdValue.UserName = EncryptUser
        ServiceLicencia.AuthSoapHdValue.Password = EncryptPass

        Dim DAL As New CLS_FoliosControlBAL
        Dim foliocontrol As New CLS_FoliosControlInfo
        Dim Folios As Double

        ' Available folios are recomputed from the local record at click time rather than taken
        ' from the label set in Load.
        foliocontrol = DAL.GetEntityObject

        Folios = foliocontrol.FoliosComprados - foliocontrol.FolioConsumidos

        If FoliosSpinEdit.Value > Folios Then
            ' When the request exceeds the fresh local balance, the label and the spin maximum are
            ' refreshed to that balance before the message, so the form shows the current limit.
            FoliosDisponiblesLabelControl1.Text = Folios.ToString
            FoliosSpinEdit.Properties.MaxValue = Folios
            MessageBox.Show(String.Format("Folios disponibles: {0}" & " no se puede realizar esta devolucion.", Folios.ToString), "Devolución de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf FoliosSpinEdit.Value <= 0 Then
            MessageBox.Show(String.Format("Favor de captura un valor mayor a cero en folios a devolver.", Folios.ToString), "Devolución de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            FoliosSpinEdit.Focus()
            FoliosSpinEdit.SelectAll()
            Exit Sub
        End If

        Dim datos As New CoreFoundation.MinetraLicenseService.CLS_FoliosControlInfo
        Dim respServicio As String
        ServiceLicencia.AuthSoapHdValue = New CoreFoundation.MinetraLicenseService.AuthSoapHd
        ServiceLicencia.AuthSoapHdValue.UserName = EncryptUser
        ServiceLicencia.AuthSoapHdValue.Password = EncryptPass

        datos.IdLicencia = PROCNASA.GLOBAL.CONFIG.LicenseCode
        datos.DescLicencia = PROCNASA.GLOBAL.CONFIG.LicenseSerial
        datos.IdProducto = 1
        datos.DescProducto = "Devolución de Folios"
        ' The returned amount goes in Cargo, and Credito stays 0.
        datos.Cargo = FoliosSpinEdit.Value
        datos.Credito = 0
        datos.Referencia = String.Format("Devolución de {0} Licencia: {1}" & _
                                         " Proyecto: {2}", FoliosSpinEdit.Value, PROCNASA.GLOBAL.CONFIG.LicenseCode.ToString, PROCNASA.GLOBAL.CONFIG.ProjectCode)
        datos.Origen = "Facturak"
        datos.UsrMovimiento = PROCNASA.GLOBAL.gUsuario.Login
        datos.OrderId = PROCNASA.GLOBAL.CONFIG.ProjectCode


        respServicio = ServiceLicencia.SetFoliosLicense(datos)

        If String.IsNullOrEmpty(respServicio) Then

            ' The local counter is lowered by negating the charge, so a return of 5 calls
            ' AddFolios(-5). This runs only on an empty service reply.
            DAL.AddFolios(datos.Cargo * (-1))

            MessageBox.Show("Folios devueltos correctamente.", "Devolución de Folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            MessageBox.Show(String.Format("Problemas al devolver los folios" & vbCrLf & "Error: {0} ", respServicio), "Devolución de Folios", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If
        ' As with downloads, the form closes whatever the outcome of the service call.
        Me.Close()
    End Sub
End Class
