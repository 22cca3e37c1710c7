' Shows and maintains the payment complement rows that belong to one operation of a book, chosen
' by OperationID and BookID before the form loads. On first load it finds or creates a header
' record for that operation through the DAO. It keeps the integer returned by Insert or Update as
' the key, then binds a second book's rows filtered by that key to the grid. Ribbon buttons add,
' edit and delete rows through an edit dialog and save each change with BookDataset.Update. Two
' more buttons open child forms for the focused row's NUM_DOC, and every handler shares the
' bEnableEvents flag so that no other handler's body runs while one is active.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Public Class xFEC1020010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Rows of BookName2 filtered to Operacion; it is assigned only in Load, so the add button
    ''' depends on Load having succeeded, and otherwise the null access is caught and shown as a
    ''' message.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Key returned by the DAO in Load; it filters the grid and is stamped as OperacionId on every
    ''' new row.
    ''' </summary>
    Private Operacion As Integer
#Region "Propiedades"
    ''' <summary>
    ''' Set by the caller before the form loads, because Load reads it once to build the header
    ''' filter.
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
    ''' <summary>
    ''' Second half of the header filter; it is also written into a newly inserted header record.
    ''' </summary>
    Private m_BookID As Integer
    Public Property BookID() As Integer
        Get
            Return m_BookID
        End Get
        Set(ByVal value As Integer)
            m_BookID = value
        End Set
    End Property
#End Region

#Region "Eventos"
    ''' <summary>
    ''' The body runs only on the first Load, guarded by bStart, and only when no other handler
    ''' holds bEnableEvents.
    ''' </summary>
    Private Sub xFEC1020010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    MyBase.SetProgramMessage("Cargando los pagos de esta entidad...")
                    Dim oDAO As New CLS_RecepcionPagosDAO
                    Dim oInfo As New CLS_RecepcionPagosInfo
                    Operacion = 0
                    ' Both integers are formatted into the filter, e.g. OperationID 15 and BookID
                    ' 3 give "OperacionID = 15 AND OperacionBookId = 3".
                    Dim oDataSet As New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName, String.Format("OperacionID = {0} AND OperacionBookId = {1}", m_OperationID, m_BookID))
                    ' With no header row, a new record is inserted with version, operation and
                    ' book ids, and Insert's result becomes the key.
                    If oDataSet.HeaderTable.Rows.Count = 0 Then
                        oInfo.Version = "1.0"
                        oInfo.OperacionId = m_OperationID
                        oInfo.OperacionBookId = m_BookID
                        Operacion = oDAO.Insert(oInfo)
                    Else
                        oInfo.Version = "1.0"
                        ' Only the first header row is used: its NUM_DOC becomes the Id for
                        ' Update, whose result becomes the key.
                        oInfo.Id = CInt(oDataSet.HeaderTable.Rows(0)("NUM_DOC"))
                        Operacion = oDAO.Update(oInfo)
                    End If

                    ' The grid shows only rows of the second book for this key, e.g. key 42 gives
                    ' the filter "OperacionID = 42".
                    BookDataset = New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName2, String.Format("OperacionID = {0}", Operacion))
                    ComplementoGridControl.DataSource = BookDataset.HeaderTable
                Catch ex As Exception
                    ' On failure the grid stays unbound and the message is shown instead.
                    MessageBox.Show(ex.Message)
                Finally
                    MyBase.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    ' Restoring the flag in Finally keeps the buttons usable after an exception.
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub
    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                MyBase.SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow gives a detached row with the table's columns; it joins the table only
                ' when the dialog returns OK, so Cancel simply discards it.
                Dim Dr As DataRow = BookDataset.HeaderTable.NewRow
                Dr("OperacionId") = Operacion
                Using _Form As New xFEC1030010
                    _Form.EditingRow = Dr
                    If _Form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        BookDataset.HeaderTable.Rows.Add(Dr)
                        ' Update writes the pending change, and RefreshData then repaints the grid
                        ' with the added row.
                        BookDataset.Update()
                        ComplementoGridView.RefreshData()
                        Application.DoEvents()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                MyBase.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The dialog edits the focused row in place, and this form saves it only when the dialog
    ''' returns OK.
    ''' </summary>
    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                MyBase.SetProgramMessage("Editando el registro actual...")
                ' With no focused row the handler does nothing and shows no message.
                If Not ComplementoGridView.GetFocusedDataRow Is Nothing Then
                    Dim Dr As DataRow = ComplementoGridView.GetFocusedDataRow
                    If Not Dr Is Nothing Then
                        Using _Form As New xFEC1030010
                            _Form.EditingRow = Dr
                            If _Form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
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
                MyBase.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                MyBase.SetProgramMessage("Borrando el registro seleccionado...")
                If Not ComplementoGridView.GetFocusedDataRow Is Nothing Then
                    Dim Dr As DataRow = ComplementoGridView.GetFocusedDataRow
                    If Not Dr Is Nothing Then
                        ' Deletion happens only after the user answers Yes to the confirmation.
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Delete marks the row as deleted, and the following Update sends that
                            ' deletion to storage.
                            Dr.Delete()
                            BookDataset.Update()
                            ComplementoGridView.RefreshData()
                            Application.DoEvents()
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                MyBase.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reuses the edit handler through PerformClick, so the same flag guard and focused-row check
    ''' apply.
    ''' </summary>
    Private Sub ComplementoGridControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        EditarBarButtonItem.PerformClick()
    End Sub
    ''' <summary>
    ''' Opens the documents form for the focused row and passes that row's NUM_DOC as its
    ''' OperationID, not this form's Operacion.
    ''' </summary>
    Private Sub DocsBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DocsBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                MyBase.SetProgramMessage("Cargando los documentos del complemento...")
                If Not ComplementoGridView.GetFocusedDataRow Is Nothing Then
                    Dim _Dr As DataRow = ComplementoGridView.GetFocusedDataRow
                    If Not _Dr Is Nothing Then
                        ' NUM_DOC must be convertible to Integer; otherwise CInt throws and the
                        ' exception message is shown.
                        Dim Id As Integer = CInt(_Dr("NUM_DOC"))
                        Using _Form As New xFEC1040010
                            _Form.OperationID = Id
                            _Form.ShowDialog()
                        End Using
                    End If
                Else
                    ' Tells the user a row must be selected first, instead of opening an empty
                    ' child form.
                    MessageBox.Show("No se ha seleccionado ningun Pago para agregar el documento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                MyBase.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the documents button, but it opens the taxes form for the focused row's
    ''' NUM_DOC.
    ''' </summary>
    Private Sub ImpsBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImpsBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                MyBase.SetProgramMessage("Cargando los impuestos del complemento...")
                If Not ComplementoGridView.GetFocusedDataRow Is Nothing Then
                    Dim _Dr As DataRow = ComplementoGridView.GetFocusedDataRow
                    If Not _Dr Is Nothing Then
                        Dim Id As Integer = CInt(_Dr("NUM_DOC"))
                        Using _Form As New xFEC1060010
                            _Form.OperationID = Id
                            _Form.ShowDialog()
                        End Using
                    End If
                Else
                    MessageBox.Show("No se ha seleccionado ningun Pago para agregar el impuesto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                MyBase.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region
End Class
