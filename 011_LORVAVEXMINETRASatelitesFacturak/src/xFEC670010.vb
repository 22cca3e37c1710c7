' Edits and saves the general configuration of the Facturak satellite in one form. On first
' activation it fills three combo boxes from enum names, loads the stored configuration through
' the business layer and binds most editors directly to that object's properties. The combo
' selections are not bound: they are copied by index in both directions. Saving first pushes
' pending edits into the object, validates the selections, then hands the same object back to the
' business layer. Each handler that sets bEnableEvents uses it as a re-entrancy guard and restores
' it, the cursor and the status message in Finally, so a failing step does not leave the form
' locked.
Imports DevExpress
Imports DevExpress.Utils
Imports DevExpress.XtraEditors

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Public Class xFEC670010

    Private InterfazConfig As CLS_ConfiguracionInfo
    Private GenericSQLConn As CLS_DatabaseConnectionInfo
    Private ImportProcessConn As CLS_DatabaseConnectionInfo
    ''' <summary>
    ''' Single configuration object shared by the handlers. It is loaded or created on first
    ''' activation, is the source of every data binding, and is the instance passed to Save.
    ''' Replacing it after binding would leave the editors bound to the old instance.
    ''' </summary>
    Private GeneralConfigInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_GeneralConfigInfo

    ''' <summary>
    ''' Setup runs only on the first activation because bStart is cleared at once. Later
    ''' activations, such as returning from a child dialog, would otherwise add duplicate combo
    ''' items, and a second binding to the same control property would throw.
    ''' </summary>
    Private Sub xFEC670010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                Me.StatusMinetraXtraStatusBar.FormName = Me.Name
                Try
                    ' Llenar Combo Process Type
                    Dim ovalues As String() = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eCFDVersion))
                    If ovalues IsNot Nothing AndAlso ovalues.Length > 0 Then
                        For Each odata As String In ovalues
                            Me.CFDVersionComboBoxEdit.Properties.Items.Add(odata)
                        Next
                    End If
                    Dim ivalues As String() = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eImportProcessPrefacturas))
                    If ivalues IsNot Nothing AndAlso ivalues.Length > 0 Then
                        For Each idata As String In ivalues
                            Me.ImportProcessComboBoxEdit.Properties.Items.Add(idata)
                        Next
                    End If
                    Dim values As String() = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.ePSECFDI))
                    If values IsNot Nothing AndAlso values.Length > 0 Then
                        For Each ldata As String In values
                            Me.PSECFDIComboBoxEdit.Properties.Items.Add(ldata)
                        Next
                    End If
                    Dim oBAL1 As New BusinessLayer.CLS_GeneralConfigBAL
                    Me.GeneralConfigInfo = oBAL1.LoadGeneralConfiguracion
                    ' Falls back to a new default object when nothing is stored, so the bindings
                    ' below always have a non-null source.
                    If Me.GeneralConfigInfo Is Nothing Then Me.GeneralConfigInfo = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_GeneralConfigInfo
                    ' Combo selections are set from the numeric enum value rather than bound.
                    ' EndCurrentEdit copies the indexes back before saving.
                    Me.CFDVersionComboBoxEdit.SelectedIndex = Me.GeneralConfigInfo.CFDVersion
                    Me.ImportProcessComboBoxEdit.SelectedIndex = Me.GeneralConfigInfo.ImportProcessPrefacturas
                    Me.FhaCFDsCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "MostrarFhaGenerarCFD")
                    Me.ModoAgenciaAutoCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "ModoAgenciasAuto")

                    Me.PSECFDIComboBoxEdit.SelectedIndex = Me.GeneralConfigInfo.PSECFDI
                    Me.EnProduccionCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "CFDIEnProduccion")
                    Me.UserNameTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "UserName")
                    Me.PasswordTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "Password")
                    Me.ImportInputDirectoryButtonEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "ImportInputDirectory")
                    Me.ImportedDirectoryButtonEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "ImportedDirectory")
                    Me.OldDaysAllowedForImportSpinEdit.DataBindings.Add("Value", Me.GeneralConfigInfo, "OldDaysAllowedForImport")
                    Me.AllowImportUnauthorizedCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "AllowImportUnauthorized")
                    Me.ImportCFDIdentityCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "ImportCFDIdentity")
                    Me.CheckEditWebService.DataBindings.Add("Checked", Me.GeneralConfigInfo, "ValidateforWebService")

                    Me.SpinEditNoDecimalesCFD.DataBindings.Add("Value", Me.GeneralConfigInfo, "NoDecimalesCFD")

                    Me.RegimenFiscalTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "RegimenFiscal")
                    ' The fiscal regime item is shown only when the current year is 2012 or later.
                    ' EndCurrentEdit applies the same test before committing that field.
                    If Not (Now.Year < 2012) Then
                        Me.RegimenFiscalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    End If
                    Me.IdIntegradorTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "IdIntegrador")

                Catch ex As Exception
                    ' Any failure during setup is reported with the handler name prefixed. The
                    ' Finally block still re-enables events and resets the cursor.
                    MessageBox.Show(String.Format("xFEC670010_Activated: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("")
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters here: bound edits and combo indexes are first copied into GeneralConfigInfo,
    ''' then validated, and only a valid object is saved. On success the form closes with
    ''' DialogResult OK so the caller can tell a save happened. When validation fails, the form
    ''' stays open with focus on the offending editor.
    ''' </summary>
    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.EndCurrentEdit()
                If Me.FormIsValid Then
                    Dim oBal1 As New BusinessLayer.CLS_GeneralConfigBAL
                    oBal1.Save(Me.GeneralConfigInfo)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the extra configuration dialog for the import process selected in the combo, comparing
    ''' its index with the enum values. An index matching no Case, such as -1 when nothing is
    ''' selected, does nothing.
    ''' </summary>
    Private Sub SimpleButtonConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButtonConfig.Click
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Select Case Me.ImportProcessComboBoxEdit.SelectedIndex
                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.GalbedexOnQ
                        Me.PerformGalbedexOnQConfigForm()
                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.MicrosHotelClass
                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.MicrosPOS
                        Me.PerformMicrosPOSConfigForm()
                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.Navision
                        Me.PerformNavisionConfigForm()
                End Select
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        Try
            System.Diagnostics.Process.Start("")
        Catch ex As Exception
            MessageBox.Show(String.Format("BarLargeButtonItemAyuda_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Private Sub ImportedDirectoryButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportedDirectoryButtonEdit.ButtonClick, ImportInputDirectoryButtonEdit.ButtonClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

            Catch ex As Exception
                MessageBox.Show(String.Format("ImportedDirectoryButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    'Validaciones

    Private Sub EndCurrentEdit()
        ' Copies the unbound combo indexes into GeneralConfigInfo and forces bound editors to
        ' commit values still being edited. A bound control normally writes back only on
        ' validation, so a value still in the focused editor when Save is clicked could otherwise
        ' be missed. Errors are shown but not rethrown, so Save still goes on to FormIsValid.
        Try
            Me.GeneralConfigInfo.CFDVersion = Me.CFDVersionComboBoxEdit.SelectedIndex
            Me.GeneralConfigInfo.ImportProcessPrefacturas = Me.ImportProcessComboBoxEdit.SelectedIndex

            Me.ModoAgenciaAutoCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            Me.GeneralConfigInfo.PSECFDI = Me.PSECFDIComboBoxEdit.SelectedIndex
            Me.EnProduccionCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.ImportInputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.ImportedDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.OldDaysAllowedForImportSpinEdit.DataBindings("Value").BindingManagerBase.EndCurrentEdit()
            Me.AllowImportUnauthorizedCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.ImportCFDIdentityCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            If Not (Now.Year < 2012) Then
                Me.RegimenFiscalTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks the rules in a fixed order and stops at the first failure, showing a message and
    ''' focusing that control. CFD version index 1 or 3 requires a PSE provider, and index 2 or 3
    ''' requires a non-blank fiscal regime. Example: index 3 with a provider chosen but a regime of
    ''' only spaces fails the third check, because Trim leaves it empty.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If Me.CFDVersionComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe seleccionar la version de CFD que utilizará el programa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.CFDVersionComboBoxEdit.Focus()
                Return False
            End If

            If (Me.CFDVersionComboBoxEdit.SelectedIndex = 1 OrElse Me.CFDVersionComboBoxEdit.SelectedIndex = 3) AndAlso _
            Me.PSECFDIComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe seleccionar el proveedor de servicios de emision de CFDIs.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.PSECFDIComboBoxEdit.Focus()
                Return False
            End If

            If (Me.CFDVersionComboBoxEdit.SelectedIndex = 2 OrElse Me.CFDVersionComboBoxEdit.SelectedIndex = 3) AndAlso _
            Me.RegimenFiscalTextEdit.Text.Trim = String.Empty Then
                MessageBox.Show("Debe teclear el régimen fiscal de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.RegimenFiscalTextEdit.Focus()
                Return False
            End If

            Return True
        Catch ex As Exception
            ' After this message the function ends without a Return, so Visual Basic returns the
            ' default False and Save is skipped.
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Ensures the book structure for this import process exists, then opens the generic book
    ''' document editor modally. The editor is given the book looked up by name and the document
    ''' number supplied by the import-process business object, and is limited to that single
    ''' document. The Using block disposes the dialog once it closes.
    ''' </summary>
    Private Sub PerformGalbedexOnQConfigForm()
        Try
            Dim oImportProcess As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
            ' Crear Libro y Documento
            Dim oBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bSuccess As Boolean
            ' Runs before GetId below, so the book structure is in place when the book is looked
            ' up by name. The structure is built from the assembly name resource.
            oBal.VerifyBookStruct(BusinessLayer.Interfaces.CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), bSuccess)
            ' No sabemos si existe el documento --> NUEVO
            Using xFEB110014 As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                With xFEB110014
                    .BookId = oBal.GetId("GalbedexOnQCfg")
                    .DocumentNumber = oImportProcess.GetDocumentId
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
    ''' Follows the same verify-then-open sequence as PerformGalbedexOnQConfigForm, with the same
    ''' business object, book name and document source.
    ''' </summary>
    Private Sub PerformMicrosPOSConfigForm()
        Try
            Dim oImportProcess As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
            ' Crear Libro y Documento
            Dim oBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bSuccess As Boolean
            oBal.VerifyBookStruct(BusinessLayer.Interfaces.CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), bSuccess)
            ' No sabemos si existe el documento --> NUEVO
            Using xFEB110014 As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                With xFEB110014
                    .BookId = oBal.GetId("GalbedexOnQCfg")
                    .DocumentNumber = oImportProcess.GetDocumentId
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
    ''' Same sequence as PerformGalbedexOnQConfigForm, but the book structure, book name and
    ''' document number come from the Navision XML business object.
    ''' </summary>
    Private Sub PerformNavisionConfigForm()
        Try
            Dim oImportProcess As New BusinessLayer.Interfaces.CLS_XMLNavisionBAL
            ' Crear Libro y Documento
            Dim oBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bSuccess As Boolean
            oBal.VerifyBookStruct(BusinessLayer.Interfaces.CLS_XMLNavisionBAL.GetBookStructure(My.Resources.AssemblyName), bSuccess)
            ' No sabemos si existe el documento --> NUEVO
            Using xFEB110014 As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                With xFEB110014
                    .BookId = oBal.GetId("NavisionCfg")
                    .DocumentNumber = oImportProcess.GetDocumentId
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
    ''' Clamps the CFD decimal count to the range 2 to 6 when focus leaves the editor. For example,
    ''' 8 becomes 6, 1 becomes 2, and 4 is kept unchanged.
    ''' </summary>
    Private Sub SpinEditNoDecimalesCFD_Leave(sender As Object, e As EventArgs) Handles SpinEditNoDecimalesCFD.Leave
        If SpinEditNoDecimalesCFD.Value > 6 Then SpinEditNoDecimalesCFD.Value = 6
        If SpinEditNoDecimalesCFD.Value < 2 Then SpinEditNoDecimalesCFD.Value = 2
    End Sub
End Class
