' Lists the complement records that belong to one operation and lets the user add, edit and delete
' them. On first load the form builds a CLS_BookDataset over the BookName5 book, filtered by the
' operation id, and binds its header table to the grid. The add and edit handlers pass a row to
' the xFEC1090010 dialog, while delete first asks for confirmation. Each path then saves through
' BookDataset.Update and refreshes the grid. OperationID must be set before the form loads,
' because both the filter and every new row take their value from it.
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.DataFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC1080010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Created once in Load and shared by the add, edit and delete handlers, each of which saves
    ''' its change through this object's Update.
    ''' </summary>
    Dim BookDataset As CLS_BookDataset

    ''' <summary>
    ''' Keys the whole form: it builds the load filter and is copied into the OperacionId column of
    ''' every new row.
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

    Private m_BookID As Integer
    Public Property BookID() As Integer
        Get
            Return Me.m_BookID
        End Get
        Set(ByVal value As Integer)
            m_BookID = value
        End Set
    End Property

    Private Sub xFEC1080010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' bStart makes the loading run only once for this form, even if Load is raised again.
        If Me.bStart = True Then
            Me.bStart = False
            ' Clearing bEnableEvents while loading makes the other handlers, which check the same
            ' flag, ignore clicks until Finally restores it.
            If Me.bEnableEvents = True Then
                Me.bEnableEvents = False
                Try
                    SetProgramMessage("Cargando los documentos de esta entidad...")
                    ' With an operation id of 42 the filter reads "OperacionID = 42", so only that
                    ' operation's rows are read.
                    BookDataset = New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName5, String.Format("OperacionID = {0}", m_OperationID))
                    ComplementoGridControl.DataSource = BookDataset.HeaderTable
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                Dim nRow As DataRow
                ' NewRow returns a detached row, so if the dialog is cancelled the table is left
                ' untouched; the row joins the table only after OK.
                nRow = BookDataset.HeaderTable.NewRow
                nRow.Item("OperacionId") = m_OperationID
                Using f As New xFEC1090010
                    ' The dialog works directly on the passed row, so whatever it writes is what
                    ' gets added and saved.
                    f.EditingRow = nRow
                    If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        BookDataset.HeaderTable.Rows.Add(nRow)
                        ' Update runs after Add so the new row is in the table when changes are
                        ' pushed.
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
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                ' The focused row is Nothing when the grid is empty or nothing is selected, and
                ' then the handler does nothing.
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim dRow As DataRow = ComplementoGridView.GetFocusedDataRow
                    If dRow IsNot Nothing Then
                        Using f As New xFEC1090010
                            f.EditingRow = dRow
                            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' The dialog has already written into the bound row, so Update
                                ' only needs to push the pending change.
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
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim dRow As DataRow = ComplementoGridView.GetFocusedDataRow
                    If dRow IsNot Nothing Then
                        Dim oRes As DialogResult = MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", _
                                                                   "Información", MessageBoxButtons.YesNo, _
                                                                   MessageBoxIcon.Question)
                        If oRes = Windows.Forms.DialogResult.Yes Then
                            ' Delete removes a row that was never saved outright; a saved row is
                            ' only marked Deleted, and the following Update sends the removal.
                            dRow.Delete()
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
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Double-clicking the grid goes through the edit button, so it gets the same event guard,
        ' dialog and save.
        EditarBarButtonItem.PerformClick()
    End Sub

End Class
