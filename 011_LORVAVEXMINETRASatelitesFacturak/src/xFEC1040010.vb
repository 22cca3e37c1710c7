''' <summary>
''' Lists the header rows of one book dataset that belong to a single operation, and lets the user
''' add, edit or delete them. OperationID has to be set before the form loads, because the load
''' handler builds the row filter from it only once. Add and edit hand a DataRow to a modal
''' xFEC1050010 dialog; on OK the change is saved through BookDataset.Update and the grid is
''' refreshed. The load handler and each button handler clear bEnableEvents while they work and
''' restore it in Finally, so a handler that fires again in the meantime does nothing. Double-click
''' reuses the edit path.
''' </summary>
Public Class xFEC1040010

    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Nothing until Load runs. The button handlers use it without a check, so if loading failed,
    ''' their resulting exception is shown in the message box.
    ''' </summary>
    Dim BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
#Region "Propiedades"

    ''' <summary>
    ''' Proporciona o establece el identificador de la operación.
    ''' </summary>
    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property

    Public Property BookID() As Integer
        Get
            Return m_BookID
        End Get
        Set(ByVal value As Integer)
            m_BookID = value
        End Set
    End Property

    Private m_OperationID As Integer
    Private m_BookID As Integer

#End Region

    Private Sub xFEC1040010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart is cleared before the work starts, so the dataset is built only on the first
        ' Load.
        If bStart = True Then
            bStart = False
            If bEnableEvents = True Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Cargando los documentos de esta entidad...")
                    ' The filter is built from the stored operation ID. For example, an
                    ' OperationID of 15 gives "OperacionID = 15", so the grid shows only that
                    ' operation's rows.
                    BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL.BookName3, String.Format("OperacionID = {0}", Me.m_OperationID))
                    Me.ComplementoGridControl.DataSource = Me.BookDataset.HeaderTable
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
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' The new row stays detached from the table while the dialog is open. If the
                ' dialog is cancelled, the row is discarded and nothing is saved.
                Dim tmpRow = Me.BookDataset.HeaderTable.NewRow
                ' The foreign key is set before editing so that the saved row belongs to the
                ' current operation.
                tmpRow("OperacionId") = Me.m_OperationID
                Using EditForm As New MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC1050010
                    EditForm.EditingRow = tmpRow
                    If EditForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The row is attached only after OK, and then Update persists it together
                        ' with any other pending changes in the dataset.
                        Me.BookDataset.HeaderTable.Rows.Add(tmpRow)
                        Me.BookDataset.Update()
                        Me.ComplementoGridView.RefreshData()
                        System.Windows.Forms.Application.DoEvents()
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
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                ' With no focused row, nothing is edited; the status message is still set and then
                ' cleared in Finally.
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim tmpDataRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If tmpDataRow IsNot Nothing Then
                        Using EditForm As New MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC1050010
                            EditForm.EditingRow = tmpDataRow
                            If EditForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' The dialog works on the row that is bound to the grid, so Update
                                ' only has to send the changes the dialog already made to that
                                ' row.
                                Me.BookDataset.Update()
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
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim tmpDataRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If tmpDataRow IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Delete only marks the row; the following Update sends the removal.
                            ' Answering No leaves the row untouched.
                            tmpDataRow.Delete()
                            Me.BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
                            System.Windows.Forms.Application.DoEvents()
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
        ' This goes through the edit handler, so it is subject to the same bEnableEvents guard and
        ' the same focused-row check.
        Me.EditarBarButtonItem.PerformClick()
    End Sub

End Class
