' Deletes payment complements and keeps the complement table, the related-document table and the
' payment lists in step, so that installments of the same invoice stay numbered and balanced. It
' also builds invoice operations from the checked invoice rows, checks remaining balances,
' subtracts paid amounts from operations, and runs the branch help for the issue-place editor.
' Shared state is DtComplementos, DtDocRelacionados, the two check-mark selections and three
' parallel lists in which position i of PagoComplementoIds names the complement whose payment sits
' at position i of PagoList and PagoInfoExtra. Every removal must hit all three lists at the same
' index, or later lookups by complement ID land on the wrong payment.
Imports DevExpress.XtraEditors.Controls

Imports CFDLib
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports DevExpress.XtraEditors
Imports LORVAVEX.PROCNASA.DataAccess.SQLHelper
Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Has three outcomes: exactly one checked complement is deleted after confirmation, a fully
    ''' checked grid is cleared without asking, and any other selection only shows a message.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim selectedID As Integer = 0
        Dim selectedImporte As Object = 0
        Dim Mensajes As String = String.Empty
        Dim Pago As Boolean = False

        Dim NewFilteredDRs As New List(Of DataRow)
        Dim NewFilteredObjects As New List(Of CLS_DoctoRelacionado)
        ' A grid with one row and that row checked takes this single-delete path, not the
        ' clear-all branch.
        If Not TempGridCheckMarksSelectionComplemento Is Nothing AndAlso TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then
            selectedID = CInt((CType(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView)).Row("ID").ToString)
            Mensajes = String.Format("¿Desea eliminar el [{0}] ?", (CType(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView)).Row("Complemento").ToString)

            If DialogResult.OK = MessageBox.Show(Mensajes, "Complementos", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then
                ' Grid rows are matched on the ID column, not on position, because the grid can be
                ' sorted or filtered differently from DtComplementos.
                For iComp As Integer = 0 To GridViewComplementos.DataRowCount - 1
                    If GridViewComplementos.GetRowCellValue(iComp, "ID") = selectedID Then
                        ' The grid row index is turned into its DtComplementos index, so a sorted
                        ' grid removes the right row.
                        DtComplementos.Rows.RemoveAt(GridViewComplementos.GetDataSourceRowIndex(iComp))
                        ' variable is computed but not read afterward.
                        Dim variable As Object = DtDocRelacionados.Rows.Count - 1
                        ' A complement may have no payment yet. Its payment, if any, is found
                        ' through PagoComplementoIds and removed from the three parallel lists.
                        If PagoComplementoIds.Contains(selectedID) Then
                            Dim posPagoBorrado As Integer = PagoComplementoIds.IndexOf(selectedID)
                            PagoList.RemoveAt(posPagoBorrado)
                            PagoInfoExtra.RemoveAt(posPagoBorrado)
                            PagoComplementoIds.RemoveAt(posPagoBorrado)
                        End If

                        ' The related-document rows of the deleted complement are copied into
                        ' CLS_DoctoRelacionado objects before the rows go away, since their paid
                        ' amounts are needed below to rebuild the balances of later installments.
                        For Each DRs As DataRow In DtDocRelacionados.Rows
                            If DRs("ID") = selectedID Then
                                NewFilteredDRs.Add(DRs)
                                Dim DRo As New CLS_DoctoRelacionado
                                DRo.IdDocumento = CStr(DRs("IdDocumento"))
                                DRo.NumParcialidad = CStr(DRs("NumParcialidad"))
                                DRo.ImpSaldoAnt = CStr(DRs("ImpSaldoAnt"))
                                DRo.ImpPagado = CStr(DRs("ImpPagado"))
                                DRo.ImpSaldoInsoluto = CStr(DRs("ImpSaldoInsoluto"))

                                NewFilteredObjects.Add(DRo)
                            End If
                        Next
                        ' Rows are removed in a second loop because removing from
                        ' DtDocRelacionados.Rows inside the For Each over it would change the
                        ' collection being enumerated and raise an InvalidOperationException.
                        For index As Integer = 0 To NewFilteredDRs.Count - 1
                            DtDocRelacionados.Rows.Remove(NewFilteredDRs.Item(index))
                        Next
                        ' Marks that a complement was actually removed, so the renumbering below
                        ' runs only after a confirmed deletion.
                        Pago = True
                        TempGridCheckMarksSelectionComplemento.ClearSelection()

                    End If
                Next
            End If

            If Pago Then
                If Not PagoList Is Nothing AndAlso PagoList.Count > 0 Then
                    Dim newcounter As Integer = 0
                    For Each objDr As CLS_DoctoRelacionado In NewFilteredObjects
                        For Each DRs As DataRow In DtDocRelacionados.Rows
                            ' Only later complements (higher ID) for the same invoice are shifted
                            ' back. Example: complement 1 pays 300 of 1000 (installment 1,
                            ' previous 1000, remaining 700) and complement 2 pays 200 (installment
                            ' 2, previous 700, remaining 500); deleting complement 1 turns
                            ' complement 2 into installment 1, previous 1000, remaining 700.
                            If DRs("ID") > selectedID AndAlso DRs("IdDocumento") = objDr.IdDocumento Then
                                DRs("NumParcialidad") = DRs("NumParcialidad") - 1
                                DRs("ImpSaldoAnt") = CDbl(DRs("ImpSaldoAnt")) + CDbl(objDr.ImpPagado)
                                DRs("ImpSaldoInsoluto") = CDbl(DRs("ImpSaldoInsoluto")) + CDbl(objDr.ImpPagado)
                                ' The three lists were already trimmed above, so this index points
                                ' into the updated PagoList.
                                newcounter = PagoComplementoIds.IndexOf(CInt(DRs("ID")))

                                ' The row's payment is found through PagoComplementoIds.
                                For index As Integer = 0 To PagoList(newcounter).Documentos.Count - 1
                                    If PagoList(newcounter).Documentos(index).IdDocumento = objDr.IdDocumento Then
                                        ' The payment object receives the same numbers as the grid
                                        ' row, converted back to strings, so the data later built
                                        ' from PagoList matches what the grid shows; Exit For
                                        ' stops at the first document with that invoice ID.
                                        PagoList(newcounter).Documentos(index).NumParcialidad = CStr(CInt(DRs("NumParcialidad")))
                                        PagoList(newcounter).Documentos(index).ImpSaldoAnt = CStr(CDbl(DRs("ImpSaldoAnt")))
                                        PagoList(newcounter).Documentos(index).ImpSaldoInsoluto = CStr(CDbl(DRs("ImpSaldoInsoluto")))
                                        Exit For
                                    End If

                                Next
                            End If
                        Next
                    Next


                End If
            End If

            ' The DataTables were edited directly, so the grid must be refreshed to show the
            ' removed and renumbered rows.
            GridControlComplementos.RefreshDataSource()

        ElseIf TempGridCheckMarksSelectionComplemento.IsSelectedAll Or (GridViewComplementos.RowCount = TempGridCheckMarksSelectionComplemento.SelectedCount) Then
            DtComplementos.Rows.Clear()
            DtDocRelacionados.Rows.Clear()

            PagoList.Clear()
            PagoInfoExtra.Clear()
            PagoComplementoIds.Clear()

            TempGridCheckMarksSelection.ClearSelection()
            TempGridCheckMarksSelectionComplemento.ClearSelection()
        Else
            MessageBox.Show("Solo se debe seleccionar un complemento a la vez")
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the issue-place editor and pressing its button both open the same branch
    ''' help; any error is shown with the handler name instead of being raised.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LugarExpedicionButtonEdit.DoubleClick
        Try
            PerformHelpSucursal(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnTextEdit_DoubleClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ExpedidoEnButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles LugarExpedicionButtonEdit.ButtonClick
        Try
            PerformHelpSucursal(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnButtonEdit_ButtonClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the F4 hint while the editor has focus; Leave clears it again.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LugarExpedicionButtonEdit.Enter
        MyBase.SetProgramMessage("<F4> Para ayuda de Sucursales.")
    End Sub

    Private Sub ExpedidoEnEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LugarExpedicionButtonEdit.Leave
        MyBase.SetProgramMessage("")
    End Sub
    ''' <summary>
    ''' Matching ignores case through ToLower, so "Marzo" gives 3; "february" is accepted as well as
    ''' "febrero", and any other text gives 0.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower()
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
    ''' Builds one operation per checked invoice row, in selection order, by loading its series from
    ''' FolioSeries and its stored comprobante from num_doc and BookId, then asking for the
    ''' operation that comprobante points to.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)

        Dim serieBAL As New BusinessLayer.CLS_SerieBAL
        Dim comprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
        Dim operacionBAL As New CLS_OperacionBAL
        Dim listOperations As New List(Of CLS_OperacionInfo)

        For index As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
            ' A single checked invoice with a negative Saldo, such as -0.01, aborts the whole
            ' build with an exception, so the caller never gets a partial list.
            If CDbl((TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView))("Saldo")) < 0 Then
                listOperations.Clear()
                Throw New Exception("Se selecciono al menos una factura con saldo Negativo")
            End If
            Dim ComprobanteID As Integer = CInt((TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView))("num_doc"))

            Dim ComprobanteBookId As Integer = CInt((TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView))("BookId"))
            Dim FolioSeries As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView))("FolioSeries").ToString
            Dim SerieInfo As New CLS_SerieInfo

            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            SerieInfo = serieBAL.GetSeriesBySerie(FolioSeries)
            ComprobanteInfo.Id = ComprobanteID
            ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
            ' ComprobanteInfo carries only the two keys into GetComprobante and is then replaced
            ' by the loaded record, whose OperationBookId and OperationId select the operation.
            ComprobanteInfo = comprobanteBAL.GetComprobante(ComprobanteInfo)
            listOperations.Add(operacionBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))
        Next
        Return listOperations
    End Function

    ''' <summary>
    ''' "Sinf" returns only the database name, while "Zalrevik" returns a full SQL connection
    ''' string. Any other name, no projects, or any exception returns Nothing.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        Dim connection As String = Nothing
        Try

            Dim projectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
            Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = projectBAL.DeserializeProjects()
            If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                Select Case Proyecto
                    Case "Sinf"
                        For Each pro As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            ' An IdSINFProject of 0 means no project is configured, and the global
                            ' ProjectCode is used instead; the loop does not stop at a match, so
                            ' the last matching project wins.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If pro.Id = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode Then
                                    connection = pro.EbookDatabase
                                End If
                            Else
                                If pro.Id = gGeneralConfig.IdSINFProject Then
                                    connection = pro.EbookDatabase
                                End If
                            End If
                        Next
                    Case "Zalrevik"
                        For Each pro As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            ' Same fallback as the Sinf case, but the matching project's server,
                            ' user, password and database are joined into a connection string.
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If pro.Id = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode Then
                                    connection = BuildSQLConnectionString(pro.EbookServer, pro.EbookUser, pro.EbookPassword, pro.EbookDatabase)
                                End If

                            Else
                                If pro.Id = gGeneralConfig.IdZalrevikProject Then
                                    connection = BuildSQLConnectionString(pro.EbookServer, pro.EbookUser, pro.EbookPassword, pro.EbookDatabase)
                                End If
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("FindProjectSinfZalrevik: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return connection
    End Function

    ''' <summary>
    ''' Returns True for a Nothing or empty payment list. Otherwise it returns False as soon as any
    ''' payment has a document whose IdDocumento equals a checked invoice's UUID and whose
    ''' ImpSaldoInsoluto is 0 or less, for example 0.00. It returns True once any document has been
    ''' examined, and stays False when no invoice is checked or no payment has documents.
    ''' </summary>
    Private Function ComprobarSaldo(ByVal ListaPago As List(Of CLS_Pago)) As Boolean
        Dim CompruebaSaldos As Boolean = False
        Dim UUID As String = String.Empty
        If Not ListaPago Is Nothing AndAlso ListaPago.Count > 0 Then

            For Each objCol As CLS_Pago In ListaPago
                If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount >= 1 Then
                    For index As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                        UUID = (CType(TempGridCheckMarksSelection.GetSelectedRow(index), System.Data.DataRowView)).Row("UUID").ToString

                        For Each objDr As CLS_DoctoRelacionado In objCol.Documentos
                            If UUID = objDr.IdDocumento Then
                                If CDbl(objDr.ImpSaldoInsoluto) > 0 Then
                                    CompruebaSaldos = True
                                Else
                                    Return False
                                End If
                            Else
                                CompruebaSaldos = True
                            End If
                        Next
                    Next
                End If
            Next
        Else
            CompruebaSaldos = True
        End If
        Return CompruebaSaldos
    End Function

    ''' <summary>
    ''' Subtracts the amounts paid by the payments from each matching invoice operation, and moves
    ''' operations left at zero or below into DeletedOperacionList. OperList is changed in place and
    ''' also returned.
    ''' </summary>
    Public Function ActualizaOperacionList(ByVal OperList As List(Of CLS_OperacionInfo), ByVal PagList As List(Of CLS_Pago)) As List(Of CLS_OperacionInfo)
        Dim OperacionesAEliminar As New List(Of CLS_OperacionInfo)
        ' Unless Auto is set, ID becomes the grid's row count, so only payments from position ID-1
        ' onward are applied; with 3 grid rows and 3 payments, only PagList(2) is used.
        If Not Auto Then
            ID = GridViewComplementos.RowCount
        End If

        For Index1 As Integer = 0 To OperList.Count - 1 'Recorremos las facturas 
            For Index2 As Integer = ID - 1 To PagList.Count - 1 'Recorremos los complementos
                For Each objCol As CLS_DoctoRelacionado In PagList(Index2).Documentos

                    If OperList(Index1).UUID = objCol.IdDocumento Then 'Si el id coincide

                        ' USD invoices convert the paid amount with the operation's Paridad before
                        ' subtracting; ImpPagado 100 at Paridad 20 removes 2000 from TotalImporte.
                        OperList(Index1).TotalImporte -= If(OperList(Index1).Moneda = "USD", CDbl(objCol.ImpPagado) * Convert.ToDouble(OperList(Index1).Paridad), CDbl(objCol.ImpPagado))
                        If OperList(Index1).TotalImporte <= 0 Then 'Si el total queda menor o igual a cero se agrega a las facturas qué se deben eliminar
                            OperacionesAEliminar.Add(OperList(Index1))
                        End If
                    End If
                Next

            Next
        Next
        ' Operations are removed after the loops finish, because removing them from OperList while
        ' indexing through it would shift the positions still to be visited.
        For index As Integer = 0 To OperacionesAEliminar.Count - 1
            DeletedOperacionList.Add(OperacionesAEliminar(index))
            OperList.Remove(OperacionesAEliminar(index))
        Next
        Return OperList
    End Function

    ''' <summary>
    ''' Returns True as soon as one invoice still has a positive TotalImporte; when none does, or
    ''' the list is empty, the function returns its default value False.
    ''' </summary>
    Private Function CompruebaFacturasSaldo(ByVal Facturas As List(Of CLS_OperacionInfo)) As Boolean
        For Each objCol As CLS_OperacionInfo In Facturas
            If objCol.TotalImporte > 0 Then
                Return True
            Else
                CompruebaFacturasSaldo = False
            End If
        Next
    End Function

    ''' <summary>
    ''' The control's Tag is saved before the help runs. Afterwards a Tag that is neither "SUCURSAL"
    ''' nor empty is read as a branch ID, that branch is loaded, and its Id is kept in
    ''' SucursalIDAux; the original Tag is then put back. When the Tag still reads "SUCURSAL",
    ''' nothing is loaded and the Tag is left as it is.
    ''' </summary>
    Private Sub PerformHelpSucursal(ByVal sender As Object)
        Dim Control As Control = TryCast(sender, Control)
        If Control IsNot Nothing Then
            Dim originalTag As String = CStr(Control.Tag)
            CargarAyuda(sender, "eFact_Sucursales", CargarCamposAyudaSucursal())
            If Not sender.Tag.ToString = "SUCURSAL" Then
                If Not String.IsNullOrEmpty(sender.Tag.ToString) Then
                    SucursalInfo = SucursalBAL.GetSucursal(CInt(sender.Tag.ToString()))
                    If Not SucursalInfo Is Nothing Then
                        SucursalIDAux = CStr(SucursalInfo.Id)
                    End If
                End If
                sender.Tag = originalTag
            End If
        End If
    End Sub

    ''' <summary>
    ''' Defines the four columns of the branch help (name, municipality, postal code, state), each
    ''' with BaseField 1; a failure is raised again carrying only the method name and the original
    ''' message.
    ''' </summary>
    Private Function CargarCamposAyudaSucursal() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim colFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim objField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            objField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            objField.FieldName = "Nombre"
            objField.Description = "Sucursal"
            objField.BaseField = 1
            colFields.Add(objField)
            objField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            objField.FieldName = "Municipio"
            objField.Description = "Municipio"
            objField.BaseField = 1
            colFields.Add(objField)
            objField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            objField.FieldName = "CodigoPostal"
            objField.Description = "Codigo Postal"
            objField.BaseField = 1
            colFields.Add(objField)
            objField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            objField.FieldName = "Estado"
            objField.Description = "Estado"
            objField.BaseField = 1
            colFields.Add(objField)
            Return colFields
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaSucursal: {0}", ex.Message))
        End Try
    End Function

End Class
