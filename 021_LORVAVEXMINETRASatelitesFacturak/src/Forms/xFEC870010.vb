' Form whose load handler shows the form's Name in a status bar item and whose Add button handler
' switches the wait cursor on and off. Both handlers share the bEnableEvents flag as a reentrancy
' guard, clearing it on entry and restoring it in Finally.
Imports LORVAVEX.MINETRA.Bases
Imports LORVAVEX.MINETRA.Library
Imports LORVAVEX.MINETRA.Utility
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports System.Windows.Forms.ComboBox
Imports DevExpress.XtraReports
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib.RP.ComplementoPago


Namespace Forms


Public Class xFEC870010

    Private Sub xFEC870010_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' Both flags must be True, and clearing them first stops events raised during loading from
        ' re-entering.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False

                Try
                    FormNameBarStaticItem.Caption = Me.Name

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    ' Restored even after an error, so the form's other handlers keep running.
                    bStart = True
                    bEnableEvents = True

                End Try
            End If
        End If
    End Sub

    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor


            Try



            Finally


                ' Reset in Finally, so a throw cannot leave the button dead or the cursor stuck.
                bEnableEvents = True
                Cursor = Cursors.Default

            End Try
        End If

    End Sub


End Class
End Namespace
