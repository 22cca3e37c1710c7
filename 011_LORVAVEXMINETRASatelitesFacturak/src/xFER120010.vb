''' <summary>
''' Emails one existing file as an attachment to the recipients typed into this ribbon form. The
''' caller sets FileName and Email before the form loads. Load copies Email into the text box, and
''' the ribbon button passes FileName and the window caption to SendSimpleMailWithAttachment. That
''' method reads the SMTP settings from the client configuration at send time. After each click the
''' form closes and disposes itself, whether or not the mail went out.
''' </summary>
Public Class xFER120010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Propiedades "


    'FileName
    Dim m_FileName As String

    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal value As String)
            m_FileName = value
        End Set
    End Property

    'Email
    Dim m_Email As String = ""

    Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal value As String)
            m_Email = value
        End Set
    End Property

#End Region

#Region "Form Events"

    Private Sub xFER110012_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Titulo del formulario
            Me.Text = My.Resources.AssemblyName

            'Form name
            FormNameBarStaticItem.Caption = Me.Name


            ' Email is read only here, so it must be set before the form is shown; later changes
            ' to the property never reach the text box.
            EmailTextBox.Text = Me.Email

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally

        End Try
    End Sub

#End Region

#Region "Ribbon Events"

    Private Sub EmailBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EmailBarButtonItem.ItemClick
        'Validamos q podamos ejecutar el evento
        If bEnableEvents Then
            ' Clearing the flag makes further clicks do nothing while the send and its message
            ' boxes are running; Finally turns it back on even when an exception is thrown.
            bEnableEvents = False
            Try
                'Enviamos el mail
                If Me.SendSimpleMailWithAttachment(Me.FileName, Me.Text, "Se envia como archivo adjunto la Factura.") Then
                    MessageBox.Show("Email enviado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("El correo no pudo ser enviado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Closing also follows a failed send, so the user has to reopen the form to retry.
                Me.Close()
                Me.Dispose()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub



#End Region

    ''' <summary>
    ''' Returns True only when the send call does not throw. It returns False on an empty recipient
    ''' list, a send failure, or an invalid file or configuration; the last three show a message
    ''' first.
    ''' </summary>
    Private Function SendSimpleMailWithAttachment(ByVal FileName As String, ByVal Subject As String, ByVal Body As String) As Boolean

        Try
            If Not String.IsNullOrEmpty(FileName) AndAlso System.IO.File.Exists(FileName) Then
                ' The send call takes a list of attachments, so the single file is wrapped in a
                ' one-element array.
                Dim AttachmentDocument As String() = {FileName}

                Dim ClientConfiguration As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                Dim config As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = ClientConfiguration.GetConfig()
                ' A port of zero or less counts as missing configuration and leads to the F5
                ' message through the Catch.
                If Not config Is Nothing AndAlso config.SmtpPort > 0 Then

                    Dim sTo As String = Me.EmailTextBox.Text

                    If Not String.IsNullOrEmpty(sTo) Then

                        Dim aTo As String() = sTo.Split(New Char() {";"c})

                        ' A send failure is shown by the Catch below, which returns False.
                        With config

                            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, .ClientName, aTo, Subject, Body, False, True, AttachmentDocument, config.SmtpSSL)

                        End With

                        Return True
                    End If
                Else
                    Throw New Exception("La configuracion general del módulo no es valida. Complete la configuracion con la tecla F5.")
                End If
            Else
                Throw New Exception("El archivo especificado no es válido.")
            End If

        Catch ex As Exception
            ' No Return follows, so the function yields False after showing the message.
            MessageBox.Show("SendSimpleMailWithAttachment:" & ex.Message)
        End Try
    End Function
End Class
