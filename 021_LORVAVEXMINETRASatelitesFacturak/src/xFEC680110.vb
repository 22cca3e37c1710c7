' Loads, edits and saves the settings of a file-import interface in a ribbon form. On first
' activation it loads an interface configuration and a general configuration, binds the editors to
' their properties and fills the sort-order combo from an enum. Save pushes pending editor values
' into the bound objects, validates, persists the interface configuration, copies its paths and
' sort order into the general configuration, saves that and closes with OK. The handlers share
' bEnableEvents, which blocks re-entry while one of them runs.
Imports LORVAVEX.MINETRA.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEC680110
    Inherits WinForms.eBookGeneralRibbonForm

    Private InterfaseConfigBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL
    Private GeneralConfigBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
    ''' <summary>
    ''' Bound to GenericPdfCheckEdit and also given three values copied from the interface
    ''' configuration on save, so one Save click writes both objects.
    ''' </summary>
    Private GeneralConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

    ''' <summary>
    ''' Activated fires each time the form regains focus, so bStart limits loading and binding to
    ''' the first activation; adding the same property binding twice would throw.
    ''' </summary>
    Private Sub xFEC680110_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                Try
                    InterfaseConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL()
                    gInterfaseBetaConfig = InterfaseConfigBAL.LoadConfiguration()

                    GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
                    GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()

                    ' A null result from LoadConfiguration is replaced by a new object so the
                    ' bindings below have a data source; GeneralConfigInfo gets no such fallback.
                    If gInterfaseBetaConfig Is Nothing Then gInterfaseBetaConfig = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo()

                    ' Enum.GetNames orders names by underlying value, and the casts at 42 and 116
                    ' treat combo index and enum value as equal, which holds while the values run
                    ' 0, 1, 2 and so on; with values 0, 1, 2, a stored value of 2 selects the
                    ' third item.
                    For Each _renglon As String In System.Enum.GetNames(GetType(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo.eOrdenarProcesadosPor))
                        OrdenarProcesadosPorComboBoxEdit.Properties.Items.Add(_renglon)
                    Next

                    ImportPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ImportPath")
                    ProcessedPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ProcessedPath")
                    SendEmailResultsCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultEmail")
                    EmailForResultsTextEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "EmailForResults")
                    AutoStartCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AutoStart")
                    CloseWhenFinishCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "CloseWhenFinish")
                    SendResultsToSuppliersCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultsToSuppliers")
                    GenericPdfCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "GenericPDF")

                    ' The sort order is not data-bound; it is set here by index and written back
                    ' by hand in EndCurrentEdit.
                    OrdenarProcesadosPorComboBoxEdit.SelectedIndex = CInt(gInterfaseBetaConfig.OrdenarProcesadosPor)

                    AttachResultFileCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AttachResultFile")

                Catch ex As Exception
                    ' With Save disabled, the save handler cannot run against objects or bindings
                    ' that failed to load.
                    SaveBarLargeButtonItem.Enabled = False
                    MessageBox.Show(String.Format("xFEC680010_Activated: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evento utilizado para guardar el registro generado.
    ''' </summary>
    Private Sub SaveBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                'Cerramos la ultima edicion
                Me.EndCurrentEdit()

                If Me.FormIsValid Then
                    ' The two saves are separate; if the general save throws, the interface
                    ' configuration already written stays written and the form stays open showing
                    ' the error.
                    InterfaseConfigBAL.Save(gInterfaseBetaConfig)
                    ' The general configuration receives the processed path, sort order and import
                    ' path so both stores hold the same values.
                    GeneralConfigInfo.ImportedDirectory = gInterfaseBetaConfig.ProcessedPath
                    GeneralConfigInfo.ImportProcessSortBy = CInt(gInterfaseBetaConfig.OrdenarProcesadosPor)
                    GeneralConfigInfo.ImportInputDirectory = gInterfaseBetaConfig.ImportPath
                    GeneralConfigBAL.Save(GeneralConfigInfo)

                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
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
    ''' Serves both path editors; sender is the ButtonEdit whose button was clicked, and its Text is
    ''' set late-bound. An empty or null path leaves the text unchanged, and the new text reaches
    ''' the bound object when EndCurrentEdit runs or the editor validates.
    ''' </summary>
    Private Sub ImportPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportPathButtonEdit.ButtonClick, ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Seleccionar el directorio de trabajo...")
                Dim _sPath As String = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(_sPath) Then sender.Text = _sPath
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportPathButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Ends the pending edit on each binding's manager and copies the combo index into
    ''' OrdenarProcesadosPor. An exception is shown and swallowed, so Save still goes on to validate
    ''' with whatever values were pushed before the failure.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            Me.ImportPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.ProcessedPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.SendEmailResultsCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.EmailForResultsTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.AutoStartCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.CloseWhenFinishCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.SendResultsToSuppliersCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.GenericPdfCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            gInterfaseBetaConfig.OrdenarProcesadosPor = CType(OrdenarProcesadosPorComboBoxEdit.SelectedIndex, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo.eOrdenarProcesadosPor)
            Me.AttachResultFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Checks stop at the first failure, which warns and focuses that editor: import path,
    ''' processed path, then the email only when result emails are enabled. It reads the editors'
    ''' Text, not the bound object, and any exception yields False so Save does not proceed.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(Me.ImportPathButtonEdit.Text) Then
                MessageBox.Show("Debe seleccionar el directorio de entrada para la interfase.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ImportPathButtonEdit.Focus()
                Return False
            ElseIf String.IsNullOrEmpty(Me.ProcessedPathButtonEdit.Text) Then
                MessageBox.Show("Debe seleccionar el directorio de salida para la interfase.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ProcessedPathButtonEdit.Focus()
                Return False
            ElseIf Me.SendEmailResultsCheckEdit.Checked AndAlso Not PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(Me.EmailForResultsTextEdit.Text) Then
                MessageBox.Show("Debe escribir un correo electrónico válido.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.EmailForResultsTextEdit.Focus()
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
        Return False
    End Function

End Class
