' Shows, adds, edits and deletes the rows of the CLS_RecepcionPagosBAL.BookName6 book that belong
' to one operation, listed in a grid. Load builds the dataset filtered by OperationID and binds
' its HeaderTable to the grid. The toolbar handlers then change that same table, save it through
' BookDataset.Update and refresh the grid, with each row edited in a modal xFEC1110010 dialog.
' Each handler clears bEnableEvents on entry and sets it again in Finally, so a guarded handler
' exits at once while another is still running.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC1100010
    Inherits WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Created in Load and shared by every handler, so a toolbar click before Load has run finds it
    ''' unset.
    ''' </summary>
    Private BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private m_OperationID As Integer
    Private m_BookID As Integer

    ''' <summary>
    ''' Has to be set before the form loads, because Load reads it once to build the row filter.
    ''' </summary>
    Public Property OperationID As Integer
        Get
            Return m_OperationID
        End Get
        Set(value As Integer)
            m_OperationID = value
        End Set
    End Property

    Public Property BookID As Integer
        Get
            Return m_BookID
        End Get
        Set(value As Integer)
            m_BookID = value
        End Set
    End Property

    Private Sub xFEC1100010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart is cleared straight away, so the loading below runs only on the first Load event.
        If Not bStart Then
            Exit Sub
        End If
        bStart = False
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False

        Try
            SetProgramMessage("Cargando los traslados de esta entidad...")

            ' With OperationID set to 7, the filter is "OperacionID = 7", so the grid holds only
            ' that operation's rows.
            BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_RecepcionPagosBAL.BookName6, _
                                                                                 String.Format("OperacionID = {0}",
                                                                                               m_OperationID))

            ComplementoGridControl.DataSource = BookDataset.HeaderTable
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Finally runs even when loading fails, so the status message is cleared and the event
            ' flag is restored in both cases.
            SetProgramMessage("")

            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles AgregarBarButtonItem.ItemClick
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Try
            SetProgramMessage("Abriendo la edición del registro nuevo...")
            ' NewRow builds a row that is not yet in the table and fills it with the current
            ' operation. It is added and saved only when the dialog returns OK, so a cancelled
            ' dialog leaves the table unchanged.
            Dim NewRow As DataRow = BookDataset.HeaderTable.NewRow
            NewRow.Item("OperacionId") = m_OperationID
            Using editTrasFom As New xFEC1110010
                editTrasFom.EditingRow = NewRow
                If editTrasFom.ShowDialog(Me) = DialogResult.OK Then
                    BookDataset.HeaderTable.Rows.Add(NewRow)
                    BookDataset.Update()

                    ComplementoGridView.RefreshData()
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

    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles EditarBarButtonItem.ItemClick
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Try
            SetProgramMessage("Editando el registro actual...")

            ' Exit Try still goes through Finally, so the flag and the status message are reset
            ' even when no row is focused.
            If ComplementoGridView.GetFocusedDataRow() Is Nothing Then Exit Try
            Dim CurrentRow As DataRow = ComplementoGridView.GetFocusedDataRow

            If CurrentRow Is Nothing Then Exit Try
            Using editTrasFom As New xFEC1110010
                ' The dialog gets the bound row itself, so Update saves any changes it made to
                ' that row.
                editTrasFom.EditingRow = CurrentRow
                If editTrasFom.ShowDialog(Me) = DialogResult.OK Then
                    BookDataset.Update()

                    ComplementoGridView.RefreshData()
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
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles BorrarBarButtonItem.ItemClick
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Try
            SetProgramMessage("Borrando el registro seleccionado...")

            If ComplementoGridView.GetFocusedDataRow Is Nothing Then Exit Try
            Dim CurrentRow As DataRow = ComplementoGridView.GetFocusedDataRow

            If CurrentRow Is Nothing Then
                Exit Try
            End If

            If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", _
                               "Información", _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question) = DialogResult.Yes Then

                ' Delete only marks the row as deleted. The following Update is what removes it
                ' from the book.
                CurrentRow.Delete()
                BookDataset.Update()

                ComplementoGridView.RefreshData()
                Application.DoEvents()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")

            Cursor = Cursors.Default
            bEnableEvents = True

        End Try
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) _
        Handles ComplementoGridControl.DoubleClick
        ' A double-click goes through the edit button's handler, so it follows the same flag check
        ' and focused-row checks.
        EditarBarButtonItem.PerformClick()
    End Sub
End Class
