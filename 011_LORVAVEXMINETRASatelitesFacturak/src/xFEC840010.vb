' Shows the email ruler records returned by CLS_EmailRulerBAL.GetEntityObject in
' eMailRulersGridControl and acts on them from ribbon buttons: print preview, Excel export, a
' find-panel toggle, add and edit through the xFEC850010 dialog, and delete after confirmation.
' The button handlers run only while bEnableEvents is True. All but edit clear it while they work,
' and every one restores it in Finally, so a second click during work is ignored. Each path that
' changes data ends by calling LoadDataSource, which replaces the grid's data source with a newly
' fetched list instead of updating rows.
Imports LORVAVEX.MINETRA.Satelites.Facturak.FacadeLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer


Public Class xFEC840010
    ''' <summary>
    ''' Both bStart and bEnableEvents must be True to load. Both are set back to True in Finally
    ''' even when loading throws, so a failed load does not lock out the form's other handlers.
    ''' </summary>
    Private Sub xFEC840010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False

                Try
                    Me.FormNameBarStaticItem.Caption = Me.Name
                    ' This status text is cleared in Finally once loading ends or fails.
                    Me.SetProgramMessage("Cargando Informacion")

                    Call Me.LoadDataSource()

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    Me.SetProgramMessage("")
                End Try
            End If
        End If
    End Sub


    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                Me.eMailRulersGridView.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.eMailRulersGridControl)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                ' Toggles the find panel: a click while it is visible hides it, and a click
                ' otherwise shows it.
                If Me.eMailRulersGridView.IsFindPanelVisible Then
                    Me.eMailRulersGridView.HideFindPanel()
                Else
                    Me.eMailRulersGridView.ShowFindPanel()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub AddBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                ' Ruler_Info is not set here, which is what separates adding from editing. The
                ' list reloads after the dialog closes whatever the result, because the ShowDialog
                ' return value is not checked.
                Using xForm As New xFEC850010
                    xForm.ShowDialog()
                    Call Me.LoadDataSource()
                End Using

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub EditBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        If bEnableEvents Then

            Try
                Dim ruler_Info As CLS_EmailRulersInfo

                ' With no focused row, the empty Then branch makes the click do nothing.
                If Me.eMailRulersGridView.GetFocusedRow Is Nothing Then
                Else
                    Using xForm As New xFEC850010
                        ' The focused row object is passed to the dialog through Ruler_Info, so
                        ' the dialog gets the same CLS_EmailRulersInfo instance the grid row
                        ' holds. LoadDataSource afterwards swaps in a fresh list either way.
                        ruler_Info = Me.eMailRulersGridView.GetFocusedRow
                        xForm.Ruler_Info = ruler_Info
                        xForm.ShowDialog()
                        Call Me.LoadDataSource()
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub DeleteBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                Dim emailRuler_id As Integer
                Dim emailRulolerBAL As CLS_EmailRulerBAL
                Dim oResult As Integer

                If Me.eMailRulersGridView.GetFocusedRow Is Nothing Then
                Else
                    If MessageBox.Show("Confirma que desea eliminar el registro seleccionado?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        ' The focused row's Id cell is converted to Integer implicitly. A
                        ' non-numeric value throws and ends up in the Catch message box.
                        emailRuler_id = Me.eMailRulersGridView.GetFocusedRowCellValue("Id")

                        emailRulolerBAL = New CLS_EmailRulerBAL
                        oResult = emailRulolerBAL.Delete(emailRuler_id)

                        ' Delete's return is treated as a count of removed rows. Only a positive
                        ' result shows the confirmation and reloads, while zero leaves the grid as
                        ' it was with no message.
                        If oResult > 0 Then
                            MessageBox.Show("Registro eliminado.")

                            Call Me.LoadDataSource()
                        End If
                    End If

                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Called on load and after add, edit and delete. Any exception from GetEntityObject is not
    ''' caught here, so it reaches the caller's Catch and is shown in a message box.
    ''' </summary>
    Private Sub LoadDataSource()
        Dim emailRulerBAL As New CLS_EmailRulerBAL
        Dim emailRulerBOL_Lst As List(Of CLS_EmailRulersInfo)

        emailRulerBOL_Lst = emailRulerBAL.GetEntityObject
        Me.eMailRulersGridControl.DataSource = emailRulerBOL_Lst
    End Sub

    Private Sub RibbonControl_Click(sender As Object, e As EventArgs) Handles RibbonControl.Click

    End Sub

End Class
