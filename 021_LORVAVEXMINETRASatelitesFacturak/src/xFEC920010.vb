' Shows, adds, edits and deletes the rows of one book that belong to a single operation, in a grid
' on a ribbon form. Load builds the dataset once, filtered by the operation ID set before the form
' opens, and binds its header table to the grid. The add and edit buttons hand one DataRow to an
' xFEC930010 dialog and persist through BookDataset.Update only when it returns OK. Every handler
' sets bEnableEvents to False while it runs and back to True in its Finally, so a second click is
' ignored until the first finishes.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Public Class xFEC920010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
#Region " Variables "
    ''' <summary>
    ''' Built once in Load; the add, edit and delete handlers all change its HeaderTable and save
    ''' the changes with its Update.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Used twice: in the row filter built at load and as the preset OperacionId of every new row.
    ''' </summary>
    Private m_OperationID As Integer
#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Set this before showing the form, because Load reads it only once to build the filter; a
    ''' later change does not reload the grid.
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
#Region " Metodos "

#End Region

#Region " Eventos "
    Private Sub xFEC920010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bStart is cleared at once, so the dataset is built only the first time Load runs while
        ' it is True.
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False
                Try
                    Me.SetProgramMessage("Cargando las mercancias del complemento...")

                    ' With OperationID = 7 the filter text is "OperacionID = 7", so only that
                    ' operation's rows are loaded.
                    BookDataset = New CLS_BookDataset(CLS_MercanciaBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))
                    ' The grid is bound to the table itself, so rows added, edited or deleted in
                    ' HeaderTable show after RefreshData.
                    ComplementoGridControl.DataSource = BookDataset.HeaderTable


                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow only builds a detached row with the table's columns; it joins the table
                ' later, and only if the dialog returns OK.
                Dim NewRow As DataRow = BookDataset.HeaderTable.NewRow()
                'Establecemos los valores por default que queremos tomar
                NewRow("OperacionId") = m_OperationID
                ' Using disposes the dialog once it closes, whether or not the row was accepted.
                Using Insert As New xFEC930010

                    Insert.EditingRow = NewRow
                    If Insert.ShowDialog(Me) = DialogResult.OK Then
                        ' The row is added before Update, so Update sees it as a pending insert; a
                        ' cancelled dialog leaves the table unchanged.
                        BookDataset.HeaderTable.Rows.Add(NewRow)
                        BookDataset.Update()
                        ComplementoGridView.RefreshData()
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
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Editando el registro actual...")

                ' With no focused row, for example on an empty grid, nothing happens and no
                ' message is shown.
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim EditingDataRow As DataRow = ComplementoGridView.GetFocusedDataRow
                    If EditingDataRow IsNot Nothing Then
                        Using Editar As New xFEC930010
                            ' The dialog gets the bound row itself, not a copy, and
                            ' BookDataset.Update saves whatever it changed once it returns OK.
                            Editar.EditingRow = EditingDataRow
                            If Editar.ShowDialog(Me) = DialogResult.OK Then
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
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Borrando el registro seleccionado...")

                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim EditingDataRow As DataRow = ComplementoGridView.GetFocusedDataRow
                    If EditingDataRow IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Delete only marks the row; the removal reaches storage through
                            ' BookDataset.Update on the next line.
                            EditingDataRow.Delete()

                            BookDataset.Update()
                            ComplementoGridView.RefreshData()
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
        End If
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Double-clicking reuses the edit button's handler, including its bEnableEvents guard and
        ' its check for a focused row.
        EditarBarButtonItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Opens xFEC940010 for the focused row and passes it that row's NUM_DOC value as its
    ''' OperationID.
    ''' </summary>
    Private Sub DescripcionesEspecificasButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescripcionesEspecificasButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Cargando las descripciones especificas de esta mercancia...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim EditingDataRowMercancia As DataRow = ComplementoGridView.GetFocusedDataRow
                    If EditingDataRowMercancia IsNot Nothing Then
                        ' CInt throws if NUM_DOC is empty or not numeric; the Catch below shows
                        ' that error in a message box.
                        Dim Id As Integer = CInt(EditingDataRowMercancia("NUM_DOC"))
                        Dim CompraFactory As CLS_Book = New CLS_Book()
                        Dim MercanciaFactory As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = CompraFactory.GetBook(CLS_MercanciaBAL.BookName)
                        Using DescripcionesForm As xFEC940010 = New xFEC940010()
                            DescripcionesForm.OperationID = Id
                            ' ShowDialog is given no owner here, unlike the edit dialogs, and
                            ' nothing is reloaded after it closes.
                            DescripcionesForm.ShowDialog()
                        End Using
                    End If


                Else
                    MessageBox.Show("No se ha seleccionado ninguna Mercancia para agregar la descripción específica.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.SetProgramMessage("")
                ' Every Finally block resets the status text and the cursor and turns events back
                ' on, even after an error.
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region
End Class
