' A dialog that collects the contact and distributor details needed to switch to CFDI 3.3,
' alongside the company RFC, name, license serial and project code. Each activation resets
' Capturado and refills those company fields. The send button validates the required fields and
' asks for confirmation. It then builds a CLS_CapturaCambioV33INFO and closes the form. The result
' is exposed through Capturado and CapturaInfo. Closing without a capture asks the user whether to
' leave, and can cancel the close.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports LORVAVEX.PROCNASA

Public Class xFEC113010
    ''' <summary>
    ''' Holds the message from the most recent failed ValidaCampos check, which the send handler
    ''' shows to the user.
    ''' </summary>
    Dim MsjValidacion As String = ""
    Private m_Capturado As Boolean
    Property Capturado As Boolean
        Get
            Return m_Capturado
        End Get
        Set(value As Boolean)
            m_Capturado = value
        End Set
    End Property

    Private m_CapturaInfo As CLS_CapturaCambioV33INFO
    Property CapturaInfo As CLS_CapturaCambioV33INFO
        Get
            Return m_CapturaInfo
        End Get
        Set(value As CLS_CapturaCambioV33INFO)
            m_CapturaInfo = value
        End Set
    End Property
    ''' <summary>
    ''' Checks run in order and stop at the first failure, so only one message is reported. For
    ''' example, an empty contact name plus a bad email reports only the contact name. Telephone is
    ''' never checked.
    ''' </summary>
    Public Function ValidaCampos() As Boolean
        If String.IsNullOrEmpty(NombreContactoTextEdit.Text) Then
            MsjValidacion = "Falta capturar Nombre de Contacto"
            Return False
        End If
        If String.IsNullOrEmpty(CorreoTextEdit.Text) Then
            MsjValidacion = "Falta capturar Correo de Contacto"
            Return False
        End If
        ' Reached only when the email is non-empty.
        If LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(CorreoTextEdit.Text) = False Then
            MsjValidacion = "Correo Electrónico Inválido"
            Return False
        End If
        If String.IsNullOrEmpty(DistribuidorTextEdit.Text) Then
            MsjValidacion = "Falta capturar Distribuidor"
            Return False
        End If

        Return True
    End Function
    Public Sub LoadGenerales()
        Dim mDefaultCompaniaBAL As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        mDefaultCompaniaBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        CompaniaInfo = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        CompaniaInfo = mDefaultCompaniaBAL.GetCompaniaInfo()
        Me.RFCTextEdit.Text = CompaniaInfo.Rfc
        Me.NombreTextEdit.Text = CompaniaInfo.RazonSocial
        Me.LicenciaTextEdit.Text = [GLOBAL].CONFIG.LicenseSerial
        Me.IdProyectoTextEdit.Text = [GLOBAL].CONFIG.ProjectCode
    End Sub
    ''' <summary>
    ''' Activated fires whenever the form regains focus, so the flag reset and the reload of company
    ''' data happen on every activation.
    ''' </summary>
    Private Sub xFEC113010_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.FormNameBarStaticItem.Caption = Me.Name
        Capturado = False
        LoadGenerales()
    End Sub

    Private Sub EnviarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EnviarBarButtonItem.ItemClick

        If ValidaCampos() = False Then
            MessageBox.Show(String.Format("Captura Incompleta: {0}{1}", vbNewLine, MsjValidacion), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If MessageBox.Show("¿Está seguro de la Información Capturada?", "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            ' A new object replaces any earlier capture. Only the user-typed fields go through
            ' sqlEscape. RFC, name, license and project are copied as displayed.
            Me.m_CapturaInfo = New CLS_CapturaCambioV33INFO
            Me.m_CapturaInfo.RFC = Me.RFCTextEdit.Text
            Me.m_CapturaInfo.Nombre = Me.NombreTextEdit.Text
            Me.m_CapturaInfo.NombreContacto = PROCNASA.Funciones.sqlEscape(Me.NombreContactoTextEdit.Text)
            Me.m_CapturaInfo.Telefono = PROCNASA.Funciones.sqlEscape(Me.TelefonoTextEdit.Text)
            Me.m_CapturaInfo.Correo = PROCNASA.Funciones.sqlEscape(Me.CorreoTextEdit.Text)
            Me.m_CapturaInfo.Distribuidor = PROCNASA.Funciones.sqlEscape(Me.DistribuidorTextEdit.Text)
            Me.m_CapturaInfo.IdLicencia = [GLOBAL].CONFIG.LicenseCode
            Me.m_CapturaInfo.Licencia = LicenciaTextEdit.Text
            Me.m_CapturaInfo.IdProyecto = IdProyectoTextEdit.Text
            Me.m_CapturaInfo.Usuario = [GLOBAL].gUsuario.Iniciales
            Me.m_CapturaInfo.Mensaje = "Cambio a Version CFDI 3.3"
            ' Set before Close so that FormClosing sees a completed capture and skips its warning.
            Me.m_Capturado = True
            Me.Close()
        End If

    End Sub

    Private Sub xFEC113010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only uncaptured closes prompt. Answering No cancels the close, and Yes lets the form
        ' close with Capturado still False.
        If Not Capturado Then
            If MessageBox.Show(String.Format("Para continuar y cambiar la versión (CFDI 3.3) deberá capturar y guardar la información requerida.{0}¿Desea salir sin guardar?{0} Yes: No se guardarán los cambios{0}  No: Continuar con la captura", vbNewLine), "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        End If
    End Sub
End Class
