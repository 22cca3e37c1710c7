' Lists the INE complement records of one pre-invoice in a grid and lets the user add, edit and
' delete them and open the entities of the selected one. The caller sets OperationID before the
' form loads. Load uses it to build a CLS_BookDataset filtered on that operation and binds the
' dataset's HeaderTable to the grid. The add, edit and delete handlers change rows in that shared
' table through modal dialogs, then call Update on the dataset and refresh the grid. Each handler
' checks bEnableEvents, clears it on entry and restores it in Finally, so a second event is
' ignored while one is running.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


Public Class xFEC960010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' Shared by all handlers. It stays Nothing until Load builds it, so the ribbon handlers depend
    ''' on Load having succeeded.
    ''' </summary>
    Dim BookDataset As CLS_BookDataset

    Private m_OperationID As Integer
    ''' <summary>
    ''' Load reads this to filter the grid, and the add handler stamps it on each new row. Set it
    ''' before showing the form, because a later change is not reloaded into the grid.
    ''' </summary>
    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property

    Private Sub xFEC960010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bStart makes the loading body run at most once per form instance, even if Load fires
        ' again.
        If bStart Then ' Solo poner a false en el InitializeComponent
            bStart = False
            If bEnableEvents Then   ' Evento usado para verificar si puedo o no atender el evento
                bEnableEvents = False
                Try
                    Me.SetProgramMessage("Cargando los complementos INE de esta pre-factura...")

                    ' For example, OperationID 42 gives the filter text "OperacionID = 42", so
                    ' only that operation's rows are loaded into HeaderTable.
                    BookDataset = New CLS_BookDataset(CLS_INEBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))
                    ComplementoGridControl.DataSource = BookDataset.HeaderTable
                Catch ex As Exception

                    ' A load failure is only reported. If the constructor threw, BookDataset stays
                    ' Nothing and the grid stays unbound.
                    MessageBox.Show(ex.Message)
                Finally
                    ' Runs whether or not loading succeeded, clearing the status text and
                    ' restoring the cursor and the event gate.
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    ' Repone el evento a true antes de salir
                    bEnableEvents = True
                End Try


            End If
        End If

    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents Then   ' Evento usado para verificar si puedo o no atender el evento
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow creates a row with the table's schema that is not yet in the table, so
                ' cancelling the dialog below discards it without touching the dataset.
                Dim rowINE As DataRow = BookDataset.HeaderTable.NewRow()
                ' Each new complement starts with version "1.1" and is tied to this form's
                ' operation before the editor sees it.
                rowINE("Version") = "1.1"
                rowINE("OperacionId") = m_OperationID

                Using form_edicion As New xFEC970010
                    form_edicion.EditingRow = rowINE
                    If form_edicion.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then


                        ' The row joins the table only after the editor returns OK.
                        BookDataset.HeaderTable.Rows.Add(rowINE)
                        ' Writes the newly added row to storage right after it joins the table.
                        ' If Update throws, the row is taken out of the table again.
                        Try
                            BookDataset.Update()
                        Catch
                            ' The RowState check removes the row only while it is still pending as
                            ' added. Throw then hands the error to the outer Catch, which displays
                            ' it.
                            If rowINE.RowState = DataRowState.Added Then
                                BookDataset.HeaderTable.Rows.Remove(rowINE)
                            End If
                            Throw
                        End Try
                        ' RefreshData redraws the grid from the bound table. DoEvents processes
                        ' pending messages while bEnableEvents is still False, so any clicks
                        ' queued meanwhile are ignored.
                        Me.ComplementoGridView.RefreshData()
                        System.Windows.Forms.Application.DoEvents()

                    End If
                End Using
            Catch ex As Exception

                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                ' Repone el evento a true antes de salir
                Me.bEnableEvents = True
            End Try


        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents Then   ' Evento usado para verificar si puedo o no atender el evento
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Editando el registro actual...")
                ' With no focused row, the handler does nothing and shows no message.
                If Me.ComplementoGridView.GetFocusedDataRow() IsNot Nothing Then
                    Dim row As DataRow = Me.ComplementoGridView.GetFocusedDataRow()
                    If row IsNot Nothing Then
                        Using form_edicion As New xFEC970010
                            form_edicion.EditingRow = row
                            ' The dialog receives the grid's own row, and Update is called only
                            ' when the dialog returns OK.
                            If form_edicion.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then


                                BookDataset.Update()
                                Me.ComplementoGridView.RefreshData()
                                System.Windows.Forms.Application.DoEvents()

                            End If
                        End Using
                    End If

                End If
            Catch ex As Exception

                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                ' Repone el evento a true antes de salir
                Me.bEnableEvents = True
            End Try


        End If
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents Then   ' Evento usado para verificar si puedo o no atender el evento
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Borrando el registro seleccionado...")
                If Me.ComplementoGridView.GetFocusedDataRow() IsNot Nothing Then
                    Dim row As DataRow = Me.ComplementoGridView.GetFocusedDataRow()
                    If row IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Runs only if the user answers Yes. For a row loaded from storage,
                            ' Delete marks it as deleted rather than dropping it, so the following
                            ' Update can send the deletion to storage.
                            row.Delete()
                            BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If

                End If
            Catch ex As Exception

                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                ' Repone el evento a true antes de salir
                Me.bEnableEvents = True
            End Try


        End If
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Routes through the edit handler, so the same focused-row check and bEnableEvents gate
        ' apply.
        EditarBarButtonItem.PerformClick()
    End Sub

    Private Sub EntidadButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EntidadButtonItem.ItemClick
        If bEnableEvents Then   ' Evento usado para verificar si puedo o no atender el evento
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Cargando las entidades de este complemento INE...")

                If Me.ComplementoGridView.GetFocusedDataRow() IsNot Nothing Then
                    Dim row As DataRow = Me.ComplementoGridView.GetFocusedDataRow()
                    If row IsNot Nothing Then
                        ' CInt throws if NUM_DOC is DBNull or not numeric, and the Catch below
                        ' reports it. This value, not this form's OperationID, becomes the entity
                        ' form's OperationID.
                        Dim opcionId As Integer = CInt(row("NUM_DOC"))

                        Dim pCLSBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                        Dim linesBOOK As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = pCLSBook.GetBook(CLS_EntidadBAL.BookName)
                        Using xform As New xFEC980010
                            xform.OperationID = opcionId
                            xform.ShowDialog()
                        End Using
                    End If
                Else
                    ' Unlike edit and delete, this handler tells the user when no row is focused.
                    MessageBox.Show("No se ha seleccionado ningun complemento INE para agregar la entidad.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                ' Repone el evento a true antes de salir
                Me.bEnableEvents = True
            End Try


        End If
    End Sub
End Class
