' Shows the complement records of one operation in a grid and lets the user add, edit or delete
' them. Load builds a book dataset filtered by OperationID and binds its header table to the grid.
' Each button handler works on a DataRow of that table, opens an xFEC880010 dialog or a
' confirmation, then calls BookDataset.Update and refreshes the grid. OperationID must be set
' before the form loads, because the filter is built from it only once. All handlers share
' bEnableEvents to block re-entry, and each restores it in Finally.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports DevExpress.XtraBars

Public Class xFEC890010

    ''' <summary>
    ''' Stays Nothing until Load builds it. If Load fails, Agregar throws on this field, and its
    ''' Catch shows the message.
    ''' </summary>
    Dim BookDataset As MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

    ''' <summary>
    ''' Used in the load filter and copied into each new row's OperacionId column.
    ''' </summary>
    Dim m_OperationID As Integer
    Public Property OperationID As Integer
        Get
            Return Me.m_OperationID
        End Get
        Set(value As Integer)
            Me.m_OperationID = value
        End Set
    End Property

    Private Sub xFEC890010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Solo ejecutar el procedimiento una sola vez
        If Not Me.bStart Then Exit Sub
        ' Cleared before any other work, so a later Load event leaves at the first check and never
        ' reloads.
        Me.bStart = False ' procedimiento inicial

        ' Si los eventos estan desactivados, entonces salimos
        If Not Me.bEnableEvents Then Exit Sub
        ' Set back to True in Finally even if loading fails, so the toolbar handlers are not left
        ' disabled.
        Me.bEnableEvents = False

        ' Codigo de procesamiento

        Try
            MyBase.SetProgramMessage("Cargando los complementos de esta prefactura...")

            ' With OperationID 42, the filter passed is "OperacionID = 42". Only that operation's
            ' complements are loaded.
            Me.BookDataset = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_ServiciosParcialesBAL.BookName, String.Format("OperacionID = {0}", Me.m_OperationID))
            With Me.ComplementoGridControl
                .DataSource = Me.BookDataset.HeaderTable

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            MyBase.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try

    End Sub


    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        ' Si los eventos estan desactivados, entonces salimos
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Try

            MyBase.SetProgramMessage("Abriendo la edición del registro nuevo...")

            Dim currentRow As DataRow
            ' NewRow gives a detached row with the table's columns. It joins the table only after
            ' the dialog returns OK, so cancelling leaves the table unchanged.
            currentRow = Me.BookDataset.HeaderTable.NewRow
            currentRow("Version") = "1.0"
            currentRow("OperacionId") = Me.m_OperationID

            Using doc = New xFEC880010

                doc.EditingRow = currentRow
                If doc.ShowDialog(Me) = DialogResult.OK Then

                    ' The row is added before Update, because Update can only save rows that are
                    ' in the table.
                    Me.BookDataset.HeaderTable.Rows.Add(currentRow)
                    Me.BookDataset.Update()
                    Me.ComplementoGridView.RefreshData()
                    Application.DoEvents()

                End If

            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            MyBase.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        ' Si los eventos estan desactivados, entonces salimos
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Try

            MyBase.SetProgramMessage("Editando el registro actual...")

            ' With no focused row, the handler does nothing and goes straight to Finally.
            If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then

                Dim _row As DataRow
                _row = Me.ComplementoGridView.GetFocusedDataRow

                If _row IsNot Nothing Then

                    Using doc = New xFEC880010

                        ' The dialog receives the row that is already in the table. Update runs
                        ' only when the dialog returns OK.
                        doc.EditingRow = _row       ' editamos el registro del dataset
                        If doc.ShowDialog(Me) = DialogResult.OK Then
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
            MyBase.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        ' Si los eventos estan desactivados, entonces salimos
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Try
            MyBase.SetProgramMessage("Borrando el registro seleccionado...")

            If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then

                Dim _row As DataRow
                _row = Me.ComplementoGridView.GetFocusedDataRow

                If _row IsNot Nothing Then
                    If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' Delete marks the row as deleted, and the following Update sends that
                        ' change through the dataset.
                        _row.Delete()
                        Me.BookDataset.Update()
                        Me.ComplementoGridView.RefreshData()
                        Application.DoEvents()
                    End If

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            MyBase.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub


    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        ' A double click reuses the edit handler, so the same bEnableEvents guard and focused-row
        ' check apply.
        Me.EditarBarButtonItem.PerformClick()
    End Sub
End Class
