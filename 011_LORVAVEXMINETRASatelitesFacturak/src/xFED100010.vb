' Shows the concepts of one operation in a grid and lets the user add, edit or delete the single
' third-party-payment complement linked to a concept. LoadData builds a DataTable from the
' operation's details and marks each concept with the Id of its matching complement. It also
' recreates BookDataset, filtered to the same operation. Each ribbon handler checks that exactly
' one concept is selected, finds or creates a header row in BookDataset.HeaderTable, and passes it
' to the xFED110010 dialog. On OK the handler saves through BookDataset.Update and calls LoadData
' again, so OperationID and SerieName must be set before the form loads.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class xFED100010

#Region "Properties"
    ''' <summary>
    ''' Operation whose concepts are listed; it drives the BookDataset filter and the operation and
    ''' complement lookups, is written into new header rows, and must be set before Load.
    ''' </summary>
    Public Property OperationID As Integer

    ''' <summary>
    ''' Series looked up in LoadData; its info supplies OperacionBookId and is passed to the
    ''' operation and complement lookups.
    ''' </summary>
    Public Property SerieName As String

    ''' <summary>
    ''' BookId of the series, filled by LoadData; stored in new header rows and combined with
    ''' OperationID and the concept Id to find a concept's existing header row.
    ''' </summary>
    Dim OperacionBookId As Integer

    ''' <summary>
    ''' Header rows of the complement book for this operation; recreated on every LoadData, so a row
    ''' taken from it belongs to the instance that existed at that moment.
    ''' </summary>
    Dim BookDataset As CLS_BookDataset

    ''' <summary>
    ''' Grid source, replaced by CreateStructure on every LoadData.
    ''' </summary>
    Dim dt As DataTable
#End Region

#Region "Methods"
    ''' <summary>
    ''' Creates the structure.
    ''' </summary>
    Private Sub CreateStructure()
        Try
            ' Columns added without a type hold strings, so PagoTerceros keeps a complement Id of
            ' 7 as "7" and HasPago holds "1" or "0"; only the two amount columns are Decimal.
            dt = New DataTable
            dt.Columns.Add("Id")
            dt.Columns.Add("NoIdentificacion")
            dt.Columns.Add("Descripcion")
            dt.Columns.Add("ValorUnitario", System.Type.GetType("System.Decimal"))
            dt.Columns.Add("Importe", System.Type.GetType("System.Decimal"))
            dt.Columns.Add("PagoTerceros")
            dt.Columns.Add("HasPago")
        Catch ex As Exception
            ' Only the message is kept, prefixed with the method name; LoadData wraps it again, so
            ' the user sees "LoadData: CreateStructure: ..." in the message box.
            Throw New Exception(String.Format("CreateStructure: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Loads the data.
    ''' </summary>
    Private Sub LoadData()
        Try
            ' Crear la estructura del Grid
            CreateStructure()

            ' Crear el RawDataSource
            BookDataset = New CLS_BookDataset(CLS_PorCuentadeTercerosBAL.BookName, String.Format("OperacionId = {0}", OperationID))

            ' Buscar la informacion del Book Operacion, solo necesito el ID
            Dim _serieBAL As New CLS_SerieBAL
            ' The series info provides the BookId kept in OperacionBookId and is the argument that
            ' both the operation and complement lookups need.
            Dim _serieInfo As CLS_SerieInfo = _serieBAL.GetSeriesBySerie(SerieName)
            OperacionBookId = _serieInfo.BookId

            ' Buscar la operacion con todos sus conceptos
            Dim operacionBAL As New CLS_OperacionBAL
            Dim operacionInfo As CLS_OperacionInfo = operacionBAL.GetOperacion(_serieInfo, OperationID)

            ' Por cada concepto, verificar si tiene Pago a Tercero
            Dim pagotercerosBAL As New CLS_PorCuentadeTercerosBAL
            ' When this is Nothing, no concept gets a complement, so every row ends with HasPago
            ' "0" and PagoTerceros DBNull.
            Dim pagotercerosInfoList As List(Of CLS_PorCuentadeTercerosInfo) = pagotercerosBAL.GetComplementsByOperacionId(_serieInfo, OperationID)

            ' Cargar los conceptos al grid, y marcar si tiene Pago a Tercero
            Dim row As DataRow
            For Each ope As CLS_OperacionDetalleInfo In operacionInfo.Detalle
                row = dt.NewRow
                row("Id") = ope.Id
                row("NoIdentificacion") = ope.Identificacion
                row("Descripcion") = ope.Descripcion
                row("ValorUnitario") = ope.ValorUnitario
                row("Importe") = ope.Importe

                Dim pagotercero As CLS_PorCuentadeTercerosInfo = Nothing
                If Not pagotercerosInfoList Is Nothing Then
                    ' Find returns the first complement whose ConceptoId equals this concept's Id,
                    ' so if two complements share a concept only the first one's Id is shown.
                    pagotercero = pagotercerosInfoList.Find(Function(p As CLS_PorCuentadeTercerosInfo) p.ConceptoId = ope.Id)
                End If
                If Not pagotercero Is Nothing Then
                    ' Si tiene un Pago a Tercero, marcarlo
                    row("PagoTerceros") = pagotercero.Id
                    row("HasPago") = 1
                Else
                    ' PagoTerceros stays DBNull here, which the Add handler accepts and the Edit
                    ' and Delete handlers reject.
                    row("HasPago") = 0
                End If

                dt.Rows.Add(row)
            Next ope
            ' Detaches the previous table before binding the newly built one.
            ConceptosGridControl.DataSource = Nothing
            ConceptosGridControl.DataSource = dt

        Catch ex As Exception
            Throw New Exception(String.Format("LoadData: {0}", ex.Message))
        End Try
    End Sub
#End Region

#Region "Form Events"
    Private Sub xFED100010_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' Shows the form's Name in the status bar item.
            FormNameBarStaticItem.Caption = MyBase.Name

            LoadData()

        Catch ex As Exception
            ' Load errors are shown instead of rethrown, so the form still opens.
            MessageBox.Show(String.Format("xFED100010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub
#End Region

#Region "Ribbon Bar Events"
    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        Try
            ' Verificar que se haya seleccionado un concepto
            If GridView1.SelectedRowsCount = 0 Then
                MessageBox.Show(String.Format("No se ha seleccionado ningun Concepto para agregar el complemento."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Verificar que se haya seleccionado un solo concepto
            If GridView1.SelectedRowsCount > 1 Then
                ' More than one selected concept is refused and the selection cleared, so the user
                ' must pick again.
                MessageBox.Show(String.Format("Se ha seleccionado más de un Concepto para agregar el complemento,{0}Debe seleccionar únicamente un concepto para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GridView1.ClearSelection()
                Return
            End If

            ' Verificar que el concepto no tenga un Pago a Tercero relacionado
            Dim rowdeta As DataRow = GridView1.GetFocusedDataRow
            ' Works on the focused row, expected after the checks above to be the one selected. A
            ' complement exists when PagoTerceros is neither DBNull nor the text "0", so a stored
            ' "0" counts as none.
            If Not IsDBNull(rowdeta("PagoTerceros")) Then
                If Not rowdeta("PagoTerceros").Equals("0") Then
                    MessageBox.Show(String.Format("Concepto ya tiene un complemento relacionado.{0}Solo se permite editar o eliminar el complemento.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GridView1.ClearSelection()
                    Return
                End If
            End If

            ' The grid column holds the Id as a string; assigning to Integer converts it, so "15"
            ' becomes 15.
            Dim conceptoId As Integer = rowdeta("Id")

            ' Create a new empty cabecero
            Dim newRowCab As DataRow = BookDataset.HeaderTable.NewRow()
            ' The header row stays detached until the dialog returns OK and is only then added to
            ' HeaderTable, so cancelling leaves BookDataset unchanged.
            newRowCab("Version") = "1.1"
            newRowCab("OperacionId") = OperationID
            newRowCab("OperacionBookId") = OperacionBookId
            newRowCab("ConceptoId") = conceptoId

            Using form As New xFED110010
                With form
                    ' Set Data
                    .EditingRow = newRowCab

                    ' Call the Form that receives the Dataset and the Index of the row to Edit
                    If .ShowDialog(Me) = DialogResult.OK Then
                        ' The Dataset already has the changes that the user did.
                        BookDataset.HeaderTable.Rows.Add(newRowCab)

                        ' Save Dataset
                        BookDataset.Update()

                        ' LoadData rebuilds both the grid table and BookDataset from the database,
                        ' so the concept's PagoTerceros column now shows the saved complement.
                        LoadData()
                        GridView1.RefreshData()
                        Application.DoEvents()
                    End If
                End With
            End Using

        Catch ex As Exception
            ' Any failure in the checks, the dialog, the save or the reload is reported here with
            ' the handler name.
            MessageBox.Show(String.Format("AgregarBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        Try
            ' Verificar que se haya seleccionado un concepto
            If GridView1.SelectedRowsCount = 0 Then
                MessageBox.Show(String.Format("No se ha seleccionado ningun Concepto para editar el complemento."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Verificar que se haya seleccionado un solo concepto
            If GridView1.SelectedRowsCount > 1 Then
                ' With more than one selected concept the selection is cleared and nothing is
                ' edited.
                MessageBox.Show(String.Format("Se ha seleccionado más de un Concepto para editar el complemento,{0}Debe seleccionar únicamente un concepto para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GridView1.ClearSelection()
                Return
            End If

            ' Verificar que el concepto tenga un Pago a Tercero relacionado
            Dim rowdeta As DataRow = GridView1.GetFocusedDataRow
            ' Unlike the Add check, only DBNull is treated as having no complement here.
            If IsDBNull(rowdeta("PagoTerceros")) Then
                MessageBox.Show(String.Format("Concepto no contiene un complemento relacionado por lo que no se puede editar.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GridView1.ClearSelection()
                Return
            End If

            Dim conceptoId As Integer = rowdeta("Id")
            ' Locates the header row by operation, book and concept; indexing the Select result
            ' with (0) takes the first match and throws when there is none, which the Catch
            ' reports.
            Dim editingRow As DataRow = BookDataset.HeaderTable.Select(String.Format("OperacionId={0} AND OperacionBookId={1} AND ConceptoId={2}", OperationID, OperacionBookId, conceptoId))(0)
            ' NUM_DOC of the header row is handed to the dialog as the complement's Id.
            Dim IdPagoTercero As Integer = editingRow("NUM_DOC")

            Using form As New xFED110010
                With form
                    ' Set Data
                    .EditingRow = editingRow
                    .IdPagoTercero = IdPagoTercero

                    ' Call the Form that receives the Dataset and the Index of the row to Edit
                    If .ShowDialog(Me) = DialogResult.OK Then

                        ' Save Dataset
                        BookDataset.Update()

                        ' The dialog changes editingRow in place, so Update needs no Add; the
                        ' reload then refreshes grid and dataset.
                        LoadData()
                        GridView1.RefreshData()
                        Application.DoEvents()
                    End If
                End With
            End Using

        Catch ex As Exception
            ' Failures in lookup, dialog, save or reload are shown with this handler's name.
            MessageBox.Show(String.Format("EditarBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick
        Try
            ' Verificar que se haya seleccionado un concepto
            If GridView1.SelectedRowsCount = 0 Then
                MessageBox.Show(String.Format("No se ha seleccionado ningun Concepto para eliminar el complemento."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Verificar que se haya seleccionado un solo concepto
            If GridView1.SelectedRowsCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de un Concepto para eliminar el complemento,{0}Debe seleccionar únicamente un concepto para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GridView1.ClearSelection()
                Return
            End If

            ' Verificar que el concepto tenga un Pago a Tercero relacionado
            Dim rowdeta As DataRow = GridView1.GetFocusedDataRow
            If IsDBNull(rowdeta("PagoTerceros")) Then
                MessageBox.Show(String.Format("Concepto no contiene un complemento relacionado por lo que no se puede eliminar.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GridView1.ClearSelection()
                Return
            End If

            Dim conceptoId As Integer = rowdeta("Id")
            ' Same three-key lookup as the Edit handler.
            Dim editingRow As DataRow = BookDataset.HeaderTable.Select(String.Format("OperacionId={0} AND OperacionBookId={1} AND ConceptoId={2}", OperationID, OperacionBookId, conceptoId))(0)

            ' Delete all rows in the BookDataset
            If Not editingRow Is Nothing Then
                ' Nothing is deleted unless the user answers Yes.
                If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    ' Delete marks the row as deleted and Update then sends the removal to the
                    ' database.
                    editingRow.Delete()

                    ' Update the Database
                    BookDataset.Update()

                    ' After the reload the concept's PagoTerceros is DBNull again, so Add is
                    ' allowed for it once more.
                    LoadData()
                    GridView1.RefreshData()
                    Application.DoEvents()
                End If
            End If

        Catch ex As Exception
            ' Any failure, including the lookup or the save, is shown with this handler's name.
            MessageBox.Show(String.Format("BorrarBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

#End Region

    Private Sub RibbonControl_Click(sender As Object, e As EventArgs) Handles RibbonControl.Click

    End Sub
End Class
