' Shows and maintains the book records tied to one operation. On first load it builds a
' CLS_BookDataset filtered by the operation id and binds its HeaderTable to the grid. The add,
' edit and delete ribbon buttons then change that table, call BookDataset.Update and refresh the
' grid. OperationID must be assigned before the form loads, since the filter is built only once.
' Each handler runs only while bEnableEvents is True and clears it until its Finally block, so
' events raised during its dialogs or Application.DoEvents are skipped.
Option Explicit On
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms

Public Class xFEC1000010
    Inherits eBookGeneralRibbonForm

#Region "Variables privadas"

    ''' <summary>
    ''' Created in the Load handler and used by every button handler afterwards, so those handlers
    ''' rely on Load having built it.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    Private m_OperationID As Integer

#End Region

    Public Property OperationID As Integer
        Get
            Return m_OperationID
        End Get
        Set(value As Integer)
            m_OperationID = value
        End Set
    End Property

#Region "Eventos generales de la forma"

    Private Sub xFEC1000010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bStart is cleared before the work starts, so the dataset is built at most once per form,
        ' even when loading fails.
        If bStart = True Then
            bStart = False
            If bEnableEvents = True Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Cargando la contabilidad de esta entidad...")
                    ' The filter text embeds the id directly: OperationID 42 gives "OperacionID =
                    ' 42", and an id never assigned leaves the Integer default and gives
                    ' "OperacionID = 0".
                    BookDataset = New CLS_BookDataset(CLS_ContabilidadBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))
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

    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' The new row stays detached until the dialog returns OK. On any other result it
                ' is dropped, and nothing is added or saved.
                Dim NewContabilidadRow As DataRow = BookDataset.HeaderTable.NewRow
                ' Prefilled so the record belongs to this form's operation before the dialog edits
                ' the other fields.
                NewContabilidadRow.Item("OperacionId") = m_OperationID
                Using xForm As New xFEC1010010
                    xForm.EditingRow = NewContabilidadRow
                    If xForm.ShowDialog(Me) = DialogResult.OK Then
                        ' The row is attached before Update so that the save includes it.
                        BookDataset.HeaderTable.Rows.Add(NewContabilidadRow)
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

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                SetProgramMessage("Editando el registro actual...")
                If Not (ComplementoGridView.GetFocusedDataRow Is Nothing) Then
                    Dim EditingRow As DataRow = ComplementoGridView.GetFocusedDataRow
                    If Not EditingRow Is Nothing Then
                        Using xForm As New xFEC1010010
                            ' The dialog receives the grid's bound row itself, so its edits land
                            ' in HeaderTable. Update runs only after OK.
                            xForm.EditingRow = EditingRow
                            If xForm.ShowDialog(Me) = DialogResult.OK Then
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

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                SetProgramMessage("Borrando el registro seleccionado...")
                If Not (ComplementoGridView.GetFocusedDataRow Is Nothing) Then
                    Dim EditingRow As DataRow = ComplementoGridView.GetFocusedDataRow
                    If Not EditingRow Is Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' Delete marks the row for removal, and the following Update sends
                            ' that removal through the dataset.
                            EditingRow.Delete()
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
        ' Double-clicking reuses the edit path, including its focused-row check and the
        ' bEnableEvents guard.
        EditarBarButtonItem.PerformClick()
    End Sub
#End Region

End Class
