' On its first activation this form loads the stored interface configuration, binds the editors to
' it, fills the enum combo boxes and hands a database connection record to the SQL connection
' control. The save button writes the connection (for some interface types) and the configuration,
' then closes the form. The validate button only tests the connection. The handlers share
' InterfazConfig and GenericSQLConn, which Activated creates, so it must run before the other two.
' The bEnableEvents flag stops a handler from starting while another one is running.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Partial Public Class xFEC640110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Property Serializer As Object

    Private Sub xFEC640110_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' bStart is cleared on the first pass, so later activations, such as the form regaining
        ' focus, exit at once. Repeating the setup would add a second DataBindings entry to the
        ' same property, which WinForms rejects with an ArgumentException.
        If bStart Then
            bStart = False
        Else
            Exit Sub
        End If

        ' bEnableEvents is cleared for the whole handler and restored in Finally. Any handler that
        ' fires in the meantime sees False and returns without doing anything.
        If bEnableEvents Then
            bEnableEvents = False
        Else
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        FormNameBarStaticItem.Caption = Name

        Try
            GeneralXtraTabControl.SelectedTabPage = ConfiguracionesXtraTabPage

            Dim oCLS_ConfiguracionBAL As New CLS_ConfiguracionBAL
            InterfazConfig = oCLS_ConfiguracionBAL.LoadConfiguracionInterfase()
            ' With no stored configuration, a default object is created so that every binding
            ' below has a target and Save has something to persist.
            If InterfazConfig Is Nothing Then InterfazConfig = New CLS_ConfiguracionInfo

            ' These simple bindings connect each editor to the property of the same name on
            ' InterfazConfig. Edits reach the object through the binding and are not copied back
            ' by hand.
            SucursalPrefixTextEdit.DataBindings.Add("Text", InterfazConfig, "SucursalPrefix")
            AutoStartCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutoStart")
            AutomaticSendToMailFacturaCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToMailFactura")
            AutomaticSendToMailNotaCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToMailNota")
            DefaultMailTextEdit.DataBindings.Add("Text", InterfazConfig, "DefaultMail")
            AutomaticSendToPrinterFacturaCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToPrinterFactura")
            PrinterNameFacturaTextEdit.DataBindings.Add("Text", InterfazConfig, "PrinterNameFacturas")
            NumberOfCopiesFacturaSpinEdit.DataBindings.Add("EditValue", InterfazConfig, "NumberOfCopiesFactura")

            AttempsSpinEdit.DataBindings.Add("EditValue", InterfazConfig, "Attemps")

            AutomaticSendToPrinterNotaCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToPrinterNota")
            PrinterNameNotasTextEdit.DataBindings.Add("Text", InterfazConfig, "PrinterNameNotas")
            NumberOfCopiesNotasSpinEdit.DataBindings.Add("EditValue", InterfazConfig, "NumberOfCopiesNotas")

            InputDirectoryButtonEdit.DataBindings.Add("Text", InterfazConfig, "InputDirectory")
            OutputDirectoryButtonEdit.DataBindings.Add("Text", InterfazConfig, "OutputDirectory")
            TempDirectoryButtonEdit.DataBindings.Add("Text", InterfazConfig, "TempDirectory")

            AutoSaveClientsCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutoSaveClients")
            AutoSaveProductsCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutoSaveProducts")
            AutoPrintPreInvoiceCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutoPrintPreInvoice")

            AutomaticSendToPrinterPagosCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToPrinterPagos")
            AutomaticSendToMailPagosCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToMailPagos")

            CheckEditPrepago.DataBindings.Add("Checked", InterfazConfig, "SavePrePago")

            ' These editors start disabled whatever the bound check boxes load as.
            DefaultMailTextEdit.Enabled = False
            PrinterNameFacturaTextEdit.Enabled = False
            NumberOfCopiesFacturaSpinEdit.Enabled = False
            PrinterNameNotasTextEdit.Enabled = False
            NumberOfCopiesNotasSpinEdit.Enabled = False

            ' Enum.GetNames returns the names ordered by their underlying values. The lines below
            ' use each enum value directly as a SelectedIndex, so the item order must match. For
            ' example, a stored value of 2 selects the third name, which holds only if the values
            ' run 0, 1, 2 and so on without gaps.
            For Each sItem As String In [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eInterfaseType))
                InterfaseTypeComboBoxEdit.Properties.Items.Add(sItem)
            Next
            For Each sItem As String In [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eImportProcess))
                ImportProcessComboBoxEdit.Properties.Items.Add(sItem)
            Next
            For Each sItem As String In [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eFeedBackProcess))
                FeedBackProcessComboBoxEdit.Properties.Items.Add(sItem)
            Next

            For Each sItem As String In [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eEncodingType))
                ComboBoxEdit1.Properties.Items.Add(sItem)
            Next

            ' Unlike the editors above, the four combo boxes are not data-bound; only their
            ' starting selection comes from InterfazConfig.
            InterfaseTypeComboBoxEdit.SelectedIndex = InterfazConfig.InterfaseType
            ImportProcessComboBoxEdit.SelectedIndex = InterfazConfig.ImportProcess
            FeedBackProcessComboBoxEdit.SelectedIndex = InterfazConfig.FeedBackProcess
            ComboBoxEdit1.SelectedIndex = InterfazConfig.Encoding

            Dim oCLS_DatabaseConnectionBAL As New CLS_DatabaseConnection
            ' The connection record is looked up by program and section name. If none exists, a
            ' new record is created with the same two keys so that a later save files it under
            ' them.
            GenericSQLConn = oCLS_DatabaseConnectionBAL.GetEntityObject("WelvoNia", "ProcessFacturas")
            If GenericSQLConn Is Nothing Then
                GenericSQLConn = New CLS_DatabaseConnectionInfo
                GenericSQLConn.ProgramName = "WelvoNia"
                GenericSQLConn.ProgramSectionName = "ProcessFacturas"
            End If
            ' The control receives this same instance, and both its Save and
            ' ValidateDatabaseConnection work on it.
            InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ConnectionInfo = GenericSQLConn

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC640010_Activated: {0}", ex.Message))
        Finally
            ' These resets run in Finally, so the flag and cursor come back even when loading
            ' throws.
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
        Else
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        Try
            ' This runs before FormIsValid and the saves, which read InterfazConfig.
            EndCurrentEdit()

            If FormIsValid() Then

                ' The connection control is saved only for the GenericSQL and Soldenia interface
                ' types. Any other type stores the configuration alone.
                If InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL OrElse
                    InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Soldenia OrElse
                    InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Then
                    InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Save()
                End If

                Dim oCLS_ConfiguracionBAL As New CLS_ConfiguracionBAL
                oCLS_ConfiguracionBAL.Save(InterfazConfig)
                MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' The form closes with OK only after a valid save. An invalid form stays open and
                ' nothing is written.
                DialogResult = DialogResult.OK
                Close()
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ValidateDatabaseSimpleButton_Click(sender As Object, e As EventArgs) Handles ValidateDatabaseSimpleButton.Click

        If bEnableEvents Then
            bEnableEvents = False
        Else
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        Try
            ' The test uses whatever connection values the control holds now and does not save
            ' them.
            If InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ValidateDatabaseConnection() Then
                MessageBox.Show("Conexion validada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No fue posible realizar la conexión con la base de datos especificada.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("ValidateDatabaseSimpleButton_Click: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
