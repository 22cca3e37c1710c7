' Runs a Windows Forms screen that imports CFDI invoice XML files from a configured folder,
' validates them, records the import and reports the results. On its first activation the form
' loads the general and interface configurations, builds a CLS_ImportCFDBAL and binds the grid to
' that object's ImportCFDXMLTable; if either configuration is missing it closes instead.
' PerformImportProcess then loads the files and validates them, either locally or one row at a
' time through the Facturak web service. It then imports them, optionally notifies suppliers and
' the administrator, and ends the session. Minimizing hides the form to a tray icon, whose menu
' restores or closes it.
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CFDI
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL

Public Class xFEP150010
    ''' <summary>
    ''' Size captured at first activation, so that restoring from the tray brings the form back to
    ''' that size.
    ''' </summary>
    Dim m_size As System.Drawing.Size

    ''' <summary>
    ''' Guards the one-time setup in the Activated handler, because Activated fires every time the
    ''' form regains focus.
    ''' </summary>
    Dim bStart As Boolean = True
    ''' <summary>
    ''' Created only once both configurations are valid; PerformImportProcess and RefreshdtCFDIn
    ''' both read its ImportCFDXMLTable, so they need first activation to have succeeded.
    ''' </summary>
    Dim m_ImportCFDXMLBAL As CLS_ImportCFDBAL
    ''' <summary>
    ''' Used only to send results to suppliers after the import.
    ''' </summary>
    Private m_ImportCFD As CLS_ImportCFD

    ''' <summary>
    ''' Closing the form disposes it, so the form instance cannot be shown again afterwards.
    ''' </summary>
    Private Sub xFEP150010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub

    Private Sub xFEP150010_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            ' The flag is cleared at once, so a later activation never reruns the setup, even if
            ' an exception is raised further down.
            If bStart Then
                bStart = False
                Show()

                bbtnIniciar.Enabled = True
                bbtnDetener.Enabled = False

                m_size = Size
                ' The handler is attached in code rather than with Handles, and only once thanks
                ' to the start flag.
                AddHandler XtraImportCFDGrid1.ValidateFilesGridView.CellValueChanged, AddressOf ValidateFilesGridView_CellValueChanged
                stapVersion.Caption = String.Format("v{0}", My.Application.Info.Version.ToString)
                stapForm.Caption = Name
                stapTime.Caption = Date.Now.ToLongTimeString
                stapProyect.Caption = String.Format("Proyecto: {0}", CONFIG.ProjectName)

                Application.DoEvents()
                Control.CheckForIllegalCrossThreadCalls = False

                DevExpress.Data.CurrencyDataController.DisableThreadingProblemsDetection = True

                m_ImportCFD = New CLS_ImportCFD

                ' Both configurations are stored in globals that PerformImportProcess and the
                ' button handlers read later.
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
                gInterfaseBetaConfig = (New CLS_InterfaseBetaConfigBAL).LoadConfiguration()

                'SI: existe la configuración general y un elemento en la configuración de la interfase entonces continua.
                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 AndAlso _
                    gInterfaseBetaConfig IsNot Nothing AndAlso gInterfaseBetaConfig.Id > 0 Then
                    'Asigna el nombre del modulo al que se van ha grabar los logs.
                    gSystemConfig.ModuleName = My.Resources.AssemblyName

                    ' The import object is fixed to the to-customer direction and given the
                    ' processed folder taken from the interface configuration.
                    m_ImportCFDXMLBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.ToCustomer, gInterfaseBetaConfig.ProcessedPath)

                    ' Binding to the import table means the grid shows rows as they are loaded and
                    ' updated, with RefreshDataSource forcing a repaint during web-service
                    ' validation.
                    Me.XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = m_ImportCFDXMLBAL.ImportCFDXMLTable

                    Me.ImportPathTextEdit.Text = gInterfaseBetaConfig.ImportPath
                    Me.ProcessedPathTextEdit.Text = gInterfaseBetaConfig.ProcessedPath

                    stapInterfase.Caption = "Interfase Beta - Recepción de Facturas"


                    ' Starts the clock shown in the status bar.
                    tmrTime.Enabled = True

                    ' With AutoStart set, the import runs during the first activation, with no
                    ' user action needed.
                    If gInterfaseBetaConfig.AutoStart Then
                        bbtnIniciar.PerformClick()
                    End If
                Else
                    ' Reached when either configuration is null or has an Id of zero or less.
                    MessageBox.Show("Debe completar la configuración inicial y la configuración de la interfase de recepción de facturas.")
                    Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    Private Sub xFEP150010_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
    End Sub

    Private Sub bbtnIniciar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnIniciar.ItemClick
        Try
            ' The start button stays disabled after a run, so a second import needs the form to be
            ' reopened.
            bbtnIniciar.Enabled = False
            'Realiza el proceso de importación.
            PerformImportProcess()
            ' With CloseWhenFinish set, the form is disposed once the import returns, including
            ' when it returned False after showing an error.
            If gInterfaseBetaConfig.CloseWhenFinish Then
                Dispose()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which already disposes the form, before the explicit Dispose.
    ''' </summary>
    Private Sub bbtnSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' Double-clicking the tray icon reuses the open menu item's handler.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        AbrirInterfaseFacturakToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NotifyIcon1_MouseMove(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseMove
        NotifyIcon1.Text = "Interfase @Facturak"
    End Sub

    ''' <summary>
    ''' Reverses the minimize-to-tray handling by showing the form, setting the normal state and
    ''' restoring the saved size.
    ''' </summary>
    Private Sub AbrirInterfaseFacturakToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AbrirInterfaseFacturakToolStripMenuItem.Click
        Show()
        WindowState = FormWindowState.Normal
        Size = m_size
        Activate()
        Focus()
    End Sub

    ''' <summary>
    ''' The tray close item reuses the exit button's logic.
    ''' </summary>
    Private Sub CerrarInterfaseFacturakToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CerrarInterfaseFacturakToolStripMenuItem.Click
        bbtnSalir.PerformClick()
    End Sub

    Private Sub xFEC700010_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Minimizing hides the form and removes it from the taskbar, leaving only the tray icon,
        ' which shows a balloon tip for 3000 ms.
        If WindowState = FormWindowState.Minimized Then
            Me.Hide()
            Me.ShowInTaskbar = False
            WindowState = FormWindowState.Minimized
            NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the status-bar clock on each tick and pumps pending messages.
    ''' </summary>
    Private Sub tmrTime_Tick(sender As Object, e As EventArgs) Handles tmrTime.Tick
        stapTime.Caption = Date.Now.ToLongTimeString
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns True when the whole sequence finishes; if loading, validation or ImportCFDs throws,
    ''' the outer handler shows a message and the function returns the default False.
    ''' </summary>
    Public Function PerformImportProcess() As Boolean
        Try
            'Realiza la prueba de la carga de los archivos.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            End If

            ' Fills ImportCFDXMLTable with the files found in the import folder; every later step
            ' works on that table.
            m_ImportCFDXMLBAL.LoadFilesFromDirectory(gInterfaseBetaConfig.ImportPath)

            ' ValidateXMLforWebService chooses between validating the whole table locally and
            ' sending each row to the web service.
            If Not gGeneralConfig.ValidateXMLforWebService Then
                'Realiza las validaciones correspondientes a los XML cargados en la clase.
                m_ImportCFDXMLBAL.ValidateSATRequirements()
            Else
                Dim objServiceProxy As New CLS_FacturakServiceProxy()
                ' Reads whether the service is active once, before the loop, and reuses that for
                ' every row.
                objServiceProxy.ActiveService = objServiceProxy.FacturakServiceActive()
                For Each dataRow As DataRow In m_ImportCFDXMLBAL.ImportCFDXMLTable.Rows
                    Dim dtCFDInRowBase As DataTable
                    ' Clone copies only the schema, so each file is sent in its own fresh one-row
                    ' table. For example, five loaded files lead to five service calls.
                    dtCFDInRowBase = m_ImportCFDXMLBAL.ImportCFDXMLTable.Clone()
                    Dim dtCFDInRow As DataRow
                    dtCFDInRow = dtCFDInRowBase.NewRow()
                    dtCFDInRow("CreationDate") = dataRow("CreationDate")
                    dtCFDInRow("CFDFileName") = dataRow("CFDFileName")
                    dtCFDInRow("FileName") = dataRow("FileName")
                    dtCFDInRow("CFDStruct") = dataRow("CFDStruct")
                    dtCFDInRow("OriginalString") = dataRow("OriginalString")
                    dtCFDInRow("Certificate") = dataRow("Certificate")
                    dtCFDInRow("Folios") = dataRow("Folios")
                    dtCFDInRow("DigitalSeal") = dataRow("DigitalSeal")
                    dtCFDInRow("BasicContent") = dataRow("BasicContent")
                    dtCFDInRow("IsValid") = dataRow("IsValid")
                    dtCFDInRow("ResultMessage") = dataRow("ResultMessage")
                    dtCFDInRow("Version") = dataRow("Version")
                    dtCFDInRow("Imported") = dataRow("Imported")
                    dtCFDInRow("InvoiceDate") = dataRow("InvoiceDate")
                    dtCFDInRow("EmisorRFC") = dataRow("EmisorRFC")
                    dtCFDInRow("EmisorRazonSocial") = dataRow("EmisorRazonSocial")
                    dtCFDInRow("EmisorEmail") = dataRow("EmisorEmail")
                    dtCFDInRow("ReceptorRFC") = dataRow("ReceptorRFC")
                    dtCFDInRow("ReceptorRazonSocial") = dataRow("ReceptorRazonSocial")
                    dtCFDInRow("Serie") = dataRow("Serie")
                    dtCFDInRow("Folio") = dataRow("Folio")
                    dtCFDInRow("UUID") = dataRow("UUID")
                    dtCFDInRow("TotalAmount") = dataRow("TotalAmount")
                    dtCFDInRow("Currency") = dataRow("Currency")
                    dtCFDInRow("IsResultSent") = dataRow("IsResultSent")
                    dtCFDInRow("IsActive") = dataRow("IsActive")
                    dtCFDInRow("CFDDirection") = dataRow("CFDDirection")
                    dtCFDInRow("CFDXMLString") = dataRow("CFDXMLString")
                    ' CFDXMLString is copied along with the other columns, so the service receives
                    ' the raw XML for that file.
                    dtCFDInRowBase.Rows.Add(dtCFDInRow)
                    'called the WebService Proxy
                    Dim dtCFDIn As DataTable = objServiceProxy.ValidateSATRequirementsWebService(CLS_ComprobanteInfo.eCFDDirection.ToCustomer, Me.ProcessedPathTextEdit.Text, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD.OK, dtCFDInRowBase)
                    ' Merges the service's result back into the bound table by file name, before
                    ' the grid repaint on the next lines.
                    RefreshdtCFDIn(dtCFDIn, CStr(dtCFDInRow("FileName")))
                    Application.DoEvents()
                    Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Next
            End If
            ' An ImportCFDs failure is rethrown to the outer handler, so supplier notices, the
            ' admin email and the session save are all skipped.
            Try
                m_ImportCFDXMLBAL.ImportCFDs()
            Catch ex As Exception
                Throw
            End Try

            Try
                ' Each follow-up step has its own Try, so a failure in the supplier or admin
                ' notices does not stop SaveAndFinishSesion from running last.
                If gInterfaseBetaConfig.SendResultsToSuppliers Then
                    m_ImportCFD.SendResultsToSuppliers(m_ImportCFDXMLBAL.ImportCFDXMLTable)
                End If
            Catch ex As Exception

            End Try

            Try

                If gInterfaseBetaConfig.SendResultEmail Then
                    m_ImportCFDXMLBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                End If

            Catch ex As Exception

            End Try


            Try
                Me.m_ImportCFDXMLBAL.SaveAndFinishSesion()
            Catch ex As Exception

            End Try

            Return True
        Catch ex As System.Exception
            MessageBox.Show(String.Format("PerformImportProcess: {0}", ex.Message))
        End Try
    End Function

    Private Sub RefreshdtCFDIn(dtCFDInRows As DataTable, FileName As String)
        ' Quotes inside the file name are doubled for the Select filter. For example, O'Neil.xml
        ' becomes 'O''Neil.xml', which keeps the filter expression valid.
        For Each cfdInrow As DataRow In m_ImportCFDXMLBAL.ImportCFDXMLTable.Select(String.Format("Filename = '{0}'", Replace(FileName, "'", "''")))
            ' Only the first row of the service's result is read, and it is copied into every
            ' matching row; CreationDate, CFDFileName, FileName and CFDXMLString are left as
            ' loaded.
            cfdInrow("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
            cfdInrow("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
            cfdInrow("Certificate") = dtCFDInRows.Rows(0)("Certificate")
            cfdInrow("Folios") = dtCFDInRows.Rows(0)("Folios")
            cfdInrow("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
            cfdInrow("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
            cfdInrow("IsValid") = dtCFDInRows.Rows(0)("IsValid")
            cfdInrow("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
            cfdInrow("Version") = dtCFDInRows.Rows(0)("Version")
            cfdInrow("Imported") = dtCFDInRows.Rows(0)("Imported")
            cfdInrow("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
            cfdInrow("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
            cfdInrow("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
            cfdInrow("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
            cfdInrow("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
            cfdInrow("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
            cfdInrow("Serie") = dtCFDInRows.Rows(0)("Serie")
            cfdInrow("Folio") = dtCFDInRows.Rows(0)("Folio")
            cfdInrow("UUID") = dtCFDInRows.Rows(0)("UUID")
            cfdInrow("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
            cfdInrow("Currency") = dtCFDInRows.Rows(0)("Currency")
            cfdInrow("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
            cfdInrow("IsActive") = dtCFDInRows.Rows(0)("IsActive")
            cfdInrow("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
        Next
    End Sub

    ''' <summary>
    ''' Returns True when the grid is empty, without sending anything; otherwise it returns True
    ''' only after both exports and the email succeed.
    ''' </summary>
    Private Function SendReportToAdministrator() As Boolean
        Try
            'Revisa que el grid tenga al menos un archivo validado, el número de archivos validados
            'dependera de la configuración que se tenga sobre si solo se validan archivos correctos o si se validan
            'también archivos erroneos.
            If Me.XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                ' Files are written under the process's current directory, so the location depends
                ' on where the program was started.
                Dim TMPDirectory = System.IO.Path.Combine(Environment.CurrentDirectory, "eFactTMP\")
                ' Now is read separately for each file name, so the two timestamps can differ if a
                ' second passes between the two calls.
                Dim XLSTempFileName = System.IO.Path.Combine(TMPDirectory, String.Format("ImportResult_{0}.xls", Format(Now, "yyyyMMddHHmmss")))
                Dim HTMLTempFileName = System.IO.Path.Combine(TMPDirectory, String.Format("ImportResult_{0}.html", Format(Now, "yyyyMMddHHmmss")))

                'Exporta los datos del DataGrid con el resultado de la importación al formato Microsoft Excel.
                Me.XtraImportCFDGrid1.ValidateFilesGridView.BestFitColumns()

                CLS_Excel.ExportDx2ExcelFile(Me.XtraImportCFDGrid1.ValidatedFilesGridControl, XLSTempFileName)

                'Exporta los datos del DataGrid con el resultado de la importación al formato HTML.
                Me.XtraImportCFDGrid1.ValidatedFilesGridControl.ExportToHtml(HTMLTempFileName)

                ' A continuación envia un correo electronico con el resultados de la importación.
                Dim objECFG As New CLS_ClientConfiguration()
                ' SMTP settings come from the client configuration, not the interface
                ' configuration.
                Dim estuderConfiguration As CLS_EstuderConfigurationInfo = objECFG.GetConfig
                Dim atachedFiles As New List(Of String)
                atachedFiles.Add(XLSTempFileName)
                atachedFiles.Add(HTMLTempFileName)
                ' The recipient list holds a single address produced by AES256_Decrypt; SmtpLogin
                ' is passed both as the login and in the next parameter slot.
                CLS_Email.SendEmailMessage(estuderConfiguration.SmtpServer, _
                                    estuderConfiguration.SmtpPort, _
                                    estuderConfiguration.SmtpLogin, _
                                    estuderConfiguration.SmtpPass, _
                                    estuderConfiguration.SmtpLogin, _
                                    String.Format("Facturak - Recepcion de Facturas."), _
                                    (New String() {CLS_Encryption.AES256_Decrypt("aql3XewK4ZoaTJ+CcMVk3OyxKPJK59XVUD8gRbC8nj4=")}).ToList, _
                                    "Resultado de la importación", _
                                    "A continuación se envia el documento adjunto que contiene el resultado de la importacion.", _
                                    False, _
                                    False, _
                                    atachedFiles, estuderConfiguration.SmtpSSL)
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("SendReportToAdministrator: {0}", ex.Message))
        End Try
    End Function

    'Al cambiar de estado un archivo en el directorio de entrada,
    'genera una vista nueva del GridView para que el usuario vea en vivo
    'los cambios en el grid.
    Private Sub ValidateFilesGridView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)
        ' Fires for every edited cell, because the handler was attached to the grid view during
        ' first activation.
        Me.XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
    End Sub

End Class
