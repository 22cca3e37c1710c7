' Collects the contact and distributor details needed to switch to CFDI 3.3 and hands them back
' through the Capturado and CapturaInfo properties. Each time the form is activated it clears the
' flag and reloads the company RFC and name, plus the license serial and project code. The send
' button validates the fields, asks for confirmation, builds CapturaInfo, sets Capturado and
' closes the form. The closing handler reads the same flag to decide whether to warn about leaving
' without saving.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class xFEC113010
    ''' <summary>
    ''' Holds the reason from the last failed ValidaCampos call, which the send handler shows to the
    ''' user.
    ''' </summary>
    Private MsjValidacion As String = ""

    Dim m_Capturado As Boolean
    ''' <summary>
    ''' True only after a confirmed send, so the closing warning is skipped and the caller knows
    ''' CapturaInfo is filled.
    ''' </summary>
    Public Property Capturado() As Boolean
        Get
            Return m_Capturado
        End Get
        Set(ByVal value As Boolean)
            m_Capturado = value
        End Set
    End Property

    Dim m_CapturaInfo As CLS_CapturaCambioV33INFO
    ''' <summary>
    ''' Stays Nothing until a confirmed send, and is rebuilt on each one.
    ''' </summary>
    Public Property CapturaInfo() As CLS_CapturaCambioV33INFO
        Get
            Return m_CapturaInfo
        End Get
        Set(ByVal value As CLS_CapturaCambioV33INFO)
            m_CapturaInfo = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, so only one reason is reported. For
    ''' example, an empty contact name with a bad email reports only the name. The phone is never
    ''' checked.
    ''' </summary>
    Public Function ValidaCampos() As Boolean
        If String.IsNullOrEmpty(NombreContactoTextEdit.Text) Then
            MsjValidacion = "Falta capturar Nombre de Contacto"
            Return False
        ElseIf String.IsNullOrEmpty(CorreoTextEdit.Text) Then
            MsjValidacion = "Falta capturar Correo de Contacto"
            Return False
        ElseIf Not CLS_Email.IsValidEmailAddress(CorreoTextEdit.Text) Then
            MsjValidacion = "Correo Electrónico Inválido"
            Return False
        ElseIf String.IsNullOrEmpty(DistribuidorTextEdit.Text) Then
            MsjValidacion = "Falta capturar Distribuidor"
            Return False
        End If

        Return True
    End Function

    Public Sub LoadGenerales()
        Dim objCompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        Dim objCompaniaINFO As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

        objCompaniaINFO = objCompaniaBAL.GetCompaniaInfo
        Me.RFCTextEdit.Text = objCompaniaINFO.Rfc
        Me.NombreTextEdit.Text = objCompaniaINFO.RazonSocial

        Me.LicenciaTextEdit.Text = [GLOBAL].CONFIG.LicenseSerial
        Me.IdProyectoTextEdit.Text = [GLOBAL].CONFIG.ProjectCode
    End Sub

    ''' <summary>
    ''' This runs on every activation, not only the first, so returning to the form clears Capturado
    ''' and reloads the general fields.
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
            ' Only the contact, phone, email and distributor values pass through sqlEscape.
            ' IdLicencia comes from LicenseCode, while Licencia holds the serial shown in the
            ' form.
            CapturaInfo = New CLS_CapturaCambioV33INFO

            CapturaInfo.RFC = Me.RFCTextEdit.Text
            CapturaInfo.Nombre = Me.NombreTextEdit.Text
            CapturaInfo.NombreContacto = Funciones.sqlEscape(Me.NombreContactoTextEdit.Text)
            CapturaInfo.Telefono = Funciones.sqlEscape(Me.TelefonoTextEdit.Text)
            CapturaInfo.Correo = Funciones.sqlEscape(Me.CorreoTextEdit.Text)
            CapturaInfo.Distribuidor = Funciones.sqlEscape(Me.DistribuidorTextEdit.Text)
            CapturaInfo.IdLicencia = [GLOBAL].CONFIG.LicenseCode
            CapturaInfo.Licencia = Me.LicenciaTextEdit.Text
            CapturaInfo.IdProyecto = Me.IdProyectoTextEdit.Text
            CapturaInfo.Usuario = [GLOBAL].gUsuario.Iniciales
            CapturaInfo.Mensaje = "Cambio a Version CFDI 3.3"

            ' The flag is set before Close so the closing handler does not ask to confirm.
            Capturado = True
            Me.Close()
        End If

    End Sub

    Private Sub xFEC113010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Answering No cancels the close so capture continues, and Yes lets the form close with
        ' Capturado still False.
        If Capturado = False Then
            If MessageBox.Show(String.Format("Para continuar y cambiar la versión (CFDI 3.3) deberá capturar y guardar la información requerida.{0}¿Desea salir sin guardar?{0} Yes: No se guardarán los cambios{0}  No: Continuar con la captura", vbNewLine), "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        End If
    End Sub

End Class
