' Form logic for building payment complements against selected invoices. The complement grid is
' backed by DtComplementos, its related-document rows live in DtDocRelacionados, and three
' index-aligned lists (PagoList, PagoInfoExtra, PagoComplementoIds) must be kept in step on every
' removal. Deleting a complement rolls its payments back out of the later complements of the same
' invoice, so partial numbers and balances stay continuous. GetOperations turns the checked
' invoice rows into operation records, ActualizaOperacionList subtracts paid amounts from them,
' and ComprobarSaldo and CompruebaFacturasSaldo check what balance remains. The place-of-issue
' editor opens a branch lookup whose choice lands in SucursalInfo and SucursalIDAux.
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports LORVAVEX.MINETRA.Components.Common
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasLogic
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasPresentation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Utils
Imports LORVAVEX.PROCNASA.DataAccess
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.WinForms

Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' With exactly one complement checked, and after confirmation, this removes its grid row, its
    ''' payment entry and its related-document rows, then adjusts the later complements. With any
    ''' other count it clears everything only when all rows are checked, and otherwise shows a
    ''' warning.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Dim IDComplemento As Integer = 0, Limit As Object = 0, Msg As String = String.Empty, IsComplementoDeleted As Boolean = False
        Dim RowsToDelete As New List(Of DataRow)
        Dim DoctosToDelete As New List(Of CLS_DoctoRelacionado)

        If Not TempGridCheckMarksSelectionComplemento Is Nothing AndAlso TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then
            ' The ID column is the key that ties the complement to DtComplementos,
            ' DtDocRelacionados and PagoComplementoIds alike.
            IDComplemento = CInt(DirectCast(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), DataRowView).Row("ID").ToString)
            Msg = String.Format("¿Desea eliminar el [{0}] ?", DirectCast(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), DataRowView).Row("Complemento").ToString)
            If Windows.Forms.DialogResult.OK = MessageBox.Show(Msg, "Complementos", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then
                ' Index is the grid row; its DtComplementos position is looked up, so a sorted
                ' grid removes the right row.
                For Index As Integer = 0 To GridViewComplementos.DataRowCount - 1
                    If (GridViewComplementos.GetRowCellValue(Index, "ID") = IDComplemento) Then
                        DtComplementos.Rows.RemoveAt(GridViewComplementos.GetDataSourceRowIndex(Index))
                        Limit = (DtDocRelacionados.Rows.Count - 1)
                        ' A complement may have no payment yet. Its payment, if any, is found
                        ' through PagoComplementoIds and removed from the three parallel lists.
                        If PagoComplementoIds.Contains(IDComplemento) Then
                            Dim PosPagoBorrado As Integer = PagoComplementoIds.IndexOf(IDComplemento)
                            PagoList.RemoveAt(PosPagoBorrado)
                            PagoInfoExtra.RemoveAt(PosPagoBorrado)
                            PagoComplementoIds.RemoveAt(PosPagoBorrado)
                        End If
                        ' Rows are collected here and removed after the loop, because removing
                        ' from DataTable.Rows while a For Each runs over it would break the
                        ' enumeration.
                        For Each Dr As DataRow In DtDocRelacionados.Rows
                            If Dr("ID") = IDComplemento Then
                                RowsToDelete.Add(Dr)

                                ' Keeps a snapshot of each removed document's amounts, since the
                                ' rows themselves are gone by the time the later complements are
                                ' adjusted.
                                Dim DoctoToDelete As New CLS_DoctoRelacionado With {
                                    .IdDocumento = Dr("IdDocumento"),
                                    .NumParcialidad = Dr("NumParcialidad"),
                                    .ImpSaldoAnt = Dr("ImpSaldoAnt"),
                                    .ImpPagado = Dr("ImpPagado"),
                                    .ImpSaldoInsoluto = Dr("ImpSaldoInsoluto")
                                }
                                DoctosToDelete.Add(DoctoToDelete)
                            End If
                        Next
                        For RowIndex As Integer = 0 To RowsToDelete.Count - 1
                            DtDocRelacionados.Rows.Remove(RowsToDelete(RowIndex))
                        Next
                        IsComplementoDeleted = True
                        TempGridCheckMarksSelectionComplemento.ClearSelection()
                    End If
                Next
            End If
            ' This runs only after a row was actually found and removed. When PagoList is empty,
            ' neither the later table rows nor any payment are adjusted, and only the grid is
            ' refreshed.
            If IsComplementoDeleted Then
                If PagoList IsNot Nothing Then
                    If PagoList.Count > 0 Then
                        Dim Mensaje As Boolean = False
                        Dim Contador2 As Integer = 0
                        ' Each later complement (higher ID) that pays the same invoice gets its
                        ' partial number lowered by one, and the deleted payment is added back to
                        ' both balances. Example: the deleted complement paid 100 on invoice X,
                        ' and a later one had NumParcialidad 3, ImpSaldoAnt 400 and
                        ' ImpSaldoInsoluto 300; it becomes 2, 500 and 400.
                        For Each DoctoEliminado As CLS_DoctoRelacionado In DoctosToDelete
                            ' Contador2 is each matching later row's receipt in PagoList,
                            ' found through PagoComplementoIds.
                            For Each DoctoR As DataRow In DtDocRelacionados.Rows
                                If DoctoR("ID") > IDComplemento Then
                                    If DoctoR("IdDocumento") = DoctoEliminado.IdDocumento Then 'NumParcialidad - ImpSaldoAnt - ImpPagado - ImpSaldoInsoluto
                                        DoctoR("NumParcialidad") = DoctoR("NumParcialidad") - 1
                                        DoctoR("ImpSaldoAnt") = CDbl(DoctoR("ImpSaldoAnt")) + CDbl(DoctoEliminado.ImpPagado)
                                        DoctoR("ImpSaldoInsoluto") = CDbl(DoctoR("ImpSaldoInsoluto")) + CDbl(DoctoEliminado.ImpPagado)
                                        Contador2 = PagoComplementoIds.IndexOf(CInt(DoctoR("ID")))
                                        ' Copies the adjusted table values into the first document
                                        ' of that payment with the same invoice, so the table and
                                        ' the payment object agree.
                                        For Doc As Integer = 0 To PagoList(Contador2).Documentos.Count - 1
                                            If PagoList(Contador2).Documentos(Doc).IdDocumento = DoctoEliminado.IdDocumento Then
                                                PagoList(Contador2).Documentos(Doc).NumParcialidad = CInt(DoctoR("NumParcialidad"))
                                                PagoList(Contador2).Documentos(Doc).ImpSaldoAnt = CDbl(DoctoR("ImpSaldoAnt"))
                                                PagoList(Contador2).Documentos(Doc).ImpSaldoInsoluto = CDbl(DoctoR("ImpSaldoInsoluto"))
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            End If
            GridControlComplementos.RefreshDataSource()
        Else
            ' Zero or several complements are checked here. Clearing happens only if every grid
            ' row is checked, or if the grid is empty and none are checked. It wipes both tables,
            ' all three payment lists and both check selections.
            If TempGridCheckMarksSelectionComplemento.IsSelectedAll Or (Me.GridViewComplementos.RowCount = TempGridCheckMarksSelectionComplemento.SelectedCount) Then
                DtComplementos.Rows.Clear()
                DtDocRelacionados.Rows.Clear()
                Me.PagoList.Clear()
                Me.PagoInfoExtra.Clear()
                Me.PagoComplementoIds.Clear()
                TempGridCheckMarksSelection.ClearSelection()
                TempGridCheckMarksSelectionComplemento.ClearSelection()
            Else
                MessageBox.Show("Solo se debe seleccionar un complemento a la vez")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Double-click and the editor button both open the branch lookup. Any failure is shown in a
    ''' message box with the handler name instead of propagating.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles LugarExpedicionButtonEdit.DoubleClick
        Try
            PerformHelpSucursal(sender)

        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnTextEdit_DoubleClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ExpedidoEnButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles LugarExpedicionButtonEdit.ButtonClick
        Try
            PerformHelpSucursal(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnButtonEdit_ButtonClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Entering the place-of-issue editor shows the F4 hint as the program message, and leaving it
    ''' clears the message.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_Enter(sender As Object, e As EventArgs) Handles LugarExpedicionButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de Sucursales.")
    End Sub

    Private Sub ExpedidoEnEdit_Leave(sender As Object, e As EventArgs) Handles LugarExpedicionButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Maps a month name to 1–12 case-insensitively through ToLower. Only the Spanish names match,
    ''' plus the English "february"; anything else yields 0.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower
            Case "enero"
                Return 1
            Case "febrero", "february"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Resolves each checked invoice row to its operation. The row's FolioSeries finds the series
    ''' record, num_doc and BookId load the voucher, and the voucher's OperationBookId and
    ''' OperationId fetch the operation. Results follow the selection order.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim SerieBal As New CLS_SerieBAL
        Dim ComprobanteBal As New CLS_ComprobanteBAL
        Dim OperacionBal As New CLS_OperacionBAL
        Dim OperacionList As New List(Of CLS_OperacionInfo)
        Dim Saldo As Double
        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            Saldo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Saldo")
            ' The first row with a negative Saldo aborts the whole call with an exception, so no
            ' partial list is ever returned.
            If Saldo < 0.0 Then
                OperacionList.Clear()
                Throw New Exception("Se selecciono al menos una factura con saldo Negativo")
            End If
            Dim DocId As Integer
            Dim BookId As Integer
            Dim serie As String
            DocId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
            BookId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId")
            serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString
            Dim SerieInfo As New CLS_SerieInfo
            Dim ComprobanteInfo As New CLS_ComprobanteInfo()

            SerieInfo = SerieBal.GetSeriesBySerie(serie)
            ComprobanteInfo.Id = DocId
            ComprobanteInfo.ComprobanteBookId = BookId
            ComprobanteInfo = ComprobanteBal.GetComprobante(ComprobanteInfo)
            OperacionList.Add(OperacionBal.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))
        Next
        Return OperacionList
    End Function

    ''' <summary>
    ''' "Sinf" yields only the database name, and "Zalrevik" yields a full SQL connection
    ''' string. Any other name, an empty project list or an exception returns Nothing.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        Dim result As String = Nothing

        Try
            Dim ProjectBAL As New Chk_Net.BusinessLayer.CLS_Project
            Dim ProjectList As List(Of CLS_ProjectInfo) = ProjectBAL.DeserializeProjects
            If ProjectList IsNot Nothing AndAlso ProjectList.Count > 0 Then
                ' When the configured project id is 0, CONFIG.ProjectCode is matched instead. The
                ' loops never exit early, so if several projects match, the last one wins.
                Select Case Proyecto
                    Case "Sinf"
                        For Each item As CLS_ProjectInfo In ProjectList
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If item.Id = CONFIG.ProjectCode Then
                                    result = item.EbookDatabase
                                End If
                            Else
                                If item.Id = gGeneralConfig.IdSINFProject Then
                                    result = item.EbookDatabase
                                End If
                            End If
                        Next
                    Case "Zalrevik"
                        For Each item As CLS_ProjectInfo In ProjectList
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If item.Id = CONFIG.ProjectCode Then
                                    result = SqlHelper.BuildSQLConnectionString(item.EbookServer, item.EbookUser, item.EbookPassword, item.EbookDatabase)
                                End If
                            Else
                                If item.Id = gGeneralConfig.IdZalrevikProject Then
                                    result = SqlHelper.BuildSQLConnectionString(item.EbookServer, item.EbookUser, item.EbookPassword, item.EbookDatabase)
                                End If
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns True when there are no payments. Otherwise every document of every payment is
    ''' compared with the UUID of each checked invoice. A matching document whose ImpSaldoInsoluto
    ''' is 0 or less returns False at once, and any other comparison sets True. With payments
    ''' present but no invoice checked, nothing is compared and the result stays False. Example: a
    ''' checked invoice at insoluto 0 gives False, and at 50 gives True.
    ''' </summary>
    Private Function ComprobarSaldo(ByVal ListaPago As List(Of CLS_Pago)) As Boolean
        Dim result As Boolean = False
        Dim IdDocumento As String = String.Empty
        If ListaPago IsNot Nothing AndAlso ListaPago.Count > 0 Then
            For Each item As CLS_Pago In ListaPago
                If TempGridCheckMarksSelection IsNot Nothing AndAlso Not TempGridCheckMarksSelection.SelectedCount < 1 Then
                    For j As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        IdDocumento = CType(TempGridCheckMarksSelection.GetSelectedRow(j), DataRowView).Row("UUID").ToString
                        For Each Doc As CLS_DoctoRelacionado In item.Documentos
                            If IdDocumento = Doc.IdDocumento Then
                                If CDbl(Doc.ImpSaldoInsoluto) > 0.0 Then
                                    result = True
                                Else
                                    Return False
                                End If
                            Else
                                result = True
                            End If
                        Next
                    Next
                End If
            Next
        Else
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Subtracts what each payment paid from the TotalImporte of the matching operations,
    ''' converting USD amounts with the operation's Paridad. The passed objects are changed in place
    ''' and the same list is returned. Example: TotalImporte 1000, Moneda USD, Paridad 20 and
    ''' ImpPagado 30 give 1000 − 600 = 400. Operations at zero or below move to
    ''' DeletedOperacionList.
    ''' </summary>
    Public Function ActualizaOperacionList(ByVal OperList As List(Of CLS_OperacionInfo), ByVal PagList As List(Of CLS_Pago)) As List(Of CLS_OperacionInfo)
        Dim DeleteOperacionList As New List(Of CLS_OperacionInfo)
        ' Unless Auto is set, ID becomes the grid row count, so only payments from index ID − 1
        ' onward are applied. With three complements, for example, only PagList(2) onward counts,
        ' and earlier payments are not applied in this call.
        If Auto = False Then
            ID = GridViewComplementos.RowCount
        End If
        For k As Integer = 0 To OperList.Count - 1
            For i As Integer = ID - 1 To PagList.Count - 1
                For Each Doc As CLS_DoctoRelacionado In PagList(i).Documentos
                    If (OperList(k).UUID = Doc.IdDocumento) Then
                        OperList(k).TotalImporte = CDec(CDbl(OperList(k).TotalImporte) - If(OperList(k).Moneda = "USD", CDbl(Doc.ImpPagado) * CDbl(OperList(k).Paridad), CDbl(Doc.ImpPagado)))
                        If OperList(k).TotalImporte <= 0 Then
                            DeleteOperacionList.Add(OperList(k))
                        End If
                    End If
                Next
            Next
        Next
        ' Removal waits until after the loops because OperList is indexed by k while they run.
        For i As Integer = 0 To DeleteOperacionList.Count - 1
            DeletedOperacionList.Add(DeleteOperacionList(i))
            OperList.Remove(DeleteOperacionList(i))
        Next
        Return OperList
    End Function

    ''' <summary>
    ''' Returns True as soon as one invoice still has a positive TotalImporte. An empty list, or one
    ''' where every total is at zero or below, returns False, which is the function's default value.
    ''' </summary>
    Private Function CompruebaFacturasSaldo(Facturas As List(Of CLS_OperacionInfo)) As Boolean
        For Each Factura In Facturas
            If Factura.TotalImporte > 0 Then
                Return True
            Else
                CompruebaFacturasSaldo = False
            End If
        Next
    End Function

    ''' <summary>
    ''' Opens the branch lookup over "eFact_Sucursales" with the columns from
    ''' CargarCamposAyudaSucursal, then reads the sender's Tag as the chosen branch ID. The
    ''' control's original Tag is saved first and put back at the end.
    ''' </summary>
    Private Sub PerformHelpSucursal(sender As Object)
        Dim ctrlr As Control
        Dim AuxDetail As String
        ctrlr = TryCast(sender, Control)
        If Not ctrlr Is Nothing Then
            AuxDetail = ctrlr.Tag
            ' CargarCamposAyudaSucursal is called here and its collection is passed, so the
            ' columns are rebuilt on every lookup.
            CargarAyuda(sender, "eFact_Sucursales", CargarCamposAyudaSucursal)

            ' A Tag equal to "SUCURSAL" is not treated as an ID. The method leaves without a
            ' lookup and without restoring the saved Tag.
            If sender.Tag.ToString() = "SUCURSAL" Then
                Exit Sub
            End If

            ' A non-empty Tag must parse as an integer, or CInt throws. When the branch exists,
            ' SucursalIDAux takes its Id. A lookup that returns Nothing still replaces
            ' SucursalInfo, but it leaves SucursalIDAux unchanged.
            If Not String.IsNullOrEmpty(sender.Tag.ToString) Then
                SucursalInfo = SucursalBAL.GetSucursal(CInt(sender.Tag.ToString))
                If SucursalInfo IsNot Nothing Then
                    SucursalIDAux = SucursalInfo.Id
                End If
            End If

            sender.Tag = AuxDetail
        End If
    End Sub

    ''' <summary>
    ''' Defines four lookup columns, Nombre, Municipio, CodigoPostal and Estado, each with a caption
    ''' and BaseField 1. A new CLS_Template_Fields is created for each column, so the collection
    ''' holds four separate objects. Any failure is rethrown with the method name and only the
    ''' original message.
    ''' </summary>
    Private Function CargarCamposAyudaSucursal() As CLS_Template_Field_Collection
        Try
            Dim CamposConsulta As New CLS_Template_Field_Collection

            Dim CampoConsulta As New CLS_Template_Fields

            CampoConsulta.FieldName = "Nombre"
            CampoConsulta.Description = "Sucursal"
            CampoConsulta.BaseField = 1
            CamposConsulta.Add(CampoConsulta)

            CampoConsulta = New CLS_Template_Fields

            CampoConsulta.FieldName = "Municipio"
            CampoConsulta.Description = "Municipio"
            CampoConsulta.BaseField = 1
            CamposConsulta.Add(CampoConsulta)

            CampoConsulta = New CLS_Template_Fields

            CampoConsulta.FieldName = "CodigoPostal"
            CampoConsulta.Description = "Codigo Postal"
            CampoConsulta.BaseField = 1
            CamposConsulta.Add(CampoConsulta)

            CampoConsulta = New CLS_Template_Fields

            CampoConsulta.FieldName = "Estado"
            CampoConsulta.Description = "Estado"
            CampoConsulta.BaseField = 1
            CamposConsulta.Add(CampoConsulta)

            Return CamposConsulta
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaSucursal: {0}", ex.Message))
        End Try
    End Function

End Class
