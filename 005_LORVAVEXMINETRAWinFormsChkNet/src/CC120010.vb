' Dialog that looks up a typed license key, lists the projects returned for it in a grid, binds
' detail text boxes to that same project list, and hands the focused project's Id back to the
' caller with DialogResult OK. Every handler uses the bEnableEvents flag as a reentrancy guard: it
' clears the flag, does its work, and restores it in Finally. Text changes made while the flag is
' off therefore do not start another lookup. The bStart flag limits the setup in Activated to the
' first activation.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET

Public Class CC120010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    ''' <summary>
    ''' Set to the Id of the focused grid row when Select is clicked; otherwise it keeps the Integer
    ''' default of 0.
    ''' </summary>
    Public Property SelectedProject As Integer

    Private Sub CC120010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the form regains focus, so bStart is cleared at once to run
        ' this setup only once.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    StatusMinetraXtraStatusBar.FormName = MyBase.Name
                    LicenseTextEdit.Properties.Mask.UseMaskAsDisplayFormat = True

                Catch ex As Exception
                    MessageBox.Show(String.Format("CC120010_Activated: {0}", ex.Message))

                Finally
                    SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try
            End If
        End If
    End Sub

    Private Sub LicenseTextEdit_TextChanged(sender As Object, e As EventArgs) Handles LicenseTextEdit.TextChanged
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' A lookup runs only when the text is exactly 19 characters long; at any other
                ' length, such as partway through typing, the verification section stays hidden.
                If LicenseTextEdit.Text.Length = 19 Then
                    SetProgramMessage("Validando la licencia seleccionada...")

                    Dim LicenseProxy As New BusinessLayer.CLS_LicenseServiceProxy
                    Dim LicenseInfo As EntityObjects.CLS_LicenseInfo = _
                        LicenseProxy.GetLicense(LicenseTextEdit.Text.Trim())

                    ' A Nothing result is treated as an unknown license and hides the verification
                    ' section.
                    If LicenseInfo IsNot Nothing Then
                        VerificationLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                        Dim Projects As Generic.List(Of EntityObjects.CLS_ProjectInfo) = Nothing
                        Projects = LicenseProxy.GetProjects(LicenseInfo.SerialKey)
                        ' The grid and each detail box below are given the same list object as
                        ' their source.
                        ProjectGridControl.DataSource = Projects

                        ' When no project list comes back, the text boxes keep whatever bindings
                        ' an earlier lookup gave them.
                        If Projects IsNot Nothing Then
                            BindControl(ProjectCodeTextEdit, "Text", Projects, "ProjectKey")
                            BindControl(ServerTextEdit, "Text", Projects, "EbookServer")
                            BindControl(UserNameTextEdit, "Text", Projects, "EbookUser")
                            BindControl(PasswordTextEdit, "Text", Projects, "EbookPassword")
                            BindControl(EbookDbTextEdit, "Text", Projects, "EbookDatabase")
                            BindControl(PassDbTextEdit, "Text", Projects, "PasswordDatabase")
                            BindControl(EstuderDbTextEdit, "Text", Projects, "EstuderDatabase")
                        End If

                    Else
                        VerificationLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                    End If
                Else
                    VerificationLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("LicenseTextEdit_TextChanged: {0}", ex.Message))

            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try
        End If
    End Sub

    Private Sub SelectBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SelectBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' Requires a bound source with at least one row before any row can be read.
                If ProjectGridControl.DataSource IsNot Nothing AndAlso ProjectGridView.RowCount > 0 Then
                    If ProjectGridView.GetFocusedRow() IsNot Nothing Then
                        Me.SelectedProject = TryCast(ProjectGridView.GetFocusedRow, EntityObjects.CLS_ProjectInfo).Id
                        ' Setting OK before Close lets a caller of ShowDialog tell a real
                        ' selection from a cancel and then read SelectedProject.
                        DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("SelectBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try
        End If
    End Sub

    Private Sub BindControl(Control As Control, PropertyName As String, _
                            DataSource As Object, FieldName As String)
        Try
            ' Existing bindings are removed first because WinForms rejects a second binding to the
            ' same property, which would otherwise happen on every later valid lookup.
            If Control.DataBindings.Count > 0 Then
                Control.DataBindings.Clear()
            End If

            ' Binds the named control property to the given field of the items in DataSource.
            Control.DataBindings.Add(PropertyName, DataSource, FieldName)
        Catch ex As Exception
            MessageBox.Show(String.Format("BindControl: {0}", ex.Message))
        End Try
    End Sub

End Class
