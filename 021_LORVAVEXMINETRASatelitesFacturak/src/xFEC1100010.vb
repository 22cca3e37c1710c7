' Lists the records of one operation in a grid and lets the user add, edit or delete them through
' the xFEC1110010 dialog. Load builds a CLS_BookDataset filtered on OperacionID, so OperationID
' must be set before the form loads. The dataset's HeaderTable is the grid's data source and is
' shared by all three button handlers. Each handler clears bEnableEvents on entry and restores it
' in Finally, so a nested event raised during the work is ignored. Errors are shown in a message
' box, and each saved change is followed by BookDataset.Update and a grid refresh.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC1100010
    Inherits WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Stays Nothing until Load's first guarded pass creates it; the button handlers all work
    ''' through its HeaderTable.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' The operation whose rows are listed; it is read at Load for the filter and again on each new
    ''' row.
    ''' </summary>
    Private m_OperationID As Integer
    Private m_BookID As Integer

    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(value As Integer)
            m_OperationID = value
        End Set
    End Property

    Public Property BookID() As Integer
        Get
            Return m_BookID
        End Get
        Set(value As Integer)
            m_BookID = value
        End Set
    End Property

    Private Sub xFEC1100010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' bStart is cleared here, so the dataset is built only on the first Load that finds it
        ' set.
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False

                Try
                    SetProgramMessage("Cargando los traslados de esta entidad...")
                    ' The filter is composed from the operation number; for example, OperationID
                    ' 25 gives "OperacionID = 25".
                    BookDataset = New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName6, String.Format("OperacionID = {0}", m_OperationID))
                    Me.ComplementoGridControl.DataSource = BookDataset.HeaderTable
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally

                    SetProgramMessage("")
                    ' Cleanup runs in Finally, so a failed load still clears the status text and
                    ' re-enables events.
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True

                End Try

            End If

        End If

    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                'Creando el nuevo registro
                Dim NewRow As DataRow = BookDataset.HeaderTable.NewRow()
                ' The row is stamped with the current operation before the dialog sees it, so once
                ' added it matches the filter used at Load.
                NewRow("OperacionId") = OperationID
                Using form As New xFEC1110010()
                    form.EditingRow = NewRow
                    If form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The row is attached to the table only on OK; on any other result the
                        ' detached row is dropped and the table is unchanged.
                        BookDataset.HeaderTable.Rows.Add(NewRow)
                        BookDataset.Update()
                        ComplementoGridView.RefreshData()
                        ' Pumps pending messages so the grid repaints before bEnableEvents is set
                        ' back to True.
                        System.Windows.Forms.Application.DoEvents()

                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = System.Windows.Forms.Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")

                ' GetFocusedDataRow gives Nothing when no row has focus, for example on an empty
                ' grid, and then the handler does nothing.
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim EditingRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If EditingRow IsNot Nothing Then
                        Using form As New xFEC1110010()
                            ' The dialog receives the bound row itself rather than a copy, so its
                            ' edits land directly in HeaderTable.
                            form.EditingRow = EditingRow
                            If form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                BookDataset.Update()
                                Me.ComplementoGridView.RefreshData()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                        End Using
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = System.Windows.Forms.Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim SelectedRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If SelectedRow IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' DataRow.Delete only marks an attached row as Deleted, and the Update
                            ' call that follows is what acts on that state.
                            SelectedRow.Delete()
                            BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = System.Windows.Forms.Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick

        ' PerformClick raises the edit button's ItemClick, so a double-click takes the same
        ' guarded path, including the focused-row check.
        Me.EditarBarButtonItem.PerformClick()

    End Sub
End Class
