' Handles two ribbon buttons on the complements form: one deletes the focused payment complement
' and one creates a new complement. Deleting removes the complement's grid row, its payment entry
' from the parallel lists PagoList, PagoInfoExtra and PagoComplementoIds, and its related-document
' rows in DtDocRelacionados. It then gives each paid amount back to the matching operation, either
' by moving it from DeletedOperacionList back into Auto_OperacionList or by adding to an operation
' already there. When payments remain, later complements that pay the same document have their
' installment number and balances shifted back. A new complement can only be created while
' Auto_OperacionList holds operations.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Presentation

Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Nothing happens when the grid is empty, no row is focused or the confirmation is cancelled;
    ''' in each case only the final grid refresh can still run.
    ''' </summary>
    Private Sub DelComplementoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DelComplementoBarButtonItem.ItemClick
        If GridViewComplementos.RowCount > 0 Then
            Dim IdComplemento As Integer = 0
            Dim child As Object = 0
            Dim indice As Object = 0
            Dim msg As String = String.Empty
            Dim remDoctoRelacionados As Boolean = False
            Dim docRelDT As New List(Of DataRow)
            Dim docRelList As New List(Of Complementos.CLS_DoctoRelacionado)
            Dim selectRow As Integer = GridViewComplementos.FocusedRowHandle
            If selectRow < 0 Then Exit Sub
            IdComplemento = GridViewComplementos.GetRowCellValue(selectRow, "ID").ToString()
            msg = String.Format("¿Desea eliminar el [{0}] ?", GridViewComplementos.GetRowCellValue(selectRow, "Complemento").ToString())
            If DialogResult.OK = MessageBox.Show(msg, "Complementos", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then
                ' Scans every data row for the focused complement's ID. GetDataSourceRowIndex maps
                ' the grid row to its DataTable position, because the order shown in the grid can
                ' differ from the order in DtComplementos.
                For IR As Integer = 0 To GridViewComplementos.DataRowCount - 1
                    If GridViewComplementos.GetRowCellValue(IR, "ID") = IdComplemento Then
                        Dim dsIdx As Integer = GridViewComplementos.GetDataSourceRowIndex(IR)
                        DtComplementos.Rows.RemoveAt(dsIdx)
                        child = DtDocRelacionados.Rows.Count - 1
                        ' A complement may have no payment yet. Its payment, if any, is found
                        ' through PagoComplementoIds and removed from the three parallel lists.
                        If PagoComplementoIds.Contains(IdComplemento) Then
                            Dim posPagoBorrado As Integer = PagoComplementoIds.IndexOf(IdComplemento)
                            PagoList.RemoveAt(posPagoBorrado)
                            PagoInfoExtra.RemoveAt(posPagoBorrado)
                            PagoComplementoIds.RemoveAt(posPagoBorrado)
                        End If

                        ' Related-document values are copied into CLS_DoctoRelacionado objects so
                        ' the paid amounts are still available after the rows are deleted.
                        For Each DR As System.Data.DataRow In DtDocRelacionados.Rows
                            If DR.Item("ID") = IdComplemento Then
                                docRelDT.Add(DR)
                                Dim docRel As New Complementos.CLS_DoctoRelacionado
                                docRel.IdDocumento = DR.Item("IdDocumento")
                                docRel.NumParcialidad = DR.Item("NumParcialidad")
                                docRel.ImpSaldoAnt = DR.Item("ImpSaldoAnt")
                                docRel.ImpPagado = DR.Item("ImpPagado")
                                docRel.ImpSaldoInsoluto = DR.Item("ImpSaldoInsoluto")
                                docRelList.Add(docRel)
                            End If
                        Next

                        ' Rows are collected first and removed in a second loop, because removing
                        ' from Rows while a For Each walks over it raises an exception.
                        For Each DR As System.Data.DataRow In docRelDT
                            DtDocRelacionados.Rows.Remove(DR)
                        Next

                        ' This flag gates all balance restoration below, so nothing is restored
                        ' unless a matching complement was actually removed.
                        remDoctoRelacionados = True
                        indice = IR
                    End If
                Next
            End If

            Dim registroDevueltoNoPagado As Boolean = False

            If indice > 0 Then
                indice -= 1
            End If

            Dim OperacionList As New List(Of CLS_OperacionInfo)

            ' With payments still present, later complements must be renumbered. Without them,
            ' only the amounts need to be returned, which the Else branch does.
            If remDoctoRelacionados Then
                If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then
                    Dim insertaNeteo As Boolean = False
                    Dim idx As Integer = 0
                    For Each complemento As Complementos.CLS_DoctoRelacionado In docRelList
                        registroDevueltoNoPagado = False
                        For Each operacion In DeletedOperacionList
                            If operacion.UUID = complemento.IdDocumento Then
                                ' Amounts in USD are converted with the operation's Paridad before
                                ' being added. For example, ImpPagado 100 with Paridad 20 adds
                                ' 2000 to TotalImporte, while any other currency adds 100.
                                operacion.TotalImporte = operacion.TotalImporte + If(operacion.Moneda = "USD", CDbl(complemento.ImpPagado) * Convert.ToDouble(operacion.Paridad), complemento.ImpPagado)
                                ' The restored operation goes back into Auto_OperacionList. Its
                                ' removal from DeletedOperacionList is postponed until after the
                                ' loops, because that list is being enumerated here.
                                Auto_OperacionList.Add(operacion)

                                OperacionList.Add(operacion)
                                registroDevueltoNoPagado = True
                            End If
                        Next

                        ' If the document's operation was not among the deleted ones, it is still
                        ' active, so the paid amount is added to it in Auto_OperacionList.
                        If Not registroDevueltoNoPagado Then
                            For Each operacion In Auto_OperacionList
                                If operacion.UUID = complemento.IdDocumento Then
                                    operacion.TotalImporte = operacion.TotalImporte + If(operacion.Moneda = "USD", CDbl(complemento.ImpPagado) * Convert.ToDouble(operacion.Paridad), complemento.ImpPagado)
                                End If
                            Next
                        End If

                        ' idx is the PagoList position of the current row's complement, found
                        ' through PagoComplementoIds.
                        For Each row As DataRow In DtDocRelacionados.Rows
                            ' Only complements with a larger ID that pay the same document are
                            ' shifted. Example: complement 3 pays 200 of 500 (installment 1,
                            ' balance 300) and complement 5 pays 100 (installment 2, previous
                            ' balance 300, balance 200). Deleting 3 leaves complement 5 as
                            ' installment 1 with previous balance 500 and balance 400.
                            If row.Item("ID") > IdComplemento Then
                                If row.Item("IdDocumento") = complemento.IdDocumento Then
                                    idx = PagoComplementoIds.IndexOf(CInt(row("ID")))
                                    row("NumParcialidad") = row("NumParcialidad") - 1
                                    row("ImpSaldoAnt") = CType(row("ImpSaldoAnt"), Double) + CType(complemento.ImpPagado, Double)
                                    row("ImpSaldoInsoluto") = CType(row("ImpSaldoInsoluto"), Double) + CType(complemento.ImpPagado, Double)

                                    ' The same corrected values are written into the matching
                                    ' document of that complement's PagoList entry, so the payment
                                    ' objects agree with the DataTable.
                                    For I As Integer = 0 To PagoList(idx).Documentos.Count - 1
                                        If PagoList(idx).Documentos(I).IdDocumento = complemento.IdDocumento Then
                                            PagoList(idx).Documentos(I).NumParcialidad = CInt(row("NumParcialidad"))
                                            PagoList(idx).Documentos(I).ImpSaldoAnt = CDbl(row("ImpSaldoAnt"))
                                            PagoList(idx).Documentos(I).ImpSaldoInsoluto = CDbl(row("ImpSaldoInsoluto"))
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    Next

                    ' The restored operations are now removed from DeletedOperacionList, after its
                    ' enumeration has finished.
                    If OperacionList IsNot Nothing AndAlso OperacionList.Count > 0 Then
                        For Each ope In OperacionList
                            DeletedOperacionList.Remove(ope)
                        Next
                    End If
                Else
                    ' No payments remain in this branch, so there are no later complements to
                    ' renumber and only the amounts are returned.
                    For Each complemento As Complementos.CLS_DoctoRelacionado In docRelList
                        registroDevueltoNoPagado = False
                        For Each operacion In DeletedOperacionList
                            If operacion.UUID = complemento.IdDocumento Then
                                operacion.TotalImporte = operacion.TotalImporte + If(operacion.Moneda = "USD", CDbl(complemento.ImpPagado) * Convert.ToDouble(operacion.Paridad), complemento.ImpPagado)
                                Auto_OperacionList.Add(operacion)

                                OperacionList.Add(operacion)
                                registroDevueltoNoPagado = True
                            End If
                        Next

                        If Not registroDevueltoNoPagado Then
                            For Each operacion In Auto_OperacionList
                                If operacion.UUID = complemento.IdDocumento Then
                                    operacion.TotalImporte = operacion.TotalImporte + If(operacion.Moneda = "USD", CDbl(complemento.ImpPagado) * Convert.ToDouble(operacion.Paridad), complemento.ImpPagado)
                                End If
                            Next
                        End If
                    Next

                    If OperacionList IsNot Nothing AndAlso OperacionList.Count > 0 Then
                        For Each ope In OperacionList
                            DeletedOperacionList.Remove(ope)
                            ' Each restored operation's total is also added to every other
                            ' operation object in Auto_OperacionList that has the same UUID.
                            For Each option1 In Auto_OperacionList
                                If option1.UUID = ope.UUID AndAlso option1 IsNot ope Then
                                    option1.TotalImporte = Convert.ToDouble(option1.TotalImporte) + Convert.ToDouble(ope.TotalImporte)
                                End If
                            Next

                        Next
                    End If
                End If
            End If
            ' The DataTables were changed directly, so the grid has to be refreshed to show the
            ' removed rows and new balances.
            GridControlComplementos.RefreshDataSource()
        End If
    End Sub

    ''' <summary>
    ''' A complement is only inserted while Auto_OperacionList holds operations. After inserting,
    ''' PerformClick runs SimpleButtonfactura's click handler as if the user had pressed it.
    ''' </summary>
    Private Sub NewCompBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NewCompBarButtonItem.ItemClick
        If Auto_OperacionList IsNot Nothing AndAlso Auto_OperacionList.Count > 0 Then
            InsertarComplemento()
            SimpleButtonfactura.PerformClick()
        Else
            MessageBox.Show("Todos los comprobantes seleccionados actualmente están sin saldo.", "Comprobantes", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


End Class
