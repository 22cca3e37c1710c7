' Shows the complement records that belong to one operation in a grid, and lets the user add, edit
' or delete them through the xFEC910010 dialog, or open the merchandise of the focused record in
' xFEC920010. Load fills BookDataset, filtered by the two operation IDs, and binds its HeaderTable
' to the grid. Every button handler then changes that same table and calls BookDataset.Update to
' save the change. Each handler clears bEnableEvents while it runs and sets it back in Finally, so
' a second guarded event arriving meanwhile is ignored.
Imports LORVAVEX.MINETRA.CommonControl
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC900010
    ''' <summary>
    ''' Stays Nothing until the first Load finishes building it, so the handlers depend on Load
    ''' having run.
    ''' </summary>
    Private BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private m_OperationBookID As Integer
    Private m_OperationID As Integer

    ''' <summary>
    ''' Must be set, together with OperationID, before the form loads, because Load reads both
    ''' fields to build the record filter.
    ''' </summary>
    Public Property OperationBookID As Integer
        Set(value As Integer)
            m_OperationBookID = value
        End Set
        Get
            Return m_OperationBookID
        End Get
    End Property
    Public Property OperationID As Integer
        Set(value As Integer)
            m_OperationID = value
        End Set
        Get
            Return m_OperationID
        End Get
    End Property

    Private Sub xFEC900010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart is cleared at once, so the dataset is built and bound only on the first Load
        ' event and never again.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Cargando los complementos de esta prefactura...")
                    'Cargar Libro y mostrar informacion
                    BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_ComercioExteriorBAL.BookName, $"OperacionID = {m_OperationID} and OperacionBookId = {m_OperationBookID}")
                    ' The filter joins both IDs, so OperationID 5 and OperationBookID 2 give
                    ' "OperacionID = 5 and OperacionBookId = 2", and the grid shows only the
                    ' HeaderTable rows that match.
                    Me.ComplementoGridControl.DataSource = BookDataset.HeaderTable
                    Me.FormNameBarStaticItem.Caption = MyBase.Name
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

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow only creates a detached row with the table's schema, so if the dialog is
                ' cancelled the table and the grid stay unchanged.
                Dim dNewRow As DataRow = BookDataset.HeaderTable.NewRow
                dNewRow.Item("Version") = "2.0"
                dNewRow.Item("TipoOperacion") = "2"
                dNewRow.Item("ClaveDePedimento") = "A1"
                dNewRow.Item("Subdivision") = "0"
                ' Copying the form's two IDs into the row keeps the new record inside the same
                ' filter, so it still belongs to this operation when the book is loaded again.
                dNewRow.Item("OperacionId") = m_OperationID
                dNewRow.Item("OperacionBookId") = m_OperationBookID
                Using frm As New xFEC910010
                    frm.EditingRow = dNewRow
                    If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        'Aceptó los cambios.
                        BookDataset.HeaderTable.Rows.Add(dNewRow)
                        ' Update is called only after Rows.Add, so the row is saved as an insert.
                        BookDataset.Update()
                        Me.ComplementoGridView.RefreshData()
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

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                ' When no row has focus, nothing happens and no message is shown, unlike the
                ' merchandise handler.
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim TargetRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If TargetRow IsNot Nothing Then
                        Using frm As New xFEC910010
                            ' The dialog receives the row that is bound to the grid, so its edits
                            ' go straight to this row, and Update below saves them on OK.
                            frm.EditingRow = TargetRow
                            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                'Aceptó los cambios.
                                BookDataset.Update()
                                Me.ComplementoGridView.RefreshData()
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

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim TargetRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If TargetRow IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Delete marks a saved row as deleted rather than removing it at once,
                            ' so the following Update can send the deletion.
                            TargetRow.Delete()
                            BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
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

    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Double-clicking reuses the Edit button's handler, so it follows the same bEnableEvents
        ' guard and focused-row check.
        Me.EditarBarButtonItem.PerformClick()
    End Sub

    Private Sub MercanciasButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles MercanciasButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Cargando las mercancias del complemento...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim TargetRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If TargetRow IsNot Nothing Then
                        ' CInt throws when NUM_DOC holds DBNull or text that is not a number, and
                        ' the Catch below then shows the message. The merchandise form receives
                        ' this NUM_DOC as its OperationID, not the m_OperationID of this form.
                        Dim NUM_DOC As Integer = CInt(TargetRow.Item("NUM_DOC"))
                        Dim BO As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        BO.GetBook(CLS_MercanciaBAL.BookName)
                        Using frm As New xFEC920010
                            frm.OperationID = NUM_DOC
                            frm.ShowDialog()
                        End Using
                    End If
                Else
                    ' This is the only handler that tells the user when no row has focus.
                    MessageBox.Show("No se ha seleccionado ningun Comercio Exterior para agregar la mercancia.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
End Class
