' Edits the payment complement focused in GridViewComplementos: the payment is rebuilt through
' CLS_RecepcionPagos.GenerarPagoMulti, and the change is carried into the form's shared state. The
' edited payment is found in PagoList through the parallel list PagoComplementoIds. Invoice
' operations move between Auto_OperacionList (TotalImporte above zero) and DeletedOperacionList
' (TotalImporte at or below zero) as paid amounts change. If the rebuilt payment keeps its
' document count, changed ImpPagado values are validated and cascaded into later complements in
' DtDocRelacionados and PagoList; otherwise dropped documents are removed and later partialities
' renumbered. Every path, including a rejected edit, ends at Salir.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms

Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' PagoEdit and NewPagoImp start as new objects only to be replaced by the lookup and by
    ''' GenerarPagoMulti. PagoEdit becomes Nothing when the focused ID has no payment in PagoList.
    ''' The whole update then runs only when both PagoEdit and NewPagoImp are set.
    ''' </summary>
    Private Sub EditComplementoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditComplementoBarButtonItem.ItemClick
        Dim PagoEdit = New CLS_Pago
        ' A negative handle (no data row focused) skips all editing, but the wait form shown below
        ' is still closed at Salir.
        Dim FocusedRow As Integer = GridViewComplementos.FocusedRowHandle
        Dim NewPagoImp As New CLS_Pago

        If GridViewComplementos.RowCount > 0 Then

            ' The wait form is only opened if it is not already visible, so a form shown by an
            ' earlier step is reused rather than opened twice.
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormDescription("Abriendo edición del pago...")
            ' The helper receives this form's splash manager and message bar, so GenerarPagoMulti
            ' can report progress on the same wait form.
            Dim CLSrecepcionPagos As New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1,
                .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}

            If FocusedRow >= 0 Then
                ' ComplementoId is a form field. It is also copied into Me.ID before rows are
                ' compared, and later sent to ActualizaCompDocRel.
                ComplementoId = CInt(GridViewComplementos.GetRowCellValue(FocusedRow, "ID").ToString)

                If PagoList.Count > 0 Then
                    If PagoComplementoIds.Contains(ComplementoId) Then
                        ' PagoComplementoIds and PagoList are index-aligned: the position of a
                        ' complement ID in the first is the position of its payment in the second.
                        PagoEdit = PagoList.Item(PagoComplementoIds.IndexOf(ComplementoId))
                    Else
                        PagoEdit = Nothing
                    End If
                Else
                    PagoEdit = Nothing
                End If

                ' Only the first document of the payment is matched, and the search stops at the
                ' first operation whose UUID equals it. DeletedOperacionList is tried before
                ' Auto_OperacionList. The single result is the operation list passed to
                ' GenerarPagoMulti.
                Dim DeletedOperacionInfo As New List(Of CLS_OperacionInfo)
                For Each item In DeletedOperacionList
                    If PagoEdit IsNot Nothing AndAlso PagoEdit.Documentos(0).IdDocumento = item.UUID Then
                        DeletedOperacionInfo.Add(item)
                        Exit For
                    End If
                Next
                If DeletedOperacionInfo Is Nothing Or DeletedOperacionInfo.Count = 0 Then
                    For Each item In Auto_OperacionList
                        If PagoEdit IsNot Nothing AndAlso PagoEdit.Documentos(0).IdDocumento = item.UUID Then
                            DeletedOperacionInfo.Add(item)
                            Exit For
                        End If
                    Next
                End If

                ' If the branch ID kept in SucursalIDAux differs from PF_SucursalInfo.Id, the
                ' branch is reloaded from SucursalBAL. The old PF_SucursalInfo stays if the lookup
                ' returns Nothing.
                Dim SucursalExpedidoraInfo As New CLS_SurcursalInfo
                If PF_SucursalInfo IsNot Nothing Then
                    If SucursalIDAux.Trim() <> PF_SucursalInfo.Id.ToString().Trim() Then
                        SucursalExpedidoraInfo = SucursalBAL.GetSucursal(CInt(SucursalIDAux))
                        If Not IsNothing(SucursalExpedidoraInfo) Then
                            PF_SucursalInfo = SucursalExpedidoraInfo
                        End If
                    End If
                End If

                Dim deleted_OperacionInfo As List(Of CLS_OperacionInfo) = New List(Of CLS_OperacionInfo)

                ' The text box and SucursalIDAux are refreshed from PF_SucursalInfo after this
                ' call, so they show the branch used to build the payment.
                NewPagoImp = CLSrecepcionPagos.GenerarPagoMulti(DeletedOperacionInfo, PagoEdit, PagoList, Extra, "", True, PF_SucursalInfo)

                If Not PF_SucursalInfo Is Nothing Then
                    LugarExpedicionButtonEdit.Text = PF_SucursalInfo.Nombre
                    SucursalIDAux = PF_SucursalInfo.Id
                End If

                If PagoEdit IsNot Nothing AndAlso NewPagoImp IsNot Nothing Then  '*** Validar Impute
                    ' Equal counts mean only amounts changed. Documents are compared by position
                    ' i, so both payments must list their documents in the same order.
                    If PagoEdit.Documentos.Count = NewPagoImp.Documentos.Count Then
                        Dim PagoEditOp As New List(Of CLS_OperacionInfo)
                        Dim Cobranza As Integer

                        ' A settled invoice may keep or lower its paid amount. Any increase aborts
                        ' the whole edit before any list or row has been changed.
                        For Each itemOpDel In DeletedOperacionList
                            For i As Integer = 0 To NewPagoImp.Documentos.Count - 1
                                If PagoEdit.Documentos(i).IdDocumento = itemOpDel.UUID Then
                                    If CDbl(NewPagoImp.Documentos(i).ImpPagado) > CDbl(PagoEdit.Documentos(i).ImpPagado) Then
                                        MessageBox.Show("La factura [" + itemOpDel.UUID + "] se encuentra saldada y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        GoTo Salir
                                    Else
                                        PagoEditOp.Add(itemOpDel)
                                    End If
                                End If
                            Next
                        Next
                        For Each itemOp In Auto_OperacionList
                            For i As Integer = 0 To NewPagoImp.Documentos.Count - 1
                                If PagoEdit.Documentos(i).IdDocumento = itemOp.UUID Then
                                    Dim Difference As Double = 0
                                    ' Difference is the absolute change in ImpPagado; it is only
                                    ' checked against the balance when the amount grows.
                                    If CDbl(PagoEdit.Documentos(i).ImpPagado) < CDbl(NewPagoImp.Documentos(i).ImpPagado) Then
                                        Difference = NewPagoImp.Documentos(i).ImpPagado - PagoEdit.Documentos(i).ImpPagado
                                    Else
                                        Difference = PagoEdit.Documentos(i).ImpPagado - NewPagoImp.Documentos(i).ImpPagado
                                    End If
                                    If CDbl(PagoEdit.Documentos(i).ImpPagado) < CDbl(NewPagoImp.Documentos(i).ImpPagado) Then
                                        ' USD amounts are converted with the operation's Paridad
                                        ' before comparing with TotalImporte. Example: Paridad 20,
                                        ' paid 100 raised to 150 gives 50 × 20 = 1000; with
                                        ' TotalImporte 800 the edit is rejected.
                                        If If(itemOp.Moneda = "USD", Difference * CDbl(itemOp.Paridad), Difference) > Convert.ToDouble(itemOp.TotalImporte) Then
                                            MessageBox.Show("La factura [" + itemOp.UUID + "] sobrepasa su saldo y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            GoTo Salir
                                        End If
                                    End If
                                    PagoEditOp.Add(itemOp)
                                End If
                            Next
                        Next

                        Me.ID = Me.ComplementoId

                        ' Each branch below adds (old − new) ImpPagado, converted for USD, to
                        ' TotalImporte. Example: TotalImporte 0, paid 500 lowered to 300 in MXN
                        ' gives 200.
                        For j As Integer = 0 To PagoEditOp.Count - 1
                            For i As Integer = 0 To NewPagoImp.Documentos.Count - 1
                                If PagoEdit.Documentos(i).IdDocumento = NewPagoImp.Documentos(i).IdDocumento AndAlso PagoEditOp.Item(j).UUID = NewPagoImp.Documentos(i).IdDocumento Then
                                    Dim saldo As Boolean
                                    ' saldo records whether the operation was settled before this
                                    ' adjustment, so the list move below can detect a crossing of
                                    ' zero.
                                    If PagoEditOp.Item(j).TotalImporte <= 0 <> False Then
                                        saldo = True
                                    Else
                                        saldo = False
                                    End If

                                    If saldo = True Then
                                        PagoEditOp.Item(j).TotalImporte += If(PagoEditOp.Item(j).Moneda = "USD", (CDbl(PagoEdit.Documentos(i).ImpPagado) - NewPagoImp.Documentos(i).ImpPagado) * PagoEditOp.Item(j).Paridad, CDbl((PagoEdit.Documentos(i).ImpPagado) - NewPagoImp.Documentos(i).ImpPagado))

                                    ElseIf CDbl(PagoEdit.Documentos(i).ImpPagado) > CDbl(NewPagoImp.Documentos(i).ImpPagado) Then
                                        PagoEditOp.Item(j).TotalImporte += If(PagoEditOp.Item(j).Moneda = "USD", (CDbl(PagoEdit.Documentos(i).ImpPagado) - NewPagoImp.Documentos(i).ImpPagado) * PagoEditOp.Item(j).Paridad, CDbl((PagoEdit.Documentos(i).ImpPagado) - NewPagoImp.Documentos(i).ImpPagado))
                                    Else
                                        PagoEditOp.Item(j).TotalImporte -= If(PagoEditOp.Item(j).Moneda = "USD", (CDbl(NewPagoImp.Documentos(i).ImpPagado) - PagoEdit.Documentos(i).ImpPagado) * PagoEditOp.Item(j).Paridad, CDbl((NewPagoImp.Documentos(i).ImpPagado) - PagoEdit.Documentos(i).ImpPagado))
                                    End If

                                    ' A settled operation that regains a positive balance returns
                                    ' to Auto_OperacionList. An open one that reaches zero or
                                    ' below moves to DeletedOperacionList, keeping the two lists
                                    ' disjoint.
                                    If saldo = True AndAlso Convert.ToDouble(PagoEditOp.Item(j).TotalImporte) > 0 Then
                                        Auto_OperacionList.Add(PagoEditOp.Item(j))
                                        DeletedOperacionList.Remove(PagoEditOp.Item(j))
                                    ElseIf saldo = False AndAlso PagoEditOp.Item(j).TotalImporte <= 0 <> False Then
                                        DeletedOperacionList.Add(PagoEditOp.Item(j))
                                        Auto_OperacionList.Remove(PagoEditOp.Item(j))
                                    End If
                                End If
                            Next
                        Next

                        For iter As Integer = 0 To NewPagoImp.Documentos.Count - 1
                            Dim Difference As Double

                            ' The rows must be ordered by ID so that the edited complement's row
                            ' sets Difference before any later complement's row is reached.
                            ' Cobranza is the row's payment in PagoList, found through
                            ' PagoComplementoIds.
                            For Each Row As DataRow In Me.DtDocRelacionados.Rows
                                ' Cobranza is -1 when a row's ID is not in PagoComplementoIds.
                                ' PagoList(Cobranza) is only read inside the matching branches.
                                Cobranza = PagoComplementoIds.IndexOf(CInt(Row("ID")))

                                ' Later complements of the same invoice start from a balance that
                                ' included the old payment, so both their previous and remaining
                                ' balances shift by Difference.
                                If Row("ID") > Me.ID AndAlso Row("IdDocumento") = NewPagoImp.Documentos(iter).IdDocumento Then
                                    If CDbl(PagoEdit.Documentos(iter).ImpPagado) <> CDbl(NewPagoImp.Documentos(iter).ImpPagado) Then
                                        Row("ImpSaldoAnt") = CDbl(Row("ImpSaldoAnt")) + Difference
                                        Row("ImpSaldoInsoluto") = CDbl(Row("ImpSaldoInsoluto")) + Difference

                                        For j As Integer = 0 To PagoList(Cobranza).Documentos.Count - 1
                                            If PagoList(Cobranza).Documentos(j).IdDocumento = NewPagoImp.Documentos(iter).IdDocumento Then
                                                PagoList(Cobranza).Documentos(j).ImpSaldoAnt = CDbl(Row("ImpSaldoAnt"))
                                                PagoList(Cobranza).Documentos(j).ImpSaldoInsoluto = CDbl(Row("ImpSaldoInsoluto"))
                                                Exit For
                                            End If
                                        Next

                                    End If

                                ElseIf Row("ID") = Me.ID AndAlso Row("IdDocumento") = NewPagoImp.Documentos(iter).IdDocumento AndAlso CDbl(PagoEdit.Documentos(iter).ImpPagado) <> CDbl(NewPagoImp.Documentos(iter).ImpPagado) Then
                                    ' Example: row paid 300, new amount 250, so Difference is 50
                                    ' and this row's ImpSaldoInsoluto goes from 700 to 750. A
                                    ' later complement of that invoice then goes from ImpSaldoAnt
                                    ' 700 and ImpSaldoInsoluto 400 to 750 and 450.
                                    Difference = CDbl(Row("ImpPagado")) - NewPagoImp.Documentos(iter).ImpPagado
                                    Row("ImpPagado") = NewPagoImp.Documentos(iter).ImpPagado
                                    Row("ImpSaldoInsoluto") = CDbl(Row("ImpSaldoInsoluto")) + Difference

                                    For j As Integer = 0 To PagoList(Cobranza).Documentos.Count - 1
                                        If PagoList(Cobranza).Documentos(j).IdDocumento = NewPagoImp.Documentos(iter).IdDocumento Then
                                            PagoList(Cobranza).Documentos(j).ImpSaldoAnt = CDbl(Row("ImpSaldoAnt"))
                                            PagoList(Cobranza).Documentos(j).ImpSaldoInsoluto = CDbl(Row("ImpSaldoInsoluto"))
                                            Exit For
                                        End If
                                    Next

                                End If
                            Next
                        Next
                        ' Receives the old and rebuilt payment and the PagoList position of the
                        ' edited complement, after the grid rows and later payments have been
                        ' adjusted.
                        ActualizaCompDocRel(PagoEdit, NewPagoImp, PagoComplementoIds.IndexOf(Me.ComplementoId), Me.ComplementoId)

                    Else

                        Dim PagoEditOp As New List(Of CLS_OperacionInfo)
                        Dim Found As Boolean = False
                        Dim AddDoctRel As New List(Of Complementos.CLS_DoctoRelacionado)

                        ' Collects the documents of the old payment that no longer appear in the
                        ' rebuilt one. Despite its name, AddDoctRel holds removed documents.
                        For Each Doc As Complementos.CLS_DoctoRelacionado In PagoEdit.Documentos
                            For i As Integer = 0 To NewPagoImp.Documentos.Count - 1
                                If Doc.IdDocumento = NewPagoImp.Documentos(i).IdDocumento Then
                                    Found = True
                                    Exit For
                                Else
                                    Found = False
                                End If
                            Next
                            If Found = False Then
                                AddDoctRel.Add(Doc)
                            End If
                        Next
                        Dim AddOperations As New List(Of CLS_OperacionInfo)
                        For Each Doc As Complementos.CLS_DoctoRelacionado In AddDoctRel
                            For Each item In DeletedOperacionList
                                If Doc.IdDocumento = item.UUID Then
                                    ' Removing a document gives its paid amount back to the
                                    ' invoice, converted with Paridad for USD. Example:
                                    ' TotalImporte 0, Paridad 18, ImpPagado 100 gives 1800, so the
                                    ' operation returns to Auto_OperacionList.
                                    item.TotalImporte += If(item.Moneda = "USD", CDbl(Doc.ImpPagado) * CDbl(item.Paridad), CDbl(Doc.ImpPagado))
                                    PagoEditOp.Add(item)
                                    If item.TotalImporte > 0 Then
                                        Auto_OperacionList.Add(item)
                                        AddOperations.Add(item)
                                    End If
                                End If
                            Next
                            ' AddOperations excludes operations just moved here from
                            ' DeletedOperacionList, so their amount is not credited a second time.
                            For Each item In Auto_OperacionList
                                If Doc.IdDocumento = item.UUID AndAlso Not AddOperations.Contains(item) Then
                                    item.TotalImporte += If(item.Moneda = "USD", CDbl(Doc.ImpPagado) * CDbl(item.Paridad), CDbl(Doc.ImpPagado))
                                    PagoEditOp.Add(item)
                                End If
                            Next
                        Next
                        ' Removal is deferred until after the For Each over DeletedOperacionList,
                        ' because changing a List(Of T) while enumerating it throws.
                        For Each item In AddOperations
                            DeletedOperacionList.Remove(item)
                        Next

                        Dim Cobranza As Integer = 0

                        Me.ID = Me.ComplementoId
                        Dim RowsToDelete As New List(Of DataRow)
                        Dim IDocumentosDelete As New List(Of Complementos.CLS_DoctoRelacionado)

                        ' Difference restarts at zero for each removed document and is set when
                        ' the edited complement's row is reached. Rows of later complements rely
                        ' on the ID ordering described above.
                        For Each Doc As Complementos.CLS_DoctoRelacionado In AddDoctRel
                            Dim Difference As Double = 0

                            For Each Row As DataRow In Me.DtDocRelacionados.Rows
                                Cobranza = PagoComplementoIds.IndexOf(CInt(Row("ID")))
                                If Row("ID") > Me.ID AndAlso Row("IdDocumento") = Doc.IdDocumento Then
                                    ' A later complement moves down one partiality. Example:
                                    ' edited row paid 300, later row at partiality 3 with
                                    ' ImpSaldoAnt 400 and ImpSaldoInsoluto 100 becomes partiality
                                    ' 2 with 700 and 400.
                                    Row("NumParcialidad") -= 1
                                    Row("ImpSaldoAnt") = CDbl(Row("ImpSaldoAnt")) + Difference
                                    Row("ImpSaldoInsoluto") += Difference

                                    For i As Integer = 0 To PagoList(Cobranza).Documentos.Count - 1
                                        If PagoList(Cobranza).Documentos(i).IdDocumento = Doc.IdDocumento Then
                                            PagoList(Cobranza).Documentos(i).NumParcialidad = CInt(Row("NumParcialidad"))
                                            PagoList(Cobranza).Documentos(i).ImpSaldoAnt = CDbl(Row("ImpSaldoAnt"))
                                            PagoList(Cobranza).Documentos(i).ImpSaldoInsoluto = CDbl(Row("ImpSaldoInsoluto"))
                                            Exit For
                                        End If
                                    Next

                                ElseIf Row("ID") = Me.ID AndAlso Row("IdDocumento") = Doc.IdDocumento Then

                                    ' Here Cobranza is the edited complement's own index, so its
                                    ' Monto drops by the removed document's paid amount.
                                    Difference = CDbl(Row("ImpPagado"))

                                    RowsToDelete.Add(Row)

                                    For i As Integer = 0 To PagoList(Cobranza).Documentos.Count - 1
                                        If PagoList(Cobranza).Documentos(i).IdDocumento = Doc.IdDocumento Then
                                            PagoList(Cobranza).Monto -= Difference
                                            IDocumentosDelete.Add(PagoList(Cobranza).Documentos(i))
                                            Exit For
                                        End If
                                    Next

                                End If
                            Next
                        Next


                        ' Rows are removed only after the loops, since removing from
                        ' DtDocRelacionados.Rows during For Each would break the enumeration.
                        For Each ItemRow In RowsToDelete
                            DtDocRelacionados.Rows.Remove(ItemRow)
                        Next

                        ' Called with the same arguments as in the equal-count branch, after the
                        ' removed rows are gone from DtDocRelacionados.
                        ActualizaCompDocRel(PagoEdit, NewPagoImp, PagoComplementoIds.IndexOf(Me.ComplementoId), Me.ComplementoId)

                    End If

                End If
            End If
        End If

' Reached by normal completion, by an empty grid or unfocused row, and by each GoTo after a
' rejected edit. The grid is refreshed in every case, so any moves made before a rejection are
' shown.
Salir:
        GridControlComplementos.RefreshDataSource()
        ' The close is guarded because the wait form is never opened when the grid has no rows.
        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

    End Sub

End Class
