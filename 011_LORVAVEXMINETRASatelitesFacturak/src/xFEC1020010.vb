' Manages the payment complement records attached to one parent operation, identified by
' OperationID and BookID. On first load it makes sure a header record exists for that pair,
' inserting or updating it, and keeps the returned key in Operacion. It then loads the payment
' rows filtered by that key into the grid through BookDataset. The toolbar handlers add, edit or
' delete rows through the xFEC1030010 dialog and save each change with BookDataset.Update, or open
' child forms for a payment's documents and taxes keyed by its NUM_DOC. Each handler clears the
' shared bEnableEvents flag on entry and restores it in Finally, so handlers that check it do
' nothing while another is running.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class xFEC1020010

    ''' <summary>
    ''' Payment rows for the current Operacion, bound to the grid; every add, edit and delete is
    ''' saved through this one dataset, so it must be loaded before any toolbar handler runs.
    ''' </summary>
    Dim BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Key returned by the header insert or update in Load; it filters the payment book and is
    ''' stamped on each new payment row.
    ''' </summary>
    Dim Operacion As Integer

    Private m_OperationID As Integer
    ''' <summary>
    ''' Must be set before the form loads, because Load builds its header filter from it; if left
    ''' unset it stays 0.
    ''' </summary>
    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property

    Private m_BookID As Integer
    ''' <summary>
    ''' Paired with OperationID in the header lookup, so both must be set before the form is shown.
    ''' </summary>
    Public Property BookID() As Integer
        Get
            Return m_BookID
        End Get
        Set(ByVal value As Integer)
            m_BookID = value
        End Set
    End Property

    Private Sub xFEC1020010_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' bStart is cleared before the bEnableEvents check, so the load body runs at most once
        ' even if it exits early at the next guard.
        If Not bStart Then Exit Sub
        bStart = False

        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False


        Try
            SetProgramMessage("Cargando los pagos de esta entidad...")
            Dim KDAO As New CLS_RecepcionPagosDAO
            Dim KINFO As New CLS_RecepcionPagosInfo
            'Valirar si la operación materna existe, ya que es requisito para validar la cabecera de conceptos.
            Operacion = 0

            ' For OperationID 12 and BookID 3 the filter reads "OperacionID = 12 AND
            ' OperacionBookId = 3"; zero rows means no header exists yet for that pair.
            Dim KTable As New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName, String.Format("OperacionID = {0} AND OperacionBookId = {1}", m_OperationID, m_BookID))
            If KTable.HeaderTable.Rows.Count = 0 Then
                KINFO.Version = "1.0"
                KINFO.OperacionId = m_OperationID
                KINFO.OperacionBookId = m_BookID
                ' Insert's return value becomes the key used to filter the payment rows below.
                Operacion = KDAO.Insert(KINFO)
            Else
                KINFO.Version = "1.0"
                ' With an existing header, only its NUM_DOC and the version are set before the
                ' update; Operacion again takes the call's return value.
                KINFO.Id = KTable.HeaderTable.Rows(0)("NUM_DOC")
                Operacion = KDAO.Update(KINFO)
            End If
            ' Reads from the second book, not the header book, so the grid shows only the payments
            ' belonging to the key just obtained.
            BookDataset = New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName2, String.Format("OperacionID = {0}", Operacion))
            ComplementoGridControl.DataSource = BookDataset.HeaderTable

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            SetProgramMessage("Abriendo la edición del registro nuevo...")

            ' The new row is created from the table but stays detached until the dialog returns
            ' OK, so a cancel discards it without touching the table.
            Dim KNewRow As DataRow = BookDataset.HeaderTable.NewRow()
            ' Links the new payment to the parent key; the dialog sees this value already filled.
            KNewRow("OperacionId") = Operacion

            Using KForm As New xFEC1030010
                KForm.EditingRow = KNewRow
                If KForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                    BookDataset.HeaderTable.Rows.Add(KNewRow)
                    ' Update writes the pending change to storage; RefreshData then redraws the
                    ' grid from the same table.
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
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            SetProgramMessage("Editando el registro actual...")
            If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                Dim KEditingRow As DataRow
                KEditingRow = ComplementoGridView.GetFocusedDataRow
                If KEditingRow IsNot Nothing Then
                    Using KForm As New xFEC1030010
                        KForm.EditingRow = KEditingRow
                        If KForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            ' The dialog edits the focused row in place, so only the save and
                            ' refresh remain here.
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

    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            SetProgramMessage("Borrando el registro seleccionado...")

            If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then

                Dim KEditingRow As DataRow
                KEditingRow = ComplementoGridView.GetFocusedDataRow
                If KEditingRow IsNot Nothing Then
                    If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' Delete only marks the row; the following Update sends the removal to
                        ' storage.
                        KEditingRow.Delete()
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
    End Sub

    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Goes through PerformClick so a double click passes the same bEnableEvents guard and
        ' error handling as the Edit button.
        EditarBarButtonItem.PerformClick()
    End Sub

    Private Sub DocsBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DocsBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            SetProgramMessage("Cargando los documentos del complemento...")
            If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                Dim KEditingRow As DataRow
                KEditingRow = ComplementoGridView.GetFocusedDataRow
                If KEditingRow IsNot Nothing Then
                    Dim RelacionarDocumentosPago As Integer
                    ' The payment's NUM_DOC is the key the documents form receives as its
                    ' OperationID.
                    RelacionarDocumentosPago = KEditingRow("NUM_DOC")

                    Using DoctosPago As New xFEC1040010
                        With DoctosPago
                            .OperationID = RelacionarDocumentosPago
                            .ShowDialog()
                        End With
                    End Using
                End If
            Else
                MessageBox.Show("No se ha seleccionado ningun Pago para agregar el documento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Sub inside Try still runs Finally, so the message is cleared and
                ' bEnableEvents restored.
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub ImpsBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ImpsBarButtonItem.ItemClick

        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            SetProgramMessage("Cargando los impuestos del complemento...")
            If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                Dim KEditingRow As DataRow
                KEditingRow = ComplementoGridView.GetFocusedDataRow
                If KEditingRow IsNot Nothing Then
                    Dim RelacionarImpuestosPago As Integer
                    ' As with documents, the focused payment's NUM_DOC becomes the OperationID of
                    ' the taxes form.
                    RelacionarImpuestosPago = KEditingRow("NUM_DOC")

                    Using ImpuestosPago As New xFEC1060010
                        With ImpuestosPago
                            .OperationID = RelacionarImpuestosPago

                            .ShowDialog()
                        End With
                    End Using
                End If
            Else
                MessageBox.Show("No se ha seleccionado ningun Pago para agregar el impuesto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Finally still runs after this Exit Sub and restores bEnableEvents.
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

End Class
