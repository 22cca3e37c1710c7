' This form lets the user view and save the invoicing interface configuration. On its first
' activation it loads the stored configuration, or a new one if none is stored, and binds the
' editors to its properties. It fills three combo boxes from enum names and gives the connection
' user control the stored database connection for a fixed program and section pair. Saving runs
' EndCurrentEdit, then FormIsValid, then saves the connection and the configuration. Every handler
' except Exit uses the shared bEnableEvents flag to block re-entry, clearing it on entry and
' restoring it in Finally together with the cursor and the status message.
Imports DevExpress.XtraEditors

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase

Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class xFEC640010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Activated fires each time the form regains focus, so bStart limits setup to one run. bStart
    ''' is cleared before the bEnableEvents test and before the Try, so a failed setup is not
    ''' retried on a later activation.
    ''' </summary>
    Private Sub xFEC640010_Activated(sender As Object, e As EventArgs) _
        Handles Me.Activated

        If bStart Then

            bStart = False

            If bEnableEvents Then

                ' While the flag is False, the other handlers in this file ignore clicks, so
                ' nothing can act on a half-built form.
                bEnableEvents = False

                Cursor = Cursors.WaitCursor
                Text = My.Resources.AssemblyName
                Me.StatusMinetraXtraStatusBar.FormName = Name


                Try

                    Me.InitTabPagesControls()

                    Dim oSvcConfig As New CLS_ConfiguracionBAL
                    ' LoadConfiguracionInterfase can return Nothing, and the bindings below need a
                    ' live object. A fresh CLS_ConfiguracionInfo takes its place, and that is what
                    ' gets saved if the user saves.
                    InterfazConfig = oSvcConfig.LoadConfiguracionInterfase

                    If InterfazConfig Is Nothing Then
                        InterfazConfig = New CLS_ConfiguracionInfo
                    End If


                    'databindings
                    Me.SucursalPrefixTextEdit.DataBindings.Add(
                        "Text",
                        Me.InterfazConfig,
                        "SucursalPrefix")

                    ' Each binding pairs an editor property with a property of InterfazConfig by
                    ' name. The values are written back when the binding commits, which
                    ' EndCurrentEdit forces before validation.
                    Me.AutoStartCheckEdit.DataBindings.Add(
                        "Checked",
                        Me.InterfazConfig,
                        "AutoStart")

                    Me.AutomaticSendToMailFacturaCheckEdit.DataBindings.Add(
                        "Checked",
                        Me.InterfazConfig,
                        "AutomaticSendToMailFactura")

                    Me.DefaultMailTextEdit.DataBindings.Add(
                        "Text",
                        Me.InterfazConfig,
                        "DefaultMail")

                    Me.AutomaticSendToPrinterFacturaCheckEdit.DataBindings.Add(
                        "Checked",
                        Me.InterfazConfig,
                        "AutomaticSendToPrinterFactura")

                    Me.PrinterNameFacturaTextEdit.DataBindings.Add(
                        "Text",
                        Me.InterfazConfig,
                        "PrinterNameFacturas")

                    ' Spin edits bind EditValue rather than Text, so the numeric value moves to
                    ' and from NumberOfCopiesFactura, not its text.
                    Me.NumberOfCopiesFacturaSpinEdit.DataBindings.Add(
                        "EditValue",
                        Me.InterfazConfig,
                        "NumberOfCopiesFactura")

                    Me.AutomaticSendToPrinterNotaCheckEdit.DataBindings.Add(
                        "Checked",
                        Me.InterfazConfig,
                        "AutomaticSendToPrinterNota")

                    Me.PrinterNameNotasTextEdit.DataBindings.Add(
                        "Text",
                        Me.InterfazConfig,
                        "PrinterNameNotas")

                    Me.NumberOfCopiesNotasSpinEdit.DataBindings.Add(
                        "EditValue",
                        Me.InterfazConfig,
                        "NumberOfCopiesNotas")

                    Me.InputDirectoryButtonEdit.DataBindings.Add(
                        "Text",
                        Me.InterfazConfig,
                        "InputDirectory")

                    Me.OutputDirectoryButtonEdit.DataBindings.Add(
                        "Text",
                        Me.InterfazConfig,
                        "OutputDirectory")


                    Me.TempDirectoryButtonEdit.DataBindings.Add(
                        "Text",
                        Me.InterfazConfig,
                        "TempDirectory")


                    Me.AutoSaveClientsCheckEdit.DataBindings.Add(
                        "Checked",
                        Me.InterfazConfig,
                        "AutoSaveClients")


                    ' These dependent editors start disabled here whatever the bound check boxes
                    ' hold after loading.
                    Me.DefaultMailTextEdit.Enabled = False
                    Me.PrinterNameFacturaTextEdit.Enabled = False
                    Me.NumberOfCopiesFacturaSpinEdit.Enabled = False
                    Me.PrinterNameNotasTextEdit.Enabled = False
                    Me.NumberOfCopiesNotasSpinEdit.Enabled = False


                    ' Enum.GetNames returns names ordered by underlying value. The combo index
                    ' matches the enum value only while the values run 0, 1, 2 without gaps, and
                    ' the index assignments below and in EndCurrentEdit depend on that.
                    Dim sInterfaseTypes() As String = System.Enum.GetNames(GetType(CLS_ConfiguracionInfo.eInterfaseType))

                    For Each sInterfaseType As String In sInterfaseTypes
                        Me.InterfaseTypeComboBoxEdit.Properties.Items.Add(sInterfaseType)
                    Next


                    Dim sProcessImportTypes() As String = System.Enum.GetNames(GetType(CLS_ConfiguracionInfo.eImportProcess))

                    For Each sProcessImportType As String In sProcessImportTypes
                        Me.ImportProcessComboBoxEdit.Properties.Items.Add(sProcessImportType)
                    Next

                    Dim sFeedBackTypes() As String = System.Enum.GetNames(GetType(CLS_ConfiguracionInfo.eFeedBackProcess))

                    For Each sFeedBackType As String In sFeedBackTypes
                        Me.FeedBackProcessComboBoxEdit.Properties.Items.Add(sFeedBackType)
                    Next


                    ' The combo boxes are not data-bound, so the enum values are copied into
                    ' SelectedIndex here and copied back by hand in EndCurrentEdit. For example, a
                    ' stored value of 2 selects the third name.
                    Me.InterfaseTypeComboBoxEdit.SelectedIndex = InterfazConfig.InterfaseType
                    Me.ImportProcessComboBoxEdit.SelectedIndex = InterfazConfig.ImportProcess
                    Me.FeedBackProcessComboBoxEdit.SelectedIndex = InterfazConfig.FeedBackProcess

                    Dim factory As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                    factory = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection

                    ' The lookup returns Nothing when no connection is stored for this pair, which
                    ' the block below handles.
                    GenericSQLConn = factory.GetEntityObject("WelvoNia", "ProcessFacturas")


                    ' The lookup is keyed by program "WelvoNia" and section
                    ' "ProcessFacturas". When nothing is stored, a new connection carrying the
                    ' same pair is created so the user control always has one to edit.
                    If GenericSQLConn Is Nothing Then
                        GenericSQLConn = New EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
                        GenericSQLConn.ProgramName = "WelvoNia"
                        GenericSQLConn.ProgramSectionName = "ProcessFacturas"
                    End If

                    ' The user control edits this same object. Its Save, called from the save
                    ' handler, persists it.
                    Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ConnectionInfo = GenericSQLConn

                Catch ex As Exception

                    ' Any setup failure is only reported. Finally still restores the flag and the
                    ' cursor, so the form stays usable with whatever was loaded before the error.
                    MessageBox.Show(
                        String.Format("xFEC640010_Activated: {0}", ex.Message))


                Finally

                    Me.SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default

                End Try
            End If
        End If

    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(
        sender As Object,
        e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles ExitBarLargeButtonItem.ItemClick

        ' Closing here leaves DialogResult untouched; only the save path sets it to OK.
        MyBase.Close()

    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(
        sender As Object,
        e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles SaveBarLargeButtonItem.ItemClick


        If bEnableEvents Then

            bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try

                ' EndCurrentEdit must run first because FormIsValid branches on
                ' InterfazConfig.InterfaseType. That property is only updated from the combo box
                ' inside EndCurrentEdit, so skipping the call would validate against the type
                ' chosen before the edit.
                Me.EndCurrentEdit()


                ' A False result has already shown its own message and focused the offending
                ' field, so nothing else happens and the form stays open.
                If Me.FormIsValid Then

                    ' Connection settings are saved only when GenericSQL or XMLQR is the chosen
                    ' type; InterfazConfig is saved for every type.
                    If Me.InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Or Me.InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.XMLQR Then
                        ' The connection is saved before the configuration. If this call throws,
                        ' config.Save is never reached and the form stays open with the error
                        ' shown.
                        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Save()
                    End If


                    Dim config As New CLS_ConfiguracionBAL

                    config.Save(InterfazConfig)

                    MessageBox.Show(
                        "Configuración guardada correctamente.",
                        "Información",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)

                    ' DialogResult is set before Close so that a caller showing this form modally
                    ' can tell a save from a plain exit.
                    MyBase.DialogResult = DialogResult.OK

                    MyBase.Close()


                End If

            Catch ex As Exception

                MessageBox.Show(
                    String.Format("SaveBarLargeButtonItem_ItemClick: {0}",
                                  ex.Message))

            Finally

                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default

            End Try
        End If


    End Sub

    ''' <summary>
    ''' This only tests the connection data currently entered in the user control. It saves nothing
    ''' and does not touch InterfazConfig.
    ''' </summary>
    Private Sub ValidateDatabaseSimpleButton_Click(
        sender As Object, e As EventArgs) _
        Handles ValidateDatabaseSimpleButton.Click


        If bEnableEvents Then

            bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try

                If Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ValidateDatabaseConnection Then

                    MessageBox.Show(
                       "Conexion validada correctamente.",
                       "Información",
                       MessageBoxButtons.OK,
                       MessageBoxIcon.Information)

                Else

                    MessageBox.Show(
                        "No fue posible realizar la conexión con la base de datos especificada.")

                End If

            Catch ex As Exception

                MessageBox.Show(
                    String.Format("ValidateDatabaseSimpleButton_Click: {0}",
                                  ex.Message))

            Finally

                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default

            End Try
        End If

    End Sub

    ''' <summary>
    ''' The flow runs in order: check the control's data, make sure the database exists (creating it
    ''' if the connection check fails), ask before overwriting existing tables, then create the
    ''' tables.
    ''' </summary>
    Private Sub CreateDatabaseSimpleButton_Click(
        sender As Object, e As EventArgs) _
        Handles CreateDatabaseSimpleButton.Click

        If bEnableEvents Then

            bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try
                With Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl

                    If .DataIsValid Then

                        Try

                            ' Any exception from this check, whatever its cause, is taken as the
                            ' signal to try CreateDatabase with the same server, user, password
                            ' and database values.
                            SqlHelper.VerifyDatabaseConnection(
                                .ServerTextEdit.Text, .UserNameTextEdit.Text,
                                .PasswordTextEdit.Text,
                                .DatabaseTextEdit.Text)


                        Catch exdb As Exception

                            If Not Me.CreateDatabase(
                                .ServerTextEdit.Text,
                                .UserNameTextEdit.Text,
                                .PasswordTextEdit.Text, .DatabaseTextEdit.Text) Then

                                ' Exit Sub inside the Try still runs the outer Finally, so the
                                ' flag, the cursor and the status message are restored on every
                                ' early exit.
                                Exit Sub

                            End If

                        End Try

                        Try
                            Dim oInternalBookDB As New CLS_DatabaseConnection

                            ' The connection string is built from the control's ConnectionInfo
                            ' object, while the checks above read its text boxes directly.
                            Dim sCurrentDatabaseConnection As String =
                                oInternalBookDB.GetConnectionString(.ConnectionInfo)


                            ' Only the FacturaEncabezado table is checked. Its presence alone
                            ' triggers the overwrite question, and declining ends the handler
                            ' without changes.
                            If Common.BusinessLayer.CLS_SQL.TableExists(
                                "FacturaEncabezado",
                                sCurrentDatabaseConnection) Then

                                If MessageBox.Show(
                                    "La tabla de encabezado para facturas ya existe. ¿Desea borrarla y crear las tablas de nuevo?",
                                    "Pregunta",
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then

                                    Exit Sub

                                End If

                            End If


                            ' This runs when the header table is missing or when the user answered
                            ' Yes.
                            CLS_InterfaseGenericSQLBAL.CreateDatabaseTables(
                                sCurrentDatabaseConnection)

                            MessageBox.Show(
                                    "Base de datos creada correctamente.",
                                    "Información",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

                        Catch ex As Exception

                            ' This inner Catch reports table-creation failures with their own
                            ' message. The outer Catch only sees errors from the steps before.
                            MessageBox.Show(
                           String.Format("No fue posible crear las tablas para la welvoNia. El servidor regresó el siguient error: {0}", ex.Message))

                        End Try

                    End If
                End With

            Catch ex As Exception

                MessageBox.Show(
                    String.Format("CreateDatabaseSimpleButton_Click: {0}",
                                  ex.Message))

            Finally

                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default

            End Try
        End If

    End Sub


    Private Sub ImportProcessConfigSimpleButton_Click(
        sender As Object, e As EventArgs) _
        Handles ImportProcessConfigSimpleButton.Click

        If bEnableEvents Then

            bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try

                ' The current combo index is used rather than InterfazConfig.ImportProcess, so the
                ' user can configure a newly chosen process before saving. Access_MS, Excel and
                ' Sql_Server have empty cases and do nothing.
                Select Case Me.ImportProcessComboBoxEdit.SelectedIndex

                    Case CLS_ConfiguracionInfo.eImportProcess.Sap

                        Me.PerformSAPConnectionConfigForm()

                    Case CLS_ConfiguracionInfo.eImportProcess.Access_MS

                    Case CLS_ConfiguracionInfo.eImportProcess.Excel

                    Case CLS_ConfiguracionInfo.eImportProcess.Sql_Server

                    Case CLS_ConfiguracionInfo.eImportProcess.AdminPAQ

                        Me.PerformAdminPaqConfigForm()


                    Case CLS_ConfiguracionInfo.eImportProcess.Tactica

                        Me.PerformTacticaConnectionConfigForm()

                    Case CLS_ConfiguracionInfo.eImportProcess.Brarara

                        Me.PerformBrararaConfigForm()

                    Case CLS_ConfiguracionInfo.eImportProcess.XMLQR

                        Me.PerformXMLQRConfigForm()

                    Case CLS_ConfiguracionInfo.eImportProcess.DradaLin

                        Me.PerformDradaLinConfigForm()

                End Select


            Catch ex As Exception

                MessageBox.Show(
                    String.Format("ImportProcessConfigSimpleButton_Click: {0}",
                                  ex.Message))

            Finally

                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default

            End Try
        End If


    End Sub

    ''' <summary>
    ''' One handler serves the input, output and temp directory editors, and sender identifies which
    ''' one was clicked.
    ''' </summary>
    Private Sub InputDirectoryButtonEdit_ButtonClick(
        sender As Object,
        e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) _
        Handles OutputDirectoryButtonEdit.ButtonClick,
                InputDirectoryButtonEdit.ButtonClick,
                TempDirectoryButtonEdit.ButtonClick

        If bEnableEvents Then

            bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try

                Dim oButtonEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)

                ' Setting Text changes only the editor. The value reaches InterfazConfig through
                ' its binding once the edit is committed, for example by EndCurrentEdit on save.
                oButtonEdit.Text = WinForms.Common.Classes.CLS_Directory.SelectPath


            Catch ex As Exception

                MessageBox.Show(
                    String.Format("InputDirectoryButtonEdit_ButtonClick: {0}", ex.Message))

            Finally

                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' This commits the pending binding edits and copies the three combo indexes, which are not
    ''' data-bound, into InterfazConfig.
    ''' </summary>
    Private Sub EndCurrentEdit()

        Try

            Me.SucursalPrefixTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            Me.AutoStartCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            Me.AutomaticSendToMailFacturaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.DefaultMailTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()


            Me.AutomaticSendToPrinterFacturaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.PrinterNameFacturaTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.NumberOfCopiesFacturaSpinEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()


            Me.AutomaticSendToPrinterNotaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.PrinterNameNotasTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.NumberOfCopiesNotasSpinEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

            Me.InputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.OutputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.TempDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            ' With nothing selected, SelectedIndex is -1. Unless an enum member has that value,
            ' InterfaseType then matches none of the types FormIsValid tests, and validation
            ' reaches its final Else branch.
            InterfazConfig.InterfaseType = Me.InterfaseTypeComboBoxEdit.SelectedIndex
            InterfazConfig.ImportProcess = Me.ImportProcessComboBoxEdit.SelectedIndex
            InterfazConfig.FeedBackProcess =
                Me.FeedBackProcessComboBoxEdit.SelectedIndex

        Catch ex As Exception

            ' The error is shown but not rethrown, so the save handler goes on to FormIsValid with
            ' whatever was committed before the failure.
            MessageBox.Show(
                String.Format("EndCurrentEdit: {0}", ex.Message))

        End Try

    End Sub


    ''' <summary>
    ''' The checks run in order and the first failing one shows a message, focuses the field and
    ''' returns False. If an exception is caught, the function ends without a Return, so Visual
    ''' Basic returns the default False.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        Try

            ' The editor text is checked here rather than the bound property, so the check also
            ' works on a value that has not yet been committed.
            If String.IsNullOrEmpty(Me.SucursalPrefixTextEdit.Text) Then

                MessageBox.Show("Debe indicar la clave de la sucursal a utilizar.")
                Me.SucursalPrefixTextEdit.Focus()

                Return False

            ElseIf String.IsNullOrEmpty(Me.TempDirectoryButtonEdit.Text) Then

                MessageBox.Show(
                    "Debe indicar el directorio temporal para la interfaz con archivos.")

                Me.TempDirectoryButtonEdit.Focus()

                Return False

            ElseIf Me.InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Xml Then

                ' The Xml type also needs input and output directories. The temp directory is
                ' already required for every type.
                If String.IsNullOrEmpty(Me.InputDirectoryButtonEdit.Text) Then

                    MessageBox.Show(
                        "Debe indicar el directorio de entrada para la interfaz con archivos.")

                    Me.InputDirectoryButtonEdit.Focus()

                    Return False

                ElseIf String.IsNullOrEmpty(Me.OutputDirectoryButtonEdit.Text) Then

                    MessageBox.Show(
                        "Debe indicar el directorio de salida para la interfaz con archivos.")

                    Me.OutputDirectoryButtonEdit.Focus()

                    Return False

                End If

            ElseIf Me.InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Or InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.XMLQR Then

                ' GenericSQL and XMLQR share this check, matching the types whose connection the
                ' save handler writes.
                If Not Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.DataIsValid Then

                    MessageBox.Show(
                       "Debe completar los datos de la configuración de la interfase Generica con SQL.")

                    Return False

                End If

            ElseIf Me.InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Webservice Then
            Else

                ' This is reached only when the type is none of Xml, GenericSQL, XMLQR or
                ' Webservice. Webservice has an empty branch and passes with no further checks.
                MessageBox.Show("Debe elegir el tipo de interfaz a utilizar.")

                Me.InterfaseTypeComboBoxEdit.Focus()

                Return False

            End If

            ' This is reached when no branch returned False, including the Xml and SQL branches
            ' once their inner checks pass.
            Return True


        Catch ex As Exception

            MessageBox.Show(
                String.Format("FormIsValid: {0}", ex.Message))

        End Try

    End Function

End Class
