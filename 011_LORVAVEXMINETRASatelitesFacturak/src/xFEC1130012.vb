' Builds and stamps a customer payment made of several numbered complements, each holding a
' CLS_Pago and its related invoice documents. On load the payment passed in through InitialPag
' becomes complement 1. While any invoice in Auto_OperacionList still has a positive remaining
' TotalImporte, another complement is generated for the outstanding invoices. Every complement is
' kept in step in three places: PagoList (index = ID - 1), DtComplementos (one header row) and
' DtDocRelacionados (one row per document, keyed by ID), and the two tables are linked in a
' DataSet bound to the grid. Editing a complement recomputes paid amounts, invoice balances and
' the saldo and parcialidad values of later complements. Stamping checks the receptor data, builds
' the payment operation, stamps it, optionally posts the accounting policy, saves every payment
' and closes the form.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.PROCNASA.ExceptionsHandler
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.DataContracts
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Help
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Help
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.DataContracts.Complementos

Public Class xFEC1130012
    ''' <summary>
    ''' Single business-layer instance used at stamping time to build the payment operation, stamp
    ''' it, generate the policy, save the payments and link them to the stamped comprobante.
    ''' </summary>
    Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
    ''' <summary>
    ''' One CLS_Pago per complement, in the same order as the grid rows; code indexes it both by
    ''' focused row handle and by complement ID minus one, so those must stay aligned.
    ''' </summary>
    Dim PagoList As New List(Of CLS_Pago)
    ''' <summary>
    ''' Overwritten by the branch help with the branch whose id the help leaves in the control's
    ''' Tag.
    ''' </summary>
    Dim SucursalInfo As New CLS_SurcursalInfo
    Dim SucursalBAL As New CLS_SucursalBAL
    ''' <summary>
    ''' Filled at load from GetSucursales; only its first entry is used, as the fallback for any
    ''' missing postcode, name or id of PF_SucursalInfo.
    ''' </summary>
    Dim SucursalesInfo As New List(Of CLS_SurcursalInfo)
    ''' <summary>
    ''' Checked-row selection over an invoice grid; GetOperations reads it without a Nothing check,
    ''' while ComprobarSaldo treats Nothing or an empty selection as nothing to check.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    Dim TempGridCheckMarksSelectionComplemento As GridCheckMarksSelection
    Dim Campos As String = String.Empty
    Dim CamposSimples As String = String.Empty
    ''' <summary>
    ''' When not blank, wrapped in parentheses and placed in front of the restriction built by
    ''' CargarAyuda.
    ''' </summary>
    Protected PredefinedFilter As String = ""
    ''' <summary>
    ''' Master table: one row per complement, columns defined by CargarTablaComplementos and filled
    ''' by position in InsertarComplemento.
    ''' </summary>
    Public DtComplementos As New DataTable
    ''' <summary>
    ''' Detail table: one row per related document, the ID column holding the owning complement's
    ''' ID.
    ''' </summary>
    Public DtDocRelacionados As New DataTable
    ''' <summary>Pago que contiene la información adicional a los complementos</summary>
    Public OperacionPago As CLS_OperacionInfo

    ''' <summary>
    ''' Operations whose receptor data is used when stamping; InsertarSegundoComplemento assigns
    ''' Auto_OperacionList to it, so both names then refer to the same list and edits through one
    ''' show in the other.
    ''' </summary>
    Public OperacionList As List(Of CLS_OperacionInfo)
    ''' <summary>
    ''' Kept parallel to PagoList; element 0 is read at stamping time as a comma-separated pair, the
    ''' residence value then the tax registration number.
    ''' </summary>
    Public PagoInfoExtra As New List(Of String)
    ''' <summary>
    ''' Passed to GenerarPagoMulti and then stored in PagoInfoExtra for the complement being added
    ''' or updated.
    ''' </summary>
    Private Extra As String = String.Empty
    ''' <summary>
    ''' Zero until setDoctoRel first attaches the two tables to ds; after that it stays non-zero so
    ''' the tables and relation are added once only.
    ''' </summary>
    Private Contador As Integer = 0
    ''' <summary>
    ''' Holds both tables plus the "Doc" relation on ID, so the grid bound to the "Compl" table can
    ''' reach each complement's document rows.
    ''' </summary>
    Private ds As New DataSet("Comp")
    ''' <summary>
    ''' ID of the complement being edited or generated; converted from the grid's string ID column.
    ''' </summary>
    Private ComplementoId As Integer
    ''' <summary>
    ''' Payment supplied before the form loads; Load turns it into complement 1 and then sets it to
    ''' Nothing, which ActualizaComplementos uses to tell its first call from later ones.
    ''' </summary>
    Public InitialPag As New CLS_Pago
    ''' <summary>
    ''' Invoices that still carry balance; each TotalImporte is the remaining amount in local
    ''' currency (USD payments are multiplied by Paridad before being subtracted).
    ''' </summary>
    Public Auto_OperacionList As New List(Of CLS_OperacionInfo)
    ''' <summary>
    ''' Invoices whose remaining TotalImporte reached zero or less; edits that lower a paid amount
    ''' can move an invoice back to Auto_OperacionList.
    ''' </summary>
    Dim DeletedOperacionList As New List(Of CLS_OperacionInfo)
    ''' <summary>
    ''' Branch used as place of issue; when Nothing the field is hidden and stamping takes the
    ''' postcode from the first operation's ExpedidoEn instead.
    ''' </summary>
    Public PF_SucursalInfo As CLS_SurcursalInfo = Nothing
    ''' <summary>
    ''' Current complement ID; ActualizaComplementos fills the row with this ID, and
    ''' ActualizaOperacionList starts its scan of PagoList at index ID - 1.
    ''' </summary>
    Private ID As Integer = 0
    ''' <summary>
    ''' Branch id chosen on screen; whenever it differs from PF_SucursalInfo.Id, the branch is
    ''' reloaded before editing or stamping.
    ''' </summary>
    Public SucursalIDAux As String = ""
    ''' <summary>
    ''' True while complements are generated automatically during load; afterwards False, which
    ''' changes how ID is chosen in ActualizaOperacionList, ActualizaComplementos and
    ''' InsertarSegundoComplemento.
    ''' </summary>
    Private Auto As Boolean = True

    ''' <summary>
    ''' The order matters: both tables need their columns before the first complement row is
    ''' inserted, and that row must exist with ID 1 before its documents and header fields are
    ''' written.
    ''' </summary>
    Private Sub xFEC1130012_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bEnableEvents serves as a re-entrancy guard shared by every handler on the form; the
        ' Finally block always turns it back on.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            bEnableEvents = True
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")
            Dim ComplementoBal As New CLS_RecepcionPagosBAL
            ' Columns are created here, once per form instance; InsertarComplemento then adds the
            ' row for complement 1.
            CargarTablaComplementos()
            CargarTablaDocRel()
            InsertarComplemento()

            'para la poliza
            PagoList.Add(InitialPag)
            ' PagoInfoExtra gets an entry at the same index as the payment just added, keeping the
            ' two lists parallel.
            PagoInfoExtra.Add(Extra)

            ' IdRel 1 matches the ID given to the first complement row (previous ID 0, plus 1), so
            ' these documents attach to complement 1.
            setDoctoRel(InitialPag, 1)
            ' InitialPag is still set, so ActualizaComplementos forces ID to 1 and copies the
            ' payment header into that row.
            ActualizaComplementos(InitialPag)
            GridControlComplementos.RefreshDataSource()
            ' From here on ActualizaComplementos no longer forces ID to 1 and instead depends on
            ' the focused row or the Auto flag.
            InitialPag = Nothing

            ' Auto is still True, so ID stays 1 and the scan starts at PagoList(0). Example: a
            ' local-currency invoice with TotalImporte 1000 paid 1000 drops to 0 and moves to
            ' DeletedOperacionList; a USD invoice with Paridad 20 and 30 paid loses 600.
            Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList)
            Dim Otra As Integer = 0
            ' Without a branch the place-of-issue item is hidden and the edit gets the text "-",
            ' so the non-empty check in the stamp handler still passes.
            If PF_SucursalInfo Is Nothing Then
                Me.LayoutControlItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                LugarExpedicionButtonEdit.Enabled = False
                LugarExpedicionButtonEdit.Text = "-"
            Else
                ' Every missing piece of the supplied branch is taken from the first configured
                ' branch, one field at a time.
                SucursalesInfo = SucursalBAL.GetSucursales
                If IsNothing(SucursalesInfo) Then
                    Throw New Exception("No se encuentran sucursales configuradas.")
                Else
                    LugarExpedicionButtonEdit.Text = PF_SucursalInfo.Nombre
                    SucursalIDAux = PF_SucursalInfo.Id

                    ' If the supplied branch has no name, the first configured branch's name is
                    ' shown instead.
                    If String.IsNullOrEmpty(LugarExpedicionButtonEdit.Text) Then
                        LugarExpedicionButtonEdit.Text = SucursalesInfo.Item(0).Nombre
                    End If

                    If String.IsNullOrEmpty(PF_SucursalInfo.CodigoPostal) Then PF_SucursalInfo.CodigoPostal = SucursalesInfo.Item(0).CodigoPostal
                    If String.IsNullOrEmpty(PF_SucursalInfo.Nombre) Then PF_SucursalInfo.Nombre = SucursalesInfo.Item(0).Nombre
                    If PF_SucursalInfo.Id <= 0 Then PF_SucursalInfo.Id = SucursalesInfo.Item(0).Id
                    If String.IsNullOrEmpty(SucursalIDAux) Then SucursalIDAux = SucursalesInfo.Item(0).Id
                End If

            End If
            ' Another complement is generated only when at least one invoice still has a positive
            ' remaining TotalImporte after complement 1.
            If CompruebaFacturasSaldo(Auto_OperacionList) Then
                While CompruebaFacturasSaldo(Auto_OperacionList)
                    bEnableEvents = True
                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")
                    ' A new empty row must exist before InsertarSegundoComplemento runs. With Auto
                    ' True, that method takes ID from the grid's row count: one row plus this
                    ' insert gives ID 2, PagoList holds one item, so a new payment is appended.
                    InsertarComplemento()
                    InsertarSegundoComplemento()
                    bEnableEvents = False
                    Otra = 1
                    If Otra = 1 Then Exit While
                End While
                ' Later calls now treat IDs as chosen by the user rather than generated.
                Auto = False
            End If


            FormNameBarStaticItem.Caption = Me.Name
            UserNameBarStaticItem.Caption = [GLOBAL].CONFIG.Username
        Catch EX As Exception
            MessageBox.Show(String.Format("xFEC1130010_Load: {0}", EX.Message))
        Finally
            bEnableEvents = True
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

    ''' <summary>
    ''' Edits the focused complement. It finds the invoice operation for the complement's first
    ''' document, lets GenerarPagoMulti build the new payment, then either re-prices documents one
    ''' by one (same document count) or removes dropped documents (different count). Invoice
    ''' balances, later complements' saldos and parcialidades, and the grid are updated to match.
    ''' </summary>
    Private Sub BarButtonItemModificar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemModificar.ItemClick
        Dim PagoOriginal As New CLS_Pago
        ' The focused row handle is used directly as the PagoList index, which depends on grid
        ' order matching PagoList order.
        Dim rw As Integer = GridViewComplementos.FocusedRowHandle
        Dim Sucur As CLS_SurcursalInfo
        Dim PagoNuevo As New CLS_Pago
        ' Set when the edited complement's row is reached, then added to the saldos of later
        ' complements' rows for the same invoice; declared here so its value carries across rows.
        Dim Dif As Double

        If GridViewComplementos.RowCount > 0 Then
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormDescription("Abriendo edición del pago...")
            Dim Genpag As New CLS_RecepcionPagos
            Genpag.SplashScreenManager1 = SplashScreenManager1
            Genpag.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
            If rw >= 0 Then
                ' The grid ID column holds strings; assigning to the Integer field converts the
                ' value implicitly.
                ComplementoId = GridViewComplementos.GetRowCellValue(rw, "ID").ToString
                ' PagoOriginal stays Nothing when PagoList has no entry for this row; then no
                ' update below runs, only the grid refresh.
                If PagoList.Count > 0 Then
                    If PagoList.Count > rw Then
                        PagoOriginal = (PagoList.Item(rw))
                    Else
                        PagoOriginal = Nothing
                    End If
                Else
                    PagoOriginal = Nothing
                End If
                Dim Operacion As New List(Of CLS_OperacionInfo)

                ' Only the first document's UUID picks the invoice operation. Settled invoices are
                ' searched first so a fully paid invoice can still be edited; the active list is
                ' the fallback.
                For Each i As CLS_OperacionInfo In DeletedOperacionList
                    If PagoOriginal IsNot Nothing AndAlso PagoOriginal.Documentos.Item(0).IdDocumento = i.UUID Then
                        Operacion.Add(i)
                        Exit For
                    End If
                Next
                If Operacion Is Nothing Or Operacion.Count = 0 Then
                    For Each i As CLS_OperacionInfo In Auto_OperacionList
                        If PagoOriginal IsNot Nothing AndAlso PagoOriginal.Documentos.Item(0).IdDocumento = i.UUID Then
                            Operacion.Add(i)
                            Exit For
                        End If
                    Next
                End If

                ' The branch is reloaded only when the user picked another id through the help; a
                ' failed lookup keeps the current branch.
                Sucur = New CLS_SurcursalInfo
                If Not PF_SucursalInfo Is Nothing Then
                    If SucursalIDAux.Trim <> PF_SucursalInfo.Id.ToString.Trim Then
                        Sucur = SucursalBAL.GetSucursal(SucursalIDAux)
                        If Not IsNothing(Sucur) Then
                            PF_SucursalInfo = Sucur
                        End If
                    End If

                End If
                Dim PagoNuevoLista As New List(Of CLS_OperacionInfo)
                ' GenerarPagoMulti receives the matched operation, the current payment, all
                ' payments and the branch; its result replaces this complement only when it is not
                ' Nothing.
                PagoNuevo = Genpag.GenerarPagoMulti(Operacion, PagoOriginal, PagoList, Extra, "", True, PF_SucursalInfo)
                ' The branch may have changed in that call, so the shown name and SucursalIDAux
                ' are refreshed from it.
                If Not PF_SucursalInfo Is Nothing Then
                    LugarExpedicionButtonEdit.Text = PF_SucursalInfo.Nombre
                    SucursalIDAux = PF_SucursalInfo.Id
                End If
                If Not PagoOriginal Is Nothing Then
                    If Not PagoNuevo Is Nothing Then
                        ' With equal counts, documents are compared pairwise by position j, so
                        ' original and new lists must keep the same order.
                        If PagoOriginal.Documentos.Count = PagoNuevo.Documentos.Count Then
                            'Pago original y nuevo, tienen el mismo numero de documentos

                            Dim Operacion2 As New List(Of CLS_OperacionInfo)
                            ' For an invoice already settled, any increase in ImpPagado is
                            ' refused; the jump to Salir skips all updates but still refreshes the
                            ' grid and closes the wait form.
                            For Each i As CLS_OperacionInfo In DeletedOperacionList
                                For j As Integer = 0 To PagoNuevo.Documentos.Count - 1
                                    If PagoOriginal.Documentos.Item(j).IdDocumento = i.UUID Then
                                        If CDbl(PagoNuevo.Documentos.Item(j).ImpPagado) > CDbl(PagoOriginal.Documentos.Item(j).ImpPagado) Then
                                            MessageBox.Show("La factura [" & i.UUID & "] se encuentra saldada y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            GoTo Salir
                                        End If
                                        Operacion2.Add(i)
                                    End If
                                Next
                            Next
                            ' For an active invoice, an increase is allowed only up to its
                            ' remaining balance. Example: original 100, new 150 in USD at Paridad
                            ' 18 gives 50 × 18 = 900, refused if TotalImporte is 800.
                            For Each i As CLS_OperacionInfo In Auto_OperacionList
                                For j As Integer = 0 To PagoNuevo.Documentos.Count - 1
                                    If PagoOriginal.Documentos.Item(j).IdDocumento = i.UUID Then
                                        Dim DifSaldo As Double = 0
                                        DifSaldo = If(CDbl(PagoOriginal.Documentos.Item(j).ImpPagado) < CDbl(PagoNuevo.Documentos.Item(j).ImpPagado), PagoNuevo.Documentos.Item(j).ImpPagado - PagoOriginal.Documentos.Item(j).ImpPagado, PagoOriginal.Documentos.Item(j).ImpPagado - PagoNuevo.Documentos.Item(j).ImpPagado)
                                        If CDbl(PagoOriginal.Documentos.Item(j).ImpPagado) < CDbl(PagoNuevo.Documentos.Item(j).ImpPagado) Then
                                            If If(i.Moneda = "USD", DifSaldo * i.Paridad, DifSaldo) > i.TotalImporte Then
                                                MessageBox.Show("La factura [" & i.UUID & "] sobrepasa su saldo y no se puede incrementar el ImpPagado en este complemento", "Comprobante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                GoTo Salir
                                            End If
                                        End If
                                        Operacion2.Add(i)
                                    End If
                                Next
                            Next

                            ' This local Contador starts at the edited row's index and tracks
                            ' which PagoList entry each later document row belongs to.
                            Dim Contador As Integer = rw
                            ID = ComplementoId
                            ' Each matched invoice gets back the decrease in its paid amount, or
                            ' loses the increase, converted by Paridad for USD. Example:
                            ' local-currency payment lowered from 500 to 300 adds 200 to
                            ' TotalImporte.
                            For i = 0 To Operacion2.Count - 1
                                For j = 0 To PagoNuevo.Documentos.Count - 1
                                    If PagoOriginal.Documentos.Item(j).IdDocumento = PagoNuevo.Documentos.Item(j).IdDocumento Then
                                        If Operacion2.Item(i).UUID = PagoNuevo.Documentos.Item(j).IdDocumento Then
                                            Dim Sumar As Boolean
                                            If Not Operacion2.Item(i).TotalImporte <= 0 = 0 Then
                                                Sumar = True
                                            Else
                                                Sumar = False
                                            End If
                                            If Sumar Then
                                                Operacion2(i).TotalImporte += If(Operacion2(i).Moneda = "USD", (PagoOriginal.Documentos.Item(j).ImpPagado - PagoNuevo.Documentos.Item(j).ImpPagado) * Operacion2(i).Paridad, (PagoOriginal.Documentos.Item(j).ImpPagado - PagoNuevo.Documentos.Item(j).ImpPagado))
                                            Else
                                                If CDbl(PagoOriginal.Documentos.Item(j).ImpPagado) > CDbl(PagoNuevo.Documentos.Item(j).ImpPagado) Then
                                                    Operacion2(i).TotalImporte += If(Operacion2(i).Moneda = "USD", (PagoOriginal.Documentos.Item(j).ImpPagado - PagoNuevo.Documentos.Item(j).ImpPagado) * Operacion2(i).Paridad, (PagoOriginal.Documentos.Item(j).ImpPagado - PagoNuevo.Documentos.Item(j).ImpPagado))
                                                Else
                                                    Operacion2(i).TotalImporte -= If(Operacion2(i).Moneda = "USD", (PagoNuevo.Documentos.Item(j).ImpPagado - PagoOriginal.Documentos.Item(j).ImpPagado) * Operacion2(i).Paridad, (PagoNuevo.Documentos.Item(j).ImpPagado - PagoOriginal.Documentos.Item(j).ImpPagado))
                                                End If
                                            End If
                                            ' Depending on the result, the invoice is moved
                                            ' between Auto_OperacionList and DeletedOperacionList,
                                            ' so later edits search the right list.
                                            If Sumar AndAlso Operacion2.Item(i).TotalImporte > 0 Then
                                                Auto_OperacionList.Add(Operacion2.Item(i))
                                                DeletedOperacionList.Remove(Operacion2.Item(i))
                                            Else
                                                If Not Sumar Then
                                                    If Not Operacion2.Item(i).TotalImporte <= 0 = 0 Then
                                                        DeletedOperacionList.Add(Operacion2.Item(i))
                                                        Auto_OperacionList.Remove(Operacion2.Item(i))
                                                    End If
                                                End If

                                            End If

                                        End If
                                    End If
                                Next
                            Next

                            Dim Saldo As Boolean = False
                            Dim IdAnterior As Integer = 0

                            ' The row of the edited complement gets the new ImpPagado, and Dif
                            ' becomes old minus new; later complements' rows for the same invoice
                            ' get that Dif added to both saldos. Example: invoice 1000, complement
                            ' 1 pays 400 and is edited to 300: Dif 100, insoluto 600→700;
                            ' complement 2's SaldoAnt 600→700 and insoluto 0→100.
                            For i As Integer = 0 To PagoNuevo.Documentos.Count - 1
                                Contador = rw
                                IdAnterior = 0
                                For Each Dr As DataRow In DtDocRelacionados.Rows
                                    ' Once past the edited complement, each change of ID moves
                                    ' Contador to the next PagoList entry; this relies on document
                                    ' rows being grouped by ID in ascending order.
                                    If IdAnterior > 0 Then
                                        If IdAnterior <> CInt(Dr.Item("ID")) Then
                                            Contador += 1
                                            IdAnterior = Dr.Item("ID")
                                        End If
                                    End If
                                    ' The ID and amount columns were created without a type, so
                                    ' they hold strings; these comparisons and sums rely on
                                    ' implicit conversion.
                                    If Dr.Item("ID") > Me.ID Then

                                        If Dr.Item("IdDocumento") = PagoNuevo.Documentos.Item(i).IdDocumento Then

                                            If Not CDbl(PagoOriginal.Documentos.Item(i).ImpPagado) = CDbl(PagoNuevo.Documentos.Item(i).ImpPagado) Then

                                                Dr.Item("ImpSaldoAnt") = CDbl(Dr.Item("ImpSaldoAnt")) + Dif
                                                Dr.Item("ImpSaldoInsoluto") = CDbl(Dr.Item("ImpSaldoInsoluto")) + Dif
                                                For k As Integer = 0 To PagoList.Item(Contador).Documentos.Count - 1
                                                    If PagoList.Item(Contador).Documentos.Item(k).IdDocumento = PagoNuevo.Documentos.Item(i).IdDocumento Then
                                                        PagoList.Item(Contador).Documentos.Item(k).ImpSaldoAnt = CDbl(Dr.Item("ImpSaldoAnt"))
                                                        PagoList.Item(Contador).Documentos.Item(k).ImpSaldoInsoluto = CDbl(Dr.Item("ImpSaldoInsoluto"))
                                                        Saldo = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Else
                                        If Dr.Item("ID") = Me.ID Then

                                            If Dr.Item("IdDocumento") = PagoNuevo.Documentos.Item(i).IdDocumento Then

                                                If Not CDbl(PagoOriginal.Documentos.Item(i).ImpPagado) = CDbl(PagoNuevo.Documentos.Item(i).ImpPagado) Then

                                                    IdAnterior = Dr.Item("ID")
                                                    Dif = CDbl(Dr.Item("ImpPagado")) - CDbl(PagoNuevo.Documentos.Item(i).ImpPagado)

                                                    Dr.Item("ImpPagado") = PagoNuevo.Documentos.Item(i).ImpPagado
                                                    Dr.Item("ImpSaldoInsoluto") = CDbl(Dr.Item("ImpSaldoInsoluto")) + Dif
                                                    For k As Integer = 0 To PagoList.Item(Contador).Documentos.Count - 1
                                                        If PagoList.Item(Contador).Documentos.Item(k).IdDocumento = PagoNuevo.Documentos.Item(i).IdDocumento Then
                                                            PagoList.Item(Contador).Documentos.Item(k).ImpSaldoAnt = CDbl(Dr.Item("ImpSaldoAnt"))
                                                            PagoList.Item(Contador).Documentos.Item(k).ImpSaldoInsoluto = CDbl(Dr.Item("ImpSaldoInsoluto"))
                                                            Saldo = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If

                                Next
                            Next
                            ' Copies the new payment into PagoList at the edited index, adds rows
                            ' for any new documents and rewrites the complement's header row.
                            ActualizaCompDocRel(PagoOriginal, PagoNuevo, rw, ComplementoId)

                        Else

                            ' Different counts: the documents present in the original but missing
                            ' from the new payment are treated as removed.
                            Dim NewOper As New List(Of CLS_OperacionInfo)
                            Dim Existe As Boolean = False
                            Dim DocumentsToDelete As New List(Of CLS_DoctoRelacionado)
                            ' For each original document, Existe ends True only when the inner
                            ' loop finds the same IdDocumento and exits early.
                            For Each a As CLS_DoctoRelacionado In PagoOriginal.Documentos
                                For i As Integer = 0 To PagoNuevo.Documentos.Count - 1
                                    If a.IdDocumento = PagoNuevo.Documentos.Item(i).IdDocumento Then
                                        Existe = True
                                        Exit For
                                    Else
                                        Existe = False
                                    End If
                                Next
                                If Not Existe Then
                                    DocumentsToDelete.Add(a)
                                End If
                            Next

                            Dim Operacion2 As New List(Of CLS_OperacionInfo)
                            ' The paid amount of each removed document is returned to its invoice,
                            ' converted by Paridad for USD. A settled invoice that regains balance
                            ' goes back to the active list, and PagoNuevoLista keeps the second
                            ' loop from crediting it twice.
                            For Each i As CLS_DoctoRelacionado In DocumentsToDelete
                                For Each j As CLS_OperacionInfo In DeletedOperacionList
                                    If i.IdDocumento = j.UUID Then
                                        j.TotalImporte += If(j.Moneda = "USD", i.ImpPagado * j.Paridad, CDbl(i.ImpPagado))
                                        NewOper.Add(j)
                                        If j.TotalImporte > 0 Then
                                            Auto_OperacionList.Add(j)
                                            PagoNuevoLista.Add(j)
                                        End If
                                    End If
                                Next
                                For Each j As CLS_OperacionInfo In Auto_OperacionList
                                    If i.IdDocumento = j.UUID AndAlso Not PagoNuevoLista.Contains(j) Then
                                        j.TotalImporte += If(j.Moneda = "USD", i.ImpPagado * j.Paridad, CDbl(i.ImpPagado))
                                        NewOper.Add(j)
                                    End If
                                Next
                            Next
                            ' Removal from DeletedOperacionList happens after the loops, because
                            ' removing from a List during For Each over it raises an exception.
                            For Each a As CLS_OperacionInfo In PagoNuevoLista
                                DeletedOperacionList.Remove(a)
                            Next

                            Dim Contador As Integer = rw
                            ID = ComplementoId
                            Dim DocsToDelete As New List(Of DataRow)
                            Dim DocRelnas As New List(Of CLS_DoctoRelacionado)
                            Dim Dif2 As Double
                            ' For each removed document, its row in the edited complement is
                            ' queued for deletion and its ImpPagado becomes Dif2, which is also
                            ' taken off that complement's Monto. Later complements for the same
                            ' invoice then lose one parcialidad and gain Dif2 in both saldos.
                            ' Example: removing 250 turns parcialidad 2 into 1 and SaldoAnt 500
                            ' into 750.
                            For Each i As CLS_DoctoRelacionado In DocumentsToDelete
                                Dif2 = 0
                                For Each Dr As DataRow In DtDocRelacionados.Rows
                                    If Dr.Item("ID") > Me.ID Then
                                        If Dr.Item("IdDocumento") = i.IdDocumento Then
                                            Dr.Item("NumParcialidad") -= 1
                                            Dr.Item("ImpSaldoAnt") = CDbl(Dr.Item("ImpSaldoAnt")) + Dif2
                                            Dr.Item("ImpSaldoInsoluto") += Dif2
                                            ' Later complements are located in PagoList by their
                                            ' ID minus one, so IDs must be consecutive from 1.
                                            For k As Integer = 0 To PagoList.Item(Dr.Item("ID") - 1).Documentos.Count
                                                If PagoList.Item(Dr.Item("ID") - 1).Documentos.Item(k).IdDocumento = i.IdDocumento Then
                                                    PagoList.Item(Dr.Item("ID") - 1).Documentos.Item(k).NumParcialidad = CInt(Dr.Item("NumParcialidad"))
                                                    PagoList.Item(Dr.Item("ID") - 1).Documentos.Item(k).ImpSaldoAnt = CDbl(Dr.Item("ImpSaldoAnt"))
                                                    PagoList.Item(Dr.Item("ID") - 1).Documentos.Item(k).ImpSaldoInsoluto = CDbl(Dr.Item("ImpSaldoInsoluto"))
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Else
                                        If Dr.Item("ID") = Me.ID Then
                                            If Dr.Item("IdDocumento") = i.IdDocumento Then
                                                Dif2 = Dr.Item("ImpPagado")
                                                DocsToDelete.Add(Dr)
                                                For k As Integer = 0 To PagoList.Item(Me.ID - 1).Documentos.Count
                                                    If PagoList.Item(Me.ID - 1).Documentos.Item(k).IdDocumento = i.IdDocumento Then
                                                        PagoList.Item(Me.ID - 1).Monto -= Dif2
                                                        DocRelnas.Add(PagoList.Item(Me.ID - 1).Documentos.Item(k))
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                Next
                            Next

                            ' Rows are removed only after enumeration, since removing DataRows
                            ' while iterating the Rows collection is not allowed.
                            For Each i As DataRow In DocsToDelete
                                DtDocRelacionados.Rows.Remove(i)
                            Next

                            ' Applies the new payment to the edited PagoList entry and refreshes
                            ' the related-document rows and header row.
                            ActualizaCompDocRel(PagoOriginal, PagoNuevo, rw, ComplementoId)
                        End If
                    End If
                End If
' Jump target for a refused increase; every path then refreshes the grid and closes the wait form.
Salir:
            End If
        End If
        GridControlComplementos.RefreshDataSource()
        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()


    End Sub

    ''' <summary>Evento Click del Botón Timbrar Pago</summary>
    ''' <remarks></remarks>
    Private Sub BarButtonItemTimbrar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemTimbrar.ItemClick

        ' Exit Sub inside the Try still runs the Finally, which restores bEnableEvents, so the
        ' early validation exits leave the form usable.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try

            'Validación Lugar de expedición
            If String.IsNullOrEmpty(Me.LugarExpedicionButtonEdit.Text) Then
                MessageBox.Show("El campo Expedido En es obligatorio.", "Timbrar Pago", MessageBoxButtons.OK)
                Me.LugarExpedicionButtonEdit.Focus()
                Exit Sub
            End If

            'Validación RFC
            If String.IsNullOrEmpty(CType(Me.TextEditRFC.EditValue, String)) Then
                MessageBox.Show("Sin RFC Receptor, favor de  capturar", "Timbrar Pago", MessageBoxButtons.OK)
                Exit Sub
            End If

            'Validación RazonSocial
            If String.IsNullOrEmpty(CType(Me.TextEditRazon.EditValue, String)) Then
                MessageBox.Show("Sin Razón Social, favor de  capturar", "Timbrar Pago", MessageBoxButtons.OK)
                Exit Sub
            End If

            'Obtenemos el saldo insoluto del segundo complemento
            Dim saldoInsolutoPago As Decimal = 0
            ' The amount column holds strings, hence the convert in the filter; only the first
            ' matching row is read. Example: a parcialidad-2 row with insoluto "150.5" blocks
            ' stamping.
            Dim rows() As DataRow = DtDocRelacionados.Select(String.Format("NumParcialidad = {0} and convert(ImpSaldoInsoluto,System.Double) > {1}", 2, 0))
            If rows.Length > 0 Then
                saldoInsolutoPago = CDec(rows(0)("ImpSaldoInsoluto"))
            End If
            ' Stamping continues only when no parcialidad-2 document still carries balance.
            If saldoInsolutoPago > 0 Then
                MessageBox.Show("El saldo insoluto del complemento 2 debe ser Cero", "Timbrar Pago", MessageBoxButtons.OK)
            Else
                Dim SerieBal As New CLS_SerieBAL
                Dim OperacionBal As New CLS_OperacionBAL
                Dim ComprobanteBal As New CLS_ComprobanteBAL
                Dim ExpedidoEn As String

                If DtComplementos.Rows.Count > 0 Then

                    'Validamos que existan facturas relacionadas
                    If DtDocRelacionados.Rows.Count > 0 Then

                        If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()


                        'PagoList, info de complementos
                        'PagoInfoExtra Info extra del pago
                        'PagoInfoExtra(0) formato 1 Código postal o Código país Pais Emite, contiene los datos de residencia fiscal, estos se guardarán en la primer operación que se encuentre en la OperacionList
                        'ExpedidoEn código postal del lugar de expedición del pago, este se guardará en la OperacionPago

                        If PagoInfoExtra(0).ToString.Contains(",") = False Then
                            ' Replacing a value without a comma by "," makes Split return two
                            ' empty strings, so indexes 0 and 1 below always exist.
                            PagoInfoExtra(0) = ","
                        End If

                        Dim arrResidenciaFiscal = PagoInfoExtra(0).Split(",")


                        ' When no operations were supplied, they are rebuilt from every document
                        ' of every payment (UUID to comprobante, series to operation); documents
                        ' that cannot be resolved are skipped.
                        If OperacionList Is Nothing OrElse OperacionList.Count <= 0 Then
                            If OperacionList Is Nothing Then OperacionList = New List(Of CLS_OperacionInfo)
                            For Each a As CLS_Pago In PagoList
                                For Each b As CLS_DoctoRelacionado In a.Documentos
                                    Dim OperacionInfo As New CLS_OperacionInfo
                                    Dim SerieInfo As New CLS_SerieInfo
                                    Dim ComprobanteInfo As New CLS_ComprobanteInfo
                                    ComprobanteInfo = ComprobanteBal.GetComprobanteByUUID(b.IdDocumento)
                                    SerieInfo = SerieBal.GetSeriesBySerie(b.Serie)
                                    OperacionInfo = If(ComprobanteInfo Is Nothing OrElse SerieInfo Is Nothing, Nothing, OperacionBal.GetOperacion(SerieInfo, ComprobanteInfo.OperationId))
                                    If OperacionInfo IsNot Nothing Then OperacionList.Add(OperacionInfo)
                                Next
                            Next
                        End If


                        ' Receptor values edited on screen are written into the first operation
                        ' only, which supplies the receptor for the payment operation.
                        OperacionList(0).Receptor.Rfc = CType(Me.TextEditRFC.EditValue, String)
                        OperacionList(0).Receptor.RazonSocial = CType(Me.TextEditRazon.EditValue, String)
                        Dim IdClienteAux As Integer = OperacionList(0).IDCliente
                        OperacionList(0).Receptor.NombreComercial = CType(Me.TextEditNombre.EditValue, String)


                        ' The residence data from PagoInfoExtra fills only values the first
                        ' operation does not already have.
                        If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
                            OperacionList(0).ResidenciaFiscal = If(arrResidenciaFiscal(0) IsNot Nothing, arrResidenciaFiscal(0), String.Empty)
                        End If
                        If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
                            OperacionList(0).NumRegIdTrib = If(arrResidenciaFiscal(1) IsNot Nothing, arrResidenciaFiscal(1), String.Empty)
                        End If

                        ' With a branch the postcode of the (possibly reloaded) branch is used as
                        ' place of issue; without one, the first operation's ExpedidoEn postcode
                        ' is used.
                        Dim Sucur As New CLS_SurcursalInfo
                        If Not PF_SucursalInfo Is Nothing Then
                            If SucursalIDAux.Trim <> PF_SucursalInfo.Id.ToString.Trim Then
                                Sucur = SucursalBAL.GetSucursal(SucursalIDAux)
                                If Not IsNothing(Sucur) Then
                                    PF_SucursalInfo = Sucur
                                End If
                            End If

                            ExpedidoEn = PF_SucursalInfo.CodigoPostal
                        Else
                            ExpedidoEn = OperacionList.Item(0).ExpedidoEn.CodigoPostal
                        End If

                        ' The remaining arguments are passed as empty strings and Nothing.
                        OperacionPago = RecepcionPagosBAL.CreateOperacionPago(ExpedidoEn, OperacionList.Item(0).Receptor.Rfc, OperacionList.Item(0).Receptor.RazonSocial, OperacionList.Item(0).ResidenciaFiscal, OperacionList.Item(0).NumRegIdTrib, "", "", Nothing, "")
                        If IdClienteAux > 0 Then
                            OperacionPago.IDCliente = IdClienteAux
                        End If
                        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                        ' All complements in PagoList are converted to payment nodes and stamped
                        ' together; a Nothing result throws, is shown by the Catch, and the form
                        ' stays open.
                        Dim ComprobantePago As CLS_ComprobanteInfo = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago(PagoList), Nothing, Nothing)
                        If ComprobantePago Is Nothing Then Throw New Exception("No fue posible timbrar el pago.")
                        ' The accounting policy is generated here only when the general
                        ' configuration's process setting is zero; otherwise cxcFolioPoliza keeps
                        ' its current value.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                            SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                            OperacionPago.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPagoMulti(PagoList, False, IdClienteAux, Nothing, Date.MinValue)
                        End If
                        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        ' The first payment is linked to the Id set by CreateOperacionPago before
                        ' saving; the stamped comprobante's operation ids replace OperacionPago's
                        ' ids afterwards.
                        PagoList.Item(0).OperacionId = OperacionPago.Id
                        RecepcionPagosBAL.SaveMulti(PagoList)
                        Dim Oper As New CLS_OperacionBAL
                        OperacionPago.Id = ComprobantePago.OperationId
                        OperacionPago.BookId = ComprobantePago.OperationBookId
                        Oper.Save(OperacionPago)

                        If Not ComprobantePago Is Nothing Then
                            ' Every saved payment is linked to the stamped comprobante, its book
                            ' and the payment operation.
                            For Each a In PagoList
                                RecepcionPagosBAL.UpdatePagoGen(a.Id, ComprobantePago.Id, ComprobantePago.ComprobanteBookId, OperacionPago.Id)
                            Next
                        End If

                        Dim msgComprobante As String = IIf(OperacionPago IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", OperacionPago.FolioSerie, OperacionPago.FolioNumber), "")
                        MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", OperacionPago.cxcFolioPoliza, msgComprobante), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        Cursor = Cursors.Default
                        bEnableEvents = True
                        ' Events are enabled and the wait form closed before the form closes on
                        ' success.
                        Me.Close()
                    Else
                        MessageBox.Show("Cada complemento debe tener almenos una factura relacionada", "Complemento", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    MessageBox.Show("El pago debe tener almenos un complemento", "Pago", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

#Region "Lugar de Expedición"
    Private Sub ExpedidoEnTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles LugarExpedicionButtonEdit.DoubleClick
        Try
            ' Double-click and the edit's button both open the same branch help.
            PerformHelpSucursal(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnTextEdit_DoubleClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ExpedidoEnButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles LugarExpedicionButtonEdit.ButtonClick
        Try
            PerformHelpSucursal(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnButtonEdit_ButtonClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ExpedidoEnTextEdit_Enter(sender As Object, e As EventArgs) Handles LugarExpedicionButtonEdit.Enter
        ' Hint shown while the place-of-issue edit has focus; cleared again on Leave.
        SetProgramMessage("<F4> Para ayuda de Sucursales.")
    End Sub

    Private Sub ExpedidoEnEdit_Leave(sender As Object, e As EventArgs) Handles LugarExpedicionButtonEdit.Leave
        SetProgramMessage("")
    End Sub

#End Region

    ''' <summary>
    ''' Turns each checked invoice row into its operation. Serie comes from FolioSeries, the
    ''' comprobante is loaded by num_doc and BookId, and the operation by the comprobante's
    ''' operation book and id. TempGridCheckMarksSelection must be set before calling.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim SerieBal As New CLS_SerieBAL
        Dim ComprobanteBal As New CLS_ComprobanteBAL
        Dim OperacionBal As New CLS_OperacionBAL
        Dim OperacionList As New List(Of CLS_OperacionInfo)

        'Recuperamos las operaciones seleccionadas
        Dim total As Double
        For a = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            total = CDbl(TryCast(TempGridCheckMarksSelection.GetSelectedRow(a), DataRowView)("Saldo"))
            ' One negative saldo aborts the whole selection by throwing; nothing is returned.
            If total < 0 Then
                OperacionList.Clear()
                Throw New Exception("Se selecciono al menos una factura con saldo Negativo")
            End If

            Dim folio As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(a), DataRowView)("num_doc"))
            Dim bookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(a), DataRowView)("BookId"))
            Dim serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(a), DataRowView)("FolioSeries").ToString
            Dim SerieInfo As New CLS_SerieInfo
            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            SerieInfo = SerieBal.GetSeriesBySerie(serie)
            ComprobanteInfo.Id = folio
            ComprobanteInfo.ComprobanteBookId = bookId
            ComprobanteInfo = ComprobanteBal.GetComprobante(ComprobanteInfo)
            OperacionList.Add(OperacionBal.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))
        Next
        Return OperacionList
    End Function

    ''' <summary>Obtener la cadena de conexión de acuerdo al proyecto</summary>
    Function FindProjectSinfZalrevik(Proyecto As String) As String
        ' Nothing is returned when no project matches, when the project list is empty, or when any
        ' step fails, since the Catch swallows the error.
        Dim ConnectionString As String = Nothing
        Try
            Dim oProjectBAL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim ProjectsList As List(Of CLS_ProjectInfo) = oProjectBAL.DeserializeProjects()
            If Not ProjectsList Is Nothing AndAlso ProjectsList.Count > 0 Then
                ' "Sinf" returns only the project's EbookDatabase value, while "Zalrevik" returns
                ' a full connection string built from server, user, password and database. In
                ' both, the project is picked by the configured id, or by CONFIG.ProjectCode when
                ' that id is 0, and the last match wins.
                Select Case Proyecto
                    Case "Sinf"
                        For Each ProjectItem As CLS_ProjectInfo In ProjectsList
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If ProjectItem.Id = CONFIG.ProjectCode Then ConnectionString = ProjectItem.EbookDatabase
                            Else
                                If ProjectItem.Id = gGeneralConfig.IdSINFProject Then ConnectionString = ProjectItem.EbookDatabase
                            End If
                        Next
                    Case "Zalrevik"
                        For Each ProjectItem As CLS_ProjectInfo In ProjectsList
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If ProjectItem.Id = CONFIG.ProjectCode Then ConnectionString = sqlHelper.BuildSQLConnectionString(ProjectItem.EbookServer, ProjectItem.EbookUser, ProjectItem.EbookPassword, ProjectItem.EbookDatabase)
                            Else
                                If ProjectItem.Id = gGeneralConfig.IdZalrevikProject Then ConnectionString = sqlHelper.BuildSQLConnectionString(ProjectItem.EbookServer, ProjectItem.EbookUser, ProjectItem.EbookPassword, ProjectItem.EbookDatabase)
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
        End Try
        Return ConnectionString
    End Function

    ''' <summary>
    ''' Returns False as soon as a document whose IdDocumento equals a selected row's UUID has
    ''' ImpSaldoInsoluto of zero or less. A null or empty list returns True; a non-empty list with
    ''' no selection returns False because Resultado is never set.
    ''' </summary>
    Private Function ComprobarSaldo(ListaPago As List(Of CLS_Pago)) As Boolean
        Dim Resultado As Boolean = False
        Dim Folio As String = String.Empty
        If Not ListaPago Is Nothing AndAlso ListaPago.Count > 0 Then
            For Each a In ListaPago
                If Not TempGridCheckMarksSelection Is Nothing AndAlso Not TempGridCheckMarksSelection.SelectedCount < 1 Then
                    For b = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Folio = CType(TempGridCheckMarksSelection.GetSelectedRow(b), DataRowView).Row("UUID").ToString

                        For Each c In a.Documentos

                            If Folio = c.IdDocumento Then
                                If c.ImpSaldoInsoluto > 0 Then
                                    Resultado = True
                                Else
                                    Return False
                                End If
                            Else
                                Resultado = True
                            End If
                        Next
                    Next
                End If
            Next
        Else
            Resultado = True
        End If

        Return Resultado
    End Function

