' Registers the company as an issuer with a remote invoicing web service and opens the page for
' uploading its certificate. The IsProductivo flag chooses between the Test and Real service
' proxies. On load, the RFC and company name are read from the company book and locked. If they
' are missing, the form warns and closes. Each button branches on the flag to a pair of
' near-identical methods that build a request from the text boxes, call the proxy and report the
' outcome in a message box, releasing the proxy through CloseClient in a Finally block.
Imports System.ServiceModel
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class frmRegistro_SAT_Facturak


#Region "Variables miembro"
    ''' <summary>
    ''' Defaults to False, so unless the property is set before a button is pressed, every call goes
    ''' to the Test proxies.
    ''' </summary>
    Private _IsProductivo As Boolean
#End Region

#Region "Metodos Publicos"

    Public Property IsProductivo() As Boolean
        Set(ByVal value As Boolean)
            _IsProductivo = value
        End Set
        Get
            Return _IsProductivo
        End Get
    End Property
#End Region

    Private Sub frmRegistro_SAT_Facturak_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitData()
    End Sub

    Private Sub btnRegistro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegistro.Click
        If _IsProductivo Then
            RegisterClientOnProductiveMode()
        Else
            RegisterClientOnTestMode()
        End If

    End Sub

    Private Sub btnCertificados_Click(sender As Object, e As EventArgs) Handles btnCertificados.Click
        If _IsProductivo Then
            RegisterCertificateOnProductiveMode()
        Else
            RegisterCertificateOnTestMode()
        End If

    End Sub

    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

