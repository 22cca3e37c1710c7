' Runs the receipt of incoming invoices in a window that, on its first activation, loads the
' general and interface configuration, binds the grid to the import table of a CLS_ImportCFDBAL
' and may start the import at once. An import run loads files from the import path, validates them
' either in one local call or file by file through a web service proxy, and merges each service
' result back into the bound table. It then imports into the database, optionally sends
' acknowledgements, and saves the session. Minimizing hides the window behind the tray icon, and
' the tray menu restores it at its saved size. PerformImportProcess needs the setup in Activated
' to have run, since that is where m_ImportCFDXMLBAL and gInterfaseBetaConfig are set.
Imports System.IO

Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.MOD_General

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes


Public Class xFEP150010

    ''' <summary>
    ''' Closing disposes the form at once, so it cannot be shown again. Tray minimizing therefore
    ''' uses Hide rather than Close.
    ''' </summary>
    Private Sub xFEP150010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub

#Region " variables locales "

    ''' <summary>
    ''' Window size captured on first activation and reapplied when the form is restored from the
    ''' tray.
    ''' </summary>
    Private m_size As Drawing.Size

#End Region

#Region " Propiedades "
#End Region

#Region " Constructor "

    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag limits the setup to the
    ''' first activation.
    ''' </summary>
    Private bStart As Boolean = True

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

    Private Sub xFEP150010_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            If bStart Then
                ' The flag is cleared before Show and PerformClick, which can raise Activated
                ' again, so the setup does not re-enter itself.
                bStart = False

                Show()

                bbtnIniciar.Enabled = True
                bbtnDetener.Enabled = False

                m_size = Size
                ' Attached inside the run-once block so the handler is added a single time. A
                ' second attachment would advance more than one row per edit.
                AddHandler XtraImportCFDGrid1.ValidateFilesGridView.CellValueChanged, AddressOf ValidateFilesGridView_CellValueChanged

                '...despliega el estado de la aplicación 
                stapVersion.Caption = String.Format("v{0}", My.Application.Info.Version.ToString)
                stapForm.Caption = Name
                stapTime.Caption = DateTime.Now.ToLongTimeString()
                stapProyect.Caption = String.Format("Proyecto: {0}", CONFIG.ProjectName)

                '...permite que se relacizen tareas en background 
                Application.DoEvents()

                'Cross-Threading... acceso entre los hilos 
                Control.CheckForIllegalCrossThreadCalls = False
                ' Together with the line above, this turns off the cross-thread checks of both
                ' WinForms and DevExpress for the whole application.
                DevExpress.Data.CurrencyDataController.DisableThreadingProblemsDetection = True

                ' Kept for SendResultsToSuppliers at the end of PerformImportProcess.
                m_ImportCFD = New CLS_ImportCFD()


                '...cargar los datos de configuración de la aplicación 
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion
                gInterfaseBetaConfig = (New CLS_InterfaseBetaConfigBAL).LoadConfiguration

                ' Both configurations must load with a positive Id. An Id of 0 counts as not
                ' configured, and the form then shows a message and closes.
                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 AndAlso
                    gInterfaseBetaConfig IsNot Nothing AndAlso gInterfaseBetaConfig.Id > 0 Then

                    gSystemConfig.ModuleName = My.Resources.AssemblyName

                    ' The business object works on received invoices and is given the processed
                    ' path. Its table is bound to the grid on the next line, so rows it loads or
                    ' changes show up there.
                    m_ImportCFDXMLBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, gInterfaseBetaConfig.ProcessedPath)

                    XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = m_ImportCFDXMLBAL.ImportCFDXMLTable

                    ImportPathTextEdit.Text = gInterfaseBetaConfig.ImportPath

                    ProcessedPathTextEdit.Text = gInterfaseBetaConfig.ProcessedPath

                    stapInterfase.Caption = "Interfase Beta - Recepción de Facturas"

                    ' Starts the clock on the status bar; tmrTime_Tick refreshes it.
                    tmrTime.Enabled = True

                    '...activar el inicio automático
                    If gInterfaseBetaConfig.AutoStart Then
                        ' PerformClick raises ItemClick, so an auto-start runs the whole import
                        ' synchronously inside this handler. This can include disposing the form
                        ' when CloseWhenFinish is set.
                        bbtnIniciar.PerformClick()
                    End If
                Else
                    MessageBox.Show("Debe completar la configuración inicial y la configuración de la interfase de recepción de facturas.")
                    ' Close raises FormClosing, which disposes the form.
                    Close()
                End If
            End If
        Catch ex As Exception
            ' A setup error is only reported, and the form stays open with whatever part of the
            ' setup completed.
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    Private Sub xFEP150010_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    End Sub

    Private Sub bbtnIniciar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        Try
            ' Start is enabled only during the one-time setup, so each session of the form runs
            ' the import once through this button.
            bbtnIniciar.Enabled = False

            ' The Boolean result is not checked here. On failure PerformImportProcess has already
            ' shown its own message.
            PerformImportProcess()

            '...opción de cerrar la ventana cuando finalice el proceso
            If gInterfaseBetaConfig.CloseWhenFinish Then
                ' Disposing right after the run closes the window as soon as the import finishes.
                Dispose()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    Private Sub bbtnSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Close()
        ' Close already disposes through FormClosing; this call follows it.
        Dispose()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' A double-click on the tray icon reuses the restore handler of the tray menu.
        AbrirInterfaseFacturakToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NotifyIcon1_MouseMove(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseMove
        NotifyIcon1.Text = "Interfase @Facturak"
    End Sub

    Private Sub AbrirInterfaseFacturakToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AbrirInterfaseFacturakToolStripMenuItem.Click
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        ' Restores the size saved at first activation after the window has been minimized.
        Me.Size = m_size
        Me.Activate()
        Me.Focus()
    End Sub

    Private Sub CerrarInterfaseFacturakToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CerrarInterfaseFacturakToolStripMenuItem.Click
        bbtnSalir.PerformClick()
    End Sub

    Private Sub xFEC700010_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Minimizing hides the form and removes it from the taskbar, leaving only the tray icon
        ' and a balloon tip shown for 3000 ms.
        If Me.WindowState = FormWindowState.Minimized Then
            Hide()
            Me.ShowInTaskbar = False
            ' The state stays Minimized while hidden; the restore handler sets Normal explicitly.
            Me.WindowState = FormWindowState.Minimized

            NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub

    Private Sub tmrTime_Tick(sender As Object, e As EventArgs) Handles tmrTime.Tick
        stapTime.Caption = DateTime.Now.ToLongTimeString()
        ' Lets pending UI messages run on each tick, including during the long import loop.
        Application.DoEvents()
    End Sub

    Dim m_ImportCFDXMLBAL As CLS_ImportCFDBAL
    Dim m_ImportCFD As CLS_ImportCFD

    ''' <summary>
    ''' Returns True once the import and the later steps have run. If loading, validation or
    ''' ImportCFDs throws, it shows the message and returns the Boolean default, False. Errors in
    ''' the notification and save steps are caught and ignored.
    ''' </summary>
    Public Function PerformImportProcess() As Boolean
        Try
            '...se obtienen los datos de la configuración general del sistema
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            m_ImportCFDXMLBAL.LoadFilesFromDirectory(gInterfaseBetaConfig.ImportPath)

            '...determinar si el sistema esta configurado para enviar validar los CFDs a través del web service
            If Not gGeneralConfig.ValidateXMLforWebService Then
                m_ImportCFDXMLBAL.ValidateSATRequirements()
            Else
                Dim m_Service As New CLS_FacturakServiceProxy

                Dim dtResult As DataTable

                m_Service.ActiveService = m_Service.FacturakServiceActive()

                For Each rowCFDFiles As DataRow In m_ImportCFDXMLBAL.ImportCFDXMLTable.Rows

                    ' Clone copies only the schema, so each service call receives a table holding
                    ' exactly one row.
                    Dim dtCFDInRows As DataTable = m_ImportCFDXMLBAL.ImportCFDXMLTable.Clone
                    Dim ImportCFDdtrow As DataRow = dtCFDInRows.NewRow

                    ' The column names must exist in the schema of ImportCFDXMLTable, or the row
                    ' indexer throws. CFDXMLString is sent here but is not copied back by
                    ' RefreshdtCFDIn.
                    ImportCFDdtrow("CreationDate") = rowCFDFiles("CreationDate")
                    ImportCFDdtrow("CFDFileName") = rowCFDFiles("CFDFileName")
                    ImportCFDdtrow("FileName") = rowCFDFiles("FileName")
                    ImportCFDdtrow("CFDStruct") = rowCFDFiles("CFDStruct")
                    ImportCFDdtrow("OriginalString") = rowCFDFiles("OriginalString")
                    ImportCFDdtrow("Certificate") = rowCFDFiles("Certificate")
                    ImportCFDdtrow("Folios") = rowCFDFiles("Folios")
                    ImportCFDdtrow("DigitalSeal") = rowCFDFiles("DigitalSeal")
                    ImportCFDdtrow("BasicContent") = rowCFDFiles("BasicContent")
                    ImportCFDdtrow("IsValid") = rowCFDFiles("IsValid")
                    ImportCFDdtrow("ResultMessage") = rowCFDFiles("ResultMessage")
                    ImportCFDdtrow("Version") = rowCFDFiles("Version")
                    ImportCFDdtrow("Imported") = rowCFDFiles("Imported")
                    ImportCFDdtrow("InvoiceDate") = rowCFDFiles("InvoiceDate")
                    ImportCFDdtrow("EmisorRFC") = rowCFDFiles("EmisorRFC")
                    ImportCFDdtrow("EmisorRazonSocial") = rowCFDFiles("EmisorRazonSocial")
                    ImportCFDdtrow("EmisorEmail") = rowCFDFiles("EmisorEmail")
                    ImportCFDdtrow("ReceptorRFC") = rowCFDFiles("ReceptorRFC")
                    ImportCFDdtrow("ReceptorRazonSocial") = rowCFDFiles("ReceptorRazonSocial")
                    ImportCFDdtrow("Serie") = rowCFDFiles("Serie")
                    ImportCFDdtrow("Folio") = rowCFDFiles("Folio")
                    ImportCFDdtrow("UUID") = rowCFDFiles("UUID")
                    ImportCFDdtrow("TotalAmount") = rowCFDFiles("TotalAmount")
                    ImportCFDdtrow("Currency") = rowCFDFiles("Currency")
                    ImportCFDdtrow("IsResultSent") = rowCFDFiles("IsResultSent")
                    ImportCFDdtrow("IsActive") = rowCFDFiles("IsActive")
                    ImportCFDdtrow("CFDDirection") = rowCFDFiles("CFDDirection")
                    ImportCFDdtrow("CFDXMLString") = rowCFDFiles("CFDXMLString")

                    dtCFDInRows.Rows.Add(ImportCFDdtrow)


                    '...enviar los CFDIn al servicio de validación
                    dtResult = m_Service.ValidateSATRequirementsWebService(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, ProcessedPathTextEdit.Text, FacturakService.eImportStatusCFD.Pendientes, dtCFDInRows)

                    ' Merges the service result into the bound table, matched by the file name of
                    ' the row just sent.
                    RefreshdtCFDIn(dtResult, CType(ImportCFDdtrow("FileName"), String))

                    ' Lets the grid repaint between files.
                    Application.DoEvents()

                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Next
            End If

            '...Importar los datos de los documentos hacia la base de datos
            Try
                ' A rethrow sends import errors to the outer catch, which skips the
                ' acknowledgements and SaveAndFinishSesion and returns False.
                m_ImportCFDXMLBAL.ImportCFDs()
            Catch ex As Exception
                Throw
            End Try

            '...enviar acuse a proveedores
            Try
                ' Errors from the supplier acknowledgements are swallowed so the admin email and
                ' the session save still run.
                If gInterfaseBetaConfig.SendResultsToSuppliers Then
                    m_ImportCFD.SendResultsToSuppliers(m_ImportCFDXMLBAL.ImportCFDXMLTable)
                End If
            Catch ex As Exception

            End Try

            '...enviar acuse al administrador
            Try
                If gInterfaseBetaConfig.SendResultEmail Then
                    m_ImportCFDXMLBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                End If
            Catch ex As Exception

            End Try

            '...guardar los datos del proceso
            Try
                ' Save errors are ignored, and the function still returns True.
                m_ImportCFDXMLBAL.SaveAndFinishSesion()
            Catch ex As Exception

            End Try

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformImportProcess: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Finds every table row whose Filename equals the given name, doubling quotes for the filter:
    ''' a name such as O'Neil.xml becomes 'O''Neil.xml'. Each match takes the values of the first
    ''' result row, so an empty result throws on Rows(0), and duplicate file names all get the same
    ''' values.
    ''' </summary>
    Private Sub RefreshdtCFDIn(dtCFDInRows As DataTable, FileName As String)
        Dim rows As DataRow() = m_ImportCFDXMLBAL.ImportCFDXMLTable.Select(String.Format("Filename = '{0}'", Replace(FileName, "'", "''")))

        For Each row As DataRow In rows
            row("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
            row("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
            row("Certificate") = dtCFDInRows.Rows(0)("Certificate")
            row("Folios") = dtCFDInRows.Rows(0)("Folios")
            row("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
            row("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
            row("IsValid") = dtCFDInRows.Rows(0)("IsValid")
            row("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
            row("Version") = dtCFDInRows.Rows(0)("Version")
            row("Imported") = dtCFDInRows.Rows(0)("Imported")
            row("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
            row("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
            row("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
            row("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
            row("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
            row("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
            row("Serie") = dtCFDInRows.Rows(0)("Serie")
            row("Folio") = dtCFDInRows.Rows(0)("Folio")
            row("UUID") = dtCFDInRows.Rows(0)("UUID")
            row("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
            row("Currency") = dtCFDInRows.Rows(0)("Currency")
            row("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
            row("IsActive") = dtCFDInRows.Rows(0)("IsActive")
            row("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
        Next
    End Sub
    ''' <summary>
    ''' Only when the grid has rows, exports it to Excel and HTML under eFactTMP in the current
    ''' directory and emails both files as attachments. With no rows it returns True without
    ''' sending.
    ''' </summary>
    Private Function SendReportToAdministrator() As Boolean
        Try
            If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                Dim TMPFolder As String = Path.Combine(Environment.CurrentDirectory, "eFactTMP\")

                ' Format(Now) is evaluated separately for each file name. The two 14-digit stamps
                ' match unless the clock passes a second between the calls.
                Dim FileNameExcel = Path.Combine(TMPFolder, String.Format("ImportResult_{0}.xls", Format(Now, "yyyyMMddHHmmss")))

                Dim FileNameHTML = Path.Combine(TMPFolder, String.Format("ImportResult_{0}.html", Format(Now, "yyyyMMddHHmmss")))

                ' Sizes the columns to their content before both exports.
                XtraImportCFDGrid1.ValidateFilesGridView.BestFitColumns()

                WinForms.Common.Classes.CLS_Excel.ExportDx2ExcelFile(XtraImportCFDGrid1.ValidatedFilesGridControl, FileNameExcel)

                XtraImportCFDGrid1.ValidatedFilesGridControl.ExportToHtml(FileNameHTML)

                ' SMTP server, port, credentials and SSL flag come from the client configuration.
                Dim estuderConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()

                Dim lstArchivosAdjuntos As New List(Of String)
                lstArchivosAdjuntos.Add(FileNameExcel)
                lstArchivosAdjuntos.Add(FileNameHTML)

                With estuderConfig
                    ' The SMTP login serves as both the credential and the sender address. The
                    ' single recipient is obtained through AES256_Decrypt.
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(
                            .SmtpServer,
                            .SmtpPort,
                            .SmtpLogin,
                            .SmtpPass,
                            .SmtpLogin,
                            "Facturak - Recepcion de Facturas.",
                            New List(Of String) From {LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_ADMIN_EMAIL_PLACEHOLDER")},
                            "Resultado de la importación",
                            "A continuación se envia el documento adjunto que contiene el resultado de la importacion.",
                             False, False, lstArchivosAdjuntos, .SmtpSSL)
                End With
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("SendReportToAdministrator: {0}", ex.Message))
        End Try
    End Function

    Private Sub ValidateFilesGridView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)
        ' Each edited cell moves focus to the next row of the view.
        XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
    End Sub
End Class
