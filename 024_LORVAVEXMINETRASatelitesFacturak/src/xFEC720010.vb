' A DevExpress form shows the live clock, app version, form name and current user in its bar
' items, and lets the user pick a check hour through an edit/accept toggle that enables the time
' editor in turn. A second timer compares the chosen hour with the clock and pops a message when
' they match to the second. Two private routines download a text file over FTP into an eFactTMP
' folder under the current directory and pass it to a business-layer class that builds database
' tables from it. Both run only when this machine is the configured database server.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.IO
Public Class xFEC720010

    ''' <summary>
    ''' Nombre del formulario
    ''' </summary>
    Public Property FormName() As String
        Get
            ' The caption itself holds the value, so there is no backing field; Load overwrites it
            ' with the form's Name, replacing anything set earlier.
            Return FormNameBarStaticItem.Caption
        End Get
        Set(ByVal Value As String)
            FormNameBarStaticItem.Caption = Value
        End Set
    End Property
    ''' <summary>
    ''' Incializa el formulario
    ''' </summary>
    Private Sub MinetraGeneralBarXtraForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Información general del programa
        VersionBarStaticItem.Caption = Application.ProductVersion
        Me.FormNameBarStaticItem.Caption = Me.Name.ToString
        'Información específica que se carga por forma
        'Nombre de usuario

        'Initial
        hourTimeEdit.Enabled = False
        ' The editor and accept button start disabled; pressing edit turns them on and accept
        ' turns them off again.
        acceptBarLargeButtonItem.Enabled = False

        ' A missing user or an empty name leaves the caption as designed instead of blanking it.
        If LORVAVEX.PROCNASA.[GLOBAL].gUsuario IsNot Nothing Then
            If Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Nombre) Then
                UserNameBarStaticItem.Caption = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Nombre
            End If
        End If
    End Sub
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        horaActualLabelControl.Text = DateTime.Now.ToLongTimeString
        ' DoEvents lets the label repaint even while the UI thread is busy.
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Only hour, minute and second are compared, so the date part of the editor's time is
        ' ignored. With 14:30:05 selected, the message appears only if a tick lands while the
        ' clock reads 14:30:05; ticks more than a second apart can skip it.
        If hourTimeEdit.Time.Hour = Now.Hour Then
            If hourTimeEdit.Time.Minute = Now.Minute Then
                If hourTimeEdit.Time.Second = Now.Second Then
                    MessageBox.Show("Entro")
                End If
            End If
        End If


    End Sub
    Private Sub exitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles exitBarLargeButtonItem.ItemClick

        ' Disposing the form closes it.
        Me.Dispose(True)

    End Sub

    Private Sub editBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles editBarLargeButtonItem.ItemClick
        acceptBarLargeButtonItem.Enabled = True
        hourTimeEdit.Enabled = True
        ' Edit and accept are never enabled together, so the editor can't be reopened while a
        ' change is pending.
        editBarLargeButtonItem.Enabled = False
    End Sub

    Private Sub acceptBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles acceptBarLargeButtonItem.ItemClick
        MessageBox.Show("Hora de verificación grabada.", "Información")
        hourTimeEdit.Enabled = False
        acceptBarLargeButtonItem.Enabled = False
        editBarLargeButtonItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Asigna un mensaje de progreso a la barra de programa
    ''' </summary>
    ''' <param name="Message"></param>
    Public Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        ' DoEvents makes the new caption paint during long work on the UI thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub VerificarFolios()

        Try
            ' The server, user, password and database type come from the shared global config; any
            ' other machine gets a warning and nothing is downloaded.
            If LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL.MachineIsDatabaseServer(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Server, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Username, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Password, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.DbSystem) = True Then

                ' The Finally below resets the cursor on every exit, including the Exit Sub after
                ' a load failure.
                Me.Cursor = Cursors.WaitCursor

                Dim pathTMP As String = System.Environment.CurrentDirectory + "\"
                Dim foldersTMP As String = "eFactTMP\"
                ' For example, a current directory of C:\App gives C:\App\eFactTMP\; the folder is
                ' created only when missing.
                Dim fullPathTMP As String = pathTMP.Trim + foldersTMP.Trim

                If Not Directory.Exists(fullPathTMP) Then
                    Directory.CreateDirectory(fullPathTMP)
                End If

                Dim dirFTP As String = "ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/foliosCFD.txt"
                Dim fileDownload As String = fullPathTMP + "FoliosFCD.txt"

                ' A download failure skips the inner Try and reaches the outer Catch, which
                ' prefixes the method name.
                LORVAVEX.PROCNASA.BusinessLayer.CLS_FTP.DownLoadFile(dirFTP, fileDownload, "", "")
                'Crear base y tablas

                Try
                    Dim obFCD As New CLS_SerieBAL()
                    ' Only the table load is wrapped here, so its errors show the server message
                    ' and end the routine before the success message.
                    obFCD.CreateFoliosSATDatabaseTables(fileDownload)

                Catch ex As Exception
                    MessageBox.Show(String.Format("No fue posible cargar la informacion a SQL. El servidor regresó el siguient error: {0}", ex.Message))
                    Exit Sub
                End Try

                MessageBox.Show("Consulta de Folios del FTP SAT descargados correctamente.")

            Else

                MessageBox.Show("Esta opción solo puede ejecutarse en el servidor de base de datos.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC720010.VerificarFolios: {0}", ex.Message))
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as VerificarFolios with a different file and business class, so edits
    ''' to one usually belong in both.
    ''' </summary>
    Private Sub VerificarSellos()
        Try

            If LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL.MachineIsDatabaseServer(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Server, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Username, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Password, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.DbSystem) = True Then

                Me.Cursor = Cursors.WaitCursor

                Dim pathTMP As String = System.Environment.CurrentDirectory + "\"
                Dim foldersTMP As String = "eFactTMP\"
                Dim fullPathTMP As String = pathTMP.Trim + foldersTMP.Trim

                If Not Directory.Exists(fullPathTMP) Then
                    Directory.CreateDirectory(fullPathTMP)
                End If

                Dim dirFTP As String = "ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/CSD.txt"
                Dim fileDownload As String = fullPathTMP + "CSD.txt"

                LORVAVEX.PROCNASA.BusinessLayer.CLS_FTP.DownLoadFile(dirFTP, fileDownload, "", "")
                'Crear base y tablas

                Try
                    Dim obCSDBAL As New CLS_CertificadoBAL()
                    ' Builds the certificate tables from the downloaded CSD.txt.
                    obCSDBAL.CreateCertfSATDatabaseTables(fileDownload)

                Catch ex As Exception
                    MessageBox.Show(String.Format("No fue posible cargar la informacion a SQL. El servidor regresó el siguient error: {0}", ex.Message))
                    Exit Sub
                End Try

                MessageBox.Show("Consulta de Sellos del FTP SAT descargados correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else

                MessageBox.Show("Esta opción solo puede ser ejecutada desde la misma computadora donde se encuentra el servidor de base de datos.")

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC72001.VerificarSellos: {0}", ex.Message))
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