#Region "Funciones auxiliares"
    ''' <summary>
    ''' Subtracts from each invoice the amounts paid to it by complements from index ID - 1 onward,
    ''' converted by Paridad for USD, and moves invoices at or below zero (after rounding to two
    ''' decimals) to DeletedOperacionList. After load, ID becomes the row count so only the newest
    ''' complement is counted: with 2 rows the scan covers PagoList(1) alone.
    ''' </summary>
    Public Function ActualizaOperacionList(OperList As List(Of CLS_OperacionInfo), PagList As List(Of CLS_Pago)) As List(Of CLS_OperacionInfo)
        Dim Elminar As New List(Of CLS_OperacionInfo)
        If Auto = False Then ID = GridViewComplementos.RowCount
        For i As Integer = 0 To OperList.Count - 1
            For l As Integer = ID - 1 To PagList.Count - 1
                For Each a As CLS_DoctoRelacionado In PagList(l).Documentos
                    If OperList(i).UUID = a.IdDocumento Then
                        OperList(i).TotalImporte -= If(OperList(i).Moneda = "USD", a.ImpPagado * OperList(i).Paridad, CDbl(a.ImpPagado))
                        ' Rounding means a remainder such as 0.004 counts as settled.
                        If CDbl(Format(OperList(i).TotalImporte, "0.00")) <= 0 Then
                            Elminar.Add(OperList(i))
                        End If
                    End If
                Next
            Next
        Next
        ' Removal is done after the scan so the index loop over OperList is not disturbed.
        For i As Integer = 0 To Elminar.Count - 1
            DeletedOperacionList.Add(Elminar(i))
            OperList.Remove(Elminar(i))
        Next
        Return OperList
    End Function

    ''' <summary>
    ''' Returns True as soon as any invoice has a positive TotalImporte; for an empty list or no
    ''' positive amounts it returns False, the default value of a Boolean function.
    ''' </summary>
    Private Function CompruebaFacturasSaldo(Facturas As List(Of CLS_OperacionInfo)) As Boolean
        For Each a As CLS_OperacionInfo In Facturas
            If a.TotalImporte > 0 Then
                Return True
            Else
                CompruebaFacturasSaldo = False
            End If
        Next

    End Function

