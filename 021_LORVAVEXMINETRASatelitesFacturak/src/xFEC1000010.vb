' Shows the header rows of an accounting book for one operation in a grid, and lets the user add,
' edit and delete them through a modal edit form. OperationID must be set before the form loads,
' because Load builds the row filter from it. Each handler runs only while bEnableEvents is True
' and clears it while it works, so nested or repeated events are ignored. The Finally block of
' each handler restores the flag, the message and the cursor. After each confirmed change,
' BookDataset.Update writes it back and the grid is refreshed.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Public Class xFEC1000010
    ''' <summary>
    ''' Holds the loaded book. The grid is bound to its HeaderTable, so the add, edit and delete
    ''' handlers change the same rows the grid displays.
    ''' </summary>
    Private BookDataset As CLS_BookDataset

    ''' <summary>
    ''' Filters the rows on load and is stamped on new rows, so new rows match the load filter.
    ''' </summary>
    Private m_OperationID As Integer

    Public Property OperationID() As Integer
        Get
            Return Me.m_OperationID
        End Get
        Set(ByVal value As Integer)
            Me.m_OperationID = value
        End Set
    End Property

    Private Sub xFEC1000010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' bStart is cleared on the first pass, so loading runs only once even if Load fires again.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Try
                    Me.SetProgramMessage("Cargando la contabilidad de esta entidad...")
                    ' The filter is built as text. For example, OperationID 42 gives "OperacionID
                    ' = 42".
                    Me.BookDataset = New CLS_BookDataset(LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_ContabilidadBAL.BookName, _
                            String.Format("OperacionID = {0}", Me.m_OperationID))

                    Me.ComplementoGridControl.DataSource = Me.BookDataset.HeaderTable
                Catch oEx As Exception
                    MessageBox.Show(oEx.Message)
                Finally
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                End Try
            End If
        End If

    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Abriendo la edición del registro nuevo...")

                Dim row As DataRow
                ' NewRow gives a row with the table's columns that is not yet in the table. It is
                ' added only when the dialog returns OK, so a cancelled dialog leaves the table
                ' unchanged.
                row = Me.BookDataset.HeaderTable.NewRow
                row("OperacionId") = Me.m_OperationID

                Using frmEdit As xFEC1010010 = New xFEC1010010()
                    frmEdit.EditingRow = row
                    If frmEdit.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        Me.BookDataset.HeaderTable.Rows.Add(row)
                        ' Update writes the table's pending changes, here the added row, back
                        ' through the dataset.
                        Me.BookDataset.Update()
                        Me.ComplementoGridView.RefreshData()
                        Application.DoEvents()
                    End If
                End Using
            Catch oEx As Exception
                MessageBox.Show(oEx.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Editando el registro actual...")
                ' GetFocusedDataRow returns Nothing when no data row is focused, for example in an
                ' empty grid, and then nothing happens.
                If Not Me.ComplementoGridView.GetFocusedDataRow() Is Nothing Then
                    Dim row As DataRow = Me.ComplementoGridView.GetFocusedDataRow()
                    If Not row Is Nothing Then
                        Using frmEdit As xFEC1010010 = New xFEC1010010()
                            frmEdit.EditingRow = row
                            If frmEdit.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                Me.BookDataset.Update()
                                Me.ComplementoGridView.RefreshData()
                                Application.DoEvents()
                            End If
                        End Using
                    End If
                End If
            Catch oEx As Exception
                MessageBox.Show(oEx.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Borrando el registro seleccionado...")

                If Not Me.ComplementoGridView.GetFocusedDataRow() Is Nothing Then
                    Dim row As DataRow = Me.ComplementoGridView.GetFocusedDataRow()
                    If Not row Is Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                            ' Delete only marks the row as deleted in the table. The following
                            ' Update is what removes it from the stored book.
                            row.Delete()
                            Me.BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
                            Application.DoEvents()
                        End If
                    End If
                End If
            Catch oEx As Exception
                MessageBox.Show(oEx.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Double-clicking goes through the Edit button, so it uses the same focused-row check and
        ' the same bEnableEvents guard.
        Me.EditarBarButtonItem.PerformClick()
    End Sub

End Class
