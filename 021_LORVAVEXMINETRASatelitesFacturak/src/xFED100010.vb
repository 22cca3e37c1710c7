' Shows the concept lines of one operation in a grid and lets the user add, edit or delete the
' single PorCuentadeTerceros complement linked to each concept. LoadData rebuilds the grid table
' from the operation detail and the complements, and reloads BookDataset with the complement
' header rows for the same operation. Each toolbar handler checks that exactly one row is selected
' and reads the focused row. It then opens xFED110010 on a header row and, on OK, saves
' BookDataset and calls LoadData again. OperationID and SerieName must be set before the form
' loads, because Load calls LoadData straight away.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class xFED100010
    ''' <summary>
    ''' Read through the property and also through its backing field _OperationID when building
    ''' filter strings, so both always hold the same value.
    ''' </summary>
    Property OperationID As Integer

    ''' <summary>
    ''' Passed to GetSeriesBySerie on each load; the resulting series supplies OperacionBookId and
    ''' is required by the operation and complement lookups.
    ''' </summary>
    Property SerieName As String

    ''' <summary>
    ''' Refreshed from the series BookId on every LoadData; it is written into new header rows and
    ''' is part of the three-key filter used by edit and delete.
    ''' </summary>
    Private OperacionBookId As Integer
    ''' <summary>
    ''' Recreated on every LoadData and filtered to the current OperacionId, so HeaderTable holds
    ''' only this operation's complement headers.
    ''' </summary>
    Private BookDataset As CLS_BookDataset

    ''' <summary>
    ''' Columns added by name alone default to String, so PagoTerceros holds the complement Id as
    ''' text and HasPago holds "1" or "0"; only the two amount columns are Decimal.
    ''' </summary>
    Private Sub CreateStructure()
        Try
            dt = New DataTable
            dt.Columns.Add("Id")
            dt.Columns.Add("NoIdentificacion")
            dt.Columns.Add("Descripcion")
            dt.Columns.Add("ValorUnitario", Type.GetType("System.Decimal"))
            dt.Columns.Add("Importe", Type.GetType("System.Decimal"))
            dt.Columns.Add("PagoTerceros")
            dt.Columns.Add("HasPago")
        Catch ex As Exception
            Throw New Exception(String.Format("CreateStructure: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both the grid table and BookDataset from the stored data, which discards any
    ''' unsaved edits; every successful add, edit or delete calls it to resynchronise.
    ''' </summary>
    Private Sub LoadData()
        Try
            Call CreateStructure()
            BookDataset = New CLS_BookDataset(CLS_PorCuentadeTercerosBAL.BookName,
                                               String.Format("OperacionId = {0}", _OperationID))

            'Recupera la informacion de la serie, operacion y convenio 135
            Dim serieInfo As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(SerieName)
            OperacionBookId = serieInfo.BookId
            Dim opeInfo As CLS_OperacionInfo = (New CLS_OperacionBAL).GetOperacion(serieInfo, OperationID)
            Dim convenio135Info As List(Of CLS_PorCuentadeTercerosInfo) = (New CLS_PorCuentadeTercerosBAL).GetComplementsByOperacionId(serieInfo, OperationID)

            ' For each concept, the complement whose ConceptoId equals the concept Id is looked
            ' up. For example, concept 7 with a complement of Id 15 gets PagoTerceros "15" and
            ' HasPago 1. With no match, or a Nothing list, PagoTerceros stays DBNull and HasPago
            ' is 0.
            For Each det As CLS_OperacionDetalleInfo In opeInfo.Detalle
                Dim dr As DataRow = dt.NewRow()
                dr("Id") = det.Id
                dr("NoIdentificacion") = det.Identificacion
                dr("Descripcion") = det.Descripcion
                dr("ValorUnitario") = det.ValorUnitario
                dr("Importe") = det.Importe
                Dim flag As CLS_PorCuentadeTercerosInfo = Nothing
                If Not convenio135Info Is Nothing Then
                    flag = convenio135Info.Find(Function(a) a.ConceptoId = det.Id)
                End If
                If Not flag Is Nothing Then
                    dr("PagoTerceros") = flag.Id
                    dr("HasPago") = 1
                Else
                    dr("HasPago") = 0
                End If
                dt.Rows.Add(dr)
            Next
            ' Clearing the source first makes the grid rebind to the new DataTable instance rather
            ' than keep the previous one.
            ConceptosGridControl.DataSource = Nothing
            ConceptosGridControl.DataSource = dt

        Catch ex As Exception
            Throw New Exception(String.Format("LoadData: {0}", ex.Message))
        End Try
    End Sub

    Private dt As DataTable

    ''' <summary>
    ''' Errors from LoadData are shown in a message box instead of being rethrown, so the form still
    ''' opens with an empty grid.
    ''' </summary>
    Private Sub xFED100010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            Call LoadData()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFED100010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Adding is allowed only for exactly one selected concept; a multi-selection is cleared with
    ''' no action taken.
    ''' </summary>
    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        Try
            If GridView1.SelectedRowsCount = 0 Then
                MessageBox.Show("No se ha seleccionado ningun Concepto para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If GridView1.SelectedRowsCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de un Concepto para agregar el complemento,{0}" &
                                                  "Debe seleccionar únicamente un concepto para agregar el complemento.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GridView1.ClearSelection()
                Else
                    Dim book As DataRow
                    book = GridView1.GetFocusedDataRow
                    ' The column is text, so the comparison is with the string "0". Either DBNull
                    ' or "0" counts as having no complement.
                    If Not IsDBNull(book("PagoTerceros")) AndAlso Not book("PagoTerceros").Equals("0") Then
                        MessageBox.Show(String.Format("Concepto ya tiene un complemento relacionado.{0}" &
                                                      "Solo se permite editar o eliminar el complemento.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GridView1.ClearSelection()
                    Else
                        Dim idconcepto As Integer = CInt(book("Id"))
                        ' The header row is created detached and is added to HeaderTable only when
                        ' the dialog returns OK, so a cancelled dialog leaves BookDataset
                        ' unchanged. Version is fixed at "1.1" and the three keys are prefilled
                        ' for the dialog.
                        Dim hdr As DataRow = BookDataset.HeaderTable.NewRow
                        hdr("Version") = "1.1"
                        hdr("OperacionId") = _OperationID
                        hdr("OperacionBookId") = OperacionBookId
                        hdr("ConceptoId") = idconcepto
                        Using form As New xFED110010
                            form.EditingRow = hdr
                            If form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' The row must be attached before Update so that it is sent as an
                                ' insert; LoadData then reflects the new complement in the
                                ' PagoTerceros column.
                                BookDataset.HeaderTable.Rows.Add(hdr)
                                BookDataset.Update()
                                Call LoadData()
                                Me.GridView1.RefreshData()
                                Application.DoEvents()
                            End If
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("AgregarBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Editing applies the same single-selection checks. It then locates the stored header row by
    ''' operation, book and concept, and hands that same row to the dialog, which edits it in place.
    ''' </summary>
    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        Try
            If GridView1.SelectedRowsCount = 0 Then
                MessageBox.Show("No se ha seleccionado ningun Concepto para editar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If GridView1.SelectedRowsCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de un Concepto para editar el complemento,{0}" &
                                                  "Debe seleccionar únicamente un concepto para agregar el complemento.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GridView1.ClearSelection()
                Else
                    Dim book As DataRow
                    book = GridView1.GetFocusedDataRow
                    ' Only DBNull blocks editing here; a PagoTerceros value of "0" passes this
                    ' check, unlike in the add handler.
                    If IsDBNull(book("PagoTerceros")) Then
                        MessageBox.Show(String.Format("Concepto no contiene un complemento relacionado por lo que no se puede editar.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GridView1.ClearSelection()
                    Else
                        Dim idconcepto As Integer = CInt(book("Id"))
                        ' Taking element (0) of an empty Select result throws; the surrounding
                        ' Catch turns that into a message box.
                        Dim hdr As DataRow = BookDataset.HeaderTable.Select(String.Format("OperacionId={0} AND OperacionBookId={1} AND ConceptoId={2}", _OperationID, OperacionBookId, idconcepto))(0)
                        ' NUM_DOC is converted to Integer and given to the dialog as IdPagoTercero
                        ' alongside the row.
                        Dim idpagotercero As Integer = CInt(hdr("NUM_DOC"))
                        Using form As New xFED110010
                            form.EditingRow = hdr
                            form.IdPagoTercero = idpagotercero
                            If form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' Update persists the in-place changes the dialog made to hdr; no
                                ' row is added because it is already in HeaderTable.
                                BookDataset.Update()
                                Call LoadData()
                                Me.GridView1.RefreshData()
                                Application.DoEvents()
                            End If
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("EditarBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Deleting uses the same selection checks and the same three-key lookup as editing, and asks
    ''' for Yes/No confirmation before removing anything.
    ''' </summary>
    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        Try
            If GridView1.SelectedRowsCount = 0 Then
                MessageBox.Show("No se ha seleccionado ningun Concepto para eliminar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If GridView1.SelectedRowsCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de un Concepto para eliminar el complemento,{0}" &
                                                  "Debe seleccionar únicamente un concepto para agregar el complemento.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GridView1.ClearSelection()
                Else
                    Dim book As DataRow
                    book = GridView1.GetFocusedDataRow
                    If IsDBNull(book("PagoTerceros")) Then
                        MessageBox.Show(String.Format("Concepto no contiene un complemento relacionado por lo que no se puede eliminar.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GridView1.ClearSelection()
                    Else
                        Dim idconcepto As Integer = CInt(book("Id"))
                        Dim hdr As DataRow = BookDataset.HeaderTable.Select(String.Format("OperacionId={0} AND OperacionBookId={1} AND ConceptoId={2}", _OperationID, OperacionBookId, idconcepto))(0)
                        If Not hdr Is Nothing Then
                            If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                ' Delete only marks the row as deleted; the following Update sends
                                ' the deletion, and LoadData then shows the concept with HasPago
                                ' 0.
                                hdr.Delete()
                                BookDataset.Update()
                                Call LoadData()
                                Me.GridView1.RefreshData()
                                Application.DoEvents()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("BorrarBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub RibbonControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonControl.Click
    End Sub
End Class
