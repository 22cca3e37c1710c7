''' <summary>
''' Shows the configured addenda templates in a grid and lets the user create, edit and delete them,
''' preview or print the grid, export it to Excel and open the search panel. The handlers that load
''' or change data share the bEnableEvents flag as a re-entry guard. Each one switches to the wait
''' cursor and restores the flag, the cursor and the status message in its Finally block. After any
''' change, LoadDatasource refills the grid from CLS_AddendaBAL.GetAddendaTemplates. Creating and
''' editing both go through the xFEC700011 dialog, and the grid reloads only when that dialog
''' returns OK.
''' </summary>
Public Class xFEC700010

    Private Sub xFEC700010_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' bStart makes this setup run on the first activation only, so returning focus to the form
        ' later does not reload the grid.
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor

                FormNameBarStaticItem.Caption = Me.Name 'Pasarle al control bar el identificador de la forma de un lado para que sea mas facil identificarla.

                Try
                    GridView1.ShowFindPanel()

                    LoadDatasource()
                Catch ex As Exception
                    MessageBox.Show($"xFEC700010_Activated: {ex.Message}")
                Finally
                    SetProgramMessage("")

                    bEnableEvents = True

                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub BarButtonItemDelete_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemDelete.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                ' With an empty grid or no focused row the click does nothing and shows no
                ' message.
                If GridControlAddendas.DataSource IsNot Nothing AndAlso GridView1.GetFocusedRow IsNot Nothing Then 'Revisar que el BindindSource contenga informacion.
                    Dim obj As CLS_AddendaInfo = TryCast(GridView1.GetFocusedRow, CLS_AddendaInfo)

                    ' TryCast gives Nothing when the focused row is not a CLS_AddendaInfo, which
                    ' leads to the message in the Else branch instead of an exception.
                    If obj IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar la addenda seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' The Id is negated before Save is called, so an addenda with Id 7 is
                            ' passed as -7. The sign flip is the only thing that separates this
                            ' call from an ordinary save.
                            obj.Id *= -1

                            Dim oAddendaBAL As New BusinessLayer.CLS_AddendaBAL
                            Try
                                oAddendaBAL.Save(obj)
                            Catch
                                ' If Save throws, the sign is flipped back so the object in the
                                ' grid keeps its real Id (7 again). The error is then rethrown to
                                ' the outer Catch, which reports it.
                                obj.Id *= -1
                                Throw
                            End Try

                            ' Reloading replaces the whole data source, so the deleted row
                            ' disappears from the grid.
                            LoadDatasource()

                            MessageBox.Show("Addenda eliminada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("No es posible eliminar la addenda seleccionada.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"BarButtonItemDelete_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")

                bEnableEvents = True

                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub BarButtonItemEdit_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemEdit.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                If GridControlAddendas.DataSource IsNot Nothing AndAlso GridView1.GetFocusedRow IsNot Nothing Then 'Revisar que el BindindSource contenga informacion.
                    Using X As New xFEC700011
                        With X
                            ' The Id is passed before ShowDialog so the dialog opens on the
                            ' focused addenda. CType throws if the row has another type, and the
                            ' outer Catch then reports the error.
                            .AddendaId = (CType(GridView1.GetFocusedRow, CLS_AddendaInfo)).Id

                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                LoadDatasource()
                            End If
                        End With
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show($"EditBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")

                bEnableEvents = True

                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub BarButtonItemNew_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemNew.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                ' No AddendaId is set here, which is the only difference from the edit path.
                Using X As New xFEC700011
                    With X
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadDatasource()
                        End If
                    End With
                End Using
            Catch ex As Exception
                MessageBox.Show($"AddBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")

                bEnableEvents = True

                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridControlAddendas_DoubleClick(sender As Object, e As EventArgs) Handles GridControlAddendas.DoubleClick
        ' Goes through the Edit button, so a double-click gets the same guard, cursor and reload
        ' behaviour.
        BarButtonItemEdit.PerformClick()
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridControlAddendas.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControlAddendas)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

    Private Sub LoadDatasource()
        Try
            SetProgramMessage("Obteniendo las addendas configuradas...")

            Dim oBAL As New BusinessLayer.CLS_AddendaBAL

            ' Load errors are caught here, so callers never see them. The status text set above is
            ' cleared by the caller's Finally block.
            GridControlAddendas.DataSource = oBAL.GetAddendaTemplates

        Catch ex As Exception
            MessageBox.Show($"LoadDatasource: {ex.Message}")
        End Try
    End Sub
End Class
