' Lists the records of one operation in a grid and lets the user add, edit and delete them, and
' open two further dialogs for the focused record. The caller sets OperationID before the form
' loads. Load then builds a CLS_BookDataset filtered on OperacionID and binds its HeaderTable to
' the grid. All five toolbar handlers follow one pattern: they run only while bEnableEvents is
' true, clear it while working and restore it in Finally together with the status message and
' cursor, so a click that arrives while a dialog is open is ignored.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.General
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.CoreProcnasa.Funciones.BasicasProcnasa
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports System.Windows


''' <summary>
''' Relies on bStart, bEnableEvents and SetProgramMessage, which are used here but not declared in
''' this class.
''' </summary>
Public Class xFEC1060010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'mis datasets
    Dim BookDataset As CLS_BookDataset
    Dim m_OperationID As Integer    'Esta variable viene del grid donde se selecciona la poliza
    Dim m_BookID As Integer
    ''' <summary>
    ''' Must be assigned before the form is shown, because the dataset filter is built from it only
    ''' once, at the first Load; a later change does not reload the grid.
    ''' </summary>
    Public Property OperationID As Integer
        Get
            Return m_OperationID
        End Get
        Set(ByVal value As Integer)
            m_OperationID = value
        End Set
    End Property
    Public Property BookID As Integer
        Get
            Return m_BookID
        End Get
        Set(ByVal value As Integer)
            m_BookID = value
        End Set
    End Property
    ''' <summary>
    ''' Procedimiento que se carga cuando se ha invocado la forma.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub xFEC1060010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clearing bStart first makes the loading body run at most once.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Cargando los documentos de esta entidad...")
                    ' For example, with OperationID 57 the filter string becomes "OperacionID =
                    ' 57".
                    BookDataset = New CLS_BookDataset(CLS_RecepcionPagosBAL.BookName4, String.Format("OperacionID = {0}", m_OperationID))
                    ComplementoGridControl.DataSource = BookDataset.HeaderTable
                Catch ex As Exception
                    ' On failure the grid is left without a data source.
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    ' The cursor is reset here even though this handler never changes it.
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Metodo para llamar la edicion de los documentos relacionadas a los pagos recibidos
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow gives a detached row with the table's columns; it does not belong to
                ' HeaderTable until Rows.Add below.
                Dim LR As DataRow = BookDataset.HeaderTable.NewRow

                'Si el libro actual es de impuestos debo enviarle el DR actual para saber cual es la operacionID Padre
                LR("OperacionId") = m_OperationID

                ' The Using block disposes the dialog whatever the outcome.
                Using frmF As New xFEC1070010
                    frmF.EditingRow = LR
                    ' Only an OK result attaches the new row and saves it, so cancelling discards
                    ' the row with nothing written.
                    If frmF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        BookDataset.HeaderTable.Rows.Add(LR)
                        ' Update sends all pending changes in the dataset, not just this row.
                        BookDataset.Update()
                        ComplementoGridView.RefreshData()
                        ' DoEvents lets the grid repaint before Finally clears the status message.
                        Windows.Forms.Application.DoEvents()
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
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                ' GetFocusedDataRow returns Nothing when the grid is empty or no row is focused,
                ' and the handler then ends with no message.
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim LR As DataRow = ComplementoGridView.GetFocusedDataRow
                    If LR IsNot Nothing Then
                        Using FRM As New xFEC1070010
                            ' The dialog receives the bound row itself rather than a copy, so it
                            ' changes the grid's data directly.
                            FRM.EditingRow = LR
                            If FRM.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' Saving happens only when the dialog returns OK.
                                BookDataset.Update()
                                ComplementoGridView.RefreshData()
                                Windows.Forms.Application.DoEvents()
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
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim LR As DataRow = ComplementoGridView.GetFocusedDataRow
                    If LR IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Delete only marks the row; the Update on the next line removes it
                            ' from the store.
                            LR.Delete()
                            BookDataset.Update()
                            ComplementoGridView.RefreshData()
                            Windows.Forms.Application.DoEvents()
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

    ''' <summary>
    ''' Routing through PerformClick means a double-click gets the same guard flag and messages as
    ''' the Edit button.
    ''' </summary>
    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        EditarBarButtonItem.PerformClick()
    End Sub

    Private Sub RetsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RetsBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Cargando las retenciones del complemento...")
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim LR As DataRow = ComplementoGridView.GetFocusedDataRow
                    If LR IsNot Nothing Then
                        'Buscamos los datos que nesecitamos de la fila
                        Dim OperationID As Integer = CInt(LR("NUM_DOC"))
                        Using FRM As New xFEC1080010
                            FRM.OperationID = OperationID
                            ' The dialog's result is ignored, and neither this dataset nor the
                            ' grid is updated afterwards.
                            FRM.ShowDialog()
                        End Using
                    End If
                Else
                    ' Unlike Edit and Delete, this handler tells the user when no row is focused.
                    MessageBox.Show("No se ha seleccionado ningun Impuesto para agregar la retencion.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Errors here are shown with the Information icon rather than as a bare message.
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub TrasBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles TrasBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Cargando los traslados del complemento...")
                If ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim LR As DataRow = ComplementoGridView.GetFocusedDataRow
                    If LR IsNot Nothing Then
                        'Buscamos los datos que nesecitamos de la fila
                        Dim OperationID As Integer = CInt(LR("NUM_DOC"))
                        ' Differs from the previous handler only in the dialog it opens and the
                        ' messages it shows.
                        Using FRM As New xFEC1100010
                            FRM.OperationID = OperationID
                            FRM.ShowDialog()
                        End Using
                    End If
                Else
                    ' Shown only when no row is focused; a focused row always opens the dialog.
                    MessageBox.Show("No se ha seleccionado ningun Impuesto para agregar el traslado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                ' Restoring the flag in Finally re-enables every handler even after an exception.
                bEnableEvents = True
            End Try
        End If
    End Sub
End Class
