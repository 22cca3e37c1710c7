' Shows, in a grid, the rows of the book named by CLS_DescripcionEspecificaBAL.BookName that
' belong to one operation, and lets the user add, edit or delete them. Adding and editing go
' through the modal xFEC950010 dialog, and each change is written back with BookDataset.Update.
' Callers must set OperationID before the form loads, because the load filter and every new row
' take their value from it. Each handler clears the shared bEnableEvents flag while it runs so
' re-entrant events are ignored, and restores it, the status message and the cursor in Finally.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC940010
#Region " Variables "
    ''' <summary>
    ''' Created only in the Load handler; the grid and all three button handlers work on its
    ''' HeaderTable.
    ''' </summary>
    Private BookDataset As CLS_BookDataset

    Private m_OperationID As Int32
#End Region

#Region " Properties "
    Public Property OperationID() As Int32
        Get
            Return m_OperationID
        End Get
        Set(value As Int32)
            m_OperationID = value
        End Set
    End Property
#End Region

#Region " Form Events "
    Private Sub xFEC940010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The load body runs only while bStart is set and clears it at once, so the loading
        ' happens at most once.
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Cargando las descripciones especificas de esta mercancia...")
                    ' The filter is built from the operation ID, so an OperationID of 42 gives
                    ' "OperacionID = 42" and only that operation's rows are loaded.
                    BookDataset = New CLS_BookDataset(CLS_DescripcionEspecificaBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))
                    ComplementoGridControl.DataSource = BookDataset.HeaderTable
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow only gives a detached row with the table's columns, so cancelling the
                ' dialog leaves the table and the grid unchanged.
                Dim newRow As DataRow = BookDataset.HeaderTable.NewRow
                newRow.Item("OperacionId") = m_OperationID

                Using eForm As New xFEC950010
                    eForm.EditingRow = newRow
                    If eForm.ShowDialog(Me) = DialogResult.OK Then
                        ' The row must be added to the table before Update, or the new record
                        ' would not be written.
                        BookDataset.HeaderTable.Rows.Add(newRow)
                        BookDataset.Update()
                        ComplementoGridView.RefreshData()
                        ' Lets pending paint messages run so the refreshed grid shows before the
                        ' handler returns.
                        Application.DoEvents()
                    End If
                End Using

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                ' GetFocusedDataRow yields Nothing when no row is focused, as in an empty grid, so
                ' the handler then does nothing.
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim Row As DataRow = ComplementoGridView.GetFocusedDataRow

                    If Row IsNot Nothing Then
                        Using eForm As New xFEC950010
                            eForm.EditingRow = Row
                            ' The dialog works on the grid's own row, so after OK only Update is
                            ' needed to save it.
                            If eForm.ShowDialog(Me) = DialogResult.OK Then
                                BookDataset.Update()
                                ComplementoGridView.RefreshData()
                                Application.DoEvents()
                            End If
                        End Using
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim Row As DataRow = ComplementoGridView.GetFocusedDataRow

                    If Row IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' Delete marks the row as removed, and the following Update writes the
                            ' removal.
                            Row.Delete()
                            BookDataset.Update()
                            ComplementoGridView.RefreshData()
                            Application.DoEvents()
                        End If
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Routes through the edit handler, so double-click follows the same bEnableEvents guard
        ' and save path.
        EditarBarButtonItem.PerformClick()
    End Sub
#End Region

End Class
