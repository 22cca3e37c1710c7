' Handles the ribbon command that edits a payment complement already listed in the grid, then
' reconciles every balance that depends on it. It finds the stored payment for the focused row and
' the invoice operation of its first related document. It passes both, with the issuing branch, to
' CLS_RecepcionPagos.GenerarPagoMulti and compares the returned edited payment with the original.
' Several form-level collections are shared state that must stay in step: PagoList and
' PagoComplementoIds are parallel lists, and DtDocRelacionados holds one row per payment and
' related document. Operations move between Auto_OperacionList (TotalImporte above zero) and
' DeletedOperacionList (TotalImporte zero or below) as their balance changes. Every rejection
' check runs before any balance or list is modified, so a rejected edit jumps to FinEdicion and
' leaves them as they were.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Base
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Linq
Imports LORVAVEX.MINETRA.WinForms.ParametrosFileIni
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDUtilerias
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDUtilerias.CFD40
Imports DevExpress.XtraLayout
Imports LORVAVEX.MINETRA.BusinessLayer.CRM.BAL
Imports LORVAVEX.MINETRA.EntityObjects.CRM
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.Pagos.Pagos_2_0
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDUtilerias.CFD40.Pagos

Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Runs the whole edit in one pass: locate the original payment, regenerate it through the
    ''' helper, validate the new amounts, then adjust operation balances, DtDocRelacionados rows and
    ''' PagoList entries, and finally hand both versions to ActualizaCompDocRel.
    ''' </summary>
    Private Sub EditComplementoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditComplementoBarButtonItem.ItemClick
        Dim pagoInf As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
        ' FocusedRowHandle is negative when no data row is focused; that case shows and closes the
        ' wait form without changing anything.
        Dim Index As Integer = GridViewComplementos.FocusedRowHandle


        Dim pagoInfAux As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
        ' With an empty grid no wait form is shown and nothing is edited; control falls through to
        ' the grid refresh at FinEdicion.
        If GridViewComplementos.RowCount > 0 Then

            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Abriendo edición del pago...")

            ' The helper receives the form's wait form manager and status bar item, so both work
            ' through the same instances as this form.
            Dim f As New CLS_RecepcionPagos
            f.SplashScreenManager1 = SplashScreenManager1
            f.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem

            If Index >= 0 Then
                ' The grid's ID cell is the key stored in PagoComplementoIds, and it is also
                ' written to Me.ID further down.
                ComplementoId = CType(GridViewComplementos.GetRowCellValue(Index, "ID").ToString, Integer)

                If (PagoList.Count > 0) Then
                    ' The ID's position in PagoComplementoIds is the payment's position in
                    ' PagoList. When there is no match, pagoInf stays Nothing and every
                    ' reconciliation step below is skipped.
                    If PagoComplementoIds.Contains(ComplementoId) Then
                        pagoInf = PagoList(PagoComplementoIds.IndexOf(ComplementoId))
                    Else
                        pagoInf = Nothing
                    End If
                Else
                    pagoInf = Nothing
                End If
                Dim Auto_OperacionInfoList As New List(Of CLS_OperacionInfo)
                ' The operation is matched on the UUID of the payment's first related document.
                ' Settled operations are searched first and open ones only as a fallback, and Exit
                ' For keeps at most one match.
                For Each _operacion As CLS_OperacionInfo In Me.DeletedOperacionList
                    If pagoInf IsNot Nothing AndAlso pagoInf.Documentos(0).IdDocumento = _operacion.UUID Then
                        Auto_OperacionInfoList.Add(_operacion)
                        Exit For
                    End If
                Next

                ' The list was just created, so only Count = 0 decides whether the open operations
                ' are searched.
                If Auto_OperacionInfoList Is Nothing Or Auto_OperacionInfoList.Count = 0 Then
                    For Each _operacion As CLS_OperacionInfo In Me.Auto_OperacionList
                        If pagoInf IsNot Nothing AndAlso pagoInf.Documentos(0).IdDocumento = _operacion.UUID Then
                            Auto_OperacionInfoList.Add(_operacion)
                            Exit For
                        End If
                    Next
                End If
                Dim SucursalInfo2 As New CLS_SurcursalInfo
                ' When SucursalIDAux names a different branch than PF_SucursalInfo, that branch is
                ' reloaded by ID before generating. A Nothing result keeps the current branch. The
                ' CType requires SucursalIDAux to hold integer text.
                If Me.PF_SucursalInfo IsNot Nothing Then
                    If Me.SucursalIDAux.Trim <> Me.PF_SucursalInfo.Id.ToString.Trim Then
                        SucursalInfo2 = SucursalBAL.GetSucursal(CType(SucursalIDAux, Integer))
                        If Not (IsNothing(SucursalInfo2) = True) Then
                            Me.PF_SucursalInfo = SucursalInfo2
                        End If
                    End If
                End If
                Dim oo As New List(Of CLS_OperacionInfo)

                ' From here on, pagoInf is read as the pre-edit values and pagoInfAux as the
                ' edited payment returned by the helper.
                pagoInfAux = f.GenerarPagoMulti(Auto_OperacionInfoList, pagoInf, PagoList, Extra, "", True, Me.PF_SucursalInfo)

                ' The branch used is shown in the place-of-issue field and remembered in
                ' SucursalIDAux for the next edit.
                If Me.PF_SucursalInfo IsNot Nothing Then
                    LugarExpedicionButtonEdit.Text = Me.PF_SucursalInfo.Nombre
                    Me.SucursalIDAux = Me.PF_SucursalInfo.Id
                End If

                If Not IsNothing(pagoInf) Then
                    If Not IsNothing(pagoInfAux) Then
                        ' Equal document counts are treated as an edit of amounts; any other count
                        ' is handled by the Else branch as removed documents. Documents are paired
                        ' by position, so both lists must keep the same order.
                        If pagoInf.Documentos.Count = pagoInfAux.Documentos.Count Then
                            Dim PagoOperacionList As New List(Of CLS_OperacionInfo)
                            ' A settled operation has no balance left, so raising ImpPagado on any
                            ' of its documents aborts the edit before anything has changed.
                            For Each OperacionInfo In Me.DeletedOperacionList
                                For i2 As Integer = 0 To pagoInfAux.Documentos.Count - 1
                                    If pagoInf.Documentos(i2).IdDocumento = OperacionInfo.UUID Then
                                        If CType(pagoInfAux.Documentos(i2).ImpPagado, Double) > CType(pagoInf.Documentos(i2).ImpPagado, Double) Then
                                            MessageBox.Show("La factura [" & OperacionInfo.UUID & "] se encuentra saldada y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            GoTo FinEdicion
                                        End If
                                        PagoOperacionList.Add(OperacionInfo)
                                    End If
                                Next
                            Next

                            Dim cantidad As Double
                            ' cantidad is the absolute difference, but only an increase is checked
                            ' against the balance, after converting USD by Paridad. Example:
                            ' original 100, edited 150, Paridad 20 gives 1000; with TotalImporte
                            ' 800 the edit is rejected.
                            For Each OperacionInfo In Me.Auto_OperacionList
                                For i2 As Integer = 0 To pagoInfAux.Documentos.Count - 1
                                    If pagoInf.Documentos(i2).IdDocumento = OperacionInfo.UUID Then
                                        cantidad = 0
                                        If CType(pagoInf.Documentos(i2).ImpPagado, Double) < CType(pagoInfAux.Documentos(i2).ImpPagado, Double) Then
                                            cantidad = CType(pagoInfAux.Documentos(i2).ImpPagado, Double) - CType(pagoInf.Documentos(i2).ImpPagado, Double)
                                        Else
                                            cantidad = CType(pagoInf.Documentos(i2).ImpPagado, Double) - CType(pagoInfAux.Documentos(i2).ImpPagado, Double)
                                        End If
                                        If CType(pagoInf.Documentos(i2).ImpPagado, Double) < CType(pagoInfAux.Documentos(i2).ImpPagado, Double) Then
                                            If If(OperacionInfo.Moneda = "USD", cantidad * CType(OperacionInfo.Paridad, Double), cantidad) > CDbl(OperacionInfo.TotalImporte) Then
                                                System.Windows.Forms.MessageBox.Show("La factura [" & OperacionInfo.UUID & "] sobrepasa su saldo y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                GoTo FinEdicion
                                            End If
                                        End If
                                        ' Open operations are added whether the amount rose or
                                        ' fell, so both directions get their balance adjusted
                                        ' below.
                                        PagoOperacionList.Add(OperacionInfo)
                                    End If
                                Next
                            Next

                            Dim ID2 As Integer = Index

                            ' Me.ID now identifies the edited complement; the row loops below use
                            ' it to tell its rows from those of later payments.
                            Me.ID = Me.ComplementoId

                            For i As Integer = 0 To PagoOperacionList.Count - 1
                                For i3 As Integer = 0 To pagoInfAux.Documentos.Count - 1
                                    ' The adjustment applies only where both versions hold the
                                    ' same document at that position and it belongs to this
                                    ' operation.
                                    If (pagoInf.Documentos(i3).IdDocumento = pagoInfAux.Documentos(i3).IdDocumento AndAlso PagoOperacionList(i).UUID = pagoInfAux.Documentos(i3).IdDocumento) Then
                                        ' changeAuto records whether the operation was settled
                                        ' before the adjustment, which decides which list move is
                                        ' possible afterwards.
                                        Dim changeAuto As Boolean = (PagoOperacionList(i).TotalImporte <= Decimal.Zero) = True
                                        If changeAuto Then
                                            ' All three branches have the same net effect:
                                            ' TotalImporte grows by original minus edited
                                            ' ImpPagado, converted by Paridad for USD. Example:
                                            ' 100 down to 60 adds 40, or 800 at Paridad 20.
                                            PagoOperacionList(i).TotalImporte += If(PagoOperacionList(i).Moneda = "USD", (CType(pagoInf.Documentos(i3).ImpPagado, Double) - CType(pagoInfAux.Documentos(i3).ImpPagado, Double)) * CType(PagoOperacionList(i).Paridad, Double), CType(pagoInf.Documentos(i3).ImpPagado, Double) - CType(pagoInfAux.Documentos(i3).ImpPagado, Double))
                                        Else
                                            If CType(pagoInf.Documentos(i3).ImpPagado, Double) > CType(pagoInfAux.Documentos(i3).ImpPagado, Double) Then
                                                PagoOperacionList(i).TotalImporte += If(PagoOperacionList(i).Moneda = "USD", (CType(pagoInf.Documentos(i3).ImpPagado, Double) - CType(pagoInfAux.Documentos(i3).ImpPagado, Double)) * CType(PagoOperacionList(i).Paridad, Double), CType(pagoInf.Documentos(i3).ImpPagado, Double) - CType(pagoInfAux.Documentos(i3).ImpPagado, Double))
                                            Else
                                                PagoOperacionList(i).TotalImporte -= If(PagoOperacionList(i).Moneda = "USD", (CType(pagoInfAux.Documentos(i3).ImpPagado, Double) - CType(pagoInf.Documentos(i3).ImpPagado, Double)) * CType(PagoOperacionList(i).Paridad, Double), CType(pagoInfAux.Documentos(i3).ImpPagado, Double) - CType(pagoInf.Documentos(i3).ImpPagado, Double))
                                            End If
                                        End If
                                        ' A settled operation that regains a balance returns to
                                        ' the open list, and an open one that reaches zero or less
                                        ' becomes settled.
                                        If changeAuto AndAlso PagoOperacionList(i).TotalImporte > 0 Then
                                            Auto_OperacionList.Add(PagoOperacionList(i))
                                            DeletedOperacionList.Remove(PagoOperacionList(i))


                                        Else
                                            If Not changeAuto AndAlso PagoOperacionList(i).TotalImporte <= Decimal.Zero Then
                                                DeletedOperacionList.Add(PagoOperacionList(i))
                                                Auto_OperacionList.Remove(PagoOperacionList(i))
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            Dim foundSomeDoctoRelacionado As Boolean = False
                            Dim ImporteDiferencia As Double = 0

                            ' Each changed document is pushed into the DtDocRelacionados rows and
                            ' mirrored into the matching PagoList documents, so the grid and the
                            ' stored payments agree.
                            For aux As Integer = 0 To pagoInfAux.Documentos.Count - 1

                                If aux = 3 Then
                                    aux = 3
                                End If

                                ' This relies on rows being ordered by ID ascending.
                                ' ImporteDiferencia is set at the edited payment's row and applied
                                ' to the later rows that follow it.
                                For Each RowD As DataRow In Me.DtDocRelacionados.Rows

                                    ' ID2 is the row's PagoList position, found through
                                    ' PagoComplementoIds.
                                    ID2 = PagoComplementoIds.IndexOf(CInt(RowD("ID")))

                                    ' Rows of later payments for the same document are shifted by
                                    ' ImporteDiferencia, which is set when the edited payment's
                                    ' own row is reached.
                                    If RowD("ID") > Me.ID AndAlso (RowD("IdDocumento") = pagoInfAux.Documentos(aux).IdDocumento) Then
                                        If CType(pagoInf.Documentos(aux).ImpPagado, Double) <> CType(pagoInfAux.Documentos(aux).ImpPagado, Double) Then


                                            ' A later payment's previous balance and remaining
                                            ' balance both move by the amount freed or consumed by
                                            ' the edit.
                                            RowD("ImpSaldoAnt") = CType(RowD("ImpSaldoAnt"), Double) + ImporteDiferencia
                                            RowD("ImpSaldoInsoluto") = CType(RowD("ImpSaldoInsoluto"), Double) + ImporteDiferencia

                                            ' ID2 locates the PagoList payment for this row; its
                                            ' matching document receives the recalculated
                                            ' balances.
                                            For aux3 As Integer = 0 To PagoList(ID2).Documentos.Count - 1
                                                If PagoList(ID2).Documentos(aux3).IdDocumento = pagoInfAux.Documentos(aux).IdDocumento Then
                                                    PagoList(ID2).Documentos(aux3).ImpSaldoAnt = CType(RowD("ImpSaldoAnt"), Double)
                                                    PagoList(ID2).Documentos(aux3).ImpSaldoInsoluto = CType(RowD("ImpSaldoInsoluto"), Double)
                                                    foundSomeDoctoRelacionado = True
                                                    Exit For
                                                End If
                                            Next
                                        End If


                                    ElseIf RowD("ID") = Me.ID AndAlso (RowD("IdDocumento") = pagoInfAux.Documentos(aux).IdDocumento) Then

                                        If CType(pagoInf.Documentos(aux).ImpPagado, Double) <> CType(pagoInfAux.Documentos(aux).ImpPagado, Double) Then
                                            ' Example: stored ImpPagado 100, edited 60,
                                            ' ImpSaldoInsoluto 400 gives a difference of 40 and a
                                            ' remaining balance of 440. A later row with
                                            ' ImpSaldoAnt 400 and ImpSaldoInsoluto 300 then
                                            ' becomes 440 and 340.
                                            ImporteDiferencia = CType(RowD("ImpPagado"), Double) - CType(pagoInfAux.Documentos(aux).ImpPagado, Double)

                                            RowD("ImpPagado") = pagoInfAux.Documentos(aux).ImpPagado
                                            RowD("ImpSaldoInsoluto") = CType(RowD("ImpSaldoInsoluto"), Double) + ImporteDiferencia

                                            For aux3 As Integer = 0 To PagoList(ID2).Documentos.Count - 1
                                                If PagoList(ID2).Documentos(aux3).IdDocumento = pagoInfAux.Documentos(aux).IdDocumento Then
                                                    PagoList(ID2).Documentos(aux3).ImpSaldoAnt = CType(RowD("ImpSaldoAnt"), Double)
                                                    PagoList(ID2).Documentos(aux3).ImpSaldoInsoluto = CType(RowD("ImpSaldoInsoluto"), Double)
                                                    foundSomeDoctoRelacionado = True

                                                    Exit For
                                                End If
                                            Next

                                        End If
                                    End If
                                Next

                            Next

                            ' Receives the original and edited payment together with the edited
                            ' complement's PagoList position and ID.
                            ActualizaCompDocRel(pagoInf, pagoInfAux, PagoComplementoIds.IndexOf(Me.ComplementoId), Me.ComplementoId)
                        Else
                            'Cuantos documentos fueron borrados?

                            Dim PagoOperacionList As New List(Of CLS_OperacionInfo)
                            ' Every document of the original with no same-ID document in the
                            ' edited payment is collected for removal.
                            Dim contieneElemento As Boolean = False

                            Dim pagoDocToRemove As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                            For Each pagoDoc In pagoInf.Documentos
                                For i2 As Integer = 0 To pagoInfAux.Documentos.Count - 1
                                    If pagoDoc.IdDocumento = pagoInfAux.Documentos(i2).IdDocumento Then
                                        contieneElemento = True
                                        Exit For
                                    Else
                                        contieneElemento = False
                                    End If
                                Next
                                If contieneElemento = False Then
                                    pagoDocToRemove.Add(pagoDoc)
                                End If
                            Next

                            Dim OperacionInfoList As New List(Of CLS_OperacionInfo)
                            ' Each removed document gives its paid amount back to its invoice
                            ' operation's balance.
                            For Each pagoDoc In pagoDocToRemove
                                'Regresa a la lista de operaciones automáticas

                                For Each pagoDoc2 In Me.DeletedOperacionList
                                    If pagoDoc.IdDocumento = pagoDoc2.UUID Then
                                        ' The paid amount is converted by Paridad for USD. An
                                        ' operation whose balance becomes positive is reopened and
                                        ' recorded in OperacionInfoList.
                                        pagoDoc2.TotalImporte += If(pagoDoc2.Moneda = "USD", CDbl(pagoDoc.ImpPagado) * CType(pagoDoc2.Paridad, Double), CDbl(pagoDoc.ImpPagado))
                                        PagoOperacionList.Add(pagoDoc2)
                                        If pagoDoc2.TotalImporte > Decimal.Zero Then
                                            Me.Auto_OperacionList.Add(pagoDoc2)
                                            OperacionInfoList.Add(pagoDoc2)
                                        End If
                                    End If
                                Next

                                For Each pagoDoc2 In Me.Auto_OperacionList
                                    ' The OperacionInfoList check keeps an operation just reopened
                                    ' in the loop above from being credited a second time.
                                    If pagoDoc.IdDocumento = pagoDoc2.UUID AndAlso Not OperacionInfoList.Contains(pagoDoc2) Then
                                        pagoDoc2.TotalImporte += If(pagoDoc2.Moneda = "USD", CDbl(pagoDoc.ImpPagado) * CType(pagoDoc2.Paridad, Double), CDbl(pagoDoc.ImpPagado))
                                        PagoOperacionList.Add(pagoDoc2)
                                    End If
                                Next

                            Next

                            ' Removing from DeletedOperacionList is deferred until after the loop
                            ' because changing a list inside For Each over it throws.
                            For Each OperacionInfo In OperacionInfoList
                                Me.DeletedOperacionList.Remove(OperacionInfo)
                            Next

                            Dim ID2 As Integer = Index
                            Dim ImportePagado = 0

                            Me.ID = Me.ComplementoId
                            Dim DocRelToRemove As New List(Of DataRow)
                            Dim DocRelToRemove2 As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)

                            ' For each removed document, later partial payments are renumbered and
                            ' their balances raised by the amount the edited complement no longer
                            ' pays.
                            For Each pagoDoc3 In pagoDocToRemove
                                Dim ImporteDiferencia2 As Double = 0
                                For Each RowD As DataRow In Me.DtDocRelacionados.Rows
                                    ID2 = PagoComplementoIds.IndexOf(CInt(RowD("ID")))
                                    ' ImporteDiferencia2 starts at zero for each document, so
                                    ' later rows get the amount only when they come after the
                                    ' edited row. Example: with 100 removed, a later row with
                                    ' NumParcialidad 3 and ImpSaldoAnt 400 becomes 2 and 500.
                                    If RowD("ID") > Me.ID AndAlso (RowD("IdDocumento") = pagoDoc3.IdDocumento) Then
                                        RowD("NumParcialidad") -= 1
                                        RowD("ImpSaldoAnt") = CType(RowD("ImpSaldoAnt"), Double) + ImporteDiferencia2
                                        RowD("ImpSaldoInsoluto") += CType(ImporteDiferencia2, Double)

                                        For aux3 As Integer = 0 To PagoList(ID2).Documentos.Count - 1
                                            If PagoList(ID2).Documentos(aux3).IdDocumento = pagoDoc3.IdDocumento Then
                                                PagoList(ID2).Documentos(aux3).NumParcialidad = CType(RowD("NumParcialidad"), Integer)
                                                PagoList(ID2).Documentos(aux3).ImpSaldoAnt = CType(RowD("ImpSaldoAnt"), Double)
                                                PagoList(ID2).Documentos(aux3).ImpSaldoInsoluto = CType(RowD("ImpSaldoInsoluto"), Double)
                                                Exit For
                                            End If
                                        Next
                                    ElseIf RowD("ID") = Me.ID AndAlso (RowD("IdDocumento") = pagoDoc3.IdDocumento) Then
                                        ' The removed document's paid amount is subtracted from
                                        ' the edited payment's Monto, and its row is marked for
                                        ' deletion.
                                        ImporteDiferencia2 = CType(RowD("ImpPagado"), Double)
                                        DocRelToRemove.Add(RowD)

                                        For aux3 As Integer = 0 To PagoList(ID2).Documentos.Count - 1
                                            If PagoList(ID2).Documentos(aux3).IdDocumento = pagoDoc3.IdDocumento Then
                                                PagoList(ID2).Monto -= ImporteDiferencia2
                                                DocRelToRemove2.Add(PagoList(ID2).Documentos(aux3))

                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next

                            Next

                            'Remueve documentos relacionados y pagos
                            For Each rowDr As DataRow In DocRelToRemove
                                ' Rows are deleted only after the enumeration because removing
                                ' DataTable rows while iterating them throws.
                                Me.DtDocRelacionados.Rows.Remove(rowDr)
                            Next

                            ' Same call as in the amount-edit branch, made after the rows and
                            ' payment totals are updated.
                            ActualizaCompDocRel(pagoInf, pagoInfAux, PagoComplementoIds.IndexOf(Me.ComplementoId), Me.ComplementoId)

                        End If

                    End If
                End If
            End If
        End If

' Reached at the normal end and from each rejected check. The wait form is closed only when it is
' showing, because the empty-grid path never opened it.
FinEdicion:
        GridControlComplementos.RefreshDataSource()
        If SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.CloseWaitForm()
        End If
    End Sub

End Class
