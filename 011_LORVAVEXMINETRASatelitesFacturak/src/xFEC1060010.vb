' Lists the header rows of one book, filtered to a single operation, in a grid, and lets the user
' add, edit and delete them. The book dataset is built once in the Load handler, so OperationID
' must be set before the form is shown. The add, edit and delete handlers change rows of that
' dataset's header table, then call Update and refresh the grid. Two more buttons open child forms
' keyed by the focused row's NUM_DOC value. Load and each button handler use the inherited
' bEnableEvents flag to block re-entry, and restore it, the status message and the cursor in
' Finally.
Imports LORVAVEX.MINETRA.WinForms.Utilerias
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Lang
Imports LORVAVEX.MINETRA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Public Class xFEC1060010
    Inherits WinForms.eBookGeneralRibbonForm

#Region "Propiedades"
    ''' <summary>
    ''' Holds the loaded rows, and every handler after Load reads or updates its HeaderTable, so it
    ''' stays Nothing until Load has built it.
    ''' </summary>
    Dim BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Used as the OperacionID filter value when loading and as the OperacionId value stamped on
    ''' new rows.
    ''' </summary>
    Dim m_OperationID As Integer
    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property
    Dim m_BookID As Integer
    Public Property BookID() As Integer
        Get
            Return m_BookID
        End Get
        Set(ByVal value As Integer)
            m_BookID = value
        End Set
    End Property

#End Region

#Region "Operaciones Generales"

    ''' <summary>
    ''' Loads the filtered header table and binds it to the grid as its data source.
    ''' </summary>
    Private Sub xFEC1060010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' bStart lets the body run only on the first Load, and it is cleared before any work is
        ' done.
        If Not Me.bStart Then Exit Sub
        Me.bStart = False

        With Me
            ' If events are already disabled, loading is skipped and, with bStart already cleared,
            ' never retried.
            If Not .bEnableEvents Then Exit Sub
            .bEnableEvents = False

            Try
                .SetProgramMessage("Cargando los documentos de esta entidad...")
                ' With OperationID 25 the filter passed is "OperacionID = 25", and with the
                ' default 0 it is "OperacionID = 0".
                BookDataset = New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName4, String.Format("OperacionID = {0}", Me.m_OperationID))
                ComplementoGridControl.DataSource = Me.BookDataset.HeaderTable
            Catch ex As Exception
                ' If building the dataset fails, the grid's data source is left as it was.
                MessageBox.Show(ex.Message)
            Finally
                .SetProgramMessage("")
                .Cursor = Cursors.Default
                .bEnableEvents = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Creates a detached row and lets the editor dialog fill it, then attaches and saves it only
    ''' when the dialog returns OK.
    ''' </summary>
    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        With Me
            If Not .bEnableEvents Then Exit Sub
            .bEnableEvents = False

            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow gives a row with the table's schema without adding it, so cancelling the
                ' dialog leaves the table unchanged.
                Dim dr As DataRow = Me.BookDataset.HeaderTable.NewRow()
                dr.Item("OperacionId") = m_OperationID
                Using frm As New xFEC1070010()
                    frm.EditingRow = dr
                    Dim result As DialogResult = frm.ShowDialog(Me)
                    If result = Windows.Forms.DialogResult.OK Then
                        ' The row must join the table before Update, or the save has no added row
                        ' to send.
                        Me.BookDataset.HeaderTable.Rows.Add(dr)
                        Me.BookDataset.Update()
                        ComplementoGridView.RefreshData()
                        Application.DoEvents()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                .SetProgramMessage("")
                .Cursor = Cursors.Default
                .bEnableEvents = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Passes the grid's focused row to the editor dialog and, on OK, saves the dataset and
    ''' refreshes the grid.
    ''' </summary>
    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        With Me
            If Not .bEnableEvents Then Exit Sub
            .bEnableEvents = False

            Try
                SetProgramMessage("Editando el registro actual...")
                ' Exit Try still runs the Finally block, so the flag, message and cursor are
                ' restored when no row is focused.
                If ComplementoGridView.GetFocusedDataRow() Is Nothing Then Exit Try
                Dim dr As DataRow = ComplementoGridView.GetFocusedDataRow()
                If dr Is Nothing Then
                    Exit Try
                End If

                Using frm As New xFEC1070010()
                    frm.EditingRow = dr
                    Dim result As DialogResult = frm.ShowDialog(Me)
                    If result = Windows.Forms.DialogResult.OK Then
                        Me.BookDataset.Update()
                        ComplementoGridView.RefreshData()
                        Application.DoEvents()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                .SetProgramMessage("")
                .Cursor = Cursors.Default
                .bEnableEvents = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then marks the focused row deleted and saves.
    ''' </summary>
    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        With Me
            If Not .bEnableEvents Then Exit Sub
            .bEnableEvents = False

            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If ComplementoGridView.GetFocusedDataRow() Is Nothing Then Exit Try
                Dim dr As DataRow = ComplementoGridView.GetFocusedDataRow()
                If dr Is Nothing Then
                    Exit Try
                End If

                If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información",
                  MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' Delete only marks the row, and the following Update sends the deletion
                    ' before the refresh drops it from view.
                    dr.Delete()
                    Me.BookDataset.Update()
                    ComplementoGridView.RefreshData()
                    Application.DoEvents()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                .SetProgramMessage("")
                .Cursor = Cursors.Default
                .bEnableEvents = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Routing through the Editar button's click reuses its guard flag and focused-row checks.
    ''' </summary>
    Private Sub ComplementoGridControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComplementoGridControl.DoubleClick
        EditarBarButtonItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Opens a child form for the focused row, passing its NUM_DOC value as that form's
    ''' OperationID.
    ''' </summary>
    Private Sub RetsBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RetsBarButtonItem.ItemClick
        With Me
            If Not .bEnableEvents Then Exit Sub
            .bEnableEvents = False
            Try
                SetProgramMessage("Cargando las retenciones del complemento...")
                Dim dr As DataRow = ComplementoGridView.GetFocusedDataRow()
                If dr IsNot Nothing Then
                    ' CInt throws when NUM_DOC is DBNull or not numeric, and the Catch below shows
                    ' the message in an information box.
                    Dim opID As Integer = CInt(dr("NUM_DOC"))
                    Using frm As New xFEC1080010() With {.OperationID = opID}
                        ' Nothing is saved here afterwards, so the dialog result is not checked.
                        frm.ShowDialog()
                    End Using
                Else
                    MessageBox.Show("No se ha seleccionado ningun Impuesto para agregar la retencion.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                .SetProgramMessage("")
                .Cursor = Cursors.Default
                .bEnableEvents = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Same flow as the retenciones button, but opens the traslados form for the focused row's
    ''' NUM_DOC.
    ''' </summary>
    Private Sub TrasBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles TrasBarButtonItem.ItemClick
        With Me
            If Not .bEnableEvents Then Exit Sub
            .bEnableEvents = False
            Try
                SetProgramMessage("Cargando los traslados del complemento...")
                Dim dr As DataRow = ComplementoGridView.GetFocusedDataRow()
                If dr IsNot Nothing Then
                    Dim opID As Integer = CInt(dr("NUM_DOC"))
                    Using frm As New xFEC1100010() With {.OperationID = opID}
                        frm.ShowDialog()
                    End Using
                Else
                    MessageBox.Show("No se ha seleccionado ningun Impuesto para agregar el traslado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                .SetProgramMessage("")
                .Cursor = Cursors.Default
                .bEnableEvents = True
            End Try
        End With
    End Sub

#End Region

End Class
