' Drives the configuration form's buttons and checkboxes. It creates and checks the SQL invoice
' database, opens a connection or book editor for the chosen import or feedback process, fills
' directory fields and enables the printer and mail fields. Every button handler uses the same
' pattern: it runs only while bEnableEvents is True, clears that flag and shows a wait cursor
' during the work, and restores both in Finally. Server, user, password and database come from the
' SQL connection user control, and combo indexes pick which Perform* helper runs. FormIsValid
' reads InterfaseType from InterfazConfig, which EndCurrentEdit copies from the combo, so
' EndCurrentEdit must run first for validation to see the current choice.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase.CLS_InterfaseGenericSQLBAL

Partial Public Class xFEC640110
	Inherits MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Declaraciones"
#End Region

#Region "Windows Controls"
#End Region

#Region "Métodos de Eventos"
	Private Sub CreateDatabaseSimpleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateDatabaseSimpleButton.Click
		' bEnableEvents blocks re-entry, so a click while another handler is still working is
		' ignored; Finally sets it back so an exception cannot leave the form ignoring clicks.
		If bEnableEvents Then
			bEnableEvents = False
			Me.Cursor = Cursors.WaitCursor

			Try
				With InterfaseCtrL_SQLDatabaseConnectionXtraUserControl
					' If the connection data is incomplete, nothing happens and no message is
					' shown.
					If .DataIsValid Then
						Try
							' Any failure to connect is treated as a missing database and leads to
							' a creation attempt; if that fails, CreateDatabase has already shown
							' its own message, and the Return still runs the outer Finally.
							LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(.ServerTextEdit.Text, .UserNameTextEdit.Text, .PasswordTextEdit.Text, .DatabaseTextEdit.Text)
						Catch ex As Exception
							If Not CreateDatabase(.ServerTextEdit.Text, .UserNameTextEdit.Text, .PasswordTextEdit.Text, .DatabaseTextEdit.Text) Then
								Return
							End If
						End Try

						Try
							' The connection string comes from the user control's ConnectionInfo,
							' not from the four text fields used above.
							Dim ConnString As String = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection).GetConnectionString(.ConnectionInfo)

							' Only FacturaEncabezado is checked as the sign that the tables exist;
							' answering No leaves the database as it is.
							If CoreFoundation.Common.BusinessLayer.CLS_SQL.TableExists("FacturaEncabezado", ConnString) Then
								If MessageBox.Show("La tabla de encabezado para facturas ya existe. ¿Desea borrarla y crear las tablas de nuevo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
									Return
								End If
							End If

							' Reached when the header table is missing or the user agreed to
							' recreate the tables.
							CreateDatabaseTables(ConnString)
							MessageBox.Show("Base de datos creada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
						Catch ex As Exception
							' This inner catch takes errors from the table check and table
							' creation, so the outer catch only sees failures outside this block.
							MessageBox.Show(String.Format("No fue posible crear las tablas para la welvoNia. El servidor regresó el siguient error: {0}", ex.Message))
						End Try
					End If
				End With

			Catch ex As Exception
				MessageBox.Show(String.Format("CreateDatabaseSimpleButton_Click: {0}", ex.Message))
			Finally
				SetProgramMessage("")
				bEnableEvents = True
				Me.Cursor = Cursors.Default
			End Try
		End If
	End Sub

	Private Sub ImportProcessConfigSimpleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportProcessConfigSimpleButton.Click
		If bEnableEvents Then
			bEnableEvents = False
			Me.Cursor = Cursors.WaitCursor

			Try
				' SelectedIndex is compared directly with eImportProcess values, so the combo's
				' item order must match the enum; an index that matches no case does nothing.
				Select Case ImportProcessComboBoxEdit.SelectedIndex
					Case CLS_ConfiguracionInfo.eImportProcess.SAPB1_To_Facturak
						PerformSAPConnectionConfigForm()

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

					Case CLS_ConfiguracionInfo.eImportProcess.GenericStoreProcedure_To_Facturak
						PerformStoreProcedureConfigForm()

					' Selecting None opens no dialog.
					Case CLS_ConfiguracionInfo.eImportProcess.None
					Case CLS_ConfiguracionInfo.eImportProcess.None
					Case CLS_ConfiguracionInfo.eImportProcess.None
				End Select
			Catch ex As Exception
				MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))
			Finally
				SetProgramMessage("")
				bEnableEvents = True
				Me.Cursor = Cursors.Default
			End Try
		End If
	End Sub

	''' <summary>
	''' One handler serves three ButtonEdits; sender is the control that was clicked, so the chosen
	''' path lands in the right field.
	''' </summary>
	Private Sub InputDirectoryButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles InputDirectoryButtonEdit.ButtonClick, TempDirectoryButtonEdit.ButtonClick, OutputDirectoryButtonEdit.ButtonClick
		If bEnableEvents Then
			bEnableEvents = False
			Me.Cursor = Cursors.WaitCursor

			Try
				TryCast(sender, DevExpress.XtraEditors.ButtonEdit).Text = WinForms.Common.Classes.CLS_Directory.SelectPath()
			Catch ex As Exception
				MessageBox.Show(String.Format("InputDirectoryButtonEdit_ButtonClick: {0}", ex.Message))
			Finally
				SetProgramMessage("")
				bEnableEvents = True
				Me.Cursor = Cursors.Default
			End Try
		End If
	End Sub

	Private Sub FeedBackProcessSimpleButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FeedBackProcessSimpleButton1.Click
		If bEnableEvents Then
			bEnableEvents = False
			Me.Cursor = Cursors.WaitCursor

			Try
				' Same index-to-enum mapping as the import combo; a feedback process with no case
				' here opens nothing.
				Select Case FeedBackProcessComboBoxEdit.SelectedIndex
					Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Fenrero
						PerformFacturakToFenrero_ConfigForm()

					Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_MsDynamicsGP
						PerformMsDynamicsGPConnectionConfigForm()

				End Select
			Catch ex As Exception
				MessageBox.Show(String.Format("FeedBackProcessSimpleButton1_Click: {0}", ex.Message))
			Finally
				SetProgramMessage("")
				bEnableEvents = True
				Me.Cursor = Cursors.Default
			End Try
		End If
	End Sub

	Private Sub AutomaticSendToPrinterFacturaCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutomaticSendToPrinterFacturaCheckEdit.CheckedChanged
		' The Else branch covers both Unchecked and Indeterminate, so the printer name and copy
		' count are editable only while the box is fully checked.
		If AutomaticSendToPrinterFacturaCheckEdit.CheckState = CheckState.Checked Then
			PrinterNameFacturaTextEdit.Enabled = True
			NumberOfCopiesFacturaSpinEdit.Enabled = True
		Else
			PrinterNameFacturaTextEdit.Enabled = False
			NumberOfCopiesFacturaSpinEdit.Enabled = False
		End If
	End Sub

	Private Sub AutomaticSendToPrinterNotaCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutomaticSendToPrinterNotaCheckEdit.CheckedChanged
		' Same rule as the invoice printer fields, applied to the notes printer settings.
		If AutomaticSendToPrinterNotaCheckEdit.CheckState = CheckState.Checked Then
			PrinterNameNotasTextEdit.Enabled = True
			NumberOfCopiesNotasSpinEdit.Enabled = True
		Else
			PrinterNameNotasTextEdit.Enabled = False
			NumberOfCopiesNotasSpinEdit.Enabled = False
		End If
	End Sub

	Private Sub AutomaticSendToMailFacturaCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutomaticSendToMailFacturaCheckEdit.CheckedChanged
		' The default mail address can be edited only while automatic mailing of invoices is on.
		If AutomaticSendToMailFacturaCheckEdit.CheckState = CheckState.Checked Then
			DefaultMailTextEdit.Enabled = True
		Else
			DefaultMailTextEdit.Enabled = False
		End If
	End Sub

	Private Sub VerifyCFDI33SimpleButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerifyCFDI33SimpleButton1.Click
		If bEnableEvents Then
			bEnableEvents = False
			Me.Cursor = Cursors.WaitCursor

			Try
				With InterfaseCtrL_SQLDatabaseConnectionXtraUserControl
					If .DataIsValid Then
						' Unlike the create handler, a failed connection here is not caught
						' inline; it reaches the outer catch, and no database is created.
						EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(.ServerTextEdit.Text, .UserNameTextEdit.Text, .PasswordTextEdit.Text, .DatabaseTextEdit.Text)

						Try
							Dim ConnString As String = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection).GetConnectionString(.ConnectionInfo)

							' Both the header and the detail table must exist; otherwise the user
							' is told to create them first.
							If CoreFoundation.Common.BusinessLayer.CLS_SQL.TableExists("FacturaEncabezado", ConnString) AndAlso CoreFoundation.Common.BusinessLayer.CLS_SQL.TableExists("FacturaDetalle", ConnString) Then

								If MessageBox.Show("Se modificará la estructura de las tablas FacturaEncabezado y FacturaDetalle ¿Desea continuar?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

									' The general configuration is loaded only on first use and
									' stays in gGeneralConfig for later calls.
									If gGeneralConfig Is Nothing Then gGeneralConfig = (New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL).LoadGeneralConfiguracion

									' This is only a warning without a Return; with any other
									' version, neither verify call below runs, so nothing is
									' changed.
									If gGeneralConfig.CFDVersion <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
										MessageBox.Show("Se debe configurar la versión del CDF con la que se va a trabajar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
									End If

									' The configured version picks the verify routine, and
									' "Proceso Terminado" appears only when that routine returns
									' True.
									If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso VerifyDatabaseTables33(ConnString) Then
										MessageBox.Show("Proceso Terminado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
									End If
									If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso VerifyDatabaseTables40(ConnString) Then
										MessageBox.Show("Proceso Terminado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
									End If


								End If

							Else
								MessageBox.Show("No existe alguna de las tablas, favor de crearlas", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
								' Return still passes through Finally, so the flag and the cursor
								' are restored.
								Return
							End If
						Catch ex As Exception
							MessageBox.Show(String.Format("No fue posible verificar las tablas para la welvoNia. El servidor regresó el siguient error: {0}", ex.Message))
						End Try
					End If
				End With

			Catch ex As Exception
				MessageBox.Show(String.Format("VerifyCFDI33SimpleButton1_Click: {0}", ex.Message))
			Finally
				SetProgramMessage("")
				bEnableEvents = True
				Me.Cursor = Cursors.Default
			End Try
		End If
	End Sub


#End Region

#Region "Métodos Privados"
	Private Sub EndCurrentEdit()
		Try
			' Each EndCurrentEdit pushes a pending edit from the control into its bound source; an
			' exception stops the remaining commits and the combo copies below, and is reported
			' through the catch.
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
			AutomaticSendToPrinterPagosCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
			AutomaticSendToMailPagosCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

			' Combo indexes are stored as enum values as they are, so the combo item order must
			' match each enum.
			InterfazConfig.InterfaseType = InterfaseTypeComboBoxEdit.SelectedIndex
			InterfazConfig.ImportProcess = ImportProcessComboBoxEdit.SelectedIndex
			InterfazConfig.FeedBackProcess = FeedBackProcessComboBoxEdit.SelectedIndex
			' ComboBoxEdit1 holds the encoding choice, which FormIsValid also requires.
			InterfazConfig.Encoding = ComboBoxEdit1.SelectedIndex

		Catch ex As Exception
			MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Checks run in a fixed order, and the first failure shows a message, focuses the field when
	''' there is one and returns False; after an exception the function ends without Return and so
	''' yields False.
	''' </summary>
	Private Function FormIsValid() As Boolean
		Try
			If String.IsNullOrEmpty(SucursalPrefixTextEdit.Text) Then
				MessageBox.Show("Debe indicar la clave de la sucursal a utilizar.")
				SucursalPrefixTextEdit.Focus()
				Return False
			End If

			If String.IsNullOrEmpty(TempDirectoryButtonEdit.Text) Then
				MessageBox.Show("Debe indicar el directorio temporal para la interfaz con archivos.")
				TempDirectoryButtonEdit.Focus()
				Return False
			End If

			' File interfaces need both an input and an output directory, besides the temporary
			' directory checked above.
			If InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.File Then
				If String.IsNullOrEmpty(InputDirectoryButtonEdit.Text) Then
					MessageBox.Show("Debe indicar el directorio de entrada para la interfaz con archivos.")
					InputDirectoryButtonEdit.Focus()
					Return False
				End If

				If String.IsNullOrEmpty(OutputDirectoryButtonEdit.Text) Then
					MessageBox.Show("Debe indicar el directorio de salida para la interfaz con archivos.")
					OutputDirectoryButtonEdit.Focus()
					Return False
				End If
			ElseIf InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Or InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Soldenia Or InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Then
				With InterfaseCtrL_SQLDatabaseConnectionXtraUserControl
					If Not .DataIsValid Then
						MessageBox.Show("Debe completar los datos de la configuración de la interfase Generica con SQL.")
						Return False
					End If
				End With
			ElseIf InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.SendAddenda Then

			Else
				' Any other value, including -1 when nothing is selected, fails validation.
				MessageBox.Show("Debe elegir el tipo de interfaz a utilizar.")
				InterfaseTypeComboBoxEdit.Focus()
				Return False
			End If

			If String.IsNullOrEmpty(ComboBoxEdit1.Text) Then
				MessageBox.Show("Debe indicar el tipo de codificación a utilizar.")
				ComboBoxEdit1.Focus()
				Return False
			End If

			Return True
		Catch ex As Exception
			MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
		End Try
	End Function

	Private Sub InitTabPagesControls()
		Try
			' Every tab is shown, but all pages except the configuration page are disabled, so
			' only that page can be used.
			For Each xTabPage As DevExpress.XtraTab.XtraTabPage In GeneralXtraTabControl.TabPages
				xTabPage.Show()
				If xTabPage IsNot ConfiguracionesXtraTabPage Then
					xTabPage.PageEnabled = False
				End If
			Next
		Catch ex As Exception
			MessageBox.Show(String.Format("InitTabPagesControls: {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Returns True when creation succeeds; on an exception it shows a permissions hint and returns
	''' the default False, which the caller uses to stop.
	''' </summary>
	Private Function CreateDatabase(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal Database As String) As Boolean
		Try
			CoreFoundation.Common.BusinessLayer.CLS_SQL.CreateDatabase(Server, UserName, Password, Database)
			Return True
		Catch ex As Exception
			MessageBox.Show("No fue posible crear la base de datos. Verifique los permisos otorgados al usuarios especificado.")
		End Try
	End Function

	''' <summary>
	''' The SAP connection record is keyed by program "SAPB1" and section "ImportInvoices"; when
	''' none is stored, a new SQL Server record with that key is built in memory.
	''' </summary>
	Private Sub PerformSAPConnectionConfigForm()
		Try
			Dim BAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection()

			'con esta asignacion cargamos los datos de la conexion SAP
			ImportProcessConn = BAL.GetEntityObject("SAPB1", "ImportInvoices")

			'si no existen datos almacenados
			'creamos los datos
			If ImportProcessConn Is Nothing Then
				ImportProcessConn = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
				ImportProcessConn.ProgramName = "SAPB1"
				ImportProcessConn.ProgramSectionName = "ImportInvoices"
				ImportProcessConn.DatabaseType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo.eDatabaseType.SQL_Server
			End If

			' The shared ImportProcessConn object goes to the connection dialog, and Using
			' disposes the dialog once ShowDialog returns.
			Using xForm As New WinForms.eBook.Forms.xEBC740011
				xForm.ConnectionInfo = ImportProcessConn
				xForm.ShowGeneralInfoGroup = False
				xForm.ShowDialog()
			End Using
		Catch ex As Exception
			MessageBox.Show(String.Format("PerformSAPConnectionConfigForm: {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Same flow as the SAP helper, keyed by program "Tactica" and section "ImportInvoices".
	''' </summary>
	Private Sub PerformTacticaConnectionConfigForm()
		Try
			Dim BAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection()

			'con esta asignacion cargamos los datos de la conexion Tactica
			ImportProcessConn = BAL.GetEntityObject("Tactica", "ImportInvoices")

			'si no existen datos almacenados
			'creamos los datos
			If ImportProcessConn Is Nothing Then
				ImportProcessConn = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
				ImportProcessConn.ProgramName = "Tactica"
				ImportProcessConn.ProgramSectionName = "ImportInvoices"
				ImportProcessConn.DatabaseType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo.eDatabaseType.SQL_Server
			End If

			' ShowGeneralInfoGroup is turned off here as in the SAP helper; this method does not
			' save the record itself.
			Using xForm As New WinForms.eBook.Forms.xEBC740011
				xForm.ConnectionInfo = ImportProcessConn
				xForm.ShowGeneralInfoGroup = False
				xForm.ShowDialog()
			End Using
		Catch ex As Exception
			MessageBox.Show(String.Format("PerformTacticaConnectionConfigForm: {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Ensures the interface's book structure exists before the book editor opens; the Modified
	''' flag filled by VerifyBookStruct is not read afterwards.
	''' </summary>
	Private Sub PerformXMLQRConfigForm()
		Try
			Dim INTERFAXMLQR As New BusinessLayer.Interfaces.CLS_XMLQRBAL
			Dim Modified As Boolean = False

			Dim BAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
			BAL.VerifyBookStruct(BusinessLayer.Interfaces.CLS_XMLQRBAL.GetBookStructure(My.Resources.AssemblyName), Modified)

			Using xForm As New WinForms.eBook.xEBC110014
				' BookId is looked up by the name "XMLQRCfg" after VerifyBookStruct, so the lookup
				' can find the book it just ensured.
				xForm.BookId = BAL.GetId("XMLQRCfg")
				xForm.DocumentNumber = INTERFAXMLQR.GetDocumentId
				' With OnlyOneDocument and the DocumentNumber from the XML QR business object, the
				' editor is limited to that single document.
				xForm.OnlyOneDocument = True
				xForm.WindowState = FormWindowState.Normal
				xForm.ShowDialog()
			End Using
		Catch ex As Exception
			MessageBox.Show(String.Format("PerformXMLQRConfigForm: {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Same structure check as the XML QR helper, but it sets no DocumentNumber or OnlyOneDocument,
	''' so the book opens without being pinned to one document.
	''' </summary>
	Private Sub PerformBrararaConfigForm()
		Try
			Dim INTERFAXMLQR As New BusinessLayer.Interfaces.CLS_InterfaseBrararaBAL
			Dim Modified As Boolean = False

			Dim BAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
			BAL.VerifyBookStruct(BusinessLayer.Interfaces.CLS_InterfaseBrararaBAL.GetBookStructure(My.Resources.AssemblyName), Modified)

			Using xForm As New WinForms.eBook.xEBC110014
				' The book is found by the name "InterfaseBrararaCfg" after its structure has been
				' checked.
				xForm.BookId = BAL.GetId("InterfaseBrararaCfg")
				xForm.WindowState = FormWindowState.Normal
				xForm.ShowDialog()
			End Using
		Catch ex As Exception
			MessageBox.Show(String.Format("PerformBrararaConfigForm: {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Follows the XML QR pattern: it checks the structure, then opens the book named
	''' "AdminPaqDBFCfg" limited to the document id from the AdminPaq business object.
	''' </summary>
	Private Sub PerformAdminPaqConfigForm()
		Try
			Dim INTERFAXMLQR As New BusinessLayer.Interfaces.CLS_InterfazAdminPaqBAL
			Dim Modified As Boolean = False

			Dim BAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
			BAL.VerifyBookStruct(BusinessLayer.Interfaces.CLS_InterfazAdminPaqBAL.GetBookStructure(My.Resources.AssemblyName), Modified)

			Using Forma As New WinForms.eBook.xEBC110014
				Forma.BookId = BAL.GetId("AdminPaqDBFCfg")
				Forma.DocumentNumber = INTERFAXMLQR.GetDocumentId
				Forma.OnlyOneDocument = True
				Forma.WindowState = FormWindowState.Normal
				Forma.ShowDialog()
			End Using
		Catch ex As Exception
			MessageBox.Show(String.Format("PerformAdminPaqConfigForm: {0}", ex.Message))
		End Try
	End Sub


#End Region

End Class
