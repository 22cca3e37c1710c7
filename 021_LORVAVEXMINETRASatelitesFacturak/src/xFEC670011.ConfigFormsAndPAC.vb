' Adds hand-written handlers to a ribbon configuration form: it opens stored configuration
' documents in a generic book editor, launches a PAC registration dialog, fills editors from
' lookup dialogs, keeps paired checkboxes consistent, downloads SAT catalogs for the chosen CFD
' version and checks PAC credentials. The configuration openers share one order of steps: verify
' the book structure built from the business layer, resolve the book id by name, fetch the
' document id, then open xEBC110014 modally on that one document. Many handlers share the
' bEnableEvents flag as a re-entry guard and restore it in Finally, together with the cursor and
' the program message. Errors are caught locally and shown in message boxes, so none reach the
' caller.
Imports DevExpress.XtraEditors
' xFEC670011's PAC registration dialog is 011's frmRegistro_SAT_Facturak.
Imports xFEC670211 = LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.frmRegistro_SAT_Facturak
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.MINETRA.WinForms.eBook

Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Non generated code"

    ''' <summary>
    ''' Opens the GalbedexOnQ configuration book on its single document; the structure from
    ''' CLS_GalbedexOnQBAL.GetBookStructure is verified before GetId looks the book up by name, so
    ''' the lookup follows the structure check.
    ''' </summary>
    Private Sub PerformMicrosPOSConfigForm()
        Try

            Dim interfacedatamgr As New CLS_GalbedexOnQBAL
            Dim bookinstalled As Boolean

            Dim pBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            pBook.VerifyBookStruct(CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), bookinstalled)

            ' The Using block disposes the editor once the modal ShowDialog returns, and
            ' OnlyOneDocument keeps it on the document number supplied by GetDocumentId.
            Using cfgform As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                cfgform.BookId = pBook.GetId("GalbedexOnQCfg")
                cfgform.DocumentNumber = interfacedatamgr.GetDocumentId
                cfgform.OnlyOneDocument = True
                cfgform.WindowState = FormWindowState.Normal
                cfgform.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMicrosPOSConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the other configuration openers, but for the Navision XML interface book
    ''' named "NavisionCfg".
    ''' </summary>
    Private Sub PerformNavisionConfigForm()
        Try

            Dim interfacedatamgr As New CLS_XMLNavisionBAL
            Dim bookinstalled As Boolean

            Dim pBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            pBook.VerifyBookStruct(CLS_XMLNavisionBAL.GetBookStructure(My.Resources.AssemblyName), bookinstalled)

            Using cfgform As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                cfgform.BookId = pBook.GetId("NavisionCfg")
                cfgform.DocumentNumber = interfacedatamgr.GetDocumentId
                cfgform.OnlyOneDocument = True
                cfgform.WindowState = FormWindowState.Normal
                cfgform.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformNavisionConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the PAC configuration book "eFact_ConfigPAC" on the document id held by
    ''' CLS_ConfiguracionPacBAL, after verifying its structure.
    ''' </summary>
    Private Sub PerformPacConfigForm()
        Try

            Dim interfacedatamgr As New CLS_ConfiguracionPacBAL
            Dim bookinstalled As Boolean

            Dim pBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            pBook.VerifyBookStruct(CLS_ConfiguracionPacBAL.GetBookStructure(My.Resources.AssemblyName), bookinstalled)

            Using cfgform As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                cfgform.BookId = pBook.GetId("eFact_ConfigPAC")
                cfgform.DocumentNumber = interfacedatamgr.GetDocumentId
                cfgform.OnlyOneDocument = True
                cfgform.WindowState = FormWindowState.Normal
                cfgform.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformPacConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Verifies the same PAC book structure as PerformPacConfigForm, then shows the registration
    ''' dialog aliased as xFEC670211 instead of the generic book editor.
    ''' </summary>
    Private Sub PerformPacEcodexRegisterForm()
        Try

            Dim interfacedatamgr As New CLS_ConfiguracionPacBAL
            Dim bookinstalled As Boolean

            Dim pBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            pBook.VerifyBookStruct(CLS_ConfiguracionPacBAL.GetBookStructure(My.Resources.AssemblyName), bookinstalled)

            Using frm As New xFEC670211
                ' The production flag is copied from the checkbox when the dialog opens; later
                ' changes to the checkbox do not reach the open dialog.
                frm.IsProductivo = EnProduccionCheckEdit.Checked
                frm.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformPacConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Clamps the CFD decimal count to the range 2 to 6 when focus leaves, so a typed 8 becomes 6
    ''' and a typed 1 becomes 2; while the editor has focus the value can still be outside that
    ''' range.
    ''' </summary>
    Private Sub SpinEditNoDecimalesCFD_Leave(sender As Object, e As EventArgs) Handles SpinEditNoDecimalesCFD.Leave
        If SpinEditNoDecimalesCFD.Value > 6 Then
            SpinEditNoDecimalesCFD.Value = 6
        End If
        If SpinEditNoDecimalesCFD.Value < 2 Then
            SpinEditNoDecimalesCFD.Value = 2
        End If
    End Sub

    ''' <summary>
    ''' Shows a lookup over the CFDI fiscal regime catalog and writes the chosen key into
    ''' RegimenFiscalTextEdit; it assumes the catalog table's first column is the key and the second
    ''' the description.
    ''' </summary>
    Private Sub ShowRegimenFiscalHelp()
        Try
            Dim pBook As New CLS_Book
            ' If the catalog book is missing, only a message is shown and the editor keeps its
            ' value.
            If pBook.ChkifBookExists("CFDIRegimenFiscal") Then
                Dim pData As DataTable
                Dim pDataRow As DataRow
                pData = New CLS_CFDIRegimenFiscalBAL().GetData()
                pDataRow = ayudaF4x_(pData, , "Ayuda de Regimen Fiscal", "Clave", pData.Columns(0).ColumnName, _
                                     "Descripcion", pData.Columns(1).ColumnName)
                ' A Nothing row means no selection was made, so the editor is left unchanged.
                If Not pDataRow Is Nothing Then
                    RegimenFiscalTextEdit.EditValue = pDataRow(pData.Columns(0).ColumnName).ToString.Trim()
                End If
            Else
                MessageBox.Show("Primero debe instalar el book CFDIRegimen Fiscal al seleccionar la version 3.3.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowRegimenFiscalHelp: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns a status code for a satellite program in a project: "NO_INSTALADO" when no record is
    ''' found, "NO_ACTIVADO" when it exists but is inactive, Nothing when installed and active, and
    ''' "SIN_CONEXION" for any exception while building the connection or querying.
    ''' </summary>
    Private Function GetSatelliteAlert(ProjectID As Integer, ProgramCode As String) As String
        Try
            Dim satellite As CLS_SatelliteInfo = (New CLS_SatelliteBAL With {.ConnectionString = xFEC670011.GetProjectConnectionString(ProjectID)}).GetSatellite(ProgramCode)
            If satellite Is Nothing Then
                Return "NO_INSTALADO"
            Else
                If Not satellite.IsActive Then
                    Return "NO_ACTIVADO"
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            Return "SIN_CONEXION"
        End Try
    End Function

    ''' <summary>
    ''' Resolves a connection string for a project: id 0 maps to the system connection string; any
    ''' other id is looked up in the system database first, then through the license service proxy,
    ''' and needs a positive Id to build a SQL connection string from the project's server, user,
    ''' password and database. Callers must handle Nothing, which is returned for an unknown project
    ''' or any exception.
    ''' </summary>
    Public Shared Function GetProjectConnectionString(ProjectId As Integer) As String
        Try
            If ProjectId = 0 Then
                Return [GLOBAL].CONFIG.SystemConnectionString
            Else
                Dim proxy As CLS_LicenseServiceProxy = New CLS_LicenseServiceProxy
                proxy.LicenseServiceActive()
                Dim project As CLS_ProjectInfo = New CLS_Project().GetProjectFromSys(ProjectId)
                ' The license service is only queried when the local system lookup returns
                ' nothing.
                If project Is Nothing Then project = proxy.GetProject(ProjectId)
                If Not project Is Nothing AndAlso project.Id > 0 Then
                    Return SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The custom output-name text is editable only while this box is checked; unchecking it clears
    ''' the text so no stale pattern remains.
    ''' </summary>
    Private Sub chkFormatOutputName_CheckedChanged(sender As Object, e As EventArgs) Handles chkFormatOutputName.CheckedChanged
        txtFormatOutputName.Enabled = chkFormatOutputName.Checked
        If Not chkFormatOutputName.Checked Then
            txtFormatOutputName.Text = String.Empty
        End If
        ' Checking this box unchecks ConservarNombreCheckEdit; with that box's handler doing the
        ' reverse, at most one naming option stays checked, and the chained CheckedChanged on an
        ' unchecked box does nothing, so the two handlers do not loop.
        If chkFormatOutputName.Checked Then
            ConservarNombreCheckEdit.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' F4 in the output-name editor opens xFEC250012 modally; nothing is read back from that form
    ''' here.
    ''' </summary>
    Private Sub txtFormatOutputName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormatOutputName.KeyDown
        If e.KeyCode = Keys.F4 Then
            Using form As New xFEC250012
                form.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the same form as the F4 key.
    ''' </summary>
    Private Sub txtFormatOutputName_DoubleClick(sender As Object, e As EventArgs) Handles txtFormatOutputName.DoubleClick
        Using form As New xFEC250012
            form.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Picks a project for the history database; the guard flag blocks re-entry while the picker is
    ''' open and is restored in Finally even if the picker throws.
    ''' </summary>
    Private Sub IdProyectoHistrorialButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles IdProyectoHistrorialButtonEdit.ButtonClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try

            Cursor = Cursors.WaitCursor
            Using ayudaProyectoSINF As xCNC120011 = New xCNC120011
                With ayudaProyectoSINF
                    If .ShowDialog() = DialogResult.OK Then
                        If Not .ProjectInfo Is Nothing Then
                            ' Only an OK result with a non-null ProjectInfo changes the editor;
                            ' the numeric Id is assigned to the Text property.
                            IdProyectoHistrorialButtonEdit.Text = .ProjectInfo.Id
                        End If
                    End If
                End With

            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("ProjectIdButtonEdit1_ButtonClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' The history project selector is usable only while daily closings are enabled.
    ''' </summary>
    Private Sub CierresDiariosCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles CierresDiariosCheckEdit.CheckedChanged
        If CierresDiariosCheckEdit.Checked Then
            IdProyectoHistrorialButtonEdit.Enabled = True
        Else
            IdProyectoHistrorialButtonEdit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Other half of the mutual exclusion with chkFormatOutputName.
    ''' </summary>
    Private Sub ConservarNombreCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles ConservarNombreCheckEdit.CheckedChanged
        If ConservarNombreCheckEdit.Checked Then
            chkFormatOutputName.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same picker flow as the history project handler, but the Id is stored through EditValue
    ''' rather than Text.
    ''' </summary>
    Private Sub SINFIdTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles SINFIdTextEdit.ButtonClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try

            Cursor = Cursors.WaitCursor
            Using ayudaProyectoSINF As xCNC120011 = New xCNC120011
                With ayudaProyectoSINF
                    If .ShowDialog() = DialogResult.OK Then
                        If Not .ProjectInfo Is Nothing Then
                            SINFIdTextEdit.EditValue = .ProjectInfo.Id
                        End If
                    End If
                End With

            End Using


        Catch ex As Exception
            MessageBox.Show(String.Format("SINFIdButtonEdit1_ButtonClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub RegimenFiscalTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RegimenFiscalTextEdit.ButtonClick
        ShowRegimenFiscalHelp()
    End Sub

    ''' <summary>
    ''' Only index 1 of the feedback combo opens a form (the MS Dynamics GP connection book); any
    ''' other index does nothing.
    ''' </summary>
    Private Sub FeedBackProcessSimpleButton1_Click(sender As Object, e As EventArgs) Handles FeedBackProcessSimpleButton1.Click
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            Select Case ComboRetroalimentacion.SelectedIndex
                Case 1
                    PerformMsDynamicsGPConnectionConfigForm()
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("FeedBackProcessSimpleButton1_Click: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Opens the GP interface book "Conexion Servidor" on its single document, following the same
    ''' verify, resolve and open order as the other configuration openers.
    ''' </summary>
    Private Sub PerformMsDynamicsGPConnectionConfigForm()
        Try

            Dim interfacedatamgr As New CLS_InterfazMsDynamicsGPBAL
            Dim bookinstalled As Boolean

            Dim pBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            pBook.VerifyBookStruct(CLS_InterfazMsDynamicsGPBAL.GetBookStructure(My.Resources.AssemblyName), bookinstalled)

            Using cfgform As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                cfgform.BookId = pBook.GetId("Conexion Servidor")
                cfgform.DocumentNumber = interfacedatamgr.GetDocumentId
                cfgform.OnlyOneDocument = True
                cfgform.WindowState = FormWindowState.Normal
                cfgform.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMsDynamicsGPConnectionConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Requires a CFD version to be selected, then offers a SAT catalog update matched by comparing
    ''' the combo text with the enum member names: CFDI33 downloads the 3.3 catalogs, CFDI40 runs
    ''' the 4.0 migration.
    ''' </summary>
    Private Sub VerificarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerificarBarButtonItem.ItemClick
        Try
            If CFDVersionComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe seleccionar la version de CFD que utilizará el programa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CFDVersionComboBoxEdit.Focus()
                Exit Sub
            End If

            ' Each branch asks for confirmation first, and the success message appears only if the
            ' download or migration returns without throwing; an exception is shown instead.
            If CFDVersionComboBoxEdit.Text = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Then
                If MessageBox.Show("Versión CFDI 3.3 ¿Desea actualizar los catálogos del SAT ahora?", "Descarga catálogos de SAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SetProgramMessage("Actualizando Catálogos del SAT ...")
                    Dim CFDMgr As New CLS_CFDIMaster()
                    CFDMgr.DescargarCatalogosCfdi33(Me)
                    MessageBox.Show("Los catálogos del SAT fueron Descargados y Actualizados Correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            If CFDVersionComboBoxEdit.Text = CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then
                If MessageBox.Show("Versión CFDI 4.0, ¿Desea descargar los catálogos del SAT ahora?", "Descarga catálogos de SAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SetProgramMessage("Actualizando Catálogos del SAT ...")
                    Dim mgr40 As New CLS_CFDIMaster40
                    mgr40.MigrateToCFDI40(Me)
                    MessageBox.Show("Los catálogos del SAT fueron Descargados y Actualizados Correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("VerificarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the bank-account lookup, passing the editor itself as sender so that AyudaCuentasPago
    ''' can act on the control that raised the event.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CuentaPagoButtonEdit.ButtonClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            Dim CFDIManager As New CLS_RecepcionPagos
            CFDIManager.AyudaCuentasPago(sender)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Double-click opens the same bank-account lookup as the button.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_DoubleClick(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.DoubleClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            Dim CFDIManager As New CLS_RecepcionPagos
            CFDIManager.AyudaCuentasPago(sender)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the F4 hint while the account editor has focus; Leave clears it.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_Enter(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de Cuentas de bancos.")
    End Sub

    Private Sub CuentaPagoButtonEdit_Leave(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' The guard is taken on every key press, but only F4 opens the lookup; other keys just reset
    ''' the cursor and program message in Finally.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles CuentaPagoButtonEdit.KeyDown
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            ''''Parches Funcionales'''' 
            If e.KeyCode = Keys.F4 Then
                Dim CFDIManager As New CLS_RecepcionPagos
                CFDIManager.AyudaCuentasPago(sender)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the general configuration into the shared gGeneralConfig and requests credentials
    ''' for its PSECFDI; the check uses what LoadGeneralConfiguracion returns, not values read from
    ''' this form's editors.
    ''' </summary>
    Private Sub VerifyPACSimpleButton_Click(sender As Object, e As EventArgs) Handles VerifyPACSimpleButton.Click
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try

            gGeneralConfig = (New BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)
            ' Reached only when the credential request does not throw, so this message is the
            ' success signal.
            MessageBox.Show("Información verificada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyPACSimpleButton_Click: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
