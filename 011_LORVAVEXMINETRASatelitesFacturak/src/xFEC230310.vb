' A form that, on a timer tick, runs a single pass that downloads digital seals and then folios
' from the SAT site, but only when the machine is the database server, reporting progress through
' status bar captions. When an SMTP server is configured, it emails a success notice after the
' downloads or an error notice if anything throws. The bEnableEvents flag keeps the work from
' re-entering while it runs. Whatever the outcome, the form disposes and closes itself afterwards,
' so each opening performs the process at most once.
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors

Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_Utilerias
Imports LORVAVEX.PROCNASA.[GLOBAL]



Public Class xFEC230310
    Inherits MinetraBaseXtraForm1

    ''' <summary>
    ''' Reads and writes the status bar caption directly, with no backing field, so the name shown
    ''' and the value returned are always the same.
    ''' </summary>
    Public Property FormName As String
        Get
            Return FormNameBarStaticItem.Caption
        End Get
        Set(strvalor As String)
            FormNameBarStaticItem.Caption = strvalor
        End Set
    End Property

    ''' <summary>
    ''' The user caption is set only when gUsuario exists and has a non-empty name; otherwise it
    ''' keeps its designer value.
    ''' </summary>
    Private Sub MinetraGeneralBarXtraForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        VersionBarStaticItem.Caption = Application.ProductVersion
        If Not gUsuario Is Nothing Then
            If Not String.IsNullOrEmpty(gUsuario.Nombre) Then
                UserNameBarStaticItem.Caption = gUsuario.Nombre
            End If
        End If
    End Sub
    'Descripcion=Establece el mensaje del programa que se muestra en el frame de mensajes del programa (Barra inferior de status o mensajes)
    Public Sub SetProgramMessage(Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        ' DoEvents lets the new caption repaint at once, because the downloads run on the UI
        ' thread and would otherwise block the redraw.
        Application.DoEvents()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The flag is cleared before any DoEvents call, so a tick processed while the work is
        ' running finds it False and skips the body.
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The configuration is read before the Try so the Catch block can still see the SMTP
            ' settings.
            Dim oClientConfiguration As New CLS_ClientConfiguration()
            Dim oEstuderConfig As CLS_EstuderConfigurationInfo = oClientConfiguration.GetConfig
            Try
                Application.DoEvents()
                ' On a machine that is not the server, only a warning is shown and no email is
                ' sent, but the Finally block still closes the form.
                If MachineIsDatabaseServer(CONFIG.Server, CONFIG.Username, CONFIG.Password, CONFIG.DbSystem) = True Then
                    Cursor = System.Windows.Forms.Cursors.WaitCursor
                    SetProgramMessage("Descargando sellos digitales del sitio del SAT. Espere un momento por favor...")
                    Dim oBALCT As New CLS_CertificadoBAL
                    ' A False result leaves the label unchanged and raises nothing, so the run
                    ' still continues on to the folios.
                    If oBALCT.DownloadCertificatesFromSAT() = True Then
                        LabelControlSellos.Text = "Consulta de Sellos Digitales del FTP SAT descargados correctamente."
                    End If

                    ' The folio download runs whatever the seal result was; only an exception from
                    ' the seal step would stop it.
                    SetProgramMessage("Descargando folios del sitio del SAT. Espere un momento por favor...")
                    Dim oBALSerie As New CLS_SerieBAL()
                    If oBALSerie.DownloadFoliosFromSAT() = True Then
                        LabelControlFolios.Text = "Consulta de Folios del FTP SAT descargados correctamente."
                    End If

                    ' The notice is sent only when an SMTP server name is configured; its other
                    ' settings are passed through unchecked.
                    If String.IsNullOrEmpty(oEstuderConfig.SmtpServer) = False Then
                        Dim iAux As Integer = CLS_Email.SendEmailMessage(oEstuderConfig.SmtpServer,
                                                                                     oEstuderConfig.SmtpPort,
                                                                                     oEstuderConfig.SmtpLogin,
                                                                                     oEstuderConfig.SmtpPass,
                                                                                     CLS_Encryption.AES256_Decrypt(""),
                                                                                     CLS_Encryption.AES256_Decrypt(""),
                                                                                     CLS_Encryption.AES256_Decrypt(""),
                                                                                     "Proceso de Descarga de Sellos y Folios Correcto",
                                                                                     String.Format("Proceso hecho el {0} con éxito.", Now()),
                                                                                     False,
                                                                                     True)
                    End If


                Else
                    MessageBox.Show("Esta opción solo puede ejecutarse en el servidor de base de datos.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    'Se sale por que esta opcion es solo para el server.
                End If

            Catch er As Exception
                ' Any exception from either download or from the success email lands here, so the
                ' error message in the body shows which step failed.
                If String.IsNullOrEmpty(oEstuderConfig.SmtpServer) = False Then
                    Dim Files() As String = {}
                    Dim iAux As Integer = CLS_Email.SendEmailMessage(oEstuderConfig.SmtpServer,
                                                     oEstuderConfig.SmtpPort,
                                                     oEstuderConfig.SmtpLogin,
                                                     oEstuderConfig.SmtpPass,
                                                     CLS_Encryption.AES256_Decrypt(""),
                                                     CLS_Encryption.AES256_Decrypt(""),
                                                     CLS_Encryption.AES256_Decrypt(""),
                                                     "Proceso de Descarga de Sellos y Folios con Error",
                                                     String.Format("Proceso realizado el {0} con el siguiente error: {1}.", Now(), er.Message),
                                                     False,
                                                     True)

                End If
            Finally
                ' This runs on every path: it clears the status message, re-enables the flag,
                ' restores the cursor and closes the form.
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
                Dispose()
                Close()
            End Try
        End If
    End Sub
End Class
