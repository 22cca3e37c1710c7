' Lets the user email a file as an attachment. The caller sets FileName and Email before the form
' loads, and Load copies Email into the editable address box. The toolbar button then sends the
' file, using SMTP settings read from the client configuration. A missing file, bad configuration
' or send error becomes a False result after a message box. The click handler reports success or
' failure, then closes and disposes the form.
Imports System.IO
Imports LORVAVEX.MINETRA.WinForms.Controls

Public Class xFER120010
    Private m_FileName As String
    Private m_Email As String = ""
    ''' <summary>
    ''' Path of the attachment; it is only checked for existence at send time.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(value As String)
            m_FileName = value
        End Set
    End Property
    Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(value As String)
            m_Email = value
        End Set
    End Property
    Private Sub xFER110012_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = My.Resources.AssemblyName
            FormNameBarStaticItem.Caption = Name

            ' Load runs once, so Email must be assigned before the form is shown; later changes to
            ' Email do not reach the box.
            EmailTextBox.Text = Email

        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            Return
        End Try
    End Sub

  Private Sub EmailBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EmailBarButtonItem.ItemClick
    ' The flag is cleared while sending so a repeated click is ignored; Finally restores it on
    ' every path.
    If bEnableEvents Then
      bEnableEvents = False
      Try

        ' The subject is the form caption, which Load sets from the assembly name resource.
        If SendSimpleMailWithAttachment(FileName, Me.Text, "Se envia como archivo adjunto la Factura.") = True Then
          Call MessageBox.Show("Email enviado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
          Call MessageBox.Show("El correo no pudo ser enviado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' The form closes on both True and False; only an exception caught below leaves it open,
        ' through Exit Sub.
        Me.Close()
        Me.Dispose()

      Catch ex As Exception
        MessageBox.Show(ex.Message)
        Exit Sub
      Finally
        SetProgramMessage("")
        Cursor = Cursors.Default
        bEnableEvents = True
      End Try
    End If
  End Sub
  Private Function SendSimpleMailWithAttachment(ByVal FileName As String, ByVal Subject As String, ByVal Body As String) As Boolean
    Try
      If Not String.IsNullOrEmpty(FileName) AndAlso System.IO.File.Exists(FileName) Then
        Dim arrFiles() As String = {FileName}
        Dim GConfigBL = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
        Dim gconfig = GConfigBL.GetConfig

        If Not (gconfig Is Nothing) AndAlso gconfig.SmtpPort > 0 Then
          Dim EmailDestination As String = EmailTextBox.Text
          ' An empty address leaves with the default False and no message here, so the user sees
          ' only the failure message.
          If String.IsNullOrEmpty(EmailDestination) Then Exit Function
          ' For example, "a@x;b@y" gives two recipients.
          Dim arrEmailDestination() As String = EmailDestination.Split(";"c)
          ' A send failure is shown by the Catch below, which returns False.
          With gconfig
            ' SmtpLogin serves both as the login and as the sender address, with ClientName as the
            ' sender name.
            LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, .ClientName, arrEmailDestination, Subject, Body, False, True, arrFiles, gconfig.SmtpSSL)
          End With
          Return True
        Else
          Throw New Exception("La configuracion general del módulo no es valida. Complete la configuracion con la tecla F5.")
        End If
      Else
        Throw New Exception("El archivo especificado no es válido.")
      End If
    Catch ex As Exception
      ' Send, configuration and file errors end here and the function returns False, so the user
      ' sees this message and then the failure message.
      MessageBox.Show("SendSimpleMailWithAttachment:" + ex.Message)
    End Try
  End Function

End Class
