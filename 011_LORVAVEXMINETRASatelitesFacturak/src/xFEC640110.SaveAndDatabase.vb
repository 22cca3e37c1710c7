' Provides the save and database handlers of a configuration form. On its first activation the
' form loads the interface configuration object, binds the editors to its properties and fills the
' combo boxes from enum names. It also loads a stored database connection record and hands it to
' the SQL connection user control. The Save button persists that connection for database-based
' interface types, then saves the configuration and closes the form with OK. The other two buttons
' validate the connection or create the database and its tables. Every handler shares the
' bEnableEvents guard and wait cursor, and restores both in Finally.
Imports LORVAVEX.MINETRA.WinForms.eBookPresentationExtentions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DatabaseSchema
Imports LORVAVEX.MINETRA.WinForms
Imports System.Text
Imports DevExpress.XtraReports
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Core
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Informes
Imports DevExpress.XtraRichEdit.Model
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Partial Public Class xFEC640110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Evento para disparar la acccion inicial al activar el formulario
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub xFEC640110_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires every time the form regains focus, so bStart limits this setup to the
        ' first activation. Running it again would add the same control bindings a second time and
        ' fill the combo lists with duplicate items.
        If bStart Then
            bStart = False
            ' bEnableEvents is cleared while work is in progress so that the other handlers
            ' guarded by the same flag ignore clicks until the Finally block sets it back to True.
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Name
                Try
                    'Mostramos el tab de las configuraciones
                    GeneralXtraTabControl.SelectedTabPage = ConfiguracionesXtraTabPage

                    '***********************************************************************************************************************
                    'Cargamos las configuraciones de la interfase
                    '***********************************************************************************************************************
                    Dim oCLS_ConfiguracionBAL As New CLS_ConfiguracionBAL

                    ' The loaded object is kept in InterfazConfig and shared with the Save
                    ' handler, which persists that same instance.
                    InterfazConfig = oCLS_ConfiguracionBAL.LoadConfiguracionInterfase

                    ' When no stored configuration is returned, a fresh default object is used so
                    ' the bindings below always have a non-null data source.
                    If InterfazConfig Is Nothing Then
                        InterfazConfig = New CLS_ConfiguracionInfo
                    End If

                    ' Each binding links an editor property to the InterfazConfig property named
                    ' in the third argument. The Save handler later saves this same object, so
                    ' values are exchanged through the bindings rather than copied by hand.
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

                    ' These editors start disabled regardless of the values the related check
                    ' boxes load with.
                    DefaultMailTextEdit.Enabled = False
                    PrinterNameFacturaTextEdit.Enabled = False
                    NumberOfCopiesFacturaSpinEdit.Enabled = False
                    PrinterNameNotasTextEdit.Enabled = False
                    NumberOfCopiesNotasSpinEdit.Enabled = False

                    'Llenamos los datos en los combos
                    Dim aMetodos As String()

                    ' Enum.GetNames returns names ordered by their underlying values. The
                    ' SelectedIndex assignments below therefore pick the right item only when the
                    ' enum values run 0, 1, 2 and so on without gaps. For example, a value of 2
                    ' selects the third name.
                    aMetodos = [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eInterfaseType))

                    For Each sMetodo As String In aMetodos
                        InterfaseTypeComboBoxEdit.Properties.Items.Add(sMetodo)
                    Next

                    aMetodos = [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eImportProcess))

                    For Each sMetodo As String In aMetodos
                        ImportProcessComboBoxEdit.Properties.Items.Add(sMetodo)
                    Next

                    aMetodos = [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eFeedBackProcess))

                    For Each sMetodo As String In aMetodos
                        FeedBackProcessComboBoxEdit.Properties.Items.Add(sMetodo)
                    Next

                    aMetodos = [Enum].GetNames(GetType(CLS_ConfiguracionInfo.eEncodingType))

                    For Each sMetodo As String In aMetodos
                        ' ComboBoxEdit1 lists the encoding enum names, and its selection comes
                        ' from InterfazConfig.Encoding.
                        ComboBoxEdit1.Properties.Items.Add(sMetodo)
                    Next

                    'Desplegamos los datos en los ComboBoxes
                    InterfaseTypeComboBoxEdit.SelectedIndex = InterfazConfig.InterfaseType
                    ' The combos are filled and selected here but not data-bound, unlike the
                    ' editors above.
                    ImportProcessComboBoxEdit.SelectedIndex = InterfazConfig.ImportProcess
                    FeedBackProcessComboBoxEdit.SelectedIndex = InterfazConfig.FeedBackProcess

                    'Default
                    ComboBoxEdit1.SelectedIndex = InterfazConfig.Encoding

                    '**********************************************************
                    'Aqui cargamos la conexion para la consulta de los pagos
                    '**********************************************************
                    Dim oCLS_DatabaseConnectionBAL As New CLS_DatabaseConnection
                    ' The pair "WelvoNia"/"ProcessFacturas" is the key for the payment-query
                    ' connection.
                    GenericSQLConn = oCLS_DatabaseConnectionBAL.GetEntityObject("WelvoNia", "ProcessFacturas")

                    ' If no stored record matches the key, a new connection object is created
                    ' carrying the same program and section names that were looked up, so the
                    ' control still edits an object under that key.
                    If GenericSQLConn Is Nothing Then
                        GenericSQLConn = New CLS_DatabaseConnectionInfo
                        GenericSQLConn.ProgramName = "WelvoNia"
                        GenericSQLConn.ProgramSectionName = "ProcessFacturas"
                    End If

                    ' The user control works on this GenericSQLConn instance, and the save,
                    ' validate and create handlers reach the connection only through the control.
                    InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ConnectionInfo = GenericSQLConn

                Catch ex As Exception
                    ' A failure part-way leaves the form open with whatever bindings and items
                    ' were already added, and bStart stays False, so the setup is not retried on
                    ' the next activation.
                    MessageBox.Show(String.Format("xFEC640010_Activated: {0}", ex.Message))
                Finally
                    ' This runs whether or not the setup succeeded, clearing the program message
                    ' and restoring the guard flag and cursor.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evento dispara la acccion para guardar la configuarcion capturada
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                EndCurrentEdit()

                ' When validation fails nothing is saved and the form stays open.
                If FormIsValid() Then
                    '***********************************************************************************************************************
                    'Guardamos las configuraciones del SQL
                    '***********************************************************************************************************************
                    If InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Database OrElse InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.DatabaseStoredProcedures OrElse InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Then
                        ' The connection is saved only for the Database, DatabaseStoredProcedures
                        ' and GenericSQL interface types. With any other type the connection
                        ' settings edited in the control are not written.
                        InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Save()
                    End If

                    '***********************************************************************************************************************
                    'Guardardamos las configuraciones de la interfase
                    '***********************************************************************************************************************
                    Dim oCLS_ConfiguracionBAL As New CLS_ConfiguracionBAL

                    ' The configuration is saved after the connection. If the connection save
                    ' throws, the Catch below reports the error, the configuration is not saved
                    ' and the form stays open.
                    oCLS_ConfiguracionBAL.Save(InterfazConfig)

                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting DialogResult before Close lets a caller that showed this form as a
                    ' dialog see OK only after both saves completed without an exception.
                    DialogResult = Windows.Forms.DialogResult.OK
                    Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Evento para validar la conexión al SQL
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ValidateDatabaseSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidateDatabaseSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The control's validation result decides which message appears. An exception from
                ' the check is instead reported by the Catch with the handler name as prefix.
                If InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ValidateDatabaseConnection Then
                    MessageBox.Show("Conexion validada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No fue posible realizar la conexión con la base de datos especificada.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateDatabaseSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Evento para crear las tablas de la base de datos
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">This parameter is not used!</param>
    ''' <remarks></remarks>
    Private Sub CreateDatabaseSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CreateDatabaseSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                With InterfaseCtrL_SQLDatabaseConnectionXtraUserControl
                    ' If the control reports invalid data, the handler does nothing further here
                    ' and simply restores the guard and cursor.
                    If .DataIsValid() Then

                        Try
                            'Verificamos si existe la base de datos solicitada
                            SqlHelper.VerifyDatabaseConnection(.ServerTextEdit.Text, .UserNameTextEdit.Text, .PasswordTextEdit.Text, .DatabaseTextEdit.Text)
                        Catch ex As Exception
                            'Aqui intentamos crear la base de datos
                            If Not CreateDatabase(.ServerTextEdit.Text, .UserNameTextEdit.Text, .PasswordTextEdit.Text, .DatabaseTextEdit.Text) Then
                                ' Any exception from the verification is treated as a missing
                                ' database, and creation is attempted. If CreateDatabase returns
                                ' False, Exit Sub leaves at once, but the outer Finally still
                                ' runs, so bEnableEvents and the cursor are restored.
                                Exit Sub
                            End If
                        End Try

                        Try
                            Dim ToDatabase As CLS_DatabaseConnection = New CLS_DatabaseConnection
                            ' The connection string comes from the control's ConnectionInfo
                            ' object, while the existence check and creation above use the text
                            ' box values directly.
                            Dim sCadenaConexion As String = ToDatabase.GetConnectionString(.ConnectionInfo)

                            'Crear las tablas de connect
                            If CLS_SQL.TableExists("FacturaEncabezado", sCadenaConexion) Then
                                ' Only the FacturaEncabezado table is checked. Answering No exits
                                ' before any table is touched, again through the outer Finally,
                                ' and Yes goes on to CreateDatabaseTables.
                                If MessageBox.Show("La tabla de encabezado para facturas ya existe. ¿Desea borrarla y crear las tablas de nuevo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                                    Exit Sub
                                End If
                            End If

                            ' Errors while building the connection string, checking the table or
                            ' creating the tables are caught by the inner Catch below. The message
                            ' shown there includes the server's error text.
                            CLS_InterfaseGenericSQLBAL.CreateDatabaseTables(sCadenaConexion)

                            MessageBox.Show("Base de datos creada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Catch ex As Exception
                            MessageBox.Show($"No fue posible crear las tablas para la welvoNia. El servidor regresó el siguient error: {ex.Message}")
                        End Try
                    End If
                End With
            Catch ex As Exception
                ' This outer Catch receives exceptions raised outside the two inner Try blocks,
                ' such as from DataIsValid or from CreateDatabase inside the first Catch.
                MessageBox.Show($"CreateDatabaseSimpleButton_Click: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

End Class
