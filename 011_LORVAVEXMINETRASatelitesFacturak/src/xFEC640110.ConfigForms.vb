' Handles the events of a configuration form. Its buttons use the index chosen in a combo box to
' open a dialog for the selected import or feedback process: either a connection editor or a
' configuration-book editor. Other handlers pick directories, enable printer and mail fields from
' check boxes, and verify the SQL invoice tables against the configured CFDI version. Each button
' handler uses the shared bEnableEvents flag as a reentrancy guard, showing a wait cursor while it
' runs and restoring both in Finally. EndCurrentEdit commits bound values and copies combo
' selections into InterfazConfig, and FormIsValid reads them from there, so EndCurrentEdit must
' run first.
Option Strict On

Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL
Imports LORVAVEX.MINETRA.CoreFoundation.Enums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Partial Public Class xFEC640110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Opens the setup dialog for the import process selected in ImportProcessComboBoxEdit;
    ''' handlers that run while bEnableEvents is False return at once.
    ''' </summary>
    Private Sub ImportProcessConfigSimpleButton_Click(sender As Object, e As EventArgs) Handles ImportProcessConfigSimpleButton.Click

        If bEnableEvents Then

            ' The flag is cleared before any work, so a click or nested event raised while a
            ' dialog is open falls through the outer If instead of running the handler a second
            ' time.
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                ' The combo's SelectedIndex is compared directly with eImportProcess values, so
                ' the item order in the combo must match the enum's numeric order: index n opens
                ' the dialog for the member whose value is n. An index with no matching Case,
                ' including -1 when nothing is selected, does nothing.
                Select Case ImportProcessComboBoxEdit.SelectedIndex
                    Case CLS_ConfiguracionInfo.eImportProcess.SAPB1
                        PerformSAPConnectionConfigForm()
                    ' ACTIPO, DAINO and ELITE match here but run no statements, so selecting them
                    ' leaves the form unchanged apart from the Finally steps.
                    Case CLS_ConfiguracionInfo.eImportProcess.ACTIPO

                    Case CLS_ConfiguracionInfo.eImportProcess.DAINO

                    Case CLS_ConfiguracionInfo.eImportProcess.ELITE

                    Case CLS_ConfiguracionInfo.eImportProcess.AdminPaq
                        PerformAdminPaqConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.Tactica
                        PerformTacticaConnectionConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.InterfaseBrarara
                        PerformBrararaConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.InterfaseXMLQR
                        PerformXMLQRConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.InterfaseDradaLin
                        PerformDradaLinConfigForm()
                    Case CLS_ConfiguracionInfo.eImportProcess.ProcentradoStoreProcedure
                        PerformStoreProcedureConfigForm()
                End Select

            Catch ex As Exception

                MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))

            Finally

                ' Finally runs on success, on a caught exception and on an index that matched
                ' nothing, so the guard flag and cursor are always restored.
                SetProgramMessage()
                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' A single handler serves the input, output and temp directory editors; the editor whose
    ''' button was pressed arrives as sender, and the selected path is written back into that same
    ''' editor.
    ''' </summary>
    Private Sub InputDirectoryButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) _
        Handles InputDirectoryButtonEdit.ButtonClick, OutputDirectoryButtonEdit.ButtonClick, TempDirectoryButtonEdit.ButtonClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                ' The Handles clause attaches only ButtonEdit controls, so the cast yields the
                ' pressed editor; if it were Nothing, the next line would throw and the Catch
                ' would report it.
                Dim bEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)

                ' Assigning Text updates the editor's data binding, and EndCurrentEdit later
                ' commits it for the three directory settings.
                bEdit.Text = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()


            Catch ex As Exception

                MessageBox.Show(String.Format("InputDirectoryButtonEdit_ButtonClick: {0}", ex.Message))

            Finally

                SetProgramMessage()
                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Dispatches on FeedBackProcessComboBoxEdit in the same way as the import button; the combo
    ''' order must follow the eFeedBackProcess numbering, and other indexes do nothing.
    ''' </summary>
    Private Sub FeedBackProcessSimpleButton1_Click(sender As Object, e As EventArgs) Handles FeedBackProcessSimpleButton1.Click

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                Select Case FeedBackProcessComboBoxEdit.SelectedIndex
                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Fenrero
                        PerformFacturakToFenrero_ConfigForm()
                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_MSDynamicsGP
                        PerformMsDynamicsGPConnectionConfigForm()
                End Select


            Catch ex As Exception
                MessageBox.Show(String.Format("FeedBackProcessSimpleButton1_Click: {0}", ex.Message))
            Finally
                SetProgramMessage()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub


    ''' <summary>
    ''' The printer name and copy count are editable only while the check box state is exactly
    ''' Checked; Unchecked and Indeterminate both disable them.
    ''' </summary>
    Private Sub AutomaticSendToPrinterFacturaCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticSendToPrinterFacturaCheckEdit.CheckedChanged

        If AutomaticSendToPrinterFacturaCheckEdit.CheckState = CheckState.Checked Then
            PrinterNameFacturaTextEdit.Enabled = True
            NumberOfCopiesFacturaSpinEdit.Enabled = True
        Else
            PrinterNameFacturaTextEdit.Enabled = False
            NumberOfCopiesFacturaSpinEdit.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Applies the same Checked-only rule to the printer settings for notas.
    ''' </summary>
    Private Sub AutomaticSendToPrinterNotaCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticSendToPrinterNotaCheckEdit.CheckedChanged

        If AutomaticSendToPrinterNotaCheckEdit.CheckState = CheckState.Checked Then
            PrinterNameNotasTextEdit.Enabled = True
            NumberOfCopiesNotasSpinEdit.Enabled = True
        Else
            PrinterNameNotasTextEdit.Enabled = False
            NumberOfCopiesNotasSpinEdit.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The default mail address can be edited only while automatic mailing of facturas is Checked.
    ''' </summary>
    Private Sub AutomaticSendToMailFacturaCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticSendToMailFacturaCheckEdit.CheckedChanged

        If AutomaticSendToMailFacturaCheckEdit.CheckState = CheckState.Checked Then
            DefaultMailTextEdit.Enabled = True
        Else
            DefaultMailTextEdit.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Checks that the generic SQL interface database has FacturaEncabezado and FacturaDetalle,
    ''' then, once the user confirms, runs the table verification that matches the configured CFDI
    ''' version (3.3 or 4.0). Nothing runs unless the connection user control reports DataIsValid.
    ''' </summary>
    Private Sub VerifyCFDI33SimpleButton1_Click(sender As Object, e As EventArgs) Handles VerifyCFDI33SimpleButton1.Click

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                With Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl

                    If .DataIsValid Then

                        ' This call sits outside the inner Try, so a connection failure here
                        ' reaches the outer Catch and shows the handler-name message, not the
                        ' server-error message.
                        LORVAVEX.PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(.ServerTextEdit.Text, .UserNameTextEdit.Text, .PasswordTextEdit.Text, .DatabaseTextEdit.Text)

                        Try
                            Dim oCLSConn As New CLS_DatabaseConnection
                            ' The table checks and the verification both use the connection string
                            ' built from the user control's ConnectionInfo, not from the four text
                            ' fields passed above.
                            Dim sConnStr As String = oCLSConn.GetConnectionString(.ConnectionInfo)

                            If TableExists("FacturaEncabezado", sConnStr) AndAlso _
                                TableExists("FacturaDetalle", sConnStr) Then

                                ' The user is asked before anything changes; answering No skips
                                ' loading the configuration and the verification entirely.
                                If MessageBox.Show("Se modificará la estructura de las tablas FacturaEncabezado y FacturaDetalle ¿Desea continuar?", _
                                                   "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                                    ' gGeneralConfig is loaded only on first use and then kept in
                                    ' the shared field, so later clicks reuse the already loaded
                                    ' settings.
                                    If gGeneralConfig Is Nothing Then
                                        With New CLS_GeneralConfigBAL
                                            gGeneralConfig = .LoadGeneralConfiguracion()
                                        End With
                                    End If

                                    ' With any version other than CFDI33 or CFDI40, this notice is
                                    ' the only result, because neither of the two If blocks below
                                    ' matches.
                                    If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 _
                                    AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                        MessageBox.Show("Se debe configurar la versión del CDF con la que se va a trabajar", _
                                                        "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If

                                    ' The two version checks are separate Ifs, but CFDVersion
                                    ' holds one value, so at most one verification runs. "Proceso
                                    ' Terminado" appears only when that verification returns True.
                                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                        If CLS_InterfaseGenericSQLBAL.VerifyDatabaseTables33(sConnStr) Then
                                            MessageBox.Show("Proceso Terminado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If

                                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                        If CLS_InterfaseGenericSQLBAL.VerifyDatabaseTables40(sConnStr) Then
                                            MessageBox.Show("Proceso Terminado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If

                                End If

                            Else

                                ' Reached when either table is missing; both tables must exist
                                ' before the user is asked anything.
                                MessageBox.Show("No existe alguna de las tablas, favor de crearlas", _
                                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            End If

                        Catch ex As Exception
                            MessageBox.Show(String.Format("No fue posible verificar las tablas para la welvoNia. El servidor regresó el siguient error: {0}", ex.Message))
                        End Try

                    End If

                End With

            Catch ex As Exception
                MessageBox.Show(String.Format("VerifyCFDI33SimpleButton1_Click: {0}", ex.Message))
            Finally
                SetProgramMessage()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Forces every bound editor to push its pending value into its data source, then writes the
    ''' four combo selections into InterfazConfig as enum values. FormIsValid depends on
    ''' InterfaseType being set here.
    ''' </summary>
    Private Sub EndCurrentEdit()

        Try

            With Me

                ' A binding is looked up by property name (Text, Checked or EditValue), so each
                ' name must match the property the control was bound on.
                .SucursalPrefixTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
                .AutoStartCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
                .AutomaticSendToMailFacturaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
                .DefaultMailTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
                .AutomaticSendToPrinterFacturaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
                .PrinterNameFacturaTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
                .NumberOfCopiesFacturaSpinEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
                .AutomaticSendToPrinterNotaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
                .PrinterNameNotasTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
                .NumberOfCopiesNotasSpinEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
                .InputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
                .OutputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
                .TempDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
                .AutomaticSendToPrinterPagosCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
                .AutomaticSendToMailPagosCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            End With

            ' Combo indexes are cast straight to the enums, so item order must match enum
            ' numbering. A combo with no selection gives -1, which FormIsValid's final Else
            ' rejects as an unknown interface type.
            InterfazConfig.InterfaseType = CType(InterfaseTypeComboBoxEdit.SelectedIndex, CLS_ConfiguracionInfo.eInterfaseType)
            InterfazConfig.ImportProcess = CType(ImportProcessComboBoxEdit.SelectedIndex, CLS_ConfiguracionInfo.eImportProcess)
            InterfazConfig.FeedBackProcess = CType(FeedBackProcessComboBoxEdit.SelectedIndex, CLS_ConfiguracionInfo.eFeedBackProcess)
            InterfazConfig.Encoding = CType(ComboBoxEdit1.SelectedIndex(), CLS_ConfiguracionInfo.eEncodingType)

        Catch ex As Exception

            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Checks required fields in a fixed order and stops at the first missing one: it shows a
    ''' message, focuses that control where one is named, and returns False. For example, a Files
    ''' interface with an input directory but an empty output directory fails at the output check.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        Try

            ' The sucursal prefix and temp directory are required whatever interface type is
            ' chosen.
            If String.IsNullOrEmpty(SucursalPrefixTextEdit.Text) Then

                MessageBox.Show("Debe indicar la clave de la sucursal a utilizar.")
                SucursalPrefixTextEdit.Focus()
                Return False

            ElseIf String.IsNullOrEmpty(TempDirectoryButtonEdit.Text) Then

                MessageBox.Show("Debe indicar el directorio temporal para la interfaz con archivos.")
                TempDirectoryButtonEdit.Focus()
                Return False

            End If

            ' InterfaseType comes from InterfazConfig, not from the combo, so it reflects the last
            ' EndCurrentEdit.
            If InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.InterfaseFiles Then

                If String.IsNullOrEmpty(InputDirectoryButtonEdit.Text) Then

                    MessageBox.Show("Debe indicar el directorio de entrada para la interfaz con archivos.")
                    InputDirectoryButtonEdit.Focus()
                    Return False

                ElseIf String.IsNullOrEmpty(OutputDirectoryButtonEdit.Text) Then

                    MessageBox.Show("Debe indicar el directorio de salida para la interfaz con archivos.")
                    OutputDirectoryButtonEdit.Focus()
                    Return False

                End If

            ElseIf InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.InterfaseGenericaSQL _
            Or InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.InterfaseBrarara _
            Or InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.InterfaseDradaLin Then

                ' The generic SQL, Brarara and DradaLin types all depend on the same SQL
                ' connection user control being complete. This branch focuses no control.
                If Not InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.DataIsValid Then

                    MessageBox.Show("Debe completar los datos de la configuración de la interfase Generica con SQL.")
                    Return False

                End If
            ElseIf InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.WelvoNia Then

            Else

                ' Any type not handled above, including the -1 cast from an empty combo, lands
                ' here.
                MessageBox.Show("Debe elegir el tipo de interfaz a utilizar.")
                InterfaseTypeComboBoxEdit.Focus()
                Return False

            End If


            ' The encoding check runs only after the interface-type checks pass.
            If String.IsNullOrEmpty(ComboBoxEdit1.Text) Then

                MessageBox.Show("Debe indicar el tipo de codificación a utilizar.")
                ComboBoxEdit1.Focus()
                Return False

            End If

            Return True

        Catch ex As Exception
            ' After an exception the function reaches End Function without a Return, so it yields
            ' the Boolean default, False.
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try

    End Function


#Region " Interfase Generica con Base de Datos "


    ''' <summary>
    ''' Shows each tab page and then disables every page except ConfiguracionesXtraTabPage, so only
    ''' the configuration tab can be selected until other code enables the rest.
    ''' </summary>
    Private Sub InitTabPagesControls()

        Try

            For Each oTP As DevExpress.XtraTab.XtraTabPage In GeneralXtraTabControl.TabPages

                oTP.Show()

                If oTP IsNot ConfiguracionesXtraTabPage Then
                    oTP.PageEnabled = False
                End If


            Next

        Catch ex As Exception

            MessageBox.Show(String.Format("InitTabPagesControls: {0}", ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the shared CLS_SQL routine completes. On any exception it shows a
    ''' permissions message and, with no Return reached, yields False.
    ''' </summary>
    Private Function CreateDatabase(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal Database As String) As Boolean

        Try

            LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL.CreateDatabase(Server, UserName, Password, Database)

            Return True

        Catch ex As Exception
            MessageBox.Show("No fue posible crear la base de datos. Verifique los permisos otorgados al usuarios especificado.")
        End Try

    End Function


#End Region


    ''' <summary>
    ''' Loads the SAPB1/ImportInvoices connection record into the shared ImportProcessConn field,
    ''' creating a Sql2005 default when none is found. The dialog then edits that same object.
    ''' </summary>
    Private Sub PerformSAPConnectionConfigForm()

        Try


            Dim oCLSConn As New CLS_DatabaseConnection

            ImportProcessConn = oCLSConn.GetEntityObject("SAPB1", "ImportInvoices")

            If ImportProcessConn Is Nothing Then
                ' The program and section names set here are the same keys used in the lookup, so
                ' the new record is tied to the entry the lookup searched for.
                ImportProcessConn = New CLS_DatabaseConnectionInfo With {
                    .ProgramName = "SAPB1",
                    .ProgramSectionName = "ImportInvoices",
                    .DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.Sql2005
                }
            End If

            ' Using disposes the modal dialog when it closes; ImportProcessConn keeps the
            ' reference that was handed to it.
            Using oForm As New LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBC740011

                With oForm
                    .ConnectionInfo = ImportProcessConn
                    .ShowGeneralInfoGroup = False
                    .ShowDialog()
                End With

            End Using


        Catch ex As Exception
            MessageBox.Show(String.Format("PerformSAPConnectionConfigForm: {0}", ex.Message))
        End Try

    End Sub


    ''' <summary>
    ''' Follows the same load-or-create sequence as the SAP setup, keyed on Tactica/ImportInvoices.
    ''' </summary>
    Private Sub PerformTacticaConnectionConfigForm()

        Try


            Dim oCLSConn As New CLS_DatabaseConnection

            ImportProcessConn = oCLSConn.GetEntityObject("Tactica", "ImportInvoices")

            If ImportProcessConn Is Nothing Then
                ImportProcessConn = New CLS_DatabaseConnectionInfo With _
                {
                    .ProgramName = "Tactica",
                    .ProgramSectionName = "ImportInvoices",
                    .DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.Sql2005
                }
            End If

            Using oForm As New LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBC740011
                With oForm
                    .ConnectionInfo = ImportProcessConn
                    .ShowGeneralInfoGroup = False
                    .ShowDialog()
                End With
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformTacticaConnectionConfigForm: {0}", ex.Message))
        End Try


    End Sub

    ''' <summary>
    ''' Verifies or builds the XMLQR configuration book structure before looking up its id, then
    ''' opens the book editor limited to the document that CLS_XMLQRBAL reports.
    ''' </summary>
    Private Sub PerformXMLQRConfigForm()

        Try

            Dim oInterfaseXMLQR As New CLS_XMLQRBAL

            Dim oBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bValidating As Boolean
            ' The book structure comes from the assembly name resource. It must be verified first
            ' so that the "XMLQRCfg" lookup below has a book to find.
            oBookBAL.VerifyBookStruct(CLS_XMLQRBAL.GetBookStructure(My.Resources.AssemblyName), bValidating)

            Using oForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014

                With oForm
                    .BookId = oBookBAL.GetId("XMLQRCfg")
                    .DocumentNumber = oInterfaseXMLQR.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With


            End Using


        Catch ex As Exception
            MessageBox.Show(String.Format("PerformXMLQRConfigForm: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same verify-then-open sequence as the other book-based setups, based on
    ''' CLS_InterfaseBrararaBAL's structure.
    ''' </summary>
    Private Sub PerformBrararaConfigForm()

        Try

            Dim oInterfaseBrarara As New CLS_InterfaseBrararaBAL

            Dim oBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bValidating As Boolean
            ' Unlike the other book-based setups, no DocumentNumber or OnlyOneDocument is set
            ' here. The editor opens with only the BookId for "InterfaseBrararaCfg".
            oBookBAL.VerifyBookStruct(CLS_InterfaseBrararaBAL.GetBookStructure(My.Resources.AssemblyName), bValidating)

            Using oForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014

                With oForm
                    .BookId = oBookBAL.GetId("InterfaseBrararaCfg")
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With

            End Using


        Catch ex As Exception
            MessageBox.Show(String.Format("PerformBrararaConfigForm: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Verifies the AdminPaq book structure, then opens the "AdminPaqDBFCfg" book restricted to the
    ''' single document id from CLS_InterfazAdminPaqBAL.
    ''' </summary>
    Private Sub PerformAdminPaqConfigForm()

        Try

            Dim oInterfazAdminPaq As New CLS_InterfazAdminPaqBAL

            Dim oBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bValidating As Boolean
            oBookBAL.VerifyBookStruct(CLS_InterfazAdminPaqBAL.GetBookStructure(My.Resources.AssemblyName), bValidating)

            Using oForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014

                With oForm
                    .BookId = oBookBAL.GetId("AdminPaqDBFCfg")
                    .DocumentNumber = oInterfazAdminPaq.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With

            End Using


        Catch ex As Exception
            MessageBox.Show(String.Format("PerformAdminPaqConfigForm: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same verify-then-open sequence for the DradaLin interface configuration book.
    ''' </summary>
    Private Sub PerformDradaLinConfigForm()

        Try

            Dim oInterfazDradaLin As New CLS_InterfazDradaLinBAL

            Dim oBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bValidating As Boolean
            ' Structure verification runs before the "InterfazDradaLinCfg" id lookup. The editor
            ' is then limited to the single document from GetDocumentId.
            oBookBAL.VerifyBookStruct(CLS_InterfazDradaLinBAL.GetBookStructure(My.Resources.AssemblyName), bValidating)

            Using oForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014

                With oForm
                    .BookId = oBookBAL.GetId("InterfazDradaLinCfg")
                    .DocumentNumber = oInterfazDradaLin.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With

            End Using


        Catch ex As Exception
            MessageBox.Show(String.Format("PerformDradaLinConfigForm: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Called from the feedback button for Facturak_To_Fenrero; its Try block contains no
    ''' statements, so choosing that option only triggers the caller's Finally steps.
    ''' </summary>
    Private Sub PerformFacturakToFenrero_ConfigForm()

        Try


        Catch ex As Exception
            MessageBox.Show(String.Format("PerformFacturakToFenrero_ConfigForm: {0}", ex.Message))
        End Try

    End Sub

End Class
