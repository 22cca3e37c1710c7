' The form shows the header rows of a book dataset, filtered by an operation ID, in a grid, and
' lets the user add, edit and delete them through a modal xFEC990010 editor, calling
' BookDataset.Update after each confirmed change. OperationID must be set before the form is first
' shown, because Load builds the filter from it only once. Every handler checks bEnableEvents and
' clears it, then restores it in Finally along with the status message and cursor, so an event
' fired while a dialog is open is ignored. A double-click on the grid is routed to the edit
' handler, and the accounting button opens xFEC1000010 keyed by the focused row's NUM_DOC.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports DevExpress.XtraBars
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid

Public Class xFEC980010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
#Region " Variables "

    ''' <summary>
    ''' Holds the loaded rows; the grid is bound to its HeaderTable, so rows added or deleted there
    ''' appear in the grid after RefreshData.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Backs OperationID; used both as the load filter and as the OperacionId stamped on new rows.
    ''' If it is never set, it stays 0 and the filter becomes "OperacionID = 0".
    ''' </summary>
    Private m_OperationID As Integer
#End Region

#Region " Propiedades "

    Public Property OperationID() As Integer
        Get
            Return Me.m_OperationID
        End Get
        Set(ByVal value As Integer)
            Me.m_OperationID = value
        End Set
    End Property

#End Region

#Region " Inicio "

    Private Sub xFEC980010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' bStart makes the loading run only on the first Load event.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Try
                    Me.SetProgramMessage("Cargando las entidades de este complemento INE...")
                    ' With OperationID 25 the filter passed is "OperacionID = 25".
                    Me.BookDataset = New CLS_BookDataset(CLS_EntidadBAL.BookName, String.Format("OperacionID = {0}", Me.m_OperationID))
                    Me.ComplementoGridControl.DataSource = Me.BookDataset.HeaderTable
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Agregar DataRow"

    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Abriendo la edición del registro nuevo...")
                ' NewRow gives a detached row with the table's columns; it joins the table only at
                ' Rows.Add, so cancelling the dialog simply drops it.
                Dim dr As DataRow = Me.BookDataset.HeaderTable.NewRow
                ' Set before the editor opens so the new row belongs to this operation whatever
                ' the user enters.
                dr.Item("OperacionId") = Me.m_OperationID

                Using frm As New xFEC990010
                    frm.EditingRow = dr

                    If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The row must be added before Update so that the insert is included in
                        ' what is sent.
                        Me.BookDataset.HeaderTable.Rows.Add(dr)
                        Me.BookDataset.Update()
                        Me.ComplementoGridView.RefreshData()
                        Application.DoEvents()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region "Editar DataRow"

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Editando el registro actual...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    ' The editor changes this row in place, so no Add is needed; only Update runs
                    ' after OK.
                    Dim dr As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If dr IsNot Nothing Then

                        Using frm As New xFEC990010
                            frm.EditingRow = dr

                            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                Me.BookDataset.Update()
                                Me.ComplementoGridView.RefreshData()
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
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region "Borrar DataRow"

    Private Sub BorrarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Borrando el registro seleccionado...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim dr As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If dr IsNot Nothing Then
                        If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' Delete marks a loaded row as deleted instead of removing it, which
                            ' is what lets the following Update send the delete; the order of
                            ' these two calls matters.
                            dr.Delete()
                            Me.BookDataset.Update()
                            Me.ComplementoGridView.RefreshData()
                            Application.DoEvents()
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region " Evento clic en la tabla "

    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick
        ' Going through PerformClick reuses the edit handler together with its bEnableEvents guard
        ' and error handling.
        Me.EditarBarButtonItem.PerformClick()
    End Sub

#End Region

#Region " Cargar contabilidad "

    Private Sub EntidadButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ContabilidadButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Cargando la contabilidad de esta entidad...")
                If Me.ComplementoGridView.GetFocusedDataRow IsNot Nothing Then
                    Dim dr As DataRow = Me.ComplementoGridView.GetFocusedDataRow
                    If dr IsNot Nothing Then
                        Dim i As Integer
                        ' CInt throws if NUM_DOC is DBNull or not numeric, and the Catch below
                        ' reports that as a message.
                        i = CInt(dr.Item("NUM_DOC"))

                        Dim b As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        b.GetBook(CLS_ContabilidadBAL.BookName)
                        Using frm As New xFEC1000010
                            ' The document number of the focused row is passed as the child form's
                            ' OperationID.
                            frm.OperationID = i
                            ' Shown without an owner, and this grid is not refreshed afterwards.
                            frm.ShowDialog()
                        End Using

                    End If
                Else
                    ' Reached only when no row has focus, for example when the grid is empty.
                    MessageBox.Show("No se ha seleccionado ninguna Entidad para agregar la contabilidad.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

End Class
