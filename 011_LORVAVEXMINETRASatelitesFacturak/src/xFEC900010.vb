' Lists the complement header records of one operation and book pair, and lets the user add, edit
' or delete them or open the goods of the focused record. Callers set OperationID and
' OperationBookID before the form loads, because the Load handler builds the dataset filter from
' them once. The add, edit and delete handlers write changes through BookDataset.Update and then
' refresh the grid. Each handler with the bEnableEvents guard ignores clicks while another guarded
' handler runs, and restores the status message, cursor and flag in Finally.
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Security.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.WinForms

Public Class xFEC900010

#Region " Private "

    ''' <summary>
    ''' Created only in the Load handler and used by every later handler, so actions taken before a
    ''' successful load throw inside their Try and only show the message.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Used both in the load filter and as the key stamped on new rows, so added records match the
    ''' filter and stay visible.
    ''' </summary>
    Private m_OperationBookID As Int32
    Private m_OperationID As Int32

#End Region


#Region "Programador"

    ''' <summary>
    ''' Must be set before the form is shown; changing it afterwards does not reload the grid.
    ''' </summary>
    Public Property OperationBookID() As Integer
        Get
            Return m_OperationBookID
        End Get
        Set(ByVal value As Integer)
            m_OperationBookID = value
        End Set
    End Property

    Public Property OperationID() As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property

#End Region


    Private Sub xFEC900010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart makes the body run only on the first Load, and clearing bEnableEvents keeps the
        ' button handlers from running while the data loads.
        If bStart = True Then
            bStart = False
            If bEnableEvents = True Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Cargando los complementos de esta prefactura...")

                    ' With OperationID 5 and OperationBookID 12 the filter reads "OperacionID = 5
                    ' and OperacionBookId = 12".
                    BookDataset = New CLS_BookDataset(CLS_ComercioExteriorBAL.BookName, _
                                                      String.Format("OperacionID = {0} and OperacionBookId = {1}", m_OperationID, m_OperationBookID))

                    ' The grid binds directly to HeaderTable, so rows added or deleted in the
                    ' table appear after RefreshData without rebinding.
                    Me.ComplementoGridControl.DataSource = BookDataset.HeaderTable

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    ' Runs even when loading fails, so the buttons still work and report the error
                    ' themselves.
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")

                ' NewRow only takes the table schema; the row joins the table only when the dialog
                ' returns OK, so a cancel leaves the table and store untouched.
                Dim NewRow As DataRow = BookDataset.HeaderTable.NewRow()
                ' Defaults are filled before the dialog opens so the user sees and may change
                ' them.
                NewRow("Version") = "1.1"
                NewRow("TipoOperacion") = "2"
                NewRow("ClaveDePedimento") = "A1"
                NewRow("Subdivision") = "0"
                ' Both ids are copied so the new record satisfies the same filter the form loaded
                ' with.
                NewRow("OperacionId") = m_OperationID
                NewRow("OperacionBookId") = m_OperationBookID


                Using xFEC910010Dlg As New xFEC910010()
                    xFEC910010Dlg.EditingRow = NewRow

                    If xFEC910010Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The row must be added before Update, which sends the insert to the
                        ' store.
                        BookDataset.HeaderTable.Rows.Add(NewRow)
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

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False

            Try
                SetProgramMessage("Editando el registro actual...")

                ' GetFocusedDataRow returns Nothing when no row is focused, such as on an empty
                ' grid, and the edit then does nothing.
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim ThisRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow()

                    If ThisRow IsNot Nothing Then

                        Using xFEC910010Dlg As New xFEC910010()

                            ' The dialog works on the bound row itself, so an OK only needs Update
                            ' to save the changes.
                            xFEC910010Dlg.EditingRow = ThisRow

                            If xFEC910010Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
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

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents = True Then

            bEnableEvents = False

            Try
                SetProgramMessage("Borrando el registro seleccionado...")

                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim ThisRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow()
                    If ThisRow IsNot Nothing Then
                        ' Answering No skips the delete and leaves the row as it was.
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", _
                                           "Información", _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                            ' Delete marks the row as deleted in the table, and the Update that
                            ' follows sends the removal to the store.
                            ThisRow.Delete()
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
        ' Reusing the edit button applies the same bEnableEvents guard and the same focused row
        ' check.
        EditarBarButtonItem.PerformClick()
    End Sub

    Private Sub MercanciasButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MercanciasButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False

            Try
                SetProgramMessage("Cargando las mercancias del complemento...")

                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim ThisRow As DataRow = Me.ComplementoGridView.GetFocusedDataRow()

                    If ThisRow IsNot Nothing Then

                        'Se obtiene el id del complemento
                        Dim iNUM_DOC As Integer = CType(ThisRow("NUM_DOC"), Int32)
                        Dim BookManage As New CLS_Book
                        Dim BookDocumentInfo As CLS_BookInfo = BookManage.GetBook(CLS_MercanciaBAL.BookName)

                        Using oFEC920010 As xFEC920010 = New xFEC920010()
                            With oFEC920010
                                .OperationID = iNUM_DOC
                                .ShowDialog()
                            End With
                        End Using


                    End If

                Else

                    ' Reached when no grid row is focused. Exit Sub still runs the Finally block,
                    ' so the flag and cursor are restored.
                    MessageBox.Show("No se ha seleccionado ningun Comercio Exterior para agregar la mercancia.", _
                                    "Información", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                    Exit Sub

                End If

            Catch ex As Exception

                MessageBox.Show(ex.Message, _
                                "Información", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

            Finally

                SetProgramMessage("")

                Cursor = Cursors.Default

                bEnableEvents = True

            End Try

        End If
    End Sub

End Class
