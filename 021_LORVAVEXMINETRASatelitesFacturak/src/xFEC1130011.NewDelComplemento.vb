' Deletes and creates payment complements on the xFEC1130011 form. Deleting removes the focused
' complement row, its payment entry from the parallel PagoList, PagoInfoExtra and
' PagoComplementoIds lists, and its related-document rows. It then gives the paid amounts back to
' the matching operations in DeletedOperacionList or Auto_OperacionList and renumbers later
' installments of the same documents. Creating a complement runs InsertarComplemento and then
' replays the SimpleButtonfactura click, but only while Auto_OperacionList has entries. The grid,
' DtComplementos, DtDocRelacionados and the payment lists are shared form state, so they must stay
' in step.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.Comun
Imports LORVAVEX.MINETRA.Satelites.Facturak.Logic
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDLib


Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' Work starts only when the grid has rows and a row is focused, since a negative handle means
    ''' a group row or no focus. If the user cancels the confirmation, nothing is removed and the
    ''' grid is only refreshed.
    ''' </summary>
    Private Sub DelComplementoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DelComplementoBarButtonItem.ItemClick
        If GridViewComplementos.RowCount > 0 Then

            Dim dupIdValue As Integer = 0
            Dim descIdValue As Object = 0
            Dim descDoctoValue As String = String.Empty
            Dim BUSCO_AUX As Boolean = False
            Dim LIST_DATAROW_AUX As New List(Of DataRow)
            ' RowList keeps value copies of each deleted related-document row, because the
            ' DataRows are gone by the time the balances are restored below.
            Dim RowList As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
            Dim rowHandle = GridViewComplementos.FocusedRowHandle
            If rowHandle >= 0 Then

                ' The ID text is converted implicitly to Integer. This value is the key that links
                ' the complement across DtComplementos, DtDocRelacionados and PagoComplementoIds.
                dupIdValue = GridViewComplementos.GetRowCellValue(rowHandle, "ID").ToString()

                descDoctoValue = $"¿Desea eliminar el [{GridViewComplementos.GetRowCellValue(rowHandle, "Complemento").ToString}] ?"
                If DialogResult.OK = MessageBox.Show(descDoctoValue, "Complementos", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then

                    ' Each grid row whose ID matches is processed. GetDataSourceRowIndex maps the
                    ' visible position to the DtComplementos position, which differs whenever the
                    ' grid is sorted or filtered.
                    For index As Integer = 0 To GridViewComplementos.DataRowCount - 1
                        If GridViewComplementos.GetRowCellValue(index, "ID") = dupIdValue Then
                            Dim dsIdx As Integer = GridViewComplementos.GetDataSourceRowIndex(index)
                            DtComplementos.Rows.RemoveAt(dsIdx)

                            ' The complement's payment, if it has one, is found through
                            ' PagoComplementoIds and removed from the three parallel lists.
                            If PagoComplementoIds.Contains(dupIdValue) Then
                                Dim posPagoBorrado As Integer = PagoComplementoIds.IndexOf(dupIdValue)
                                PagoList.RemoveAt(posPagoBorrado)
                                PagoInfoExtra.RemoveAt(posPagoBorrado)
                                PagoComplementoIds.RemoveAt(posPagoBorrado)
                            End If

                            '-- prepara para eliminar documentos relacionados asociados --
                            For Each row As DataRow In DtDocRelacionados.Rows
                                If row.Item("ID") = dupIdValue Then
                                    LIST_DATAROW_AUX.Add(row)
                                    Dim doctorel As New Complementos.CLS_DoctoRelacionado
                                    doctorel.IdDocumento = CType(row.Item("IdDocumento"), String)
                                    doctorel.NumParcialidad = CType(row.Item("NumParcialidad"), String)
                                    doctorel.ImpSaldoAnt = CType(row.Item("ImpSaldoAnt"), String)
                                    doctorel.ImpPagado = CType(row.Item("ImpPagado"), String)
                                    doctorel.ImpSaldoInsoluto = CType(row.Item("ImpSaldoInsoluto"), String)
                                    RowList.Add(doctorel)
                                End If
                            Next
                            '--------------------------------------------------------------

                            '----- Quita documentos asociados ------------
                            For a As Integer = 0 To LIST_DATAROW_AUX.Count - 1
                                DtDocRelacionados.Rows.Remove(LIST_DATAROW_AUX(a))
                            Next
                            '----------------------------------------------

                            BUSCO_AUX = True
                            descIdValue = index
                        End If

                    Next 'index
                End If

                Dim entro As Boolean = False 'para entrar sólo una vez

                If descIdValue > 0 Then
                    descIdValue = descIdValue - 1
                End If
                ' Removals from DeletedOperacionList are collected here and applied after the
                ' loops, because that list is being enumerated while matches are found.
                Dim listRemoverPagos = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo)()
                If BUSCO_AUX Then
                    ' While payments remain, later installments of the same documents must be
                    ' renumbered. When PagoList is empty, the Else branch only restores balances.
                    If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then
                        Dim index = 0
                        For Each RowData As Complementos.CLS_DoctoRelacionado In RowList
                            entro = False
                            ' An operation found in DeletedOperacionList gets the paid amount back
                            ' and returns to Auto_OperacionList. For example, a USD operation with
                            ' ImpPagado 100 and Paridad 20 gets 2000 added to TotalImporte, while
                            ' any other currency gets 100.
                            For Each Docto As CLS_OperacionInfo In DeletedOperacionList
                                If Docto.UUID = RowData.IdDocumento Then
                                    Docto.TotalImporte += If(Docto.Moneda = "USD", CDbl(RowData.ImpPagado) * Convert.ToDouble(Docto.Paridad), RowData.ImpPagado)
                                    Auto_OperacionList.Add(Docto)
                                    listRemoverPagos.Add(Docto)
                                    entro = True
                                End If
                            Next
                            ' If the document was not in DeletedOperacionList, its entry in
                            ' Auto_OperacionList already has a balance and simply receives the
                            ' amount back.
                            If Not entro Then
                                For Each Docto As CLS_OperacionInfo In Auto_OperacionList
                                    If Docto.UUID = RowData.IdDocumento Then
                                        Docto.TotalImporte += If(Docto.Moneda = "USD", CDbl(RowData.ImpPagado) * Convert.ToDouble(Docto.Paridad), RowData.ImpPagado)
                                    End If
                                Next
                            End If
                            ' Each matching row finds its payment through PagoComplementoIds.
                            For Each row As DataRow In DtDocRelacionados.Rows
                                ' Complements with a higher ID for the same document move back one
                                ' installment. Example: a balance of 300 is paid 100 at a time in
                                ' IDs 1, 2 and 3. Deleting 2 turns ID 3 from installment 3
                                ' (previous 100, outstanding 0) into installment 2 (previous 200,
                                ' outstanding 100).
                                If row("ID") > dupIdValue AndAlso row("IdDocumento") = RowData.IdDocumento Then
                                    index = PagoComplementoIds.IndexOf(CInt(row("ID")))
                                    row("NumParcialidad") -= 1
                                    row("ImpSaldoAnt") = CDbl(row("ImpSaldoAnt")) + CDbl(RowData.ImpPagado)
                                    row("ImpSaldoInsoluto") = CDbl(row("ImpSaldoInsoluto")) + CDbl(RowData.ImpPagado)

                                    ' The payment's Documentos entry for the same document is
                                    ' given the row's new values, so the payment data matches the
                                    ' table. Only the first matching entry is changed.
                                    For i As Integer = 0 To PagoList(index).Documentos.Count - 1
                                        If PagoList(index).Documentos(i).IdDocumento = RowData.IdDocumento Then
                                            PagoList(index).Documentos(i).NumParcialidad = CType(row("NumParcialidad"), Integer)
                                            PagoList(index).Documentos(i).ImpSaldoAnt = CType(row("ImpSaldoAnt"), Double)
                                            PagoList(index).Documentos(i).ImpSaldoInsoluto = CType(row("ImpSaldoInsoluto"), Double)
                                            Exit For
                                        End If
                                    Next

                                End If

                            Next

                        Next
                        ' The removals collected above are applied now that DeletedOperacionList
                        ' is no longer being enumerated.
                        If listRemoverPagos IsNot Nothing AndAlso listRemoverPagos.Count > 0 Then
                            For Each deleteItem As CLS_OperacionInfo In listRemoverPagos
                                DeletedOperacionList.Remove(deleteItem)
                            Next
                        End If
                    Else
                        ' This is the same restoration as above, but without renumbering, because
                        ' there are no payments left to adjust.
                        For Each RowData As Complementos.CLS_DoctoRelacionado In RowList
                            entro = False
                            For Each Docto As CLS_OperacionInfo In DeletedOperacionList
                                If Docto.UUID = RowData.IdDocumento Then
                                    Docto.TotalImporte += If(Docto.Moneda = "USD", CDbl(RowData.ImpPagado) * Convert.ToDouble(Docto.Paridad), RowData.ImpPagado)
                                    Auto_OperacionList.Add(Docto)
                                    listRemoverPagos.Add(Docto)
                                    entro = True
                                End If
                            Next
                            If Not entro Then
                                For Each Docto As CLS_OperacionInfo In Auto_OperacionList
                                    If Docto.UUID = RowData.IdDocumento Then
                                        Docto.TotalImporte += If(Docto.Moneda = "USD", CDbl(RowData.ImpPagado) * Convert.ToDouble(Docto.Paridad), RowData.ImpPagado)
                                    End If
                                Next
                            End If
                        Next
                        If listRemoverPagos IsNot Nothing AndAlso listRemoverPagos.Count > 0 Then
                            For Each deleteItem As CLS_OperacionInfo In listRemoverPagos
                                DeletedOperacionList.Remove(deleteItem)
                                ' After a returned operation leaves DeletedOperacionList, each
                                ' other Auto_OperacionList entry with the same UUID but a
                                ' different object gets that operation's TotalImporte added to it.
                                For Each Docto As CLS_OperacionInfo In Auto_OperacionList
                                    If Docto.UUID = deleteItem.UUID AndAlso Docto IsNot deleteItem Then
                                        Docto.TotalImporte = Convert.ToDouble(Docto.TotalImporte) + Convert.ToDouble(deleteItem.TotalImporte)
                                    End If
                                Next
                            Next
                        End If
                    End If
                End If
                ' Refreshing makes the grid drop the removed rows and show any changed
                ' related-document values.
                GridControlComplementos.RefreshDataSource()

            End If
        End If
    End Sub

    ''' <summary>
    ''' A new complement is allowed only while Auto_OperacionList holds operations.
    ''' InsertarComplemento adds it first, and then the SimpleButtonfactura click is replayed.
    ''' </summary>
    Private Sub NewCompBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NewCompBarButtonItem.ItemClick
        If Auto_OperacionList IsNot Nothing AndAlso Auto_OperacionList.Count > 0 Then
            InsertarComplemento()
            SimpleButtonfactura.PerformClick()
        Else
            ' With no operations left to pay, the user is told that every selected voucher has no
            ' balance, and nothing is created.
            MessageBox.Show("Todos los comprobantes seleccionados actualmente están sin saldo.", "Comprobantes", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Class