#Region "Lugar de expedición"

#Region "Cargar Ayuda"

    ''' <summary>
    ''' Saves the control's Tag, runs the branch help, then reads the Tag as the chosen branch id.
    ''' When the Tag is "SUCURSAL", the method returns without changing the branch and without
    ''' restoring the saved Tag.
    ''' </summary>
    Private Sub PerformHelpSucursal(ByVal sender As Object)
        Dim ctrl As Control = TryCast(sender, Control)
        Dim TagValue As String
        If ctrl IsNot Nothing Then
            TagValue = ctrl.Tag
            CargarAyuda(sender, "eFact_Sucursales", CargarCamposAyudaSucursal)
            If sender.Tag.ToString = "SUCURSAL" Then
                Exit Sub
            Else
                If Not String.IsNullOrEmpty(sender.Tag.ToString) Then
                    SucursalInfo = SucursalBAL.GetSucursal(sender.Tag.ToString)
                    If SucursalInfo IsNot Nothing Then SucursalIDAux = SucursalInfo.Id
                End If
            End If
            sender.Tag = TagValue
        End If
    End Sub

    ''' <summary>
    ''' Four fields, each marked BaseField 1; their order decides which becomes Field1 to Field4 of
    ''' the help header in CargarAyuda.
    ''' </summary>
    Private Function CargarCamposAyudaSucursal() As CLS_Template_Field_Collection
        Try
            Dim TemplateFields As New CLS_Template_Field_Collection
            Dim TemplateFieldsProperties As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            'Nombre 
            TemplateFieldsProperties = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateFieldsProperties.FieldName = "Nombre"
            TemplateFieldsProperties.Description = "Sucursal"
            TemplateFieldsProperties.BaseField = 1
            TemplateFields.Add(TemplateFieldsProperties)

            'Municipio 
            TemplateFieldsProperties = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateFieldsProperties.FieldName = "Municipio"
            TemplateFieldsProperties.Description = "Municipio"
            TemplateFieldsProperties.BaseField = 1
            TemplateFields.Add(TemplateFieldsProperties)

            'Código Postal 
            TemplateFieldsProperties = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateFieldsProperties.FieldName = "CodigoPostal"
            TemplateFieldsProperties.Description = "Codigo Postal"
            TemplateFieldsProperties.BaseField = 1
            TemplateFields.Add(TemplateFieldsProperties)

            'Estado
            TemplateFieldsProperties = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateFieldsProperties.FieldName = "Estado"
            TemplateFieldsProperties.Description = "Estado"
            TemplateFieldsProperties.BaseField = 1
            TemplateFields.Add(TemplateFieldsProperties)

            Return TemplateFields
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaSucursal: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads the named book to get its header table, maps up to six base fields by position onto
    ''' Field1 to Field6, and builds a restriction from PredefinedFilter, the user filter and
    ''' num_doc &gt; 0. Example: filter "activo=1" and a plain user "abc" give "(activo=1) AND
    ''' usuario = 'abc' and num_doc &gt; 0".
    ''' </summary>
    Private Sub CargarAyuda(ByVal sender As Object, ByVal BookName As String, ByVal HeaderFields As CLS_Template_Field_Collection)
        Dim CamposBase As New CLS_Template_Field_Collection
        Dim HELP As LORVAVEX.MINETRA.WinForms.eBook.CLS_PERFORMHELP
        Dim CampoRestriccion As String = ""
        ' Does nothing while events are disabled; the caller still goes on to read the control's
        ' Tag.
        If bEnableEvents Then
            Try
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Dim BooksBAL As New CLS_Book
                Dim ClientBook As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BooksBAL.GetBook(BookName)

                Dim HeaderTableName As String = ClientBook.HeaderTableName
                Dim header As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                With header
                    .Description = "Ayuda de Sucursales"
                    .TableName = HeaderTableName
                    If Not HeaderFields Is Nothing AndAlso HeaderFields.Count > 0 Then
                        CamposBase = CLS_Template_Field_Collection.getBaseFields(HeaderFields)
                        If Not CamposBase Is Nothing AndAlso CamposBase.Count > 0 Then
                            Dim i As Integer = 0
                            For Each f As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In CamposBase
                                If Not f Is Nothing Then
                                    Select Case i
                                        Case 0
                                            .Field1 = f.FieldName
                                            .Header1 = f.Description
                                        Case 1
                                            .Field2 = f.FieldName
                                            .Header2 = f.Description
                                        Case 2
                                            .Field3 = f.FieldName
                                            .Header3 = f.Description
                                        Case 3
                                            .Field4 = f.FieldName
                                            .Header4 = f.Description
                                        Case 4
                                            .Field5 = f.FieldName
                                            .Header5 = f.Description
                                        Case 5
                                            .Field6 = f.FieldName
                                            .Header6 = f.Description
                                    End Select
                                    i = i + 1
                                End If
                            Next
                        End If
                    End If
                    Campos = String.Empty
                    CampoRestriccion = IIf(PredefinedFilter.Trim <> String.Empty, "(" & PredefinedFilter & ") AND ", "")

                    If Not gUsuario.Permisos(E_SECCION.ADMINISTRADOR) AndAlso gUsuario.Permisos(E_SECCION.USUARIO) Then
                        ' Single quotes in the login are doubled so the value stays inside the
                        ' quoted literal.
                        Campos = "usuario = '" & Replace(gUsuario.Login, "'", "''") & "' and num_doc > 0"
                        CampoRestriccion &= "usuario = '" & Replace(gUsuario.Login, "'", "''") & "' and num_doc > 0"
                    Else
                        CampoRestriccion &= "num_doc > 0"
                    End If
                    HELP = New LORVAVEX.MINETRA.WinForms.eBook.CLS_PERFORMHELP(sender, header, False, CampoRestriccion, 0)
                    HELP.PerformHelp()
                    ' When the help left text in the control, focus moves to the next control with
                    ' events briefly enabled, so that control's handlers run.
                    If Not sender.Text.Trim = "" Then
                        bEnableEvents = True
                        Me.ProcessTabKey(True)
                        bEnableEvents = False
                    End If
                End With
            Catch ex As Exception
                Throw New Exception(String.Format("CargarAyuda: {0}", ex.Message))
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#End Region

#End Region

#Region "Complementos"

    ''' <summary>
    ''' On the first call, both tables are put into ds and related by ID without constraints, so
    ''' document rows do not need a matching complement row. After that, documents are appended for
    ''' complement IdRel: all of them when it has none yet, otherwise only those not already
    ''' present.
    ''' </summary>
    Private Sub setDoctoRel(Pago As CLS_Pago, IdRel As String)

        If Contador = 0 Then
            ds.Tables.Add(DtComplementos)
            ds.Tables.Add(DtDocRelacionados)
            Dim dtrl As DataRelation = New DataRelation("Doc", DtComplementos.Columns("ID"), DtDocRelacionados.Columns("ID"), False)
            ds.Relations.Add(dtrl)
            Contador += 1
        End If

        Dim Rows() As Data.DataRow = DtDocRelacionados.Select(String.Format("ID = {0}", IdRel))
        Dim existe As Boolean
        If Not Rows Is Nothing AndAlso Rows.Length > 0 Then
            existe = False
            Dim ListaNueva As New CLS_DoctoRelacionado
            For Each a As CLS_DoctoRelacionado In Pago.Documentos

                ' The inner loop exits on the first row with the same IdDocumento, leaving existe
                ' False; existe ends True only when no row matches.
                For Each b As DataRow In Rows
                    If b.Item("IdDocumento").ToString.Trim = a.IdDocumento Then
                        'Ya Existe
                        existe = False
                        Exit For
                    Else
                        'No Existe
                        existe = True
                        ListaNueva = a
                    End If
                Next

                If existe Then
                    InsertarDoctoRel(ListaNueva, IdRel)
                    DtComplementos.TableName = "Compl"
                    DtDocRelacionados.TableName = "Doc"
                    ' The grid is bound to the complement table by the name just assigned;
                    ' rebinding on every insert is harmless because the DataSource is the same
                    ' table.
                    GridControlComplementos.DataSource = ds.Tables("Compl")
                End If
            Next
        Else
            For Each a As CLS_DoctoRelacionado In Pago.Documentos
                InsertarDoctoRel(a, IdRel)
                DtComplementos.TableName = "Compl"
                DtDocRelacionados.TableName = "Doc"
                GridControlComplementos.DataSource = ds.Tables("Compl")
            Next
        End If


        GridControlComplementos.RefreshDataSource()
    End Sub

#Region "Creación de la tabla Complemento"

    ''' <summary>
    ''' Columns are added without a type, so all values are stored as strings; their order must
    ''' match the positional writes in InsertarComplemento.
    ''' </summary>
    Private Sub CargarTablaComplementos()
        DtComplementos.Columns.Add("ID")
        DtComplementos.Columns.Add("Complemento")
        DtComplementos.Columns.Add("CuentaPago")
        DtComplementos.Columns.Add("FormaDePagoP")
        DtComplementos.Columns.Add("MonedaP")
        DtComplementos.Columns.Add("TipoCambioP")
        DtComplementos.Columns.Add("Monto")
        DtComplementos.Columns.Add("NumOperacion")
        DtComplementos.Columns.Add("RfcEmisorCtaOrd")
        DtComplementos.Columns.Add("NomBancoOrdExt")
        DtComplementos.Columns.Add("CtaOrdenante")
        DtComplementos.Columns.Add("RfcEmisorCtaBen")
        DtComplementos.Columns.Add("CtaBeneficiario")
        DtComplementos.Columns.Add("TipoCadPago")
        DtComplementos.Columns.Add("CertPago")
        DtComplementos.Columns.Add("CadPago")
        DtComplementos.Columns.Add("SelloPago")
        DtComplementos.Columns.Add("RFC")
        DtComplementos.Columns.Add("FechaPago")
    End Sub

    Private Sub InsertarComplemento()

        ' The new ID is the last row's ID plus one. Example: rows with IDs 1 and 2 produce row 3
        ' named "Complemento 3"; an empty table produces ID 1.
        Dim Nvo As Integer = If(Not DtComplementos Is Nothing AndAlso DtComplementos.Rows.Count > 0, DtComplementos.Rows(DtComplementos.Rows.Count - 1)("ID"), 0)
        Dim rw As DataRow = DtComplementos.NewRow()
        rw.Item(0) = Nvo + 1
        rw.Item(1) = "Complemento " & Nvo + 1
        rw.Item(2) = ""
        rw.Item(3) = ""
        rw.Item(4) = ""
        ' Exchange rate, amount and operation number start as "0" so numeric reads of a new row do
        ' not meet an empty string.
        rw.Item(5) = "0"
        rw.Item(6) = "0"
        rw.Item(7) = "0"
        rw.Item(8) = ""
        rw.Item(9) = ""
        rw.Item(10) = ""
        rw.Item(11) = ""
        rw.Item(12) = ""
        rw.Item(13) = ""
        rw.Item(14) = ""
        rw.Item(15) = ""
        rw.Item(16) = ""
        rw.Item(17) = ""
        rw.Item(18) = ""

        DtComplementos.Rows.Add(rw)
    End Sub

#End Region

#Region "Creación de la tabla DoctoRelacionado"

    ''' <summary>
    ''' Column order must match the positional writes in InsertarDoctoRel.
    ''' </summary>
    Private Sub CargarTablaDocRel()

        DtDocRelacionados.Columns.Add("ID")
        DtDocRelacionados.Columns.Add("IdDocumento")
        DtDocRelacionados.Columns.Add("Serie")
        DtDocRelacionados.Columns.Add("Folio")
        DtDocRelacionados.Columns.Add("MonedaDR")
        DtDocRelacionados.Columns.Add("TipoCambioDR")
        DtDocRelacionados.Columns.Add("MetodoDePagoDR")
        DtDocRelacionados.Columns.Add("NumParcialidad")
        DtDocRelacionados.Columns.Add("ImpSaldoAnt")
        DtDocRelacionados.Columns.Add("ImpPagado")
        DtDocRelacionados.Columns.Add("ImpSaldoInsoluto")


    End Sub

