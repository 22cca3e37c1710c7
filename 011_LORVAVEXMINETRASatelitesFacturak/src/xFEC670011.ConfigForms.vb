' Handles events for the invoicing configuration form that open secondary configuration dialogs
' and keep dependent controls consistent with each other. Each Perform...ConfigForm method follows
' the same order: create a business object, check the book structure built from the assembly's
' resource name, then open a single-document dialog. That dialog gets a book id looked up by name
' and a document number taken from the business object. Handlers that open dialogs share the
' bEnableEvents flag to block re-entry while a dialog is up, and restore it in Finally.
' GetProjectConnectionString turns a project id into a SQL connection string, and
' GetSatelliteAlert uses it to report a satellite's state as a code string.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Opens the GalbedexOnQ configuration document in the generic book dialog, limited to the one
    ''' document the business object reports.
    ''' </summary>
    Private Sub PerformGalbedexOnQConfigForm()
        Try
            Dim moFTABAL As New Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
            Dim lVerified As Boolean
            Dim moBookM As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' The structure check runs before GetId, so the book lookup by name happens only after
            ' VerifyBookStruct has run on the structure for this assembly; the lVerified result is
            ' not read afterwards.
            moBookM.VerifyBookStruct(Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), lVerified)

            ' The Using block disposes the dialog once the modal ShowDialog call returns.
            Using moDocumentForm As New WinForms.eBook.xEBC110014
                With moDocumentForm
                    .BookId = moBookM.GetId("GalbedexOnQCfg")
                    .DocumentNumber = moFTABAL.GetDocumentId
                    ' With OnlyOneDocument set, the dialog stays on the DocumentNumber given
                    ' above.
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            ' Errors are shown to the user with the method name as a prefix and are not rethrown,
            ' so the caller carries on.
            MessageBox.Show(String.Format("PerformGalbedexOnQConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same steps as PerformGalbedexOnQConfigForm, using the same business object, the
    ''' book name "GalbedexOnQCfg" and the same document id source; only the error prefix differs.
    ''' </summary>
    Private Sub PerformMicrosPOSConfigForm()
        Try
            Dim moFTABAL As New Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
            Dim lVerified As Boolean
            Dim moBookM As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            moBookM.VerifyBookStruct(Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), lVerified)

            Using moDocumentForm As New WinForms.eBook.xEBC110014
                With moDocumentForm
                    .BookId = moBookM.GetId("GalbedexOnQCfg")
                    .DocumentNumber = moFTABAL.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMicrosPOSConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the other config forms, but the structure, book "NavisionCfg" and document
    ''' id come from the XML Navision business object.
    ''' </summary>
    Private Sub PerformNavisionConfigForm()
        Try
            Dim moXmlBal As New MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_XMLNavisionBAL
            Dim lVerified As Boolean
            Dim moBookM As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            moBookM.VerifyBookStruct(Satelites.Facturak.BusinessLayer.Interfaces.CLS_XMLNavisionBAL.GetBookStructure(My.Resources.AssemblyName), lVerified)

            Using moDocumentForm As New WinForms.eBook.xEBC110014
                With moDocumentForm
                    .BookId = moBookM.GetId("NavisionCfg")
                    .DocumentNumber = moXmlBal.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformNavisionConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the PAC configuration document of book "eFact_ConfigPAC", with the structure and
    ''' document id taken from CLS_ConfiguracionPacBAL.
    ''' </summary>
    Private Sub PerformPacConfigForm()
        Try
            Dim moFtaBal As New Satelites.Facturak.BusinessLayer.CLS_ConfiguracionPacBAL
            Dim lVerified As Boolean
            Dim moBookM As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            moBookM.VerifyBookStruct(Satelites.Facturak.BusinessLayer.CLS_ConfiguracionPacBAL.GetBookStructure(My.Resources.AssemblyName), lVerified)

            Using moDocumentForm As New WinForms.eBook.xEBC110014
                With moDocumentForm
                    .BookId = moBookM.GetId("eFact_ConfigPAC")
                    .DocumentNumber = moFtaBal.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformPacConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same PAC structure check as PerformPacConfigForm, then opens the xFEC670211 dialog
    ''' instead of the generic book dialog.
    ''' </summary>
    Private Sub PerformPacEcodexRegisterForm()
        Try
            Dim moFtaBal As New Satelites.Facturak.BusinessLayer.CLS_ConfiguracionPacBAL
            Dim lVerified As Boolean
            Dim moBookM As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            moBookM.VerifyBookStruct(Satelites.Facturak.BusinessLayer.CLS_ConfiguracionPacBAL.GetBookStructure(My.Resources.AssemblyName), lVerified)
            Using moDocumentForm As New xFEC670211
                ' The production flag is copied from EnProduccionCheckEdit at the moment the
                ' dialog opens; later changes to the checkbox do not reach an open dialog.
                moDocumentForm.IsProductivo = EnProduccionCheckEdit.Checked
                moDocumentForm.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformPacConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the CFD decimals between 2 and 6 when focus leaves the editor; for example 8 becomes 6
    ''' and 1 becomes 2, while 4 stays as it is.
    ''' </summary>
    Private Sub SpinEditNoDecimalesCFD_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpinEditNoDecimalesCFD.Leave
        If SpinEditNoDecimalesCFD.Value > 6 Then
            SpinEditNoDecimalesCFD.Value = 6
        End If
        If SpinEditNoDecimalesCFD.Value < 2 Then
            SpinEditNoDecimalesCFD.Value = 2
        End If
    End Sub
    ''' <summary>
    ''' Shows a lookup over the fiscal regime catalogue and writes the chosen key into
    ''' RegimenFiscalTextEdit.
    ''' </summary>
    Private Sub ShowRegimenFiscalHelp()
        Try
            Dim helper As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' Without the CFDIRegimenFiscal book the catalogue cannot be read, so the user is told
            ' to install it instead.
            If helper.ChkifBookExists("CFDIRegimenFiscal") Then
                Dim bal As New Satelites.Facturak.Business.CLS_CFDIRegimenFiscalBAL

                Dim dtRegimen As DataTable = bal.GetData
                Dim ayuda As DataRow
                ' Columns are taken by position: column 0 is shown as the key ("Clave") and column
                ' 1 as the description, whatever their actual names are.
                ayuda = PROCNASA.Funciones.ayudaF4x_( _
                        dtRegimen, _
                        "", "Ayuda de Regimen Fiscal", _
                        "Clave", dtRegimen.Columns.Item(0).ColumnName, _
                        "Descripcion", dtRegimen.Columns.Item(1).ColumnName, _
                        "", "", "", "")
                ' A Nothing row leaves the current text unchanged.
                If ayuda Is Nothing Then Exit Sub
                ' The key is read from column 0 of the chosen row and trimmed before it is stored.
                RegimenFiscalTextEdit.EditValue = ayuda(dtRegimen.Columns.Item(0).ColumnName).ToString.Trim
            Else
                MessageBox.Show("Primero debe instalar el book CFDIRegimen Fiscal al seleccionar la version 3.3.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowRegimenFiscalHelp: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Returns "NO_INSTALADO" when the program code has no satellite record, "NO_ACTIVADO" when the
    ''' record is inactive, "SIN_CONEXION" on any exception, and Nothing when the satellite is
    ''' installed and active.
    ''' </summary>
    Private Function GetSatelliteAlert(ByVal ProjectID As Integer, ByVal ProgramCode As String) As String
        Try
            Dim msBal As New CLS_SatelliteBAL
            ' The connection string comes from GetProjectConnectionString, so project 0 points to
            ' the system database.
            msBal.ConnectionString = GetProjectConnectionString(ProjectID)
            Dim msInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo = msBal.GetSatellite(ProgramCode)
            If msInfo Is Nothing Then Return "NO_INSTALADO"
            If Not msInfo.IsActive Then Return "NO_ACTIVADO"

        Catch ex As Exception
            Return "SIN_CONEXION"
        End Try
        ' Reached only when both checks pass, so Nothing means there is no alert.
        Return Nothing
    End Function
    ''' <summary>
    ''' Shared, so it can be called without a form instance; it returns Nothing whenever the project
    ''' cannot be resolved or any step throws.
    ''' </summary>
    Public Shared Function GetProjectConnectionString(ByVal ProjectId As Integer) As String
        Try
            'Si esta hosteado
            'Puede ser que no se haya inicializada a nivel sistema
            If ProjectId = 0 Then
                ' Project id 0 maps straight to the system connection string without touching the
                ' license service.
                Return [GLOBAL].CONFIG.SystemConnectionString
            End If
            'Debe estar inicializada
            Dim msProxyLic As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            ' Called only for its effect; its return value is ignored, and any exception it raises
            ' ends in the empty Catch, which returns Nothing.
            msProxyLic.LicenseServiceActive() 'Puede generar otra excepcion 
            Dim msb As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' The project is looked up in the system first, and the license service proxy is asked
            ' only when that lookup returns Nothing.
            Dim msInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = msb.GetProjectFromSys(ProjectId)
            If msInfo Is Nothing Then
                msInfo = msProxyLic.GetProject(ProjectId)
            End If
            ' A project info object with Id 0 or less is treated as not found, so no connection
            ' string is built from it.
            If Not msInfo Is Nothing AndAlso msInfo.Id > 0 Then
                'Nunca usar el constructor de Información de conexión (Pensado para LNs)
                Return DataAccess.SqlHelper.BuildSQLConnectionString(msInfo.EbookServer, _
                                                                    msInfo.EbookUser, msInfo.EbookPassword, msInfo.EbookDatabase)
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Enables the output-name format text only while its checkbox is checked and clears the text
    ''' when it is unchecked.
    ''' </summary>
    Private Sub chkFormatOutputName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFormatOutputName.CheckedChanged
        txtFormatOutputName.Enabled = chkFormatOutputName.Checked
        If Not chkFormatOutputName.Checked Then
            txtFormatOutputName.Text = String.Empty
        End If
        If chkFormatOutputName.Checked Then
            ' Checking this box unchecks ConservarNombreCheckEdit, and the reverse handler below
            ' does the opposite, so at most one of the two stays checked.
            ConservarNombreCheckEdit.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' F4 in the format text opens the xFEC250012 dialog; nothing from it is written back into the
    ''' text here.
    ''' </summary>
    Private Sub txtFormatOutputName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtFormatOutputName.KeyDown
        If e.KeyCode = Keys.F4 Then
            Using frm As New xFEC250012
                frm.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking opens the same dialog as F4.
    ''' </summary>
    Private Sub txtFormatOutputName_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtFormatOutputName.DoubleClick
        Using frm As New xFEC250012
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' bEnableEvents guards against re-entry while the project picker is open, and Finally sets it
    ''' back to True even if the picker throws.
    ''' </summary>
    Private Sub IdProyectoHistrorialButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles IdProyectoHistrorialButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Cursor = Cursors.WaitCursor
                Using moDocum As New WinForms.Chk_Net.Forms.xCNC120011
                    If moDocum.ShowDialog() = DialogResult.OK Then
                        If Not moDocum.ProjectInfo Is Nothing Then
                            ' Only an OK result with a non-Nothing ProjectInfo changes the text,
                            ' which then holds the project id as a string.
                            IdProyectoHistrorialButtonEdit.Text = CStr(moDocum.ProjectInfo.Id)
                        End If
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("ProjectIdButtonEdit1_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The history project picker is usable only while daily closings are enabled.
    ''' </summary>
    Private Sub CierresDiariosCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CierresDiariosCheckEdit.CheckedChanged
        If CierresDiariosCheckEdit.Checked Then
            IdProyectoHistrorialButtonEdit.Enabled = True
        Else
            IdProyectoHistrorialButtonEdit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Checking this box clears chkFormatOutputName, whose own handler then disables and empties
    ''' the format text.
    ''' </summary>
    Private Sub ConservarNombreCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ConservarNombreCheckEdit.CheckedChanged
        If ConservarNombreCheckEdit.Checked Then
            chkFormatOutputName.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same picker flow as the history project button, but EditValue receives the integer id
    ''' instead of a string.
    ''' </summary>
    Private Sub SINFIdTextEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles SINFIdTextEdit.ButtonClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                Cursor = Cursors.WaitCursor
                Using moDocum As New WinForms.Chk_Net.Forms.xCNC120011
                    If moDocum.ShowDialog() = DialogResult.OK Then
                        If Not moDocum.ProjectInfo Is Nothing Then
                            SINFIdTextEdit.EditValue = moDocum.ProjectInfo.Id
                        End If
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("SINFIdButtonEdit1_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub RegimenFiscalTextEdit_ButtonClick(ByVal sender As Object, _
        ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RegimenFiscalTextEdit.ButtonClick
        ShowRegimenFiscalHelp()
    End Sub

    ''' <summary>
    ''' Index 0 means no feedback process and does nothing; index 1 opens the Dynamics GP connection
    ''' settings, and any other index also does nothing.
    ''' </summary>
    Private Sub FeedBackProcessSimpleButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FeedBackProcessSimpleButton1.Click
        If bEnableEvents Then
            bEnableEvents = False
            ' The wait cursor is set before the Try, and the Finally puts it back along with
            ' bEnableEvents.
            Cursor = Cursors.WaitCursor
            Try
                Select Case ComboRetroalimentacion.SelectedIndex
                    Case 0
                        'Es la opción de Ninguno
                        'No configuramos nada
                    Case 1
                        PerformMsDynamicsGPConnectionConfigForm()
                End Select
            Catch ex As Exception
                MessageBox.Show(String.Format("FeedBackProcessSimpleButton1_Click: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the "Conexion Servidor" document of the Dynamics GP interface book as a single
    ''' document, after its structure check.
    ''' </summary>
    Private Sub PerformMsDynamicsGPConnectionConfigForm()
        Try
            Dim mBalProxy As New Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfazMsDynamicsGPBAL
            Dim lVerified As Boolean
            Dim moBookM As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            moBookM.VerifyBookStruct(Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfazMsDynamicsGPBAL.GetBookStructure(My.Resources.AssemblyName), lVerified)

            Using moDocumentForm As New WinForms.eBook.xEBC110014
                With moDocumentForm
                    .BookId = moBookM.GetId("Conexion Servidor")
                    .DocumentNumber = mBalProxy.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMsDynamicsGPConnectionConfigForm: {0}", ex.Message))
        End Try
    End Sub

    Private Sub CFDVersionComboBoxEdit_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CFDVersionComboBoxEdit.SelectedValueChanged

        ' The selected text is compared with the enum member names, so the combo items must match
        ' the CFDI40 and CFDI33 names exactly.
        If CFDVersionComboBoxEdit.Text = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Or
            CFDVersionComboBoxEdit.Text = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Then
            CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
        Else
            ' For any other version the default payment account item is hidden at run time and
            ' appears only in layout customization.
            CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.OnlyInCustomization
        End If

    End Sub

    ''' <summary>
    ''' Asks whether to download the SAT catalogues that match the chosen CFDI version.
    ''' </summary>
    Private Sub VerificarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerificarBarButtonItem.ItemClick
        Try
            ' With no version selected the user is warned and focus returns to the combo before
            ' anything else runs.
            If CFDVersionComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe seleccionar la version de CFD que utilizará el programa.",
                    "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CFDVersionComboBoxEdit.Focus()
                Exit Sub
            End If
            ' CFDI 3.3 runs the 3.3 catalogue download, while 4.0 runs the migration to CFDI 4.0;
            ' the two checks are separate, but the text can match only one of them.
            If CFDVersionComboBoxEdit.Text = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Then
                If MessageBox.Show("Versión CFDI 3.3 ¿Desea actualizar los catálogos del SAT ahora?", "Descarga catálogos de SAT",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SetProgramMessage("Actualizando Catálogos del SAT ...")
                    Dim CatalogosBal As New MINETRA.Satelites.Facturak.Business.CLS_CFDIMaster
                    CatalogosBal.DescargarCatalogosCfdi33(Me)
                    MessageBox.Show("Los catálogos del SAT fueron Descargados y Actualizados Correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            If CFDVersionComboBoxEdit.Text = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then
                If MessageBox.Show("Versión CFDI 4.0, ¿Desea descargar los catálogos del SAT ahora?", "Descarga catálogos de SAT",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SetProgramMessage("Actualizando Catálogos del SAT ...")
                    Dim catalogos40Bal As New MINETRA.Satelites.Facturak.Business.CLS_CFDIMaster40
                    catalogos40Bal.MigrateToCFDI40(Me)
                    MessageBox.Show("Los catálogos del SAT fueron Descargados y Actualizados Correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            ' Any failure during a download is shown with an information icon rather than an error
            ' icon.
            MessageBox.Show(String.Format("VerificarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
