' Edits the program's general configuration in a dialog form. On first activation it fills three
' combo boxes with the names of configuration enums, loads the stored configuration through
' CLS_GeneralConfigBAL, and binds the check, text and spin editors to the properties of that
' single object; the combos are set by index instead. Saving first copies the combo indices into
' the object and commits pending binding edits, then validates the form, stores the object and
' closes with DialogResult.OK. A separate button opens a modal eBook form for the import process
' chosen in its combo. Each working handler clears bEnableEvents while it runs and restores it in
' Finally, so a second click during the work is ignored.
Option Strict On
Option Explicit On
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Public Class xFEC670010

    'Variables privadas utilizadas en el diseñador de esta forma.
    'Las instrucciones de los objetos utilizan estas variables.
    'Inicia Sección Diseñador de Instrucciones
    Private InterfazConfig As CLS_ConfiguracionInfo
    Private GenericSQLConn As CLS_DatabaseConnectionInfo
    Private ImportProcessConn As CLS_DatabaseConnectionInfo
    ''' <summary>
    ''' The one configuration object that every data binding on the form targets and that Save
    ''' writes out; it is assigned only during the first activation.
    ''' </summary>
    Private GeneralConfigInfo As CLS_GeneralConfigInfo
    'Termina Sección Diseñador de Instrucciones

    Private Sub xFEC670010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' bStart makes the setup run only on the first activation. Without it, a later activation
        ' would add the enum names to the combos again, and a second DataBindings.Add for the same
        ' control property would throw.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Name
                Try
                    ' Enum.GetNames returns the names ordered by their underlying value. Combo
                    ' item i therefore matches enum value i only while the enum values run 0, 1, 2
                    ' and so on, which the SelectedIndex casts below depend on.
                    Dim CFDVersionEnumNames As String() = System.Enum.GetNames(GetType(CLS_GeneralConfigInfo.eCFDVersion))
                    If CFDVersionEnumNames IsNot Nothing AndAlso CFDVersionEnumNames.Length > 0 Then
                        For Each s As String In CFDVersionEnumNames
                            Me.CFDVersionComboBoxEdit.Properties.Items.Add(s)
                        Next
                    End If
                    Dim ProcesoDeImportacionNames As String() = System.Enum.GetNames(GetType(CLS_GeneralConfigInfo.eImportProcessPrefacturas))
                    If ProcesoDeImportacionNames IsNot Nothing AndAlso ProcesoDeImportacionNames.Length > 0 Then
                        For Each s As String In ProcesoDeImportacionNames
                            Me.ImportProcessComboBoxEdit.Properties.Items.Add(s)
                        Next
                    End If

                    Dim PSECFDINames As String() = System.Enum.GetNames(GetType(CLS_GeneralConfigInfo.ePSECFDI))
                    If PSECFDINames IsNot Nothing AndAlso PSECFDINames.Length > 0 Then
                        For Each s As String In PSECFDINames
                            Me.PSECFDIComboBoxEdit.Properties.Items.Add(s)
                        Next
                    End If
                    Dim ConfigBAL As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
                    ' DirectCast requires the loaded object to really be a CLS_GeneralConfigInfo;
                    ' any other type throws, and the Catch below reports it.
                    Me.GeneralConfigInfo = DirectCast(ConfigBAL.LoadGeneralConfiguracion(), CLS_GeneralConfigInfo)
                    ' With nothing stored, a default instance is used so the bindings and the
                    ' combo indices still have a target.
                    If GeneralConfigInfo Is Nothing Then GeneralConfigInfo = New CLS_GeneralConfigInfo()

                    'LAs opciones poblaciones
                    Me.CFDVersionComboBoxEdit.SelectedIndex = CInt(GeneralConfigInfo.CFDVersion)
                    ' ImportProcessPrefacturas is converted with CInt, which is the reverse of the
                    ' CStr that EndCurrentEdit uses when saving.
                    Me.ImportProcessComboBoxEdit.SelectedIndex = CInt(GeneralConfigInfo.ImportProcessPrefacturas)
                    'Campo de elegir Fecha de facturacion al emitir CFD
                    Me.FhaCFDsCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "MostrarFhaGenerarCFD")
                    'Campor de Modo Agencia Automotriz
                    Me.ModoAgenciaAutoCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "ModoAgenciasAuto")

                    Me.PSECFDIComboBoxEdit.SelectedIndex = CInt(GeneralConfigInfo.PSECFDI)
                    Me.EnProduccionCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "CFDIEnProduccion")

                    Me.UserNameTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "UserName")
                    Me.PasswordTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "Password")

                    Me.ImportInputDirectoryButtonEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "ImportInputDirectory")
                    Me.ImportedDirectoryButtonEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "ImportedDirectory")
                    Me.OldDaysAllowedForImportSpinEdit.DataBindings.Add("Value", Me.GeneralConfigInfo, "OldDaysAllowedForImport")
                    Me.AllowImportUnauthorizedCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "AllowImportUnauthorized")
                    Me.ImportCFDIdentityCheckEdit.DataBindings.Add("Checked", Me.GeneralConfigInfo, "ImportCFDIdentity")
                    Me.CheckEditWebService.DataBindings.Add("Checked", Me.GeneralConfigInfo, "ValidateforWebService")
                    'Número de decimales para la expresión impresa del CFD
                    Me.SpinEditNoDecimalesCFD.DataBindings.Add("Value", Me.GeneralConfigInfo, "NoDecimalesCFD")

                    Me.RegimenFiscalTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "RegimenFiscal")
                    ' The régimen fiscal layout item is shown only when the current-year check
                    ' passes; otherwise it keeps the visibility set in the designer.
                    If Now.Year >= 2012 Then Me.RegimenFiscalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    Me.IdIntegradorTextEdit.DataBindings.Add("Text", Me.GeneralConfigInfo, "IdIntegrador")

                Catch ex As Exception
                    ' Any error during setup is shown with the handler's name. Finally still
                    ' restores the cursor and bEnableEvents, so the form stays usable even if it
                    ' is only partly bound.
                    MessageBox.Show(String.Format("xFEC670010_Activated: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default

                End Try
            End If
        End If
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Close()
    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' This must run before Save so the object holds the combo selections and any edit
                ' still pending in a bound control. Its own errors are shown and swallowed, so
                ' validation and saving still go ahead.
                EndCurrentEdit()
                ' FormIsValid reads the controls directly, not GeneralConfigInfo, so it sees what
                ' the user chose even when an edit was not committed.
                If FormIsValid() Then
                    Dim ConfigInfoBAL As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()

                    ConfigInfoBAL.Save(GeneralConfigInfo)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting DialogResult to OK tells the caller that the configuration was
                    ' stored. Leaving through Exit closes the form without it.
                    DialogResult = Windows.Forms.DialogResult.OK
                    Close()


                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub SimpleButtonConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SimpleButtonConfig.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The raw combo index is cast to the enum. An index of -1 or Ninguno matches no
                ' case that does work, so nothing opens.
                Select Case CType(Me.ImportProcessComboBoxEdit.SelectedIndex, CLS_GeneralConfigInfo.eImportProcessPrefacturas)
                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.GalbedexOnQ
                        PerformGalbedexOnQConfigForm()

                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.MicrosPOS

                        PerformMicrosPOSConfigForm()

                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.Navision
                        PerformNavisionConfigForm()

                    Case CLS_GeneralConfigInfo.eImportProcessPrefacturas.Ninguno
                End Select
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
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

    Private Sub ImportedDirectoryButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportedDirectoryButtonEdit.ButtonClick, ImportInputDirectoryButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try

            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub EndCurrentEdit()
        Try
            ' The combo indices are cast straight to the enum types, which keeps the same
            ' index-equals-value mapping used when loading.
            GeneralConfigInfo.CFDVersion = CType(Me.CFDVersionComboBoxEdit.SelectedIndex, CLS_GeneralConfigInfo.eCFDVersion)
            ' The index is stored as text; for example, index 2 is stored as "2".
            GeneralConfigInfo.ImportProcessPrefacturas = CStr(Me.ImportProcessComboBoxEdit.SelectedIndex)
            ' BindingManagerBase.EndCurrentEdit pushes the control's pending value into
            ' GeneralConfigInfo. Without it, a value typed into a control that still has focus
            ' could be missing from the saved object.
            Me.ModoAgenciaAutoCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            GeneralConfigInfo.PSECFDI = CType(Me.PSECFDIComboBoxEdit.SelectedIndex, CLS_GeneralConfigInfo.ePSECFDI)
            Me.EnProduccionCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            Me.ImportInputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.ImportedDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.OldDaysAllowedForImportSpinEdit.DataBindings("Value").BindingManagerBase.EndCurrentEdit()
            Me.AllowImportUnauthorizedCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.ImportCFDIdentityCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            ' Commits the régimen fiscal binding under the same year condition that makes its
            ' layout item visible.
            If Now.Year >= 2012 Then Me.RegimenFiscalTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show((String.Format("EndCurrentEdit: {0}", ex.Message)))
        End Try

    End Sub

    Private Function FormIsValid() As Boolean
        Try
            ' A negative index means no CFD version was chosen. The message and focus show the
            ' user which field is missing.
            If Me.CFDVersionComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe seleccionar la version de CFD que utilizará el programa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.CFDVersionComboBoxEdit.Focus()
                Return False
            End If
            ' CFD version indices 1 and 3 require a PSE choice, and indices 2 and 3 require a
            ' non-blank régimen fiscal. Index 3 therefore needs both, index 0 needs neither, and
            ' the checks run in that order, so only the first problem found is reported.
            If Me.CFDVersionComboBoxEdit.SelectedIndex = 1 OrElse Me.CFDVersionComboBoxEdit.SelectedIndex = 3 Then
                If Me.PSECFDIComboBoxEdit.SelectedIndex < 0 Then
                    MessageBox.Show("Debe seleccionar el proveedor de servicios de emision de CFDIs.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.PSECFDIComboBoxEdit.Focus()
                    Return False
                End If
            End If
            If Me.CFDVersionComboBoxEdit.SelectedIndex = 2 OrElse Me.CFDVersionComboBoxEdit.SelectedIndex = 3 Then
                ' Trim means a value made only of spaces counts as blank.
                If Me.RegimenFiscalTextEdit.Text.Trim = String.Empty Then
                    MessageBox.Show("Debe teclear el régimen fiscal de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.RegimenFiscalTextEdit.Focus()
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' After an exception the function reaches End Function without a Return, so it yields
            ' False and the save does not happen.
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function


    Private Sub PerformGalbedexOnQConfigForm()
        Try
            ' The BAL supplies the document number of the single configuration document, and its
            ' shared GetBookStructure supplies the book layout for this assembly.
            Dim GalbedexOnQBAL As CLS_GalbedexOnQBAL = New CLS_GalbedexOnQBAL()
            Dim book As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim bOk As Boolean

            ' The book structure is verified first; GetId then looks up the book's id by the name
            ' "GalbedexOnQCfg". The bOk result is not read afterwards.
            book.VerifyBookStruct(CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), bOk)

            ' The modal form is shown on one fixed document (OnlyOneDocument), and Using disposes
            ' it after ShowDialog returns.
            Using EmailConfigWinForm = New eBook.xEBC110014()
                With EmailConfigWinForm
                    .BookId = book.GetId("GalbedexOnQCfg")
                    .DocumentNumber = GalbedexOnQBAL.GetDocumentId()
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                End With
                EmailConfigWinForm.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformGalbedexOnQConfigForm: {0}", ex.Message))
        End Try
    End Sub


    Private Sub PerformMicrosPOSConfigForm()
        Try
            ' Follows the same steps as PerformGalbedexOnQConfigForm, with the same BAL, book name
            ' and document number, and reports errors under its own name.
            Dim GalbedexOnQBAL As CLS_GalbedexOnQBAL = New CLS_GalbedexOnQBAL()
            Dim book As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim bOk As Boolean

            book.VerifyBookStruct(CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), bOk)

            Using EmailConfigWinForm = New eBook.xEBC110014()
                With EmailConfigWinForm
                    .BookId = book.GetId("GalbedexOnQCfg")
                    .DocumentNumber = GalbedexOnQBAL.GetDocumentId()
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                End With
                EmailConfigWinForm.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMicrosPOSConfigForm: {0}", ex.Message))
        End Try
    End Sub

    Private Sub PerformNavisionConfigForm()
        Try
            ' Uses the Navision BAL's book structure and document number and looks up the book
            ' named "NavisionCfg"; apart from that, the steps match the other configuration
            ' openers.
            Dim XMLNavisionBAL As CLS_XMLNavisionBAL = New CLS_XMLNavisionBAL()
            Dim book As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim bOk As Boolean

            book.VerifyBookStruct(CLS_XMLNavisionBAL.GetBookStructure(My.Resources.AssemblyName), bOk)

            Using EmailConfigWinForm = New eBook.xEBC110014()
                With EmailConfigWinForm
                    .BookId = book.GetId("NavisionCfg")
                    .DocumentNumber = XMLNavisionBAL.GetDocumentId()
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                End With
                EmailConfigWinForm.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformNavisionConfigForm: {0}", ex.Message))
        End Try
    End Sub

    Private Sub SpinEditNoDecimalesCFD_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpinEditNoDecimalesCFD.Leave
        ' The number of decimals is clamped to the range 2 to 6 when the editor loses focus. For
        ' example, 9 becomes 6, 0 becomes 2, and 4 stays as it is. A value set in code without
        ' leaving the editor is not clamped.
        If Me.SpinEditNoDecimalesCFD.Value > 6 Then Me.SpinEditNoDecimalesCFD.Value = 6
        If Me.SpinEditNoDecimalesCFD.Value < 2 Then Me.SpinEditNoDecimalesCFD.Value = 2
    End Sub
End Class
