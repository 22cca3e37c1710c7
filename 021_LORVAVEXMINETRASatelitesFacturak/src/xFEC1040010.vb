' Lists, adds, edits and deletes the header rows of a book dataset limited to one operation, shown
' in a grid. The caller sets OperationID before the form loads. Load builds the filtered dataset
' and binds its HeaderTable to the grid. The add, edit and delete handlers then change rows
' through the modal xFEC1050010 editor or a confirmation box, save with BookDataset.Update and
' refresh the grid. Each handler clears bEnableEvents on entry and restores it in Finally, so a
' second click during the work is ignored.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC1040010
    ''' <summary>
    ''' Created in Load and shared by every handler, which all save through it.
    ''' </summary>
    Private BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private m_OperationID As Int32
    Public Property OperationID() As Int32
        Get
            Return m_OperationID
        End Get
        Set(ByVal Value As Int32)
            m_OperationID = Value
        End Set
    End Property
    Private m_BookID As Int32
    Public Property BookID() As Int32
        Get
            Return m_BookID
        End Get
        Set(ByVal Value As Int32)
            m_BookID = Value
        End Set
    End Property

    Private Sub xFEC1040010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The setup runs once per form, while bStart is still set. Later Load events leave at
        ' once.
        If Not bStart Then Exit Sub
        Me.bStart = False
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Try
            Me.SetProgramMessage("Cargando los documentos de esta entidad...")
            ' The filter comes from m_OperationID. For example, OperationID 7 gives "OperacionID =
            ' 7", so only that operation's documents are loaded and shown.
            Me.BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_RecepcionPagosBAL.BookName3, String.Format("OperacionID = {0}", Me.m_OperationID))
            Me.ComplementoGridControl.DataSource = Me.BookDataset.HeaderTable

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            ' Re-enables the handlers even when loading threw, because this runs in Finally.
            bEnableEvents = True
        End Try
    End Sub
    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            Me.SetProgramMessage("Abriendo la edición del registro nuevo...")
            Dim MyRow As DataRow = Me.BookDataset.HeaderTable.NewRow()
            ' Pre-fills the link column, so the new row belongs to this form's operation before
            ' the editor sees it.
            MyRow("OperacionId") = Me.m_OperationID

            Using Page As New xFEC1050010()
                Page.EditingRow = MyRow
                If Page.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The row joins the table only after OK. On cancel, the detached row is
                    ' dropped and the table stays unchanged.
                    Me.BookDataset.HeaderTable.Rows.Add(MyRow)
                    Me.BookDataset.Update()
                    Me.ComplementoGridView.RefreshData()
                    Application.DoEvents()
                End If
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            Me.SetProgramMessage("Editando el registro actual...")
            If Not Me.ComplementoGridView.GetFocusedDataRow Is Nothing Then
                Dim MyRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                If Not MyRow Is Nothing Then
                    Using Page As New xFEC1050010()
                        ' The editor works on the focused row itself, so its changes land straight
                        ' in HeaderTable.
                        Page.EditingRow = MyRow
                        If Page.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' Saves only after OK. Because this handler calls Update only then, an
                            ' edit that is not confirmed is never saved.
                            Me.BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
                            Application.DoEvents()
                        End If
                    End Using
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            Me.SetProgramMessage("Borrando el registro seleccionado...")
            If Not Me.ComplementoGridView.GetFocusedDataRow Is Nothing Then
                Dim MyRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                If Not MyRow Is Nothing Then
                    If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", _
                          MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' Marks the row as deleted in the table. The following Update then carries
                        ' the deletion to the store.
                        MyRow.Delete()
                        Me.BookDataset.Update()
                        Me.ComplementoGridView.RefreshData()
                        Application.DoEvents()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Reuses the edit handler, so a double-click gets the same re-entry guard and focused-row
        ' check.
        Me.EditarBarButtonItem.PerformClick()
    End Sub
End Class