#Region "Methods"
    Private Sub InitData()
        Try

            ' The user cannot edit these fields, so the issuer data sent to the service always
            ' matches the stored company record.
            txtRFC.Enabled = False
            txtNombre.Enabled = False

            Dim oCompaniaController As New CLS_CompaniaBAL

            Dim oCompaniaInfo As CLS_CompaniaInfo = oCompaniaController.GetCompaniaInfo()

            ' In VB a Nothing string compares equal to String.Empty, so a missing Rfc or
            ' RazonSocial also leads to the warning branch. And evaluates both comparisons, which
            ' has no effect here because neither has side effects.
            If Not oCompaniaInfo Is Nothing AndAlso (oCompaniaInfo.Rfc <> String.Empty And oCompaniaInfo.RazonSocial <> String.Empty) Then
                txtRFC.Text = oCompaniaInfo.Rfc
                txtNombre.Text = oCompaniaInfo.RazonSocial
            Else
                MessageBox.Show("No se ha configurado información de la Empresa.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Closing here means no registration or certificate request can be made without
                ' company data.
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show("btnRegistro_Click" + ex.Message)
        End Try


    End Sub


    Private Sub RegisterClientOnTestMode()

        Dim oEcodexTestClient As New Ecodex.Test.Clientes.ClientesClient

        Dim oRequest As Ecodex.Test.Clientes.SolicitudRegistroCliente

        Dim oResponse As Ecodex.Test.Clientes.ResultadoRegistroEmisor

        Dim oConfigController As New CLS_ConfiguracionPacBAL


        Try
            'Registro del Cliente
            oRequest = New Ecodex.Test.Clientes.SolicitudRegistroCliente

            oRequest.Integrador = 1

            oRequest.Emisor = New Ecodex.Test.Clientes.Emisor
            oRequest.Emisor.RFC = txtRFC.Text
            oRequest.Emisor.RazonSocial = txtNombre.Text
            oRequest.Emisor.CorreoElectronico = txtCorreo.Text

            ' A fault reply from the service arrives as one of the typed FaultExceptions caught
            ' below, not as a response object.
            oResponse = oEcodexTestClient.Registrar(oRequest)

            Dim oConfiguracion As New CLS_ConfiguracionPacInfo
            oConfiguracion.EmisorRfc = txtRFC.Text
            oConfiguracion.EmisorNombre = txtNombre.Text
            oConfiguracion.EmisorEmail = txtCorreo.Text
            oConfiguracion.IsRegistered = False

            If oResponse IsNot Nothing Then
                ' Only status 0 is reported. Any other status, or a null response, ends the method
                ' with no message.
                If oResponse.Estatus = 0 Then
                    MessageBox.Show("Registro realizado correctamente.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As FaultException(Of Ecodex.Test.Clientes.FallaValidacion)
            ' The typed faults must be caught before Exception, which would otherwise take them.
            ' The validation fault carries the RFC, a number and a description in its detail.
            MessageBox.Show(String.Format("RFC:{0} - {1} .- {2}", ex.Detail.RFC, ex.Detail.Numero, ex.Detail.Descripcion), "Cliente UniTest")
        Catch ex As FaultException(Of Ecodex.Test.Clientes.FallaServicio)
            ' Service faults show only the fault code and message.
            MessageBox.Show(String.Format("[Ecodex] #{0}: {1}", ex.Code, ex.Message), "Cliente UniTest")
        Catch ex As Exception
            MessageBox.Show("btnRegistro_Click: " + ex.Message)
        Finally
            ' Runs whether the call succeeded, faulted or threw, so the channel is always
            ' released.
            CloseClient(oEcodexTestClient)
        End Try

    End Sub

    Private Sub RegisterClientOnProductiveMode()

        Dim oEcodexRealClient As New Ecodex.Real.Clientes.ClientesClient

        Dim oRequest As Ecodex.Real.Clientes.SolicitudRegistroCliente

        Dim oResponse As Ecodex.Real.Clientes.ResultadoRegistroEmisor

        Dim oConfigController As New CLS_ConfiguracionPacBAL


        Try
            'Registro del Cliente
            oRequest = New Ecodex.Real.Clientes.SolicitudRegistroCliente

            oRequest.Integrador = 3

            oRequest.Emisor = New Ecodex.Real.Clientes.Emisor
            oRequest.Emisor.RFC = txtRFC.Text
            oRequest.Emisor.RazonSocial = txtNombre.Text
            oRequest.Emisor.CorreoElectronico = txtCorreo.Text

            oResponse = oEcodexRealClient.Registrar(oRequest)

            Dim oConfiguracion As New CLS_ConfiguracionPacInfo
            oConfiguracion.EmisorRfc = txtRFC.Text
            oConfiguracion.EmisorNombre = txtNombre.Text
            oConfiguracion.EmisorEmail = txtCorreo.Text
            oConfiguracion.IsRegistered = True

            If oResponse IsNot Nothing Then
                ' Saving happens only after status 0, so an unsuccessful registration leaves the
                ' PAC configuration unchanged. If Insert throws, the generic handler reports it
                ' even though the service has already accepted the issuer.
                If oResponse.Estatus = 0 Then
                    ' The issuer data and the registered flag are stored in the PAC book.
                    Call New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ConfiguracionPacDAO().Insert(oConfiguracion)
                    MessageBox.Show("Registro realizado correctamente.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As FaultException(Of Ecodex.Real.Clientes.FallaValidacion)
            MessageBox.Show(String.Format("RFC:{0} - {1} .- {2}", ex.Detail.RFC, ex.Detail.Numero, ex.Detail.Descripcion), "Cliente UniTest")
        Catch ex As FaultException(Of Ecodex.Real.Clientes.FallaServicio)
            MessageBox.Show(String.Format("[Ecodex] #{0}: {1}", ex.Code, ex.Message), "Cliente UniTest")
        Catch ex As Exception
            MessageBox.Show("btnRegistro_Click: " + ex.Message)
        Finally
            CloseClient(oEcodexRealClient)
        End Try

    End Sub

    Private Sub RegisterCertificateOnTestMode()

        Dim oUrl As String = "http://demo.ecodex.com.mx:2052/AltaCertificados/UUID="
        Dim oEcodexTestClient As New Ecodex.Test.Clientes.ClientesClient

        Try
            Dim oRequest As New Ecodex.Test.Clientes.SolicitudTokenCertificado
            oRequest.RFC = txtRFC.Text
            ' The issuer key is the RFC itself in Base64. For example, "ABC" becomes bytes 65, 66,
            ' 67 and then "QUJD".
            oRequest.ClaveEmisor = EncodeToBase64(txtRFC.Text)

            Dim oResponse As Ecodex.Test.Clientes.ClaveCertificado = oEcodexTestClient.TokenCertificado(oRequest)
            ' The token's UUID is appended to the end of the base address. A null response raises
            ' a NullReferenceException here, which the catch below reports.
            oUrl = String.Format("{0}{1}", oUrl, oResponse.UUID)
            ' Process.Start with a URL hands it to the shell, which opens the default browser. The
            ' certificate upload itself happens there, outside this form.
            System.Diagnostics.Process.Start(oUrl)
        Catch ex As Exception
            ' Only a generic handler exists here, so service faults show just their message text.
            MessageBox.Show("RegisterCertificateOnTestMode: " + ex.Message)
        Finally
            CloseClient(oEcodexTestClient)
        End Try

    End Sub

    Private Sub RegisterCertificateOnProductiveMode()

        Dim oUrl As String = "https://lorvavex.ecodex.com.mx:85/Macrodex/Certificados/Upload?UUID="
        Dim oEcodexRealClient As New Ecodex.Real.Clientes.ClientesClient

        Try
            Dim oRequest As New Ecodex.Real.Clientes.SolicitudTokenCertificado
            oRequest.RFC = txtRFC.Text
            ' The key is derived the same way as on the test path.
            oRequest.ClaveEmisor = EncodeToBase64(txtRFC.Text)

            Dim oResponse As Ecodex.Real.Clientes.ClaveCertificado = oEcodexRealClient.TokenCertificado(oRequest)
            oUrl = String.Format("{0}{1}", oUrl, oResponse.UUID)
            System.Diagnostics.Process.Start(oUrl)
        Catch ex As Exception
            MessageBox.Show("RegisterCertificateOnProductiveMode: " + ex.Message)
        Finally
            CloseClient(oEcodexRealClient)
        End Try

    End Sub

    'Funcion para codificar en Base64
    Private Function EncodeToBase64(ByVal toEncode As String) As String
        'Convertimos la cadena a bytes para poder codificarla
        Dim toEncodeAsBytes() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(toEncode)
        ' ASCII encoding turns any non-ASCII character, such as Ñ, into '?' (63) before encoding,
        ' so the key then reflects the altered text.
        Return System.Convert.ToBase64String(toEncodeAsBytes)
    End Function

    Private Sub CloseClient(ByVal oClient As ICommunicationObject)
        ' A faulted channel cannot be closed gracefully, because Close would throw, so it is
        ' aborted directly.
        If oClient.State = CommunicationState.Faulted Then
            oClient.Abort()
        Else
            Try
                ' Close can still fail on a timeout or a communication error. Abort then tears the
                ' channel down immediately instead of letting the error escape from the calling
                ' Finally block.
                oClient.Close()
            Catch
                oClient.Abort()
            End Try
        End If
    End Sub
#End Region

End Class
