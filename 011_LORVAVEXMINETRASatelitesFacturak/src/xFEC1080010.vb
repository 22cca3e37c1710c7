' Shows the records of one operation in a grid and lets the user add, edit or delete them. It
' loads the records into a book dataset, filtered by the operation ID. Add and edit both open an
' xFEC1090010 dialog on a single row, and the change is saved with BookDataset.Update only when
' the dialog returns OK. Every handler clears the inherited bEnableEvents flag while it works, so
' other events arriving meanwhile are skipped, and its Finally block sets the flag back even after
' an error.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Public Class xFEC1080010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Filled only in the Load handler, and the add, edit and delete handlers all assume it is
    ''' filled. All three write through its HeaderTable and save with Update.
    ''' </summary>
    Private BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

    Private m_OperationID As Integer
    ''' <summary>
    ''' Must be set before the form loads, because Load builds its filter from it. For example, 42
    ''' becomes "OperacionID = 42". The same value is written into every new row.
    ''' </summary>
    Public Property OperationID() As Integer
        Get
            Return Me.m_OperationID
        End Get
        Set(ByVal value As Integer)
            Me.m_OperationID = value
        End Set
    End Property

    Private m_BookID As Integer
    Public Property BookID() As Integer
        Get
            Return Me.m_BookID
        End Get
        Set(ByVal value As Integer)
            Me.m_BookID = value
        End Set
    End Property

    Private Sub xFEC1080010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bStart makes the loading run only on the first Load. The grid is then bound to the
        ' filtered header table.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Try
                    SetProgramMessage("Cargando los documentos de esta entidad...")
                    Me.BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset( _
                                                CLS_RecepcionPagosBAL.BookName5, String.Format("OperacionID = {0}", m_OperationID))

                    ' Binding the grid straight to HeaderTable means rows added to or deleted from
                    ' that table show in the grid after RefreshData.
                    Me.ComplementoGridControl.DataSource = Me.BookDataset.HeaderTable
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
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow gives a detached row with the table's columns. It joins the table only
                ' after the dialog returns OK, so a cancel leaves the table untouched.
                Dim newRow As DataRow = Me.BookDataset.HeaderTable.NewRow

                newRow.Item("OperacionId") = Me.m_OperationID

                Using rfrm As New xFEC1090010
                    rfrm.EditingRow = newRow

                    If rfrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The row must be added before Update, because Update only saves changes
                        ' to rows that are in the table.
                        Me.BookDataset.HeaderTable.Rows.Add(newRow)
                        Me.BookDataset.Update()
                        Me.ComplementoGridView.RefreshData()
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
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                ' GetFocusedDataRow gives Nothing when no row has focus, for example when the grid
                ' is empty, and then the handler does nothing.
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim editingRow As DataRow
                    editingRow = Me.ComplementoGridView.GetFocusedDataRow

                    If editingRow IsNot Nothing Then
                        Using rfrm As New xFEC1090010

                            rfrm.EditingRow = editingRow
                            ' The dialog works on the focused row itself, so Update after OK saves
                            ' whatever it changed in that row.
                            If rfrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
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
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim editingRow As DataRow
                    editingRow = Me.ComplementoGridView.GetFocusedDataRow

                    If editingRow IsNot Nothing Then

                        ' The user must answer Yes before the row is removed. Any other answer
                        ' leaves the data unchanged.
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Delete marks the row as deleted, and Update then sends that deletion
                            ' to storage.
                            editingRow.Delete()
                            Me.BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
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
        ' Double-clicking goes through the edit button, so it follows the same focused-row check
        ' and event guard as a click on Edit.
        Me.EditarBarButtonItem.PerformClick()
    End Sub
End Class
