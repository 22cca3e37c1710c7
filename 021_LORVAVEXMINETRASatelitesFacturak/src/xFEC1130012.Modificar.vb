' Edits the payment complement focused in the complements grid and pushes the change into the
' form's running balances. The handler takes the matching CLS_Pago from PagoList and asks
' CLS_RecepcionPagos.GenerarPagoMulti for an edited copy. It then compares old and new paid
' amounts per related document. With the same document count, it checks that invoices are not
' overpaid, adjusts each invoice's TotalImporte, and moves invoices between Auto_OperacionList and
' DeletedOperacionList. It then moves the difference into later complements' rows in
' DtDocRelacionados and PagoList. When documents were dropped, it gives their amounts back to the
' invoices and removes their rows.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports CFDSATLib32
Imports DevExpress.XtraBars


Partial Public Class xFEC1130012
    Inherits WinForms.eBookGeneralRibbonForm

  Private Sub BarButtonItemModificar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemModificar.ItemClick
      ' pagInfo is the complement before editing, and pagAux receives the edited result, so every
      ' later step compares these two.
      Dim pagInfo As New CLS_Pago
      ' The focused grid row index doubles as the index into PagoList, so grid order must match
      ' PagoList order.
      Dim col As Integer = GridViewComplementos.FocusedRowHandle


      Dim pagAux As New CLS_Pago

      If GridViewComplementos.RowCount > 0 Then
          ' The wait form is shown only if it is not already up, so it is never shown twice; it is
          ' closed at Finalizar.
          If Not SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.ShowWaitForm()
          End If
          SplashScreenManager1.SetWaitFormDescription("Abriendo edición del pago...")
        Dim recepcion As New CLS_RecepcionPagos
        ' The splash manager and status bar item are passed in so the receiving object can report
        ' progress on this form.
        recepcion.SplashScreenManager1 = SplashScreenManager1
        recepcion.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem

        If col >= 0 Then
          ' ComplementoId is the table ID of the edited complement; rows in DtDocRelacionados are
          ' split into this one, earlier ones and later ones by comparing against it.
          ComplementoId = CInt(GridViewComplementos.GetRowCellValue(col, "ID").ToString)
          If PagoList.Count > 0 Then
            If PagoList.Count > col Then
              pagInfo = PagoList(col)
            Else
              pagInfo = Nothing
            End If
          Else
            pagInfo = Nothing
          End If

          Dim FacturaList As New List(Of CLS_OperacionInfo)


          ' Only the first related document picks the invoice passed to GenerarPagoMulti. It is
          ' looked up first among DeletedOperacionList and then among Auto_OperacionList. If
          ' pagInfo is Nothing, FacturaList stays empty.
          For Each entrada As CLS_OperacionInfo In DeletedOperacionList
            If pagInfo IsNot Nothing AndAlso pagInfo.Documentos(0).IdDocumento = entrada.UUID Then
              FacturaList.Add(entrada)
              Exit For
            End If
          Next
          If FacturaList Is Nothing Or FacturaList.Count = 0 Then
            For Each ent As CLS_OperacionInfo In Auto_OperacionList
              If pagInfo IsNot Nothing AndAlso pagInfo.Documentos(0).IdDocumento = ent.UUID Then
                FacturaList.Add(ent)
                Exit For
              End If
            Next
          End If

          Dim newSuc As New CLS_SurcursalInfo
          If PF_SucursalInfo IsNot Nothing Then
            ' The branch is reloaded only when the stored SucursalIDAux differs from the current
            ' PF_SucursalInfo; a failed lookup keeps the old branch.
            If SucursalIDAux.Trim <> PF_SucursalInfo.Id.ToString.Trim Then
              newSuc = SucursalBAL.GetSucursal(CInt(SucursalIDAux))

              If Not IsNothing(newSuc) Then
                PF_SucursalInfo = newSuc
              End If
            End If
          End If

          Dim AutoListReconsulta As New List(Of CLS_OperacionInfo)

          pagAux = recepcion.GenerarPagoMulti(FacturaList, pagInfo, PagoList, Extra, "", True, PF_SucursalInfo)
          ' Keeps the button text and SucursalIDAux in step with PF_SucursalInfo, so the
          ' comparison above checks against the current branch on the next edit.
          If PF_SucursalInfo IsNot Nothing Then
            LugarExpedicionButtonEdit.Text = PF_SucursalInfo.Nombre
            SucursalIDAux = CStr(PF_SucursalInfo.Id)
          End If

          'CALCULO DE IMPORTE SALDO INSOLUTO
          If pagInfo IsNot Nothing AndAlso pagAux IsNot Nothing Then
            ' Equal counts mean amounts were changed in place; the loops below pair documents by
            ' index, so both lists must keep the same order.
            If pagInfo.Documentos.Count = pagAux.Documentos.Count Then
              Dim OperaListDelete As New List(Of CLS_OperacionInfo)

              For Each deletedOp As CLS_OperacionInfo In DeletedOperacionList
                For idoc As Integer = 0 To pagAux.Documentos.Count - 1
                  If pagInfo.Documentos(idoc).IdDocumento = deletedOp.UUID Then
                    ' An invoice in DeletedOperacionList has no balance left, so any rise in its
                    ' ImpPagado is refused and the handler jumps to Finalizar with no change made;
                    ' lowering it is allowed.
                    If CDbl(pagAux.Documentos(idoc).ImpPagado) > CDbl(pagInfo.Documentos(idoc).ImpPagado) Then
                      MessageBox.Show("La factura [" & deletedOp.UUID & "] se encuentra saldada y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                      GoTo Finalizar
                    Else
                      OperaListDelete.Add(deletedOp)
                    End If
                  End If
                Next
              Next

              For Each autoOp As CLS_OperacionInfo In Auto_OperacionList
                For idoc As Integer = 0 To pagAux.Documentos.Count - 1
                  If pagInfo.Documentos(idoc).IdDocumento = autoOp.UUID Then
                    Dim diferencia As Double = 0
                    If CDbl(pagInfo.Documentos(idoc).ImpPagado) < CDbl(pagAux.Documentos(idoc).ImpPagado) Then
                      diferencia = CDbl(pagAux.Documentos(idoc).ImpPagado - pagInfo.Documentos(idoc).ImpPagado)
                    Else
                      diferencia = CDbl(pagInfo.Documentos(idoc).ImpPagado - pagAux.Documentos(idoc).ImpPagado)
                    End If
                    ' A rise is refused when it exceeds the invoice's TotalImporte after
                    ' conversion. For example, a USD rise of 10 at Paridad 20 counts as 200; a MXN
                    ' rise of 30 against TotalImporte 50 passes.
                    If CDbl(pagInfo.Documentos(idoc).ImpPagado) < CDbl(pagAux.Documentos(idoc).ImpPagado) AndAlso If(autoOp.Moneda = "USD", diferencia * CDbl(autoOp.Paridad), diferencia) > autoOp.TotalImporte Then
                      MessageBox.Show("La factura [" & autoOp.UUID & "] sobrepasa su saldo y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                      GoTo Finalizar
                    End If

                    OperaListDelete.Add(autoOp)
                  End If
                Next
              Next


              Dim idxpago As Integer = col
              ' ID is set to the edited complement's ID so the table loops below can tell later
              ' complements from this one.
              ID = ComplementoId
              For cont As Integer = 0 To OperaListDelete.Count - 1
                For idoc As Integer = 0 To pagAux.Documentos.Count - 1
                  ' The document must sit at the same index in both versions before its change is
                  ' applied to the invoice.
                  If pagInfo.Documentos(idoc).IdDocumento = pagAux.Documentos(idoc).IdDocumento Then
                    If OperaListDelete(cont).UUID = pagAux.Documentos(idoc).IdDocumento Then
                      Dim IsBetter As Boolean
                      ' IsBetter marks an invoice that had no balance left, so freeing part of its
                      ' payment may bring it back to the open list.
                      If OperaListDelete(cont).TotalImporte <= 0 Then
                        IsBetter = True
                      Else
                        IsBetter = False
                      End If

                      If IsBetter = True Then
                        ' TotalImporte grows by old minus new ImpPagado, scaled by Paridad for
                        ' USD. For example, TotalImporte 0, paid 100 lowered to 80, gives
                        ' TotalImporte 20.
                        OperaListDelete(cont).TotalImporte += If(OperaListDelete(cont).Moneda = "USD", CDbl(pagInfo.Documentos(idoc).ImpPagado - pagAux.Documentos(idoc).ImpPagado) * OperaListDelete(cont).Paridad, CDbl(pagInfo.Documentos(idoc).ImpPagado - pagAux.Documentos(idoc).ImpPagado))

                      Else
                        If CDbl(pagInfo.Documentos(idoc).ImpPagado) > CDbl(pagAux.Documentos(idoc).ImpPagado) Then
                          OperaListDelete(cont).TotalImporte += If(OperaListDelete(cont).Moneda = "USD", CDbl(pagInfo.Documentos(idoc).ImpPagado - pagAux.Documentos(idoc).ImpPagado) * OperaListDelete(cont).Paridad, CDbl(pagInfo.Documentos(idoc).ImpPagado - pagAux.Documentos(idoc).ImpPagado))
                        Else
                          ' Raising the payment uses up the balance. With TotalImporte 50 and paid
                          ' 100 raised to 130, TotalImporte falls to 20 and the invoice stays
                          ' open.
                          OperaListDelete(cont).TotalImporte -= If(OperaListDelete(cont).Moneda = "USD", CDbl(pagAux.Documentos(idoc).ImpPagado - pagInfo.Documentos(idoc).ImpPagado) * OperaListDelete(cont).Paridad, CDbl(pagAux.Documentos(idoc).ImpPagado - pagInfo.Documentos(idoc).ImpPagado))
                        End If
                      End If

                      ' An invoice whose balance became positive goes back to Auto_OperacionList;
                      ' one whose balance reached zero or below moves to DeletedOperacionList.
                      If IsBetter = True AndAlso OperaListDelete(cont).TotalImporte > 0 Then
                        Auto_OperacionList.Add(OperaListDelete(cont))
                        DeletedOperacionList.Remove(OperaListDelete(cont))
                      ElseIf IsBetter = False AndAlso OperaListDelete(cont).TotalImporte <= 0 Then
                        DeletedOperacionList.Add(OperaListDelete(cont))
                        Auto_OperacionList.Remove(OperaListDelete(cont))
                      End If

                    End If
                  End If
                Next
              Next

              Dim importe As Double
              Dim contador As Integer = 0
              For ctr = 0 To pagAux.Documentos.Count - 1
                If ctr = 3 Then
                  ctr = 3
                End If
                ' idxpago starts at the edited complement's PagoList index for each document and
                ' advances as the table moves to later complement IDs.
                idxpago = col
                contador = 0
                For Each dr As DataRow In DtDocRelacionados.Rows
                  ' contador stays 0 until the edited complement's row sets it. After that, each
                  ' new ID moves idxpago one place, which assumes rows are grouped by ascending ID
                  ' in PagoList order.
                  If contador > 0 AndAlso contador <> CInt(dr("ID")) Then

                    idxpago += 1
                    contador = CInt(dr("ID"))
                  End If

                  ' Later complements of the same invoice get their previous and remaining
                  ' balances shifted by importe, the amount freed or taken at the edited row.
                  If dr("ID") > ID AndAlso dr("IdDocumento") = pagAux.Documentos(ctr).IdDocumento Then

                    If CDbl(pagInfo.Documentos(ctr).ImpPagado) <> CDbl(pagAux.Documentos(ctr).ImpPagado) Then

                      dr("ImpSaldoAnt") = CDbl(dr("ImpSaldoAnt")) + importe
                      dr("ImpSaldoInsoluto") = CDbl(dr("ImpSaldoInsoluto")) + importe

                      For idocto As Integer = 0 To PagoList(idxpago).Documentos.Count - 1
                        If PagoList(idxpago).Documentos(idocto).IdDocumento = pagAux.Documentos(ctr).IdDocumento Then

                          PagoList(idxpago).Documentos(idocto).ImpSaldoAnt = CDbl(dr("ImpSaldoAnt"))
                          PagoList(idxpago).Documentos(idocto).ImpSaldoInsoluto = CDbl(dr("ImpSaldoInsoluto"))
                          Exit For
                        End If
                      Next
                    End If


                  ElseIf dr("ID") = ID AndAlso dr("IdDocumento") = pagAux.Documentos(ctr).IdDocumento Then
                      If CDbl(pagInfo.Documentos(ctr).ImpPagado) <> CDbl(pagAux.Documentos(ctr).ImpPagado) Then
                      contador = CInt(dr("ID"))
                      ' importe is old minus new paid. For example, 100 paid lowered to 80 gives
                      ' importe 20: this row's insoluto 50 becomes 70, and a later row's
                      ' ImpSaldoAnt 50 and insoluto 0 become 70 and 20.
                      importe = CDbl(dr("ImpPagado")) - pagAux.Documentos(ctr).ImpPagado
                      dr("ImpPagado") = pagAux.Documentos(ctr).ImpPagado
                      dr("ImpSaldoInsoluto") = CDbl(dr("ImpSaldoInsoluto")) + importe

                      For idocto As Integer = 0 To PagoList(idxpago).Documentos.Count - 1
                        If PagoList(idxpago).Documentos(idocto).IdDocumento = pagAux.Documentos(ctr).IdDocumento Then

                          ' The PagoList document is updated from the row, so the table and the
                          ' in-memory complements hold the same balances.
                          PagoList(idxpago).Documentos(idocto).ImpSaldoAnt = CDbl(dr("ImpSaldoAnt"))
                          PagoList(idxpago).Documentos(idocto).ImpSaldoInsoluto = CDbl(dr("ImpSaldoInsoluto"))
                          Exit For
                        End If
                      Next
                    End If

                  End If
                Next
              Next

              ' Called after both the table and PagoList are updated, and given the old and new
              ' versions with the row index and ID.
              ActualizaCompDocRel(pagInfo, pagAux, col, ComplementoId)
            Else
              Dim OperaListDelete As New List(Of CLS_OperacionInfo)
              Dim flag As Boolean = False
              Dim docToCreate As New List(Of CLS_DoctoRelacionado)

              ' Collects documents present before editing but missing from the edited version;
              ' only documents dropped from the complement are handled here.
              For Each doc As CLS_DoctoRelacionado In pagInfo.Documentos
                For idoc As Integer = 0 To pagAux.Documentos.Count - 1
                  If doc.IdDocumento = pagAux.Documentos(idoc).IdDocumento Then
                    flag = True
                    Exit For
                  Else
                    flag = False
                  End If
                Next
                If Not flag Then
                  docToCreate.Add(doc)
                End If
              Next

              Dim OperaListCreate As New List(Of CLS_OperacionInfo)

              For Each doc As CLS_DoctoRelacionado In docToCreate
                For Each deletedOp As CLS_OperacionInfo In DeletedOperacionList
                  If doc.IdDocumento = deletedOp.UUID Then
                    ' Each dropped document's paid amount goes back to its invoice, scaled by
                    ' Paridad for USD. If the invoice then has a positive balance, it is listed
                    ' for reopening.
                    deletedOp.TotalImporte += If(deletedOp.Moneda = "USD", CDbl(doc.ImpPagado) * CDbl(deletedOp.Paridad), CDbl(doc.ImpPagado))
                    OperaListDelete.Add(deletedOp)
                    If deletedOp.TotalImporte > 0 Then
                      Auto_OperacionList.Add(deletedOp)
                      AutoListReconsulta.Add(deletedOp)
                    End If
                  End If
                Next
                For Each autoOp As CLS_OperacionInfo In Auto_OperacionList

                  ' Invoices just reopened are skipped, so a dropped amount is not credited twice
                  ' when they show up in Auto_OperacionList.
                  If doc.IdDocumento = autoOp.UUID AndAlso Not AutoListReconsulta.Contains(autoOp) Then
                    autoOp.TotalImporte += If(autoOp.Moneda = "USD", CDbl(doc.ImpPagado) * CDbl(autoOp.Paridad), CDbl(doc.ImpPagado))
                    OperaListDelete.Add(autoOp)
                  End If

                Next
              Next

              ' Reopened invoices are removed from DeletedOperacionList only after its enumeration
              ' ends, since a List cannot change while For Each runs over it.
              For Each opCrea As CLS_OperacionInfo In AutoListReconsulta
                DeletedOperacionList.Remove(opCrea)
              Next
              Dim idxpago As Object = 0
              ID = ComplementoId
              Dim listremove As New List(Of DataRow)
              Dim pareja As New List(Of CLS_DoctoRelacionado)
              For Each doc As CLS_DoctoRelacionado In docToCreate
                Dim importe As Double = 0
                For Each dr As DataRow In DtDocRelacionados.Rows
                  ' Later complements of the same invoice lose one from NumParcialidad, and their
                  ' balances rise by the dropped amount. importe is 0 until the edited row is met
                  ' in table order.
                  If dr("ID") > ID AndAlso dr("IdDocumento") = doc.IdDocumento Then

                    dr("NumParcialidad") -= 1
                    dr("ImpSaldoAnt") = CDbl(dr("ImpSaldoAnt")) + importe
                    dr("ImpSaldoInsoluto") += importe
                    ' PagoList is indexed by the row ID minus one, which assumes IDs are 1-based
                    ' positions in PagoList.
                    For inum As Integer = 0 To PagoList(dr("ID") - 1).Documentos.Count
                      If PagoList(dr("ID") - 1).Documentos(inum).IdDocumento = doc.IdDocumento Then
                        PagoList(dr("ID") - 1).Documentos(inum).NumParcialidad = CInt(dr("NumParcialidad"))
                        PagoList(dr("ID") - 1).Documentos(inum).ImpSaldoAnt = CDbl(dr("ImpSaldoAnt"))
                        PagoList(dr("ID") - 1).Documentos(inum).ImpSaldoInsoluto = CDbl(dr("ImpSaldoInsoluto"))
                        Exit For
                      End If
                    Next
                  ElseIf dr("ID") = ID AndAlso dr("IdDocumento") = doc.IdDocumento Then
                    ' The edited complement's row for the dropped document is marked for deletion,
                    ' and its paid amount becomes importe for the later rows.
                    importe = CDbl(dr("ImpPagado"))
                    listremove.Add(dr)
                    For inum As Integer = 0 To PagoList(ID - 1).Documentos.Count
                      If PagoList(ID - 1).Documentos(inum).IdDocumento = doc.IdDocumento Then

                        ' The complement's Monto is reduced by the paid amount of the dropped
                        ' document.
                        PagoList(ID - 1).Monto -= importe

                        pareja.Add(PagoList(ID - 1).Documentos(inum))
                        Exit For
                      End If
                    Next


                  End If
                Next
              Next

              ' Rows are deleted only after the table enumeration ends, so removing them does not
              ' disturb the For Each above.
              For Each dr As DataRow In listremove
                DtDocRelacionados.Rows.Remove(dr)
              Next
              ActualizaCompDocRel(pagInfo, pagAux, col, ComplementoId)
            End If
          End If


        End If
      End If

' Reached both on normal completion and from the rejected-amount GoTo jumps, so the grid is
' refreshed and the wait form is closed in every case.
Finalizar:
        GridControlComplementos.RefreshDataSource()

        If SplashScreenManager1.IsSplashFormVisible Then
          SplashScreenManager1.CloseWaitForm()
        End If

    End Sub

    End Class
