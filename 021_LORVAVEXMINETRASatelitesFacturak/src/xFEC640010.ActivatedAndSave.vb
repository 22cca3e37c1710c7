' Edits and stores the configuration for this interface. On first activation it loads the
' configuration object, or a new one if none comes back, binds the editors to its properties, and
' fills the three combo boxes from enum names. It then selects each combo item from the stored
' enum value and hands a database connection record to the SQL connection user control. Save
' commits pending edits through EndCurrentEdit, checks FormIsValid, stores the connection for the
' two SQL-based interface types, stores the configuration and closes with OK. Every handler uses
' bEnableEvents as a busy flag and restores it and the cursor in Finally.
Imports DevExpress.XtraEditors

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfase

Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Partial Public Class xFEC640010
    Inherits WinForms.MinetraGeneralXtraForm

#Region "   Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Form setup must happen only once, after the designer has built the controls, so it runs on
    ''' the first Activated event rather than in the constructor.
    ''' </summary>
    Private Sub xFEC640010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' bStart is cleared at once so later activations, such as returning from a message box or
        ' child form, skip this block. Adding a second binding to the same control property
        ' throws.
        If Me.bStart Then
            Me.bStart = False
            ' While the flag is False, every other handler guarded by it ignores clicks, and
            ' Finally sets it back to True even when setup fails.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Cursor = Cursors.WaitCursor

                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Me.Name

                Try
                    'Initialize TabPages... UI Controls
                    InitTabPagesControls()

                    'Cargando la configuración de la interfase
                    Dim oCLS_ConfiguracionBAL As New CLS_ConfiguracionBAL
                    ' If the loader returns Nothing, a new info object takes its place, so the
                    ' bindings below always have a data source.
                    InterfazConfig = oCLS_ConfiguracionBAL.LoadConfiguracionInterfase()
                    If (InterfazConfig Is Nothing) Then
                        InterfazConfig = New CLS_ConfiguracionInfo
                    End If

                    'Create bind controls with member variables...
                    SucursalPrefixTextEdit.DataBindings.Add("Text", InterfazConfig, "SucursalPrefix")

                    ' Each binding pairs a control property with an InterfazConfig property named
                    ' by string. A name the info object lacks throws here, jumps to the Catch, and
                    ' leaves the rest of the bindings and combo setup undone.
                    AutoStartCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutoStart")

                    AutomaticSendToMailFacturaCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToMailFactura")
                    DefaultMailTextEdit.DataBindings.Add("Text", InterfazConfig, "DefaultMail")

                    AutomaticSendToPrinterFacturaCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToPrinterFactura")
                    PrinterNameFacturaTextEdit.DataBindings.Add("Text", InterfazConfig, "PrinterNameFacturas")
                    NumberOfCopiesFacturaSpinEdit.DataBindings.Add("EditValue", InterfazConfig, "NumberOfCopiesFactura")

                    AutomaticSendToPrinterNotaCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutomaticSendToPrinterNota")
                    PrinterNameNotasTextEdit.DataBindings.Add("Text", InterfazConfig, "PrinterNameNotas")
                    NumberOfCopiesNotasSpinEdit.DataBindings.Add("EditValue", InterfazConfig, "NumberOfCopiesNotas")

                    InputDirectoryButtonEdit.DataBindings.Add("Text", InterfazConfig, "InputDirectory")
                    OutputDirectoryButtonEdit.DataBindings.Add("Text", InterfazConfig, "OutputDirectory")
                    TempDirectoryButtonEdit.DataBindings.Add("Text", InterfazConfig, "TempDirectory")

                    AutoSaveClientsCheckEdit.DataBindings.Add("Checked", InterfazConfig, "AutoSaveClients")

                    ' These dependent fields start disabled whatever the loaded check-box values
                    ' are.
                    DefaultMailTextEdit.Enabled = False
                    PrinterNameFacturaTextEdit.Enabled = False
                    NumberOfCopiesFacturaSpinEdit.Enabled = False

                    PrinterNameNotasTextEdit.Enabled = False
                    NumberOfCopiesNotasSpinEdit.Enabled = False

                    'Configuring simple edit...
                    For Each sItem As String In [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eInterfaseType))
                        ' [Enum].GetNames returns names ordered by their underlying values. Item
                        ' index equals enum value only when the values run 0, 1, 2 and so on; with
                        ' values 0, 1, 2, item 1 is the name for value 1.
                        InterfaseTypeComboBoxEdit.Properties.Items.Add(sItem)
                    Next

                    For Each sItem As String In [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eImportProcess))
                        ImportProcessComboBoxEdit.Properties.Items.Add(sItem)
                    Next

                    For Each SItem As String In [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eFeedBackProcess))
                        FeedBackProcessComboBoxEdit.Properties.Items.Add(SItem)
                    Next

                    ' The stored enum values are used directly as item indexes, and EndCurrentEdit
                    ' copies SelectedIndex back. Both directions depend on the index-equals-value
                    ' ordering above.
                    InterfaseTypeComboBoxEdit.SelectedIndex = InterfazConfig.InterfaseType
                    ImportProcessComboBoxEdit.SelectedIndex = InterfazConfig.ImportProcess
                    FeedBackProcessComboBoxEdit.SelectedIndex = InterfazConfig.FeedBackProcess

                    ' The local variable has the same name as the form field, so the unqualified
                    ' GenericSQLConn here is the lookup object, while Me.GenericSQLConn is the
                    ' field that gets the result.
                    Dim GenericSQLConn As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection()
                    ' Looks up the connection stored under the WelvoNia / ProcessFacturas
                    ' pair.
                    Me.GenericSQLConn = GenericSQLConn.GetEntityObject("WelvoNia", "ProcessFacturas")
                    ' When no stored record exists, a new one is built with the same program and
                    ' section names used for the lookup.
                    If (Me.GenericSQLConn Is Nothing) Then
                        Me.GenericSQLConn = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo()
                        Me.GenericSQLConn.ProgramName = "WelvoNia"
                        Me.GenericSQLConn.ProgramSectionName = "ProcessFacturas"
                    End If

                    ' The user control works on this object, so its later Save and
                    ' ValidateDatabaseConnection calls use these connection settings.
                    Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ConnectionInfo = Me.GenericSQLConn

                Catch ex As Exception
                    ' Any setup failure is shown with the handler name as a prefix. The form stays
                    ' open with whatever was bound before the error.
                    MessageBox.Show(String.Format("xFEC640010_Activated: {0}", ex.Message))
                Finally
                    SetProgramMessage("")

                    Me.bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes without committing edits or saving.
    ''' </summary>
    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Save runs in a fixed order: commit edits, validate, save the connection, save the
    ''' configuration, then close.
    ''' </summary>
    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                'End current edit ...
                EndCurrentEdit()

                ' When validation fails, nothing is saved and the form stays open. No message is
                ' shown from here.
                If (FormIsValid()) Then
                    'Save particular datasources...
                    If (InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Or InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Soldenia) Then
                        ' Only GenericSQL and Soldenia store the connection record. Other
                        ' interface types leave it untouched.
                        InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Save()
                    End If

                    'All the checks were passed so save the configuration of the interfase
                    Dim oCLS_ConfiguracionBAL = New CLS_ConfiguracionBAL()
                    ' If the connection save above throws, execution goes to the Catch before this
                    ' line, so the configuration is not saved and the form stays open.
                    oCLS_ConfiguracionBAL.Save(InterfazConfig)

                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    'Si es así podemos cerrar la interfase...
                    DialogResult = System.Windows.Forms.DialogResult.OK
                    ' Setting DialogResult to OK lets a caller that used ShowDialog tell a
                    ' completed save apart from Exit.
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")

                Me.bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ValidateDatabaseSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidateDatabaseSimpleButton.Click
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                ' A False result and a thrown exception give different messages: the plain failure
                ' text versus the handler-prefixed exception text.
                If (InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ValidateDatabaseConnection()) Then
                    MessageBox.Show("Conexion validada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No fue posible realizar la conexión con la base de datos especificada.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateDatabaseSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")

                Me.bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CreateDatabaseSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateDatabaseSimpleButton.Click
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                With InterfaseCtrL_SQLDatabaseConnectionXtraUserControl
                    ' When the user control reports invalid data, the click does nothing and shows
                    ' no message.
                    If .DataIsValid Then
                        'Validate database connection
                        Try
                            ' The check uses the current text box values. Any exception here is
                            ' treated as "database not there yet" and leads to CreateDatabase with
                            ' the same four values.
                            PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(.ServerTextEdit.Text, .UserNameTextEdit.Text,
                                                                                   .PasswordTextEdit.Text, .DatabaseTextEdit.Text)
                        Catch ex As Exception
                            'This is the first time the database and the tables are created so is needed to create the database
                            If Not (CreateDatabase(.ServerTextEdit.Text, .UserNameTextEdit.Text, .PasswordTextEdit.Text, .DatabaseTextEdit.Text)) Then
                                ' Return inside the Try still runs the outer Finally, so the busy
                                ' flag and cursor are restored.
                                Return
                            End If
                        End Try

                        'Creating database tables
                        Try
                            ' The tables are created through a connection string built from the
                            ' ConnectionInfo object, not from the text boxes used in the steps
                            ' above.
                            Dim sConnectionString As String = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection).GetConnectionString(.ConnectionInfo)

                            ' FacturaEncabezado is the marker for an earlier run. Answering No
                            ' cancels before CreateDatabaseTables runs, and Yes continues into it.
                            If (TableExists("FacturaEncabezado", sConnectionString)) Then
                                If (MessageBox.Show("La tabla de encabezado para facturas ya existe. ¿Desea borrarla y crear las tablas de nuevo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then
                                    Return
                                End If

                            End If

                            CLS_InterfaseGenericSQLBAL.CreateDatabaseTables(sConnectionString)
                            MessageBox.Show("Base de datos creada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Catch ex As Exception
                            ' Table-creation errors are caught here with their own text, so the
                            ' outer Catch only sees failures from other steps.
                            MessageBox.Show(
                                String.Format("No fue posible crear las tablas para la welvoNia. El servidor regresó el siguient error: {0}",
                                              ex.Message))
                        End Try
                    End If
                End With
            Catch ex As Exception
                MessageBox.Show(String.Format("CreateDatabaseSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")

                Me.bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the settings form for the selected import process. The selected index is compared with
    ''' enum values, which relies on the same index-to-value ordering used when the items were
    ''' filled.
    ''' </summary>
    Private Sub ImportProcessConfigSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportProcessConfigSimpleButton.Click
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                ' Select Case runs only the first matching Case. An index that matches no Case, or
                ' the None entry, does nothing.
                Select Case ImportProcessComboBoxEdit.SelectedIndex
                    Case CLS_ConfiguracionInfo.eImportProcess.SAPB1_To_Facturak
                        PerformSAPConnectionConfigForm()

                    Case CLS_ConfiguracionInfo.eImportProcess.None
                    Case CLS_ConfiguracionInfo.eImportProcess.None
                    Case CLS_ConfiguracionInfo.eImportProcess.None
                    Case CLS_ConfiguracionInfo.eImportProcess.DBFContpaqAdminPaq_To_Facturak
                        PerformAdminPaqConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.Tactica_To_Facturak
                        PerformTacticaConnectionConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.AccessBrarara_To_Facturak
                        PerformBrararaConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.XMLOperaQR_To_Facturak
                        PerformXMLQRConfigForm()

                    Case CLS_ConfiguracionInfo.eImportProcess.DradaLins_To_Facturak
                        PerformDradaLinConfigForm()

                End Select
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")

                Me.bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all three directory editors, and sender identifies which editor was
    ''' clicked.
    ''' </summary>
    Private Sub InputDirectoryButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles InputDirectoryButtonEdit.ButtonClick,
        OutputDirectoryButtonEdit.ButtonClick,
        TempDirectoryButtonEdit.ButtonClick

        If (Me.bEnableEvents) Then
            Me.bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                ' The chosen path only goes into the editor's Text. It reaches InterfazConfig
                ' through the binding on validation or in EndCurrentEdit.
                TryCast(sender, DevExpress.XtraEditors.ButtonEdit).Text = CLS_Directory.SelectPath()
            Catch ex As Exception
                ' The message prefix is the same for all three editors.
                MessageBox.Show(String.Format("InputDirectoryButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")

                Me.bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Commits each bound editor's pending value into InterfazConfig and copies the three combo
    ''' indexes, which are not data-bound. Save calls it before FormIsValid.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            'Aquí se invoca a la función EndCurrentEdit que finaliza la edición de cada control
            SucursalPrefixTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            AutoStartCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            AutomaticSendToMailFacturaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            DefaultMailTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            AutomaticSendToPrinterFacturaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            PrinterNameFacturaTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            NumberOfCopiesFacturaSpinEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

            AutomaticSendToPrinterNotaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            PrinterNameNotasTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            NumberOfCopiesNotasSpinEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

            InputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            OutputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            TempDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            ' The combo boxes are filled by hand rather than bound, so their SelectedIndex values
            ' are written to the enum properties here. With the ordering described above, index 2
            ' stores enum value 2.
            InterfazConfig.InterfaseType = InterfaseTypeComboBoxEdit.SelectedIndex
            InterfazConfig.ImportProcess = ImportProcessComboBoxEdit.SelectedIndex
            InterfazConfig.FeedBackProcess = FeedBackProcessComboBoxEdit.SelectedIndex

        Catch ex As Exception
            ' The exception is shown and swallowed, so Save goes on to FormIsValid with whatever
            ' values were committed before the failure.
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub
End Class
