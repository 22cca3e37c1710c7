' Lets the user pick a project once a license is validated. When the license control reports
' validation, the projects for its serial key are fetched through that control's service proxy,
' bound to the grid, and the grid's group is made visible. Choosing the focused row by bar button
' or grid double-click stores it in ProjectInfo and closes the form with OK. Each handler clears
' the shared bEnableEvents flag while it runs, so a re-entrant event does nothing.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects


Namespace Forms
Public Class xCNC120011

    ''' <summary>
    ''' Set only by the selection handler, just before the form closes with OK.
    ''' </summary>
    Public Property ProjectInfo As CLS_ProjectInfo

    Private Sub ValidateLicenseXtraUserControl1_LicenseValidated(ByVal Sender As System.Object, e As System.EventArgs) Handles ValidateLicenseXtraUserControl1.LicenseValidated
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor

                If ValidateLicenseXtraUserControl1.LicenseInfo IsNot Nothing Then
                    SetProgramMessage("Obteniendo la informacion de los proyectos...")
                    ' Clearing first means a failed fetch leaves the grid empty instead of showing
                    ' an earlier license's projects.
                    ProjetsGridControl.DataSource = Nothing
                    Dim oProjects As List(Of CLS_ProjectInfo) = ValidateLicenseXtraUserControl1.LicenseServiceProxy.GetProjects(ValidateLicenseXtraUserControl1.LicenseInfo.SerialKey)
                    ProjetsGridControl.DataSource = oProjects
                    ProjectsGridView.BestFitColumns()
                    ProjectsLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always

                Else
                    MessageBox.Show("No ha especificado la licencia para obtener los proyectos.")

                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateLicenseXtraUserControl1_LicenseValidated: {0}", ex.Message))

            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                ' Restored in Finally so an exception cannot leave every handler permanently
                ' disabled.
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub SelectionBarButtonItem_ItemClick(ByVal sender As System.Object, e As ItemClickEventArgs) Handles SelectionBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                ' The row object is converted to CLS_ProjectInfo on assignment; a conversion
                ' failure is caught and shown below.
                Me.ProjectInfo = ProjectsGridView.GetFocusedRow()
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            Catch ex As Exception
                MessageBox.Show(String.Format("SelectionBarButtonItem_ItemClick: {0}", ex.Message))

            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ProjetsGridControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ProjetsGridControl.DoubleClick
        ' A double-click goes through the button so both paths share the same guarded selection
        ' logic.
        Me.SelectionBarButtonItem.PerformClick()
    End Sub
End Class
End Namespace
