' Shows a grid of SAT public certificates loaded through CLS_CertificadoBAL, with bar buttons to
' search, export to Excel, preview printing, re-download from the SAT site and close. The shared
' flag bEnableEvents guards against reentry: each guarded handler runs only while it is True, sets
' it False during its work and restores it in Finally. On first load, if the certificate table is
' missing, the load routine re-enables the flag just long enough to click the update button in
' code, then fills the grid. Status text goes through SetProgramMessage, which pumps window
' messages so the caption repaints mid-operation.
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Public Class xFEC230210

#Region "Public Properties"
    ''' <summary>
    ''' Holds no value of its own; reading and writing both go straight to the caption of the status
    ''' bar item.
    ''' </summary>
    Public Property FormName() As String
        Set(ByVal Value As String)
            FormNameBarStaticItem.Caption = Value
        End Set
        Get
            Return FormNameBarStaticItem.Caption
        End Get
    End Property

#End Region
    Private Sub MinetraGeneralBarXtraForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The body runs only while bStart is True and clears it at once, so later Load events skip
        ' it unless something sets it back.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                Try
                    ' Showing the form before the slow work lets the status captions below appear
                    ' on screen.
                    Me.Show()
                    VersionBarStaticItem.Caption = Application.ProductVersion
                    If gUsuario IsNot Nothing AndAlso Not String.IsNullOrEmpty(gUsuario.Nombre) Then
                        UserNameBarStaticItem.Caption = gUsuario.Nombre
                        ProgramMessageBarStaticItem.Caption = ""
                    End If
                    SetProgramMessage("Descargando la lista de certificados públicos del SAT...")

                    Dim cer = New CLS_CertificadoBAL()
                    If Not cer.SatCertificateTableExists() Then
                        ' The update handler does nothing unless bEnableEvents is True, so it is
                        ' turned on for the programmatic click. It is set back to False afterwards
                        ' because that handler's Finally sets it True, and the rest of the load
                        ' must stay guarded.
                        bEnableEvents = True
                        UpdateBarLargeButtonItem.PerformClick()
                        bEnableEvents = False
                    End If


                    SetProgramMessage("Obteniendo la tabla de certificados...")
                    ' Runs whether the download succeeded, was declined or was refused on a
                    ' non-server machine; anything thrown here is reported by the Catch below.
                    GridControlCertificados.DataSource = cer.GetCertificadosSATTable()
                Catch ex As Exception
                    MessageBox.Show(String.Format("MinetraGeneralBarXtraForm_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub FilterBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles FilterBarLargeButtonItem.ItemClick
        ' Not guarded by bEnableEvents, so it works even while another operation is in progress.
        GridView1.ShowFindPanel()
    End Sub

    Private Sub ExportExcelBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportExcelBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Exportando los datos a excel...")
                ' Exports the grid control as it currently stands, so the result depends on what
                ' the grid is showing.
                CLS_Excel.ExportAndOpenExcelFile(GridControlCertificados)
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintPreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Preparando la vista preeliminar...")
                GridControlCertificados.ShowPrintPreview()

            Catch ex As Exception
                MessageBox.Show(String.Format("PrintPreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub UpdateBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles UpdateBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The download is offered only when the configured connection shows this machine
                ' is the database server; on any other machine it stops with a message.
                If CLS_SQL.MachineIsDatabaseServer(CONFIG.Server, CONFIG.Username, CONFIG.Password, CONFIG.DbSystem) Then
                    If MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Sellos Digitales dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor
                        SetProgramMessage("Descargando los certificados del sitio del SAT. Espere un momento por favor...")
                        Dim cer = New CLS_CertificadoBAL()
                        ' A success message appears only when the download returns True; a False
                        ' result shows nothing.
                        If cer.DownloadCertificatesFromSAT() Then
                            MessageBox.Show("Consulta de Sellos del FTP SAT descargados correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    MessageBox.Show("Esta opción solo puede ser ejecutada desde la misma computadora donde se encuentra el servidor de base de datos.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    Public Sub SetProgramMessage(Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        ' DoEvents processes pending window messages so the new caption paints before the blocking
        ' work that follows. Clicks handled in the meantime by guarded handlers are ignored
        ' because bEnableEvents is False.
        Application.DoEvents()
    End Sub
End Class
