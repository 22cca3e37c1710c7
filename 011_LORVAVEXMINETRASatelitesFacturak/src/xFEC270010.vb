' A form that moves folios between the remote license service and the local ERP count, in one of
' two modes chosen by IsDownload. On load it makes sure a license code is cached, then sets the
' labels, the spin edit's maximum and the visible button for the chosen mode. Download posts a
' credit to the service and, only if the service returns no error text, adds the same amount
' locally. Return checks the local balance, posts a charge to the service, and on success
' subtracts the amount locally. Failed validation keeps the form open, while any service call
' attempt ends by closing it.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms

Public Class xFEC270010
    ''' <summary>
    ''' The service credentials are decrypted with AES256_Decrypt and then passed through Encrypt,
    ''' once per form instance; every SOAP call in this form sends this pair in its auth header.
    ''' </summary>
    Private EncryptUser As String = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<encrypted-service-user>"))
    Private EncryptPass As String = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<encrypted-service-password>"))
    ''' <summary>
    ''' Load reads this once to pick the mode, so it must be set before the form is shown; left at
    ''' its default of False, the form opens in return mode.
    ''' </summary>
    Public Property IsDownload As Boolean
    Private Sub xFEC270010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oMinetraLicenseService As New MinetraLicenseService.Service
        oMinetraLicenseService.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = EncryptUser, .Password = EncryptPass}
        ' When no license code is cached (empty or "0"), it is looked up from the license serial
        ' and persisted with Save, so that GetFoliosLicense below and later sessions have a code
        ' to query.
        If String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.LicenseCode) Or PROCNASA.GLOBAL.CONFIG.LicenseCode = "0" Then
            PROCNASA.GLOBAL.CONFIG.LicenseCode = CStr(oMinetraLicenseService.GetLicense(PROCNASA.GLOBAL.CONFIG.LicenseSerial).Id)
            PROCNASA.GLOBAL.CONFIG.Save()
        End If
        Dim TotalFolios As Integer = oMinetraLicenseService.GetFoliosLicense(PROCNASA.GLOBAL.CONFIG.LicenseCode)
        LicenciaLabelControl1.Text = PROCNASA.GLOBAL.CONFIG.LicenseSerial
        ' In download mode the limit is the remote balance, so if the service reports 50, the spin
        ' edit's maximum becomes 50.
        If IsDownload Then
            LabelControl2.Text = "Folios disponibles:"
            LabelControl3.Text = "Folios a descargar:"
            FoliosDisponiblesLabelControl1.Text = TotalFolios.ToString
            FoliosSpinEdit.Properties.MaxValue = TotalFolios
            AgregarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            DevolverBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            Me.Text = "Descarga de Folios"
        Else
            ' In return mode the limit comes from the local entity instead: 100 purchased minus 30
            ' consumed shows 70 and caps the spin edit at 70.
            Dim clsFolio As New CLS_FoliosControlBAL
            Dim clsFolioInfo As New CLS_FoliosControlInfo
            clsFolioInfo = clsFolio.GetEntityObject
            LabelControl2.Text = "Folios disponibles:"
            LabelControl3.Text = "Folios a devolver:"
            FoliosDisponiblesLabelControl1.Text = (clsFolioInfo.FoliosComprados - clsFolioInfo.FolioConsumidos).ToString
            FoliosSpinEdit.Properties.MaxValue = (clsFolioInfo.FoliosComprados - clsFolioInfo.FolioConsumidos)
            AgregarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            DevolverBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Me.Text = "Devolución de Folios"
        End If
    End Sub
    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        Dim oMinetraLicenseService As New MinetraLicenseService.Service
        oMinetraLicenseService.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = EncryptUser, .Password = EncryptPass}
        ' The balance is queried again at click time, so the check uses the current remote figure
        ' rather than the one shown when the form loaded.
        Dim TotalFolios As Integer = oMinetraLicenseService.GetFoliosLicense(PROCNASA.GLOBAL.CONFIG.LicenseCode)
        ' The over-limit check runs first and the non-positive check second; both exit with the
        ' form still open, and only the second returns focus to the spin edit.
        If FoliosSpinEdit.Value > TotalFolios Then
            MessageBox.Show(String.Format("Folios disponibles: {0} para descargar más folios primero realice una compra.", TotalFolios.ToString), "Descarga de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf FoliosSpinEdit.Value <= 0 Then
            MessageBox.Show(String.Format("Favor de captura un valor mayor a cero en folios a descargar.", TotalFolios.ToString), "Descarga de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            FoliosSpinEdit.Focus()
            FoliosSpinEdit.SelectAll()
            Exit Sub
        End If
        'aplicamos el movimiento de folios en la tabla de licencias
        Dim oCliente As New MinetraLicenseService.CLS_FoliosControlInfo
        oMinetraLicenseService.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = EncryptUser, .Password = EncryptPass}
        oCliente.IdLicencia = PROCNASA.GLOBAL.CONFIG.LicenseCode
        oCliente.DescLicencia = PROCNASA.GLOBAL.CONFIG.LicenseSerial
        ' A download is recorded as a credit with a zero charge, so requesting 10 folios sends
        ' Credito 10 and Cargo 0.
        oCliente.IdProducto = 1
        oCliente.DescProducto = "Descarga de Folios"
        oCliente.Cargo = 0
        oCliente.Credito = FoliosSpinEdit.Value
        ' The project code goes into both the reference text and OrderId, alongside the amount and
        ' the license code.
        oCliente.Referencia = String.Format("Descarga de {0} Licencia: {1} Proyecto: {2}", FoliosSpinEdit.Value, PROCNASA.GLOBAL.CONFIG.LicenseCode.ToString, PROCNASA.GLOBAL.CONFIG.ProjectCode)
        oCliente.Origen = "Facturak"
        oCliente.UsrMovimiento = PROCNASA.GLOBAL.gUsuario.Login
        oCliente.OrderId = PROCNASA.GLOBAL.CONFIG.ProjectCode
        ' SetFoliosLicense returns error text, and a null or empty string is treated as success;
        ' the local ERP count changes only after the remote movement is accepted.
        Dim strMsgError As String = oMinetraLicenseService.SetFoliosLicense(oCliente)
        If String.IsNullOrEmpty(strMsgError) Then
            ' aplicamos el mismo movimiento de folios en el erp
            Dim clsFolio As New CLS_FoliosControlBAL
            Dim clsFolioInfo As New CLS_FoliosControlInfo
            clsFolio.AddFolios(oCliente.Credito)
            MessageBox.Show("Folios descargados correctamente.", "Descarga de Folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show(String.Format("Problemas al descargar los folios" & vbCrLf & "Error: {0} ", strMsgError), "Descarga de Folios", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' The form closes whether the movement succeeded or failed.
        Me.Close()
    End Sub

    Private Sub DevolverBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DevolverBarButtonItem.ItemClick
        ' obtenemos los folios disponibles en el erp
        ' obtenemos los folios disponibles en el sike
        Dim oMinetraLicenseService As New MinetraLicenseService.Service
        oMinetraLicenseService.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = EncryptUser, .Password = EncryptPass}
        Dim clsFolio As New CLS_FoliosControlBAL
        Dim clsFolioInfo As New CLS_FoliosControlInfo
        clsFolioInfo = clsFolio.GetEntityObject
        ' Returns are limited by the local purchased-minus-consumed balance, not by the remote
        ' figure fetched during load.
        Dim disponibles As Double = (clsFolioInfo.FoliosComprados - clsFolioInfo.FolioConsumidos)
        ' When the request exceeds the current local balance, the label and the spin edit's
        ' maximum are refreshed to that balance before the message, so the user sees the new
        ' limit.
        If FoliosSpinEdit.Value > disponibles Then
            FoliosDisponiblesLabelControl1.Text = disponibles.ToString
            FoliosSpinEdit.Properties.MaxValue = disponibles
            MessageBox.Show(String.Format("Folios disponibles: {0} no se puede realizar esta devolucion.", disponibles.ToString), "Devolución de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf FoliosSpinEdit.Value <= 0 Then
            MessageBox.Show(String.Format("Favor de captura un valor mayor a cero en folios a devolver.", disponibles.ToString), "Devolución de folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
            FoliosSpinEdit.Focus()
            FoliosSpinEdit.SelectAll()
            Exit Sub
        End If
        Dim oCliente As New MinetraLicenseService.CLS_FoliosControlInfo
        oMinetraLicenseService.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = EncryptUser, .Password = EncryptPass}
        oCliente.IdLicencia = PROCNASA.GLOBAL.CONFIG.LicenseCode
        oCliente.DescLicencia = PROCNASA.GLOBAL.CONFIG.LicenseSerial
        oCliente.IdProducto = 1
        oCliente.DescProducto = "Devolución de Folios"
        ' A return is the mirror of a download: a charge equal to the requested amount with a zero
        ' credit.
        oCliente.Cargo = FoliosSpinEdit.Value
        oCliente.Credito = 0
        oCliente.Referencia = String.Format("Devolución de {0} Licencia: {1} Proyecto: {2}", FoliosSpinEdit.Value, PROCNASA.GLOBAL.CONFIG.LicenseCode.ToString, PROCNASA.GLOBAL.CONFIG.ProjectCode)
        oCliente.Origen = "Facturak"
        oCliente.UsrMovimiento = PROCNASA.GLOBAL.gUsuario.Login
        oCliente.OrderId = PROCNASA.GLOBAL.CONFIG.ProjectCode
        Dim strMsgError As String = oMinetraLicenseService.SetFoliosLicense(oCliente)
        If String.IsNullOrEmpty(strMsgError) Then
            ' aplicamos el mismo movimiento de folios en el erp
            clsFolio.AddFolios(oCliente.Cargo * -1)
            MessageBox.Show("Folios devueltos correctamente.", "Devolución de Folios", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show(String.Format("Problemas al devolver los folios" & vbCrLf & "Error: {0} ", strMsgError), "Devolución de Folios", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' As with downloads, the form closes after any service response.
        Me.Close()
    End Sub
End Class
