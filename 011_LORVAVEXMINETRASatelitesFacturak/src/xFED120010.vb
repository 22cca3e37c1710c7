' Lists the header rows of one third-party payment's book dataset in a grid, and lets the user
' add, edit or delete them through the xFED130010 dialog. The dataset is loaded once, on Load,
' filtered by the IDPagoTercero value, so that property has to be set before the form is shown.
' Each action changes HeaderTable, calls BookDataset.Update, then refreshes GridView1. Every
' handler catches its own exceptions and shows the message prefixed with the handler's name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFED120010
    Private BookDataset As CLS_BookDataset
    Private _IdPagoTercero As Short
    Property IDPagoTercero As Short
        Get
            Return _IdPagoTercero
        End Get
        Set(value As Short)
            _IdPagoTercero = value
        End Set
    End Property

    Private Sub xFED120010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The filter is built as text from the current id; for example, an id of 7 gives
            ' "IDPagoTercero = 7". Changing the property after Load does not reload the grid.
            BookDataset = New CLS_BookDataset(CLS_PartesTercerosBAL.BookName, $"IDPagoTercero = {_IdPagoTercero}")
            PartesGridControl.DataSource = BookDataset.HeaderTable

        Catch ex As Exception
            MessageBox.Show($"xFED120010_Load: {ex.Message}", "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        Try
            Dim NewRow = BookDataset.HeaderTable.NewRow
            ' The new row carries the payment id so it matches the load filter and stays visible
            ' after refresh.
            NewRow("IDPagoTercero") = _IdPagoTercero

            Using EditForm As New xFED130010
                With EditForm
                    .EditingRow = NewRow
                    If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The row joins HeaderTable only after the dialog returns OK; on cancel it
                        ' stays detached, so Update has nothing of it to send.
                        BookDataset.HeaderTable.Rows.Add(NewRow)
                        BookDataset.Update()
                        GridView1.RefreshData()
                        Application.DoEvents()
                    End If
                End With
            End Using

        Catch ex As Exception
            MessageBox.Show($"AddBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub EditBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        Try
            Dim dRow As DataRow = GridView1.GetFocusedDataRow
            If IsDBNull(dRow.Item("NUM_DOC")) Then
                'Debemos identificar el documento a editar, si no tiene un valor no se puede editar
                MessageBox.Show(String.Format("Concepto no contiene un Id por lo que no se puede editar.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GridView1.ClearSelection()
                Exit Sub
            Else
                ' A NUM_DOC value that is not numeric makes CInt throw; the catch below reports
                ' it.
                Dim LineNumber = CInt(dRow.Item("NUM_DOC"))
                ' The grid row is found again in HeaderTable by its NUM_DOC key. If no row
                ' matches, indexing the empty result with (0) throws, and the catch shows the
                ' message.
                Dim EditingRow = BookDataset.HeaderTable.Select($"NUM_DOC={LineNumber}")(0)

                Using EditForm As New xFED130010
                    With EditForm
                        .EditingRow = EditingRow
                        .IdParte = LineNumber
                        If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' The dialog edits the row in place, so no Rows.Add is needed; Update
                            ' sends the modified row.
                            BookDataset.Update()
                            GridView1.RefreshData()
                            Application.DoEvents()
                        End If
                    End With
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show($"EditBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub DeleteBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        Try
            ' Deletion needs exactly one selected row; zero or several selected rows end the
            ' handler without changes.
            If GridView1.SelectedRowsCount = 0 Then
                MessageBox.Show("No se ha seleccionado ningun elemento para eliminar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf GridView1.SelectedRowsCount > 1 Then
                MessageBox.Show($"Se ha seleccionado más de un elemento para eliminar .{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GridView1.ClearSelection()
                Exit Sub
            End If

            ' This handler reads the selected row, while the edit handler reads the focused row.
            Dim dRow As DataRow = GridView1.GetDataRow(GridView1.GetSelectedRows()(0))
            Dim LineNumber = CInt(dRow.Item("NUM_DOC"))
            Dim DeleteRow = BookDataset.HeaderTable.Select($"NUM_DOC={LineNumber}")(0)
            If DeleteRow IsNot Nothing Then
                If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' Delete only marks the row as deleted; the removal is sent by the Update that
                    ' follows.
                    DeleteRow.Delete()
                    BookDataset.Update()
                    GridView1.RefreshData()
                    Application.DoEvents()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"DeleteBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub
End Class
