' Configuration form logic for the invoicing satellite. FormIsValid checks the entries in a fixed
' order. The Perform…Form methods first pass a book structure to VerifyBookStruct, then open the
' generic document editor xEBC110014 on a single document of that book. Shared state links the
' handlers. The flag bEnableEvents blocks re-entry into the project-picker and feedback buttons
' while a dialog is open. CFDVersionComboBoxEdit decides whether the default payment account item
' is visible, and FormIsValid only requires that account while the item is visible.
' GetProjectConnectionString and GetSatelliteAlert together turn a project id into a satellite
' status code.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Partial Public Class xFEC670011
    Inherits WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Declared WithEvents so the Handles clause of chkFormatOutputName_CheckedChanged binds to it.
    ''' Its checked state decides whether txtFormatOutputName is editable, and it excludes
    ''' ConservarNombreCheckEdit.
    ''' </summary>
    Private WithEvents chkFormatOutputName As DevExpress.XtraEditors.CheckEdit

    ''' <summary>
    ''' Runs the rules in order and stops at the first failure, which shows a warning, usually
    ''' focuses the offending control and returns False. True is returned only when every rule
    ''' passes. If an exception occurs, its message is shown and the function falls through to the
    ''' Boolean default, False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try

            If CFDVersionComboBoxEdit.SelectedIndex < 0 Then

                MessageBox.Show("Debe seleccionar la version de CFD que utilizará el programa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CFDVersionComboBoxEdit.Focus()
                Return False

            End If

            ' Version indexes 1 and 3 require a CFDI service provider, and indexes 2 and 3 require
            ' a fiscal regime. Index 3 therefore needs both, and index 0 needs neither.
            If CFDVersionComboBoxEdit.SelectedIndex = 1 OrElse CFDVersionComboBoxEdit.SelectedIndex = 3 Then

                If PSECFDIComboBoxEdit.SelectedIndex < 0 Then

                    MessageBox.Show("Debe seleccionar el proveedor de servicios de emision de CFDIs.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    PSECFDIComboBoxEdit.Focus()
                    Return False

                End If
            End If

            If CFDVersionComboBoxEdit.SelectedIndex = 2 OrElse CFDVersionComboBoxEdit.SelectedIndex = 3 Then

                If RegimenFiscalTextEdit.Text.Trim = String.Empty Then

                    MessageBox.Show("Debe teclear el régimen fiscal de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    RegimenFiscalTextEdit.Focus()
                    Return False

                End If

            End If

            ' Automatic receivables posting is rejected when the "eConfigGral" book cannot be
            ' found. This rule is skipped entirely in Recibonet mode. No control is focused on
            ' this failure.
            If Not IsRecibonet Then
                If CxCContabilizaAutomaticaCheckEdit.Checked Then
                    Dim oBook As CLS_BookInfo = New CLS_Book().GetBook("eConfigGral")
                    If oBook Is Nothing Then
                        MessageBox.Show("No se puede elegir CxC Contabilización Automática, dado que no está instalado CxC.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If

            ' The payment account is required only while its layout item is visible, which
            ' CFDVersionComboBoxEdit_SelectedValueChanged sets for CFDI33 or CFDI40. It is also
            ' not required in Recibonet mode. An unset EditValue counts as empty.
            If CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always Then
                If String.IsNullOrEmpty(CuentaPagoDefaultLookUpEdit.EditValue) AndAlso Not IsRecibonet Then
                    MessageBox.Show("Debe especificar la cuenta default de pago que se utilizará para recibir los pagos.")
                    CuentaPagoDefaultLookUpEdit.Focus()
                    Return False
                End If
            End If


            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' VerifyBookStruct runs before GetId, so the book structure for the assembly has been
    ''' processed before the editor looks up "GalbedexOnQCfg". OnlyOneDocument together with
    ''' GetDocumentId opens the editor on a single document. The Using block disposes the dialog
    ''' once it closes.
    ''' </summary>
    Private Sub PerformGalbedexOnQConfigForm()
        Try
            Dim oBalGalbedexOn_Q As New CLS_GalbedexOnQBAL
            Dim oBalBook As New CLS_Book
            Dim bResult As Boolean

            oBalBook.VerifyBookStruct(CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), bResult)

            Using oForm As New WinForms.eBook.xEBC110014
                With oForm
                    .BookId = oBalBook.GetId("GalbedexOnQCfg")
                    .DocumentNumber = oBalGalbedexOn_Q.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformGalbedexOnQConfigForm: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' The body matches PerformGalbedexOnQConfigForm step for step, so it opens the same
    ''' "GalbedexOnQCfg" book and document. Only the prefix of the error message differs.
    ''' </summary>
    Private Sub PerformMicrosPOSConfigForm()
        Try
            Dim oBalGalbedexOn_Q As New CLS_GalbedexOnQBAL
            Dim oBalBook As New CLS_Book
            Dim bResult As Boolean

            oBalBook.VerifyBookStruct(CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), bResult)

            Using oForm As New WinForms.eBook.xEBC110014
                With oForm
                    .BookId = oBalBook.GetId("GalbedexOnQCfg")
                    .DocumentNumber = oBalGalbedexOn_Q.GetDocumentId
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
    ''' Follows the same verify-then-edit sequence as the other configuration openers, using the
    ''' Navision business class and the "NavisionCfg" book.
    ''' </summary>
    Private Sub PerformNavisionConfigForm()
        Try
            Dim oBalNavision As New CLS_XMLNavisionBAL
            Dim oBalBook As New CLS_Book
            Dim bResult As Boolean

            oBalBook.VerifyBookStruct(CLS_XMLNavisionBAL.GetBookStructure(My.Resources.AssemblyName), bResult)

            Using oForm As New WinForms.eBook.xEBC110014
                With oForm
                    .BookId = oBalBook.GetId("NavisionCfg")
                    .DocumentNumber = oBalNavision.GetDocumentId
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
    ''' Follows the same verify-then-edit sequence for the PAC configuration, editing the single
    ''' document of the "eFact_ConfigPAC" book.
    ''' </summary>
    Private Sub PerformPacConfigForm()
        Try
            Dim oBalPac As New CLS_ConfiguracionPacBAL
            Dim oBalBook As New CLS_Book
            Dim bResult As Boolean

            oBalBook.VerifyBookStruct(CLS_ConfiguracionPacBAL.GetBookStructure(My.Resources.AssemblyName), bResult)

            Using oForm As New WinForms.eBook.xEBC110014
                With oForm
                    .BookId = oBalBook.GetId("eFact_ConfigPAC")
                    .DocumentNumber = oBalPac.GetDocumentId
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
    ''' Checks the PAC book structure with VerifyBookStruct, then opens xFEC670211 instead of the
    ''' generic editor. It passes the production/test choice from EnProduccionCheckEdit through
    ''' IsProductivo.
    ''' </summary>
    Private Sub PerformPacEcodexRegisterForm()
        Try
            Dim oBalPac As New CLS_ConfiguracionPacBAL
            Dim oBalBook As New CLS_Book
            Dim bResult As Boolean

            oBalBook.VerifyBookStruct(CLS_ConfiguracionPacBAL.GetBookStructure(My.Resources.AssemblyName), bResult)

            Using oForm As New xFEC670211

                oForm.IsProductivo = EnProduccionCheckEdit.Checked()
                oForm.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformPacConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Clamps the number of CFD decimals to the range 2..6 when the editor loses focus. For
    ''' example, 8 becomes 6, 1 becomes 2, and 4 is kept.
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
    ''' Shows a lookup over the regime catalogue only when the "CFDIRegimenFiscal" book exists;
    ''' otherwise it shows a message. The table's first column is used as the key and its second as
    ''' the description, so GetData must return at least two columns.
    ''' </summary>
    Private Sub ShowRegimenFiscalHelp()
        Try
            Dim oBalBook = New CLS_Book
            If oBalBook.ChkifBookExists("CFDIRegimenFiscal") = True Then
                Dim oBalRegimenFiscal = New Business.CLS_CFDIRegimenFiscalBAL
                Dim dt = oBalRegimenFiscal.GetData
                Dim dr = Funciones.ayudaF4x_(dt, myResourcesProxy.Global_MsgBoxTitle, "Ayuda de Regimen Fiscal",
                          "Clave", dt.Columns(0).ColumnName, "Descripcion", dt.Columns(1).ColumnName, "", "", "", "")

                ' A Nothing row, meaning no selection was made, leaves the current regime text
                ' unchanged.
                If Not dr Is Nothing Then
                    RegimenFiscalTextEdit.EditValue = dr(dt.Columns(0).ColumnName).ToString.Trim
                End If
            Else
                MessageBox.Show("Primero debe instalar el book CFDIRegimen Fiscal al seleccionar la version 3.3.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowRegimenFiscalHelp: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the program's satellite is installed and active. Otherwise it returns a
    ''' status code: "NO_INSTALADO" when no satellite record is found, "NO_ACTIVADO" when the record
    ''' is inactive, and "SIN_CONEXION" for any exception raised along the way.
    ''' </summary>
    Private Function GetSatelliteAlert(ProjectID As Integer, ProgramCode As String) As String
        Try
            Dim oBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
            oBAL.ConnectionString = GetProjectConnectionString(ProjectID)

            Dim szSatAlert = oBAL.GetSatellite(ProgramCode)

            If szSatAlert Is Nothing Then
                Return "NO_INSTALADO"

            ElseIf Not szSatAlert.IsActive Then
                Return "NO_ACTIVADO"

            End If

            Return Nothing

        Catch ex As Exception
            Return "SIN_CONEXION"
        End Try

    End Function

    ''' <summary>
    ''' A project id of 0 maps straight to the system connection string. Any other id is looked up
    ''' first in the system's own project list and then through the license service. A connection
    ''' string is built from the project's eBook server, user, password and database only when a
    ''' project is found with Id &gt; 0. Every other outcome, exceptions included, yields Nothing.
    ''' </summary>
    Public Shared Function GetProjectConnectionString(ProjectId As Integer) As String
        Try
            If ProjectId = 0 Then
                Return [GLOBAL].CONFIG.SystemConnectionString
            End If

            Dim oLicenseService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            oLicenseService.LicenseServiceActive()

            Dim oBALProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim xProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = oBALProject.GetProjectFromSys(ProjectId)

            ' Falls back to the license service only when the system has no record for this id.
            If xProject Is Nothing Then
                xProject = oLicenseService.GetProject(ProjectId)
            End If

            If Not xProject Is Nothing Then
                If xProject.Id > 0 Then
                    Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(xProject.EbookServer, xProject.EbookUser, xProject.EbookPassword, xProject.EbookDatabase)
                End If
            End If

            Return Nothing

        Catch ex As Exception

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Checking enables the format text and clears ConservarNombreCheckEdit. Unchecking disables
    ''' the text and empties it. Setting the other box to False does not loop back, because its
    ''' handler only acts when that box becomes checked.
    ''' </summary>
    Private Sub chkFormatOutputName_CheckedChanged(sender As Object, e As EventArgs) Handles chkFormatOutputName.CheckedChanged
        txtFormatOutputName.Enabled = chkFormatOutputName.Checked

        If Not chkFormatOutputName.Checked Then
            txtFormatOutputName.Text = String.Empty
        End If

        If chkFormatOutputName.Checked Then
            ConservarNombreCheckEdit.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' F4 opens the literal help form xFEC250012. The double-click handler below opens the same
    ''' form.
    ''' </summary>
    Private Sub txtFormatOutputName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormatOutputName.KeyDown
        If e.KeyCode = Keys.F4 Then
            'Mostrar forma de ayuda de literales
            Using oForm As New xFEC250012
                oForm.ShowDialog()
            End Using
        End If
    End Sub

    Private Sub txtFormatOutputName_DoubleClick(sender As Object, e As EventArgs) Handles txtFormatOutputName.DoubleClick
        Using oForm As New xFEC250012
            oForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The bEnableEvents guard stops a second click from opening another picker while one is shown.
    ''' The Finally block clears the program message, restores the cursor and re-enables events even
    ''' when the dialog throws.
    ''' </summary>
    Private Sub IdProyectoHistrorialButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles IdProyectoHistrorialButtonEdit.ButtonClick
        If bEnableEvents Then
            Dim oDlgResult As DialogResult

            bEnableEvents = False

            Try

                Cursor = Cursors.WaitCursor

                Using oForm As New WinForms.Chk_Net.Forms.xCNC120011 'Servicios Satelites

                    oDlgResult = oForm.ShowDialog()

                    If oDlgResult = DialogResult.OK Then

                        ' The project id is copied only when the picker returns OK with a project
                        ' selected. Cancelling leaves the field unchanged.
                        If Not oForm.ProjectInfo Is Nothing Then
                            IdProyectoHistrorialButtonEdit.Text = oForm.ProjectInfo.Id
                        End If

                    End If
                End Using

            Catch ex As Exception
                MessageBox.Show(String.Format("ProjectIdButtonEdit1_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try

        End If
    End Sub

    ''' <summary>
    ''' The history project field can be edited only while daily closings are enabled.
    ''' </summary>
    Private Sub CierresDiariosCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles CierresDiariosCheckEdit.CheckedChanged
        If CierresDiariosCheckEdit.Checked Then
            IdProyectoHistrorialButtonEdit.Enabled = True
        Else
            IdProyectoHistrorialButtonEdit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Completes the mutual exclusion with chkFormatOutputName. Preserving the original name turns
    ''' off custom name formatting.
    ''' </summary>
    Private Sub ConservarNombreCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles ConservarNombreCheckEdit.CheckedChanged
        If ConservarNombreCheckEdit.Checked Then
            chkFormatOutputName.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the same guarded picker flow as the history project button, but writes the chosen
    ''' project id into SINFIdTextEdit.EditValue.
    ''' </summary>
    Private Sub SINFIdTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles SINFIdTextEdit.ButtonClick
        If bEnableEvents Then
            Dim oDlgResult As DialogResult

            bEnableEvents = False

            Try

                Cursor = Cursors.WaitCursor

                Using oForm As New WinForms.Chk_Net.Forms.xCNC120011 'Servicios Satelites

                    oDlgResult = oForm.ShowDialog()

                    If oDlgResult = DialogResult.OK Then

                        If Not oForm.ProjectInfo Is Nothing Then
                            SINFIdTextEdit.EditValue = oForm.ProjectInfo.Id
                        End If

                    End If
                End Using

            Catch ex As Exception
                MessageBox.Show(String.Format("SINFIdButtonEdit1_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try

        End If
    End Sub

    Private Sub RegimenFiscalTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RegimenFiscalTextEdit.ButtonClick
        ShowRegimenFiscalHelp()
    End Sub

    ''' <summary>
    ''' Uses the same bEnableEvents guard as the project pickers, so only one feedback configuration
    ''' dialog can run at a time.
    ''' </summary>
    Private Sub FeedBackProcessSimpleButton1_Click(sender As Object, e As EventArgs) Handles FeedBackProcessSimpleButton1.Click
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim oProgramaDestino As ePrograms.eFEC670220
                ' The combo's SelectedIndex is converted directly to the eFEC670220 enum, so the
                ' item order in the combo must match the enum's numeric values.
                oProgramaDestino = ComboRetroalimentacion.SelectedIndex

                ' Only MsDynamicsGP opens a configuration form. Every other destination, and no
                ' selection, does nothing.
                Select Case oProgramaDestino
                    Case = ePrograms.eFEC670220.MsDynamicsGP
                        PerformMsDynamicsGPConnectionConfigForm()
                    Case Else
                        'No hace nada

                End Select

            Catch ex As Exception
                MessageBox.Show(String.Format("FeedBackProcessSimpleButton1_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Follows the verify-then-edit sequence with the Ms Dynamics GP business class, editing the
    ''' single document of the "Conexion Servidor" book.
    ''' </summary>
    Private Sub PerformMsDynamicsGPConnectionConfigForm()
        Try
            Dim oBalMsDynamicsGP As New CLS_InterfazMsDynamicsGPBAL
            Dim oBalBook As New CLS_Book
            Dim bResult As Boolean

            oBalBook.VerifyBookStruct(CLS_InterfazMsDynamicsGPBAL.GetBookStructure(My.Resources.AssemblyName), bResult)

            Using oForm As New WinForms.eBook.xEBC110014
                With oForm
                    .BookId = oBalBook.GetId("Conexion Servidor")
                    .DocumentNumber = oBalMsDynamicsGP.GetDocumentId
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMsDynamicsGPConnectionConfigForm: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Compares the combo text with the enum names CFDI33 and CFDI40. Only those two versions show
    ''' the default payment account, which FormIsValid then requires.
    ''' </summary>
    Private Sub CFDVersionComboBoxEdit_SelectedValueChanged(sender As Object, e As EventArgs) Handles CFDVersionComboBoxEdit.SelectedValueChanged
        If CFDVersionComboBoxEdit.Text = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Or CFDVersionComboBoxEdit.Text = CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then
            CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
        Else
            CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        End If
    End Sub
End Class
