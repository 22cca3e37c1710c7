' Lists, adds, edits and deletes the INE complement rows of one operation, held in a
' CLS_BookDataset whose HeaderTable is bound to ComplementoGridControl. The dataset is filtered by
' OperacionID when the form loads, so OperationID must be set before the form is shown. Adding and
' editing open xFEC970010 on a DataRow, and only an OK result leads to BookDataset.Update and a
' grid refresh; deleting asks for confirmation first. The load handler and each bar-button handler
' clear bEnableEvents while they run and restore it in Finally, so an event arriving meanwhile is
' ignored. The entity button opens xFEC980010 for the focused row's NUM_DOC.
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Public Class xFEC960010

#Region "Variables"

    ''' <summary>
    ''' Created only in the load handler, so the button handlers depend on the form having loaded;
    ''' if it is still Nothing, the resulting NullReferenceException is caught and shown as a
    ''' message.
    ''' </summary>
    Private BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private m_OperationID As Integer
#End Region

    ''' <summary>
    ''' Read only while the form loads, so changing it afterwards does not reload the grid.
    ''' </summary>
    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(value As Integer)
            m_OperationID = value
        End Set
    End Property

#Region "Cargar Formulario"

    Private Sub xFEC960010_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' bStart is cleared here so the dataset is built only on the first Load.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Try
                    ' The filter is built with String.Format, so an OperationID of 42 gives
                    ' "OperacionID = 42" and only that operation's rows are loaded; being an
                    ' Integer, the value needs no quoting.
                    Me.SetProgramMessage("Cargando los complementos INE de esta pre-factura...")

                    ' Cargar datasets
                    BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BusinessLayer.Complementos.CLS_INEBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))

                    ' Asignar fuentes de datos a controles
                    Me.ComplementoGridControl.DataSource = BookDataset.HeaderTable

                Catch exception As Exception
                    ' If loading fails, the message is shown but the form stays open with no grid
                    ' source, and later handlers will fail on the missing dataset.
                    MessageBox.Show(exception.Message)
                Finally
                    ' Terminar, restaurar el cursos
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Crear"

    Private Sub AgregarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Abriendo la edición del registro nuevo...")
                Dim newRow As DataRow
                ' NewRow gives a detached row with the table's schema; it joins HeaderTable only
                ' through Rows.Add below, so cancelling the dialog leaves nothing to undo.
                newRow = BookDataset.HeaderTable.NewRow
                ' Version and OperacionId are filled in before the edit form sees the row, so
                ' every new complement is tied to this form's operation.
                newRow("Version") = "1.1"
                newRow("OperacionId") = m_OperationID

                ' Abrir formulario de edición complemento INE
                Using CreationForm As New xFEC970010()
                    ' The dialog writes into this row; the row is added to the table only if the
                    ' dialog returns OK.
                    CreationForm.EditingRow = newRow

                    ' Mostrar ventana para editar
                    If CreationForm.ShowDialog(Me) = DialogResult.OK Then
                        ' Acutalizar Dataset con nuevo registro
                        BookDataset.HeaderTable.Rows.Add(newRow)
                        ' If Update throws, the row is taken out of HeaderTable again so it does
                        ' not show in the grid.
                        Try
                            BookDataset.Update()
                        Catch
                            ' Removal happens only while the row is still marked Added; the
                            ' following Throw passes the error to the outer Catch, which shows its
                            ' message.
                            If newRow.RowState = DataRowState.Added Then
                                BookDataset.HeaderTable.Rows.Remove(newRow)
                            End If
                            Throw
                        End Try

                        ' Refrescar la tabla
                        ComplementoGridView.RefreshData()
                        ' Processes pending window messages so the refreshed grid can repaint
                        ' before the handler finishes.
                        Application.DoEvents()
                    End If
                End Using

            Catch exception As Exception
                MessageBox.Show(exception.Message)
            Finally
                ' Terminar, restaurar el cursos
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region "Actualizar"

    ''' <summary>
    ''' Updates the focused row in place; the grid is bound to HeaderTable, so edits made by the
    ''' dialog go straight into the dataset and Update sends them on.
    ''' </summary>
    Private Sub EditarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Editando el registro actual...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim focusedRow As DataRow = ComplementoGridView.GetFocusedDataRow()
                    If focusedRow IsNot Nothing Then
                        ' Abrir formulario de edición complemento INE
                        Using UpdateForm As New xFEC970010
                            ' The dialog receives the bound row itself rather than a new one, so
                            ' only an OK result leads to saving through Update.
                            UpdateForm.EditingRow = focusedRow

                            ' Mostrar ventana para editar
                            If UpdateForm.ShowDialog(Me) = DialogResult.OK Then
                                ' Actualizar el BookDataset para que guarde los cambios
                                BookDataset.Update()

                                ' Refrescar la tabla
                                ComplementoGridView.RefreshData()
                                Application.DoEvents()

                            End If
                        End Using
                    End If
                End If

            Catch exception As Exception
                MessageBox.Show(exception.Message)
            Finally
                ' Terminar, restaurar el cursos
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region "Borrar"

    ''' <summary>
    ''' Deletes the focused row after a Yes answer; Delete only marks the row in the DataTable, and
    ''' BookDataset.Update is what carries the deletion further.
    ''' </summary>
    Private Sub BorrarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Borrando el registro seleccionado...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim focusedRow As DataRow = ComplementoGridView.GetFocusedDataRow()
                    If focusedRow IsNot Nothing Then
                        ' Any answer other than Yes leaves the row untouched and skips Update.
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' Borrar registro
                            focusedRow.Delete()

                            ' Actualizar el BookDataset para que guarde los cambios
                            BookDataset.Update()

                            ' Refrescar la tabla
                            ComplementoGridView.RefreshData()
                            Application.DoEvents()
                        End If
                    End If
                End If

            Catch exception As Exception
                MessageBox.Show(exception.Message)
            Finally
                ' Terminar, restaurar el cursos
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Routes through the edit button's PerformClick, so a double-click is handled by the edit
    ''' handler with the same bEnableEvents guard.
    ''' </summary>
    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Salto
        EditarBarButtonItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Opens the entity window for the focused complement, identified by its NUM_DOC value.
    ''' </summary>
    Private Sub EntidadButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EntidadButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Cargando las entidades de este complemento INE...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim focusedRow As DataRow = ComplementoGridView.GetFocusedDataRow()
                    If focusedRow IsNot Nothing Then

                        ' Obtener el identificador del complemento INE
                        Dim complementoINEID As Integer = CInt(focusedRow("NUM_DOC"))

                        ' Obtener la informacion del libro complemento INE
                        Dim conta As New eBOOK.BusinessLayer.CLS_Book
                        Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = conta.GetBook(Facturak.BusinessLayer.Complementos.CLS_EntidadBAL.BookName)

                        ' Mostrar la ventana de entidades
                        Using formularioEntidad As New xFEC980010
                            With formularioEntidad
                                ' The complement id, not this form's OperationID, is handed to
                                ' xFEC980010 through its OperationID property.
                                .OperationID = complementoINEID
                                .ShowDialog()
                            End With
                        End Using
                    End If
                Else
                    ' Shown when no row is focused; the Exit Sub that follows still runs the
                    ' Finally block, so bEnableEvents and the cursor are restored.
                    MessageBox.Show("No se ha seleccionado ningun complemento INE para agregar la entidad.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            Catch exception As Exception
                MessageBox.Show(exception.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Terminar, restaurar el cursos
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub
End Class
