' Shows and maintains the goods records of a complement that belong to one operation, loaded from
' a book dataset into a grid. On first load the form reads the rows whose OperacionID matches
' OperationID. The add, edit and delete ribbon handlers change those rows through dialogs and
' write the changes back with BookDataset.Update. A separate button opens a detail form keyed on
' the focused row's NUM_DOC. Each handler is guarded by the shared bEnableEvents flag, which is
' cleared on entry and restored in Finally so nested or repeated events are ignored.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC920010
#Region "Properties"
    ''' <summary>
    ''' Created in Load, so the ribbon handlers rely on Load having run before they use it.
    ''' </summary>
    Private BookDataset As CLS_BookDataset

    Private m_OperationID As Integer
    ''' <summary>
    ''' Must be set before the form loads, because Load builds its row filter from it and new rows
    ''' copy it; left unset it stays 0.
    ''' </summary>
    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property

#End Region

#Region "Form Events"

    Private Sub xFEC920010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The loading body runs only while bStart is set, and bStart is cleared first so a later
        ' Load event skips it.
        If bStart Then
            bStart = False
            If (bEnableEvents) Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Cargando las mercancias del complemento...")
                    ' Only rows of this operation are loaded; for example, OperationID 15 gives
                    ' the filter "OperacionID = 15".
                    BookDataset = New CLS_BookDataset(CLS_MercanciaBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))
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

#End Region

#Region "Ribbon Bars"

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow creates a detached row with the table's schema, so the dialog can fill it
                ' without touching the grid yet.
                Dim row As DataRow = BookDataset.HeaderTable.NewRow()
                row("OperacionId") = m_OperationID

                Using frm As New xFEC930010
                    frm.EditingRow = row
                    If frm.ShowDialog(Me) = DialogResult.OK Then
                        ' The row is added only when the dialog returns OK; on cancel the detached
                        ' row is dropped and the table is unchanged.
                        BookDataset.HeaderTable.Rows.Add(row)
                        ' Update writes the pending change to storage before the grid is
                        ' refreshed, so a failure is caught and shown and the grid is not
                        ' refreshed.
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
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                ' The dialog edits the focused row in place, so its changed values remain in the
                ' table even when the dialog is cancelled; Update runs only on OK.
                If (ComplementoGridView.GetFocusedDataRow() IsNot Nothing) Then
                    Dim currentRow As DataRow = ComplementoGridView.GetFocusedDataRow()
                    If currentRow IsNot Nothing Then
                        Using frm As New xFEC930010
                            frm.EditingRow = currentRow
                            If frm.ShowDialog(Me) = DialogResult.OK Then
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

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If (ComplementoGridView.GetFocusedDataRow() IsNot Nothing) Then
                    Dim currentRow As DataRow = ComplementoGridView.GetFocusedDataRow()
                    If currentRow IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?",
                                           "Información",
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' Delete only marks the row as deleted, and the following Update
                            ' carries out the removal.
                            currentRow.Delete()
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

    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        ' A double click goes through the edit handler, so it has the same bEnableEvents guard and
        ' no-focus check.
        EditarBarButtonItem.PerformClick()
    End Sub

    Private Sub DescripcionesEspecificasButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescripcionesEspecificasButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Try
                SetProgramMessage("Cargando las descripciones especificas de esta mercancia...")
                If (ComplementoGridView.GetFocusedDataRow() IsNot Nothing) Then
                    Dim currentRow As DataRow = ComplementoGridView.GetFocusedDataRow()
                    If currentRow IsNot Nothing Then

                        ' CInt throws if NUM_DOC is DBNull or not numeric, and the Catch below
                        ' reports that as a message.
                        Dim MODocumentoID As Integer = CInt(currentRow("NUM_DOC"))
                        Dim handler As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        Dim bookinfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = handler.GetBook(CLS_MercanciaBAL.BookName)

                        Using frm As New xFEC940010
                            With frm
                                ' The detail form receives the document number, not this form's
                                ' operation ID, as its OperationID.
                                .OperationID = MODocumentoID
                                .ShowDialog()
                            End With
                        End Using
                    End If
                Else
                    MessageBox.Show("No se ha seleccionado ninguna Mercancia para agregar la descripción específica.",
                                    "Información",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    ' Exit Sub still runs the Finally block, so the message, cursor and
                    ' bEnableEvents are reset on this path too.
                    Exit Sub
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
#End Region

End Class
