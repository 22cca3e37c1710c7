' Lets the user view, edit and save the interface configuration. On first activation it loads the
' configuration into the shared gInterfaseBetaConfig object, or a new empty one, and binds seven
' editors to its properties. The two path editors open a directory picker, and Save commits the
' bound values, checks both paths and persists the object. bEnableEvents is cleared while any
' handler runs, so the other guarded handlers ignore clicks until it is restored in Finally.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraEditors.Controls
Public Class xFEC680010

#Region "Objetos Negocio"
    ''' <summary>
    ''' Created during the first activation and reused by the save handler, so the same business
    ''' object loads and saves the configuration.
    ''' </summary>
    Dim InterfaseConfigBAL As CLS_InterfaseBetaConfigBAL
#End Region

#Region "Form"

    Private Sub xFEC680010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated fires each time the form regains focus, so bStart is cleared first; without it
        ' the bindings below would be added again, and DataBindings.Add throws when a control
        ' property is bound twice.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Name
                Try
                    InterfaseConfigBAL = New CLS_InterfaseBetaConfigBAL
                    'Obteniendo configuracion
                    gInterfaseBetaConfig = InterfaseConfigBAL.LoadConfiguration
                    ' When no stored configuration is returned, a new object gives the bindings a
                    ' target, and saving it creates the configuration.
                    If gInterfaseBetaConfig Is Nothing Then
                        gInterfaseBetaConfig = New CLS_InterfaseBetaConfigInfo
                    End If

                    ' The third argument must match a property name of the configuration object.
                    ' Values typed in the editor reach the object only when the binding commits,
                    ' which EndCurrentEdit forces before saving.
                    ImportPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ImportPath")
                    ProcessedPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ProcessedPath")
                    SendEmailResultsCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultEmail")
                    EmailForResultsTextEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "EmailForResults")
                    AutoStartCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AutoStart")
                    CloseWhenFinishCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "CloseWhenFinish")
                    SendResultsToSuppliersCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultsToSuppliers")
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC680010_Activated: {0}", ex.Message))
                    ' Save is disabled when loading or binding fails, so a half-loaded
                    ' configuration cannot be written back.
                    SaveBarLargeButtonItem.Enabled = False
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If

    End Sub

#End Region

#Region "BarItems"

    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Values are committed before validation and saving, so a checkbox toggled just
                ' before clicking Save is already in gInterfaseBetaConfig.
                EndCurrentEdit()
                If FormIsValid() Then
                    InterfaseConfigBAL.Save(gInterfaseBetaConfig)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting DialogResult to OK tells a caller that opened the form with
                    ' ShowDialog that the configuration was saved.
                    DialogResult = Windows.Forms.DialogResult.OK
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

#End Region

#Region "Controls "
    ''' <summary>
    ''' One handler serves both path editors. sender is the editor whose button was clicked, so the
    ''' chosen path goes into that editor, set late-bound through Object.
    ''' </summary>
    Private Sub ImportedDirectoryButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As ButtonPressedEventArgs) Handles ImportPathButtonEdit.ButtonClick, ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Seleccionar el directorio de trabajo...")
                Dim sPath As String = CLS_Directory.SelectPath()
                ' An empty result, such as a cancelled dialog, leaves the current path unchanged.
                If Not String.IsNullOrEmpty(sPath) Then
                    sender.Text = sPath
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ImportedDirectoryButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' A failure here is only shown in a message. The save handler still goes on to validate and
    ''' save whatever values were committed.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            ImportPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            ProcessedPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            SendEmailResultsCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            EmailForResultsTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            AutoStartCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            CloseWhenFinishCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            SendResultsToSuppliersCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' The first empty path shows a warning, moves focus to its editor and returns False. A path of
    ''' only spaces passes this check. After an exception the function ends without Return, so it
    ''' yields False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            'Validando directorio de entrada 
            If String.IsNullOrEmpty(ImportPathButtonEdit.Text) Then
                MessageBox.Show("Debe seleccionar el directorio de entrada para la interfase.", _
                                "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ImportPathButtonEdit.Focus()
                Return False
            End If
            'Validando directorio de salida 
            If String.IsNullOrEmpty(ProcessedPathButtonEdit.Text) Then
                MessageBox.Show("Debe seleccionar el directorio de salida para la interfase.", _
                                "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ProcessedPathButtonEdit.Focus()
                Return False
            End If
            'Retorno final
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