#End Region

    ''' <summary>
    ''' Writes one document as a row under complement idRel; a blank TipoCambioDR is stored as 1.
    ''' </summary>
    Private Sub InsertarDoctoRel(DoctoRel As CLS_DoctoRelacionado, idRel As String)

        Dim rw As DataRow = DtDocRelacionados.NewRow

        With DoctoRel
            rw.Item(0) = idRel
            rw.Item(1) = .IdDocumento
            rw.Item(2) = .Serie
            rw.Item(3) = .Folio
            rw.Item(4) = .MonedaDR
            rw.Item(5) = If(String.IsNullOrWhiteSpace(.TipoCambioDR), 1, .TipoCambioDR)
            rw.Item(6) = .MetodoDePagoDR
            rw.Item(7) = .NumParcialidad
            rw.Item(8) = .ImpSaldoAnt
            rw.Item(9) = .ImpPagado
            rw.Item(10) = .ImpSaldoInsoluto
        End With

        DtDocRelacionados.Rows.Add(rw)
    End Sub

    ''' <summary>
    ''' Copies the payment's header fields into every grid row whose ID equals Me.ID. Callers must
    ''' set ID first, except while InitialPag is still set, when ID is forced to 1. With no focused
    ''' row and Auto False, nothing is written.
    ''' </summary>
    Private Sub ActualizaComplementos(Pago As CLS_Pago)
        Dim rw As Integer = GridViewComplementos.FocusedRowHandle
        If Not InitialPag Is Nothing Then
            ID = 1
        Else
            If rw < 0 And Auto = False Then Exit Sub
        End If

        For a As Integer = 0 To GridViewComplementos.DataRowCount - 1
            If GridViewComplementos.GetRowCellValue(a, "ID") = Me.ID Then
                GridViewComplementos.SetRowCellValue(a, "CuentaPago", Pago.CuentaPago)
                GridViewComplementos.SetRowCellValue(a, "FormaDePagoP", Pago.FormaDePagoP)
                GridViewComplementos.SetRowCellValue(a, "MonedaP", Pago.MonedaP)
                ' A blank exchange rate is written as 1, matching the document rows.
                GridViewComplementos.SetRowCellValue(a, "TipoCambioP", If(String.IsNullOrWhiteSpace(Pago.TipoCambioP), 1, Pago.TipoCambioP))
                GridViewComplementos.SetRowCellValue(a, "Monto", Pago.Monto)
                GridViewComplementos.SetRowCellValue(a, "NumOperacion", Pago.NumOperacion)
                GridViewComplementos.SetRowCellValue(a, "RfcEmisorCtaOrd", Pago.RfcEmisorCtaOrd)
                GridViewComplementos.SetRowCellValue(a, "NomBancoOrdExt", Pago.NomBancoOrdExt)
                GridViewComplementos.SetRowCellValue(a, "CtaOrdenante", Pago.CtaOrdenante)
                GridViewComplementos.SetRowCellValue(a, "RfcEmisorCtaBen", Pago.RfcEmisorCtaBen)
                GridViewComplementos.SetRowCellValue(a, "CtaBeneficiario", Pago.CtaBeneficiario)
                GridViewComplementos.SetRowCellValue(a, "TipoCadPago", Pago.TipoCadPago)
                GridViewComplementos.SetRowCellValue(a, "CertPago", Pago.CertPago)
                GridViewComplementos.SetRowCellValue(a, "CadPago", Pago.CadPago)
                GridViewComplementos.SetRowCellValue(a, "SelloPago", Pago.SelloPago)
                GridViewComplementos.SetRowCellValue(a, "RFC", Pago.RFC)
                GridViewComplementos.SetRowCellValue(a, "FechaPago", Pago.FechaPago)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Overwrites the existing PagoList entry field by field, so the same object stays in the list.
    ''' It then replaces its documents, stores Extra at the same index, adds rows for any new
    ''' documents and rewrites the header row. The header row written is the one whose ID is Me.ID,
    ''' not IDSelect, so callers set ID beforehand.
    ''' </summary>
    Private Sub ActualizaCompDocRel(ByVal PagoSeleccioando As CLS_Pago, Pago As CLS_Pago, rwSelected As Integer, IDSelect As Integer)

        PagoList.Item(rwSelected).CadPago = Pago.CadPago
        PagoList.Item(rwSelected).CertPago = Pago.CertPago
        PagoList.Item(rwSelected).ComprobanteBookId = Pago.ComprobanteBookId
        PagoList.Item(rwSelected).ComprobanteId = Pago.ComprobanteId
        PagoList.Item(rwSelected).CtaBeneficiario = Pago.CtaBeneficiario
        PagoList.Item(rwSelected).CtaOrdenante = Pago.CtaOrdenante
        PagoList.Item(rwSelected).CuentaPago = Pago.CuentaPago
        PagoList.Item(rwSelected).FechaPago = Pago.FechaPago
        PagoList.Item(rwSelected).FormaDePagoP = Pago.FormaDePagoP
        PagoList.Item(rwSelected).GranTotalPago = Pago.GranTotalPago
        PagoList.Item(rwSelected).Id = Pago.Id
        PagoList.Item(rwSelected).Impuestos = Pago.Impuestos
        PagoList.Item(rwSelected).IsGenerated = Pago.IsGenerated
        PagoList.Item(rwSelected).MonedaP = Pago.MonedaP
        PagoList.Item(rwSelected).Monto = CDbl(Pago.Monto)
        PagoList.Item(rwSelected).NomBancoOrdExt = Pago.NomBancoOrdExt
        PagoList.Item(rwSelected).NumOperacion = Pago.NumOperacion
        PagoList.Item(rwSelected).OperacionId = Pago.OperacionId
        PagoList.Item(rwSelected).RFC = Pago.RFC
        PagoList.Item(rwSelected).RfcEmisorCtaBen = Pago.RfcEmisorCtaBen
        PagoList.Item(rwSelected).RfcEmisorCtaOrd = Pago.RfcEmisorCtaOrd
        PagoList.Item(rwSelected).SelloPago = Pago.SelloPago
        PagoList.Item(rwSelected).TipoCadPago = Pago.TipoCadPago
        PagoList.Item(rwSelected).TipoCambioP = Pago.TipoCambioP
        PagoList.Item(rwSelected).TotalPropina = Pago.TotalPropina
        PagoList.Item(rwSelected).Documentos.Clear()
        PagoList.Item(rwSelected).Documentos = Pago.Documentos
        PagoInfoExtra(rwSelected) = Extra

        setDoctoRel(Pago, IDSelect)
        ActualizaComplementos(Pago)

    End Sub

    ''' <summary>
    ''' Generates the payment for the newest complement row. Every outstanding invoice is first
    ''' checked: it needs a client with an accounting account, a policy folio and a positive saldo
    ''' in the accounting system. Any failed check throws, is shown by the Catch, and no payment is
    ''' generated.
    ''' </summary>
    Private Sub InsertarSegundoComplemento()
        Dim Rows As Integer
        Try
            bEnableEvents = True
            If DtComplementos.Rows.Count > 0 Then
                ' From here OperacionList and Auto_OperacionList refer to the same list.
                OperacionList = Auto_OperacionList

                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()

                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                'Conexión a las bases de datos
                If gGeneralConfig Is Nothing Then
                    Dim generalConfigBal As New CLS_GeneralConfigBAL
                    gGeneralConfig = generalConfigBal.LoadGeneralConfiguracion
                End If

                If Not gGeneralConfig Is Nothing Then
                    'Obtiene la cadena de conexión a la base de datos de SINF
                    If String.IsNullOrEmpty(gSinfConnectionString) Then GetSinfConnectionString()

                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                Dim PagoContabilizar As CLS_OperacionInfo = Nothing
                Dim ClientInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                Dim ClienteBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client

                'Validar que las facturas relacionadas tengan contabilizado el abono
                For i = 0 To OperacionList.Count - 1

                    ClientInfo = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                    ' A client id of zero means the client is looked up by RFC alone.
                    If OperacionList(i).IDCliente = 0 Then
                        ClientInfo = ClienteBAL.GetClient(OperacionList(i).Receptor.Rfc)
                    Else
                        ClientInfo = ClienteBAL.GetClient(OperacionList(i).Receptor.Rfc, OperacionList(i).IDCliente)
                    End If

                    If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", OperacionList(i).Receptor.Rfc))
                    Else


                        'Validar Saldos de la Factura
                        Dim pagoBal As New CLS_PolizaBAL
                        pagoBal.ConnectionString = gSinfConnectionString
                        ' The saldo is read from the accounting system by the client's account and
                        ' the invoice folio number.
                        Dim SaldoFactura As Double = CDbl(pagoBal.GetSaldoFactura(ClientInfo.CveCtaContable, OperacionList(i).FolioNumber))

                        'Validar que la factura(OperacionList(i)) esté contabilizada.
                        If String.IsNullOrEmpty(OperacionList(i).cxcFolioPoliza) OrElse OperacionList(i).cxcFolioPoliza = "0" Then
                            Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", OperacionList(i).FolioNumber))
                        End If

                        If SaldoFactura <= 0 Then
                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                        End If
                    End If

                Next

                Dim PagoInfo As New CLS_Pago
                Dim PagoNuevo As CLS_Pago
                ' While Auto is True the new complement's ID is the grid's row count, which is the
                ' row just inserted; otherwise it is the last row's ID.
                If Auto Then
                    ID = GridViewComplementos.DataRowCount
                    ComplementoId = ID
                Else
                    Rows = GridViewComplementos.DataRowCount
                    ComplementoId = GridViewComplementos.GetRowCellValue(Rows - 1, "ID").ToString
                    ID = GridViewComplementos.GetRowCellValue(Rows - 1, "ID").ToString
                End If

                ' When PagoList already has an entry for this ID it is regenerated in place;
                ' otherwise PagoInfo stays Nothing and a new payment is appended. Example:
                ' PagoList holds 1 payment and ComplementoId is 2, so a new payment is added.
                If PagoList.Count > 0 Then
                    If PagoList.Count >= ComplementoId Then
                        PagoInfo = (PagoList.Item(ComplementoId - 1))
                    Else
                        PagoInfo = Nothing
                    End If
                Else
                    PagoInfo = Nothing
                End If

                PagoNuevo = New CLS_Pago
                If Not OperacionList Is Nothing AndAlso OperacionList.Count >= 0 Then
                    Extra = String.Empty
                    Dim Generar As New CLS_RecepcionPagos
                    Generar.SplashScreenManager1 = SplashScreenManager1
                    Generar.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
                    ' The outstanding operations, the existing payment if any, and all payments
                    ' are passed, with "17", False and no branch.
                    PagoNuevo = Generar.GenerarPagoMulti(OperacionList, PagoInfo, PagoList, Extra, "17", False, Nothing)
                    If Not PagoInfo Is Nothing Then
                        If Not PagoNuevo Is Nothing Then
                            ActualizaCompDocRel(PagoInfo, PagoNuevo, Rows, ComplementoId)
                        End If
                    Else
                        If Not PagoNuevo Is Nothing Then
                            ' The new payment and its Extra are appended at the same index, its
                            ' documents and header fill the new row, and the balances are reduced
                            ' by what this complement pays.
                            PagoList.Add(PagoNuevo)
                            PagoInfoExtra.Add(Extra)
                            setDoctoRel(PagoNuevo, ComplementoId)
                            ActualizaComplementos(PagoNuevo)
                            Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList)

                        Else
                            ' If no payment was produced, the empty row just inserted is removed
                            ' when it is still the last one, so no complement is left without a
                            ' payment.
                            If GridViewComplementos.RowCount > 0 Then
                                Dim LastID As Integer = GridViewComplementos.GetRowCellValue(GridViewComplementos.RowCount - 1, "ID")
                                If LastID = Me.ID Then
                                    DtComplementos.Rows.RemoveAt(GridViewComplementos.RowCount - 1)
                                    GridControlComplementos.RefreshDataSource()
                                End If
                            End If
                        End If
                    End If
                    bEnableEvents = True
                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                End If
            Else
                MessageBox.Show("No Existen Pagos de Complementos Creados", "Complementos", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            ' Validation errors thrown above arrive here and are only shown; the Finally restores
            ' events and closes the wait form.
            MessageBox.Show(ex.Message, "Facturas", MessageBoxButtons.OK)
        Finally
            bEnableEvents = True
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

        End Try
    End Sub

#End Region

End Class
