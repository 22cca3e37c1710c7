' Lists, adds, edits and deletes the rows of the CLS_EntidadBAL book that belong to one operation,
' and opens the accounting form for a chosen row. The caller sets OperationID before the form
' loads. Load then builds BookDataset filtered by that ID and binds its HeaderTable to the grid,
' and every later handler works on that same dataset. Add, edit and delete pass a row to
' xFEC990010 or to a confirmation box, and on acceptance they call BookDataset.Update and refresh
' the grid. Each handler clears bEnableEvents on entry and restores it in Finally, so an event
' that arrives while another handler runs is ignored.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class xFEC980010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' The operation whose rows are shown; Load reads it for the filter and each new row copies it,
    ''' so it must be set before the form is shown.
    ''' </summary>
    Private m_OperationID As Integer

    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property

    Private Sub xFEC980010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart makes the load run once, and bEnableEvents blocks the other handlers until
        ' loading ends; Finally restores it even when loading throws.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False

                Try
                    SetProgramMessage("Cargando las entidades de este complemento INE...")

                    ' The filter is built by plain formatting: an OperationID of 7 gives
                    ' "OperacionID = 7", and the default of 0 gives "OperacionID = 0".
                    BookDataset = New CLS_BookDataset(CLS_EntidadBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))

                    ComplementoGridControl.DataSource = BookDataset.HeaderTable
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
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

                Dim NewRow As DataRow
                ' NewRow only creates a detached row with the table's schema; the row joins
                ' HeaderTable only when the dialog returns OK, so Cancel leaves the table and any
                ' later Update untouched.
                NewRow = BookDataset.HeaderTable.NewRow()

                ' Set before editing so that the new row is tied to the operation this form was
                ' opened for.
                NewRow("OperacionId") = m_OperationID

                Using EditForm As New xFEC990010()
                    EditForm.EditingRow = NewRow

                    If EditForm.ShowDialog(Me) = DialogResult.OK Then
                        ' Rows.Add must come before Update so that the row is in the table when
                        ' the changes are sent.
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
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Editando el registro actual...")

                If ComplementoGridView.GetFocusedDataRow() IsNot Nothing Then
                    Dim DataRowSelected As DataRow = ComplementoGridView.GetFocusedDataRow()

                    If DataRowSelected IsNot Nothing Then
                        Using EditForm As New xFEC990010()
                            ' The focused row itself is passed to the dialog, so edits made there
                            ' land directly in HeaderTable; Update is called only when the dialog
                            ' returns OK.
                            EditForm.EditingRow = DataRowSelected

                            If EditForm.ShowDialog(Me) = DialogResult.OK Then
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
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Borrando el registro seleccionado...")

                If ComplementoGridView.GetFocusedDataRow() IsNot Nothing Then
                    Dim DataRowSelected As DataRow = ComplementoGridView.GetFocusedDataRow()

                    If DataRowSelected IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' Delete marks the row as deleted instead of removing it, which lets
                            ' Update send the deletion; this runs only after the user answers Yes.
                            DataRowSelected.Delete()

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
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Routes the double-click through the Edit handler, so it gets the same event guard and
        ' focused-row check.
        EditarBarButtonItem.PerformClick()
    End Sub

    Private Sub EntidadButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ContabilidadButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Cargando la contabilidad de esta entidad...")

                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim DataRowSelected As DataRow = ComplementoGridView.GetFocusedDataRow()

                    If DataRowSelected IsNot Nothing Then
                        ' The focused row's NUM_DOC becomes the child form's OperationID, so
                        ' NUM_DOC 42 opens xFEC1000010 with OperationID 42. A DBNull or
                        ' non-numeric value makes CInt throw, and the Catch below reports it.
                        Dim BookID As Integer = CInt(DataRowSelected("NUM_DOC"))

                        Dim Book As New CLS_Book()
                        Dim BookInfo As CLS_BookInfo = Book.GetBook(CLS_ContabilidadBAL.BookName)

                        ' ShowDialog without an owner is still modal, and Using disposes the form
                        ' once it closes.
                        Using ContabilidadForm As New xFEC1000010()
                            ContabilidadForm.OperationID = BookID
                            ContabilidadForm.ShowDialog()
                        End Using

                    End If
                Else
                    MessageBox.Show("No se ha seleccionado ninguna Entidad para agregar la contabilidad.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Sub inside Try still runs Finally, so the status message and
                    ' bEnableEvents are restored.
                    Exit Sub
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
End Class
