' Builds payment receipts against issued invoices. A month's invoices are loaded into one grid,
' the user adds numbered complement rows in a second grid, and the checked invoices are turned
' into a payment for the single checked complement. Each payment sits in PagoList, with its extra
' text and complement ID at the same index in two parallel lists, and its documents appear as
' child rows of the complement through a DataSet relation built on first use. Load must run first,
' because it creates the table schemas and check-mark selections that every handler uses.
' Generating either merges into the complement's existing payment or appends a new one. Deleting
' removes a complement and shifts the instalment figures of later complements for the same
' invoices, and saving stamps all payments as one document, optionally posts an accounting entry,
' stores everything and closes the form.
Imports LORVAVEX.MINETRA.CoreFoundation.CFD.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.EVRERA.GLOBAL
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraGrid
Imports System.Linq.Enumerable
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Filtering
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' Payment receipt form. DtComplementos holds one row per payment complement, and DtDocRelacionados
''' holds its related documents, linked by the ID column. PagoList and PagoInfoExtra hold the
''' generated payments in creation order, and PagoComplementoIds holds each one's complement ID.
''' </summary>
Public Class xFEC1130010


#Region "Atributos"

    ''' <summary>
    ''' Check-mark selection over the invoice grid. GetOperations, ComprobarSaldo and the handlers
    ''' read the checked invoice rows through it, and it is cleared after each search and after each
    ''' appended payment.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Check-mark selection over the complement grid. Generating, updating and single deletes act
    ''' only when exactly one complement is checked, and they read that complement through
    ''' GetSelectedRow(0).
    ''' </summary>
    Dim TempGridCheckMarksSelectionComplemento As GridCheckMarksSelection
    ''' <summary>
    ''' Its columns are all untyped text, so IDs and amounts are stored as strings and are converted
    ''' with CInt or CDbl wherever they are read.
    ''' </summary>
    Public DtComplementos As New DataTable
    ''' <summary>
    ''' Rows carry the owning complement's ID in their first column, and Eliminar is the only column
    ''' given a type, Boolean.
    ''' </summary>
    Public DtDocRelacionados As New DataTable

    ''' <summary>
    ''' When blank, the search uses the plain invoice queries. Otherwise Campos, and for CFDI 3.3
    ''' also CamposSimples, is passed to the WithOperation queries.
    ''' </summary>
    Dim Campos As String = String.Empty
    Public OperacionPago As CLS_OperacionInfo
    Dim CamposSimples As String = String.Empty
    ''' <summary>
    ''' Holds the operations for the invoices checked at the last generate click, in selection
    ''' order. The save handler takes the receiver, postal code and tax fields from its first entry.
    ''' </summary>
    Private OperacionList As List(Of CLS_OperacionInfo)
    Private RecepcionPagosBAL As New CLS_RecepcionPagosBAL
    Dim PagoList As New List(Of CLS_Pago)
    Dim PagoInfoExtra As New List(Of String)
    Dim PagoComplementoIds As New List(Of Integer)
    ''' <summary>
    ''' Receives the extra text of the payment being generated. It is cleared before each
    ''' GenerarPagoMulti call and then stored in PagoInfoExtra.
    ''' </summary>
    Dim Extra As String = String.Empty
    ''' <summary>
    ''' Only zero versus non-zero matters here. It stops setDoctoRel from adding the two tables and
    ''' their relation to ds a second time.
    ''' </summary>
    Dim Contador As Integer = 0
    ''' <summary>
    ''' Holds DtComplementos and DtDocRelacionados, joined on their ID columns, once setDoctoRel has
    ''' run.
    ''' </summary>
    Dim ds As New DataSet("Comp")

#End Region

    ''' <summary>
    ''' Runs before any handler can act. The table schemas built here must exist before
    ''' InsertarComplemento adds a row, and both check-mark selections must exist before any button
    ''' reads them.
    ''' </summary>
    Private Sub xFEC1130010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Dim temp As New CLS_RecepcionPagosBAL
            ' An operation with empty fields is created up front, so OperacionPago is set before
            ' any save. The save handler replaces it with one filled from the first selected
            ' operation.
            OperacionPago = temp.CreateOperacionPago("", "", "", "", "", "", "", Nothing, "")

            CargarTablaComplementos()
            CargarTablaDocRel()

            ' Defaults the search to the current year and month.
            YearSpinEdit.Value = Now.Year
            ' The month name is taken from a Spanish culture, because only Spanish names, or
            ' "february", map back to a number in GetMesNumber.
            MonthComboBoxEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

            TempGridCheckMarksSelection = New GridCheckMarksSelection(GridViewFacturas)
            TempGridCheckMarksSelectionComplemento = New GridCheckMarksSelection(GridViewComplementos)

            FormNameBarStaticItem.Caption = Name
            UserNameBarStaticItem.Caption = CONFIG.Username

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC1130010_Load: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Appends one empty complement row and rebinds the grid to the table. The complement gets its
    ''' payment data only later, when a payment is generated for it.
    ''' </summary>
    Private Sub SimpleButtonComplemento_Click(sender As Object, e As EventArgs) Handles SimpleButtonComplemento.Click

        Try

            InsertarComplemento()

            GridControlComplementos.DataSource = DtComplementos

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Facturas", MessageBoxButtons.OK)
        End Try

    End Sub

    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        ' bEnableEvents works as a re-entrancy guard. A click that arrives while a search is
        ' running is ignored, and the Finally block always sets the flag back.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try


                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")


                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim Year As Integer = Convert.ToInt32(YearSpinEdit.Value)
                ' GetMesNumber returns 0 for any text it does not know, and the month check below
                ' rejects that. For example, "Marzo" gives 3 because the name is lower-cased
                ' first.
                Dim Mes As String = GetMesNumber(MonthComboBoxEdit.Text)

                ' A year of 2008 or earlier stops the search. Exit Try still runs the Finally
                ' cleanup, so the wait form closes and the guard resets.
                If Not Year > 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If

                If Mes <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
                ' The global configuration is loaded lazily. FindProjectSinfZalrevik reads
                ' IdSINFProject from it, so it must be loaded before that call.
                If gGeneralConfig Is Nothing Then
                    Dim bl As New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
                    gGeneralConfig = bl.LoadGeneralConfiguracion
                End If
                'Comprobar si el grupo pertenece a Sinf o Zalrevik
                Dim ProjectoSinf = New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()

                ' Gets the SINF project's database name when the deserialized project list holds a
                ' match, or Nothing otherwise.
                Dim SinfConeccion = FindProjectSinfZalrevik("Sinf")

                ' Only when the project list gave no name is the project looked up directly: first
                ' from the local system, then from the license service if the local lookup returns
                ' Nothing.
                If String.IsNullOrWhiteSpace(SinfConeccion) Then
                    ' A zero IdSINFProject means the current project code is used, the same rule
                    ' FindProjectSinfZalrevik applies.
                    If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = CONFIG.ProjectCode

                    Dim Servicio = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    Servicio.LicenseServiceActive()
                    Dim prj = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    ProjectoSinf = prj.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    If ProjectoSinf Is Nothing Then
                        ProjectoSinf = Servicio.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If

                Dim Comprobantes As DataTable

                ' For CFDI 3.3 the source is chosen in order: a resolved project with Id above
                ' zero supplies its database, otherwise the name from the project list is used,
                ' otherwise the non-3.3 query runs. Any other CFD version always uses the non-3.3
                ' query.
                If String.IsNullOrEmpty(Campos.Trim()) Then

                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If ProjectoSinf IsNot Nothing AndAlso ProjectoSinf.Id > 0 Then
                            Comprobantes = ComprobanteBAL.GetComprobantesEmitidosTable33(Year, CInt(Mes), ProjectoSinf.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(SinfConeccion) Then
                                Comprobantes = ComprobanteBAL.GetComprobantesEmitidosTable33(Year, CInt(Mes), SinfConeccion)
                            Else
                                Comprobantes = ComprobanteBAL.GetComprobantesEmitidosTable(Year, CInt(Mes))
                            End If
                        End If
                    Else
                        Comprobantes = ComprobanteBAL.GetComprobantesEmitidosTable(Year, CInt(Mes))
                    End If
                Else
                    ' Same source choice as above, but with the Campos and CamposSimples field
                    ' lists passed to the WithOperation queries. The non-3.3 fallback takes only
                    ' Campos.
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                        If ProjectoSinf IsNot Nothing AndAlso ProjectoSinf.Id > 0 Then
                            Comprobantes = ComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(Year, CInt(Mes), Me.Campos, Me.CamposSimples, ProjectoSinf.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(SinfConeccion) Then
                                Comprobantes = ComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(Year, CInt(Mes), Me.Campos, Me.CamposSimples, SinfConeccion)
                            Else
                                Comprobantes = ComprobanteBAL.GetComprobantesEmitidosWithOperationTable(Year, CInt(Mes), Me.Campos)
                            End If
                        End If
                    Else
                        Comprobantes = ComprobanteBAL.GetComprobantesEmitidosWithOperationTable(Year, CInt(Mes), Me.Campos)
                    End If
                End If

                Dim validSerie As Boolean = False

                If Comprobantes IsNot Nothing Then

                    Dim serieBAL As New CLS_SerieBAL
                    Dim result As DataTable
                    ' Gets the series registered for payment documents. Invoices issued under one
                    ' of these series are themselves payments and are dropped from the list.
                    result = serieBAL.GetSeriesPAG()

                    Dim rowToRemove As New List(Of DataRow)
                    Dim rowToRemoveSaldoCero As New List(Of DataRow)

                    Dim serie As String = String.Empty
                    ' Rows are only collected here and removed afterwards, because removing from
                    ' Comprobantes.Rows while For Each walks it would break the enumeration.
                    For Each row As DataRow In Comprobantes.Rows

                        For Each rowseries As DataRow In DirectCast(result, DataTable).Rows
                            If row.Item("FolioSeries").ToString = rowseries.Item("Series").ToString Then
                                rowToRemove.Add(row)
                                validSerie = True
                            Else
                                validSerie = False
                            End If
                        Next rowseries
                    Next row

                    For Each remRow As DataRow In rowToRemove
                        Comprobantes.Rows.Remove(remRow)
                    Next remRow

                    ' In this second pass, invoices whose Saldo is zero have nothing left to pay
                    ' and are dropped, so the grid shows only open balances. For example, of three
                    ' rows with Saldo 0, 250 and 1200, two remain.
                    For Each row1 As DataRow In Comprobantes.Rows
                        If row1.Item("Saldo") = 0 Then
                            rowToRemoveSaldoCero.Add(row1)
                        End If
                    Next row1

                    For Each remRow As DataRow In rowToRemoveSaldoCero
                        Comprobantes.Rows.Remove(remRow)
                    Next remRow

                    ' Binding happens only when a table came back, so a Nothing result leaves the
                    ' previous grid contents in place.
                    InvoicesGridControl.DataSource = Comprobantes
                End If


            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally
                ' The selection refers to the old rows, so it is cleared whether or not the search
                ' succeeded.
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Generates a payment for the checked invoices and attaches it to the single checked
    ''' complement. The validations below throw before PagoList or the grids are touched, so a
    ''' rejected invoice leaves the form's state unchanged.
    ''' </summary>
    Private Sub SimpleButtonfactura_Click(sender As Object, e As EventArgs) Handles SimpleButtonfactura.Click
        Try

            ' Exactly one checked complement is required, because the payment is attached to that
            ' complement's ID.
            If TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then
                ' With no stored payments, ComprobarSaldo returns True. Otherwise, a checked
                ' invoice that has a zero or negative ImpSaldoInsoluto in a stored payment blocks
                ' generation.
                If ComprobarSaldo(PagoList) Then
                    If DtComplementos.Rows.Count > 0 Then
                        If TempGridCheckMarksSelectionComplemento.SelectedCount > 0 Then

                            ' Can throw for a checked invoice with a negative Saldo, and the outer
                            ' Catch reports it.
                            OperacionList = GetOperations()


                            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()

                            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")


                            Dim recepcionPagoBAL As CLS_RecepcionPagos

                            Dim op As CLS_OperacionInfo
                            Dim clientBAL As Client
                            Dim cliente As CLS_ClientInfo

                            Dim saldoFacturaCont As Double

                            Dim pagoSeleccioando As CLS_Pago
                            Dim pagoSeleccionadoNEW As CLS_Pago

                            If gGeneralConfig Is Nothing Then
                                Dim bl As New BusinessLayer.CLS_GeneralConfigBAL
                                gGeneralConfig = bl.LoadGeneralConfiguracion
                            End If

                            ' The SINF connection string is loaded only once, and the balance
                            ' check below needs it.
                            If gGeneralConfig IsNot Nothing Then
                                If String.IsNullOrEmpty(gSinfConnectionString) Then
                                    GetSinfConnectionString()
                                End If
                            Else
                                Throw New Exception("No fue posible cargar la configuración general de facturak.")
                            End If

                            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                            ' The business object is given the splash screen and the status bar
                            ' item so it can report its own progress.
                            recepcionPagoBAL = New CLS_RecepcionPagos With
                                            {.SplashScreenManager1 = SplashScreenManager1,
                                             .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}

                            op = Nothing

                            clientBAL = New Client

                            ' Each selected operation must pass three checks in order: its client
                            ' exists and has an accounting account, the invoice has been posted
                            ' (cxcFolioPoliza set and not "0"), and its accounting balance is
                            ' above zero. The first failure throws and aborts the whole
                            ' generation.
                            For i As Integer = 0 To OperacionList.Count - 1
                                cliente = clientBAL.GetClient(OperacionList(i).Receptor.Rfc)

                                If cliente Is Nothing OrElse String.IsNullOrEmpty(cliente.CveCtaContable) Then
                                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", OperacionList(i).Receptor.Rfc))
                                End If

                                'Validas que el saldo de la factura seleccionada fisica sea mayor entre el saldo de la factura cargada en
                                'Los seleccionados agrupados de la parte fisica.
                                Dim polizaBALDB As New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                                ' The balance comes from the accounting database, looked up by the
                                ' client's account and the invoice folio, not from the grid's
                                ' Saldo column.
                                saldoFacturaCont = Convert.ToDouble(polizaBALDB.GetSaldoFactura(cliente.CveCtaContable, OperacionList(i).FolioNumber))


                                If String.IsNullOrEmpty(OperacionList(i).cxcFolioPoliza) OrElse OperacionList(i).cxcFolioPoliza = "0" Then
                                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", OperacionList(i).FolioNumber))
                                Else
                                    If saldoFacturaCont <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")

                                End If

                            Next i
                            pagoSeleccioando = New CLS_Pago

                            If TempGridCheckMarksSelectionComplemento.SelectedCount > 0 Then
                                ' PagoComplementoIds gives the PagoList index of this complement's
                                ' payment.
                                ComplementoId = CInt(TryCast(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), DataRowView)("ID"))
                            Else
                                MessageBox.Show("Solo se puede seleccionar un Nodo de complemento ala Vez", "Complementos", MessageBoxButtons.OK)

                            End If

                            ' An empty PagoList means no complement has a payment yet, so the new
                            ' payment is appended.
                            If PagoList.Count > 0 Then
                                ' A complement that already has a payment reads it and merges
                                ' into it, while one without a payment gets Nothing and a new
                                ' payment is appended.
                                If PagoComplementoIds.Contains(ComplementoId) Then

                                    pagoSeleccioando = PagoList(PagoComplementoIds.IndexOf(ComplementoId))
                                Else
                                    pagoSeleccioando = Nothing
                                End If

                            Else
                                pagoSeleccioando = Nothing
                            End If

                            pagoSeleccionadoNEW = New CLS_Pago
                            ' Extra is cleared first so the text from an earlier payment is not
                            ' stored with this one. Whatever Extra holds after GenerarPagoMulti is
                            ' added to PagoInfoExtra or replaces the complement's entry.
                            If OperacionList IsNot Nothing AndAlso Not OperacionList.Count < 0 Then
                                Extra = String.Empty
                                ' pagoSeleccioando is the complement's existing payment or
                                ' Nothing, and it is passed together with PagoList. A Nothing
                                ' result adds nothing and changes no list.
                                pagoSeleccionadoNEW = recepcionPagoBAL.GenerarPagoMulti(OperacionList, pagoSeleccioando, PagoList, Extra, "", False, Nothing)
                                'Y si el pagoSeleccionadoNEW se creo entonces verificas documentos que tiene 
                                'contra los que estaban agrupados 
                                If pagoSeleccioando IsNot Nothing Then
                                    If pagoSeleccionadoNEW IsNot Nothing Then
                                        ' The third argument is the complement's PagoList index,
                                        ' found again through PagoComplementoIds.
                                        ActualizaCompDocRel(pagoSeleccioando, pagoSeleccionadoNEW, PagoComplementoIds.IndexOf(ComplementoId))
                                    End If
                                Else
                                    If pagoSeleccionadoNEW IsNot Nothing Then
                                        ' The new payment is appended. PagoInfoExtra and
                                        ' PagoComplementoIds are kept parallel to PagoList.
                                        PagoList.Add(pagoSeleccionadoNEW)
                                        PagoInfoExtra.Add(Extra)
                                        PagoComplementoIds.Add(ComplementoId)
                                        ' Adds the payment's documents as child rows of the
                                        ' complement and then copies the payment fields into the
                                        ' complement's grid row. Both selections are cleared only
                                        ' after that, because ActualizaComplementos needs the
                                        ' complement still checked.
                                        setDoctoRel(pagoSeleccionadoNEW, ComplementoId)
                                        ActualizaComplementos(pagoSeleccionadoNEW)
                                        TempGridCheckMarksSelection.ClearSelection()
                                        TempGridCheckMarksSelectionComplemento.ClearSelection()
                                    End If
                                End If

                                bEnableEvents = True
                                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                            End If
                        Else
                            MessageBox.Show("No ha seleccionado un Pago de la lista de complementos", "Complementos", MessageBoxButtons.OK)


                        End If
                    Else
                        MessageBox.Show("No Existen Pagos de Complementos Creados", "Complementos", MessageBoxButtons.OK)
                    End If
                Else
                    MessageBox.Show("Se selecciono al menos una factura por pagar sin saldo", "Facturas", MessageBoxButtons.OK)
                End If
            Else
                MessageBox.Show("Solo se debe seleccionar un complemento a la vez")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Facturas", MessageBoxButtons.OK)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

    ''' <summary>
    ''' Stamps all payments in PagoList as one payment document, posts it when configured, saves the
    ''' payments and the operation, and links each payment to the stamped document. It requires at
    ''' least one complement row and one related-document row, and OperacionList must hold the
    ''' operations from a generate click, since its first entry supplies the receiver.
    ''' </summary>
    Private Sub GurdarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GurdarBarButtonItem.ItemClick

        Try
        If DtComplementos.Rows.Count > 0 Then
            If DtDocRelacionados.Rows.Count > 0 Then
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                ' PagoInfoExtra holds comma-separated text for the last complement worked on, or
                ' the first payment's when that complement was deleted. Part 0 fills
                ' ResidenciaFiscal and part 1 fills NumRegIdTrib, so the text must contain at least
                ' one comma.
                Dim randomPago = PagoInfoExtra(Math.Max(PagoComplementoIds.IndexOf(ComplementoId), 0)).Split(",")

                ' For example, extra text "A,B" fills an empty ResidenciaFiscal with "A" and an
                ' empty NumRegIdTrib with "B". Values already present on the operation are kept.
                If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then OperacionList(0).ResidenciaFiscal = If(randomPago(0) IsNot Nothing, randomPago(0), String.Empty)
                If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then OperacionList(0).NumRegIdTrib = If(randomPago(1) IsNot Nothing, randomPago(1), String.Empty)

                ' A fresh operation is built from the first operation's postal code, receiver RFC,
                ' receiver name and the two tax fields, and it replaces the placeholder created on
                ' load.
                OperacionPago = RecepcionPagosBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial,
                                         OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "")
                SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                ' All payments in PagoList are converted together and go into a single stamped
                ' document.
                Dim Comprobante = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago(PagoList), Nothing, Nothing)
                ' Without a stamped document nothing is saved or posted.
                If Comprobante Is Nothing Then Throw New Exception("No fue posible timbrar el pago.")


                ' An accounting entry is generated here only when the configuration's posting
                ' process id is 0. Otherwise cxcFolioPoliza keeps whatever CreateOperacionPago
                ' gave it.
                If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                    SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                    OperacionPago.cxcFolioPoliza = (RecepcionPagosBAL.GenerarPolizaPagoMulti(PagoList, False, 0, Nothing, Date.MinValue))
                End If
                SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")

                ' The first payment is given the operation Id before saving. This Id still comes
                ' from the operation built above, because the stamped Id is assigned only after
                ' SaveMulti.
                PagoList(0).OperacionId = OperacionPago.Id
                RecepcionPagosBAL.SaveMulti(PagoList)

                Dim oBal As New CLS_OperacionBAL

                ' The operation takes its Id and book Id from the stamped document before it is
                ' saved.
                OperacionPago.Id = Comprobante.OperationId
                OperacionPago.BookId = Comprobante.OperationBookId
                oBal.Save(OperacionPago)

                ' This runs after oBal.Save, so each payment is linked to the stamped document and
                ' to the operation Id taken from it.
                For Each pago As CLS_Pago In PagoList
                    RecepcionPagosBAL.UpdatePagoGen(pago.Id, Comprobante.Id, Comprobante.ComprobanteBookId, OperacionPago.Id)
                Next

                Dim cadena As String = CStr(IIf(OperacionPago IsNot Nothing, $" y el comprobante [{OperacionPago.FolioSerie}-{OperacionPago.FolioNumber}]", ""))

                MessageBox.Show($"Pago generado correctamente con la poliza [{OperacionPago.cxcFolioPoliza}]{cadena}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)


                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                ' The form closes on success, and its in-memory tables and payment lists are not
                ' reused.
                Me.Close()

            Else
                MessageBox.Show("Cada complemento debe tener almenos una factura relacionada", "Complemento", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            MessageBox.Show("El pago debe tener almenos un complemento", "Pago", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Pago", MessageBoxButtons.OK)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

    Private Sub SimpleButtonVistaPrevia_Click(sender As Object, e As EventArgs) Handles SimpleButtonVistaPrevia.Click
    End Sub

    ''' <summary>
    ''' Holds the complement ID picked at the last generate click. The save handler uses it to
    ''' choose which PagoInfoExtra entry supplies the tax fields.
    ''' </summary>
    Dim ComplementoId As Integer


    ''' <summary>
    ''' With one complement checked, deletes that complement, its payment and its related-document
    ''' rows, then renumbers the instalments of later complements that pay the same invoices. When
    ''' every row is checked, it clears all tables and lists at once.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Dim IDSelect As Integer = 0
        Dim TotalRowDocRel As Object = 0
        Dim mensajedelete As String = String.Empty
        Dim IsSuccess As Boolean = False
        Dim ListRemove As New List(Of DataRow)
        Dim DocRelacionadoList As New List(Of CLS_DoctoRelacionado)

        If TempGridCheckMarksSelectionComplemento IsNot Nothing AndAlso TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then

            ' The ID is read as text and converted, because the ID column is a string column.
            IDSelect = CType(CType(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView).Row("ID").ToString(), Integer)

            mensajedelete = String.Format("¿Desea eliminar el [{0}] ?", CType(CType(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView).Row("Complemento").ToString(), String))

            ' Only an OK answer deletes anything. Cancel leaves all data as it was, and the grid
            ' is still refreshed.
            If DialogResult.OK = MessageBox.Show(mensajedelete, "Complementos", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then

                For row As Integer = 0 To GridViewComplementos.DataRowCount - 1
                    If GridViewComplementos.GetRowCellValue(row, "ID") = IDSelect Then
                        ' The grid row index is turned into its DtComplementos index, so a sorted
                        ' grid removes the right row.
                        DtComplementos.Rows.RemoveAt(GridViewComplementos.GetDataSourceRowIndex(row))
                        TotalRowDocRel = DtDocRelacionados.Rows.Count - 1

                        ' The same position is removed from all three lists, so PagoList,
                        ' PagoInfoExtra and PagoComplementoIds stay parallel.
                        If PagoComplementoIds.Contains(IDSelect) Then
                            Dim PosPagoBorrado As Integer = PagoComplementoIds.IndexOf(IDSelect)
                            PagoList.RemoveAt(PosPagoBorrado)
                            PagoInfoExtra.RemoveAt(PosPagoBorrado)
                            PagoComplementoIds.RemoveAt(PosPagoBorrado)
                        End If
                        ' The removed documents' amounts are copied into DocRelacionadoList before
                        ' their rows go, because the adjustment below needs the amount paid on
                        ' each one.
                        For Each dr As DataRow In DtDocRelacionados.Rows

                            If dr("ID") = IDSelect Then
                                ListRemove.Add(dr)

                                Dim DocRelacionado As New CLS_DoctoRelacionado
                                DocRelacionado.IdDocumento = dr("IdDocumento")
                                DocRelacionado.NumParcialidad = dr("NumParcialidad")
                                DocRelacionado.ImpSaldoAnt = dr("ImpSaldoAnt")
                                DocRelacionado.ImpPagado = dr("ImpPagado")
                                DocRelacionado.ImpSaldoInsoluto = dr("ImpSaldoInsoluto")
                                DocRelacionadoList.Add(DocRelacionado)

                            End If

                        Next

                        ' Rows are removed after the scan, because removing them inside the For
                        ' Each over DtDocRelacionados.Rows would break the enumeration.
                        For PosSave As Integer = 0 To ListRemove.Count - 1
                            DtDocRelacionados.Rows.Remove(ListRemove(PosSave))
                        Next

                        IsSuccess = True

                        TempGridCheckMarksSelectionComplemento.ClearSelection()
                    End If
                Next
            End If

            If IsSuccess Then
                If PagoList IsNot Nothing AndAlso PagoList.Count > 0 Then

                    Dim validdocumento As Boolean = False
                    Dim PosPago As Integer = 0

                    ' Example: complement 1 paid 100 on invoice X (instalment 1, previous 500,
                    ' remaining 400), and complement 2 paid 50 on X (instalment 2, previous 400,
                    ' remaining 350). Deleting complement 1 turns complement 2's row into
                    ' instalment 1, previous 500, remaining 450.
                    For Each item As CLS_DoctoRelacionado In DocRelacionadoList

                        ' For each later matching row, PosPago is looked up from the row's
                        ' complement ID in PagoComplementoIds.
                        For Each dr As DataRow In DtDocRelacionados.Rows

                            ' Only rows of complements with a higher ID than the deleted one are
                            ' adjusted, and only for the same invoice.
                            If dr("ID") > IDSelect AndAlso dr("IdDocumento") = item.IdDocumento Then
                                PosPago = PagoComplementoIds.IndexOf(CInt(dr("ID")))

                                dr("NumParcialidad") -= 1
                                dr("ImpSaldoAnt") = CDbl(dr("ImpSaldoAnt")) + CDbl(item.ImpPagado)
                                dr("ImpSaldoInsoluto") = CDbl(dr("ImpSaldoInsoluto")) + CDbl(item.ImpPagado)

                                ' The matching document inside that complement's stored payment
                                ' gets the same three new values, so the payment sent at save time
                                ' agrees with the grid.
                                For PosDR As Integer = 0 To PagoList(PosPago).Documentos.Count - 1
                                    If PagoList(PosPago).Documentos(PosDR).IdDocumento = item.IdDocumento Then
                                        PagoList(PosPago).Documentos(PosDR).NumParcialidad = CInt(dr("NumParcialidad"))
                                        PagoList(PosPago).Documentos(PosDR).ImpSaldoAnt = CDbl(dr("ImpSaldoAnt"))
                                        PagoList(PosPago).Documentos(PosDR).ImpSaldoInsoluto = CDbl(dr("ImpSaldoInsoluto"))
                                        Exit For
                                    End If

                                Next
                            End If
                        Next
                    Next

                End If
            End If
            GridControlComplementos.RefreshDataSource()
        Else
            ' When every row is checked, everything is reset at once. This also covers an empty
            ' grid with nothing checked, where both counts are zero.
            If TempGridCheckMarksSelectionComplemento.IsSelectedAll Or GridViewComplementos.RowCount = TempGridCheckMarksSelectionComplemento.SelectedCount Then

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
        End If


    End Sub

#Region "Procedimientos"
    ''' <summary>
    ''' Lower-cases the name and maps Spanish month names to 1 through 12, plus the English
    ''' "february". Any other text yields 0; for example, "Enero " with a trailing space gives 0.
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
    ''' Turns each checked invoice row into its operation. The row's num_doc and BookId identify the
    ''' stored invoice, and its FolioSeries gives the series used to look up the operation. Results
    ''' follow the selection order.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)

        Dim searchBAL As New CLS_SerieBAL
        Dim saldo As Double
        Dim facBAL As New CLS_ComprobanteBAL
        Dim operBAL As New CLS_OperacionBAL

        Dim operList As New List(Of CLS_OperacionInfo)

        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            saldo = CDbl(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Saldo"))

            ' A negative balance on any checked row aborts the whole list. Rows with zero balance
            ' were already removed by the search.
            If saldo < 0 Then
                operList.Clear()
                Throw New Exception("Se selecciono al menos una factura con saldo Negativo")
            End If
            Dim id = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"))
            Dim bookId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId"))
            Dim Series As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString()

            Dim serieInfo As New CLS_SerieInfo
            Dim comprobante As New CLS_ComprobanteInfo

            serieInfo = searchBAL.GetSeriesBySerie(Series)
            comprobante.Id = id
            comprobante.ComprobanteBookId = bookId
            comprobante = facBAL.GetComprobante(comprobante)
            operList.Add(operBAL.GetOperacionByComprobante(serieInfo, comprobante.OperationBookId, comprobante.OperationId))
        Next
        Return operList
    End Function

    ''' <summary>
    ''' For "Sinf" the project's database name is returned. For "Zalrevik" a full SQL connection
    ''' string is built. If several projects match, the last one wins. Any exception yields Nothing.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(Proyecto As String) As String
        ' Starts as Nothing, which is also the result when no project matches or the list is
        ' empty.
        Dim SinfConeccion As String = Nothing
        Try

            Dim prj = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim Proyectos = prj.DeserializeProjects

            If Proyectos IsNot Nothing AndAlso Proyectos.Count > 0 Then

                Select Case Proyecto
                    Case "Sinf"
                        For Each Proyect As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Proyectos
                            ' gGeneralConfig is read without a check, so the configuration must be
                            ' loaded before this is called. The search handler does so.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If Proyect.Id = CONFIG.ProjectCode Then
                                    SinfConeccion = Proyect.EbookDatabase
                                End If
                            Else
                                If Proyect.Id = gGeneralConfig.IdSINFProject Then
                                    SinfConeccion = Proyect.EbookDatabase
                                End If
                            End If

                        Next
                    Case "Zalrevik"
                        For Each Proyect As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Proyectos
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If Proyect.Id = CONFIG.ProjectCode Then
                                    SinfConeccion = SqlHelper.BuildSQLConnectionString(Proyect.EbookServer, Proyect.EbookUser, Proyect.EbookPassword, Proyect.EbookDatabase)
                                End If
                            Else
                                If Proyect.Id = gGeneralConfig.IdZalrevikProject Then
                                    SinfConeccion = SqlHelper.BuildSQLConnectionString(Proyect.EbookServer, Proyect.EbookUser, Proyect.EbookPassword, Proyect.EbookDatabase)
                                End If
                            End If
                        Next

                End Select
            End If

        Catch ex As Exception

        End Try

        Return SinfConeccion
    End Function
    ''' <summary>
    ''' Returns True when no payment exists yet. Otherwise, for each stored payment and each checked
    ''' invoice, the invoice's UUID is compared with the payment's documents, and a match whose
    ''' ImpSaldoInsoluto is zero or below returns False at once. With payments stored but no invoice
    ''' checked, result stays False.
    ''' </summary>
    Private Function ComprobarSaldo(ListaPago As List(Of CLS_Pago)) As Boolean
        Dim result As Boolean = False
        Dim IDDoc As String = String.Empty
        If ListaPago IsNot Nothing AndAlso ListaPago.Count > 0 Then
            For Each item As CLS_Pago In ListaPago
                If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount >= 1 Then

                    For Idx As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ' The invoice grid's UUID column is compared with IdDocumento, which is
                        ' the value InsertarDoctoRel writes into the document's UUID column.
                        IDDoc = CType(TempGridCheckMarksSelection.GetSelectedRow(Idx), System.Data.DataRowView).Row("UUID").ToString()
                        For Each DoctoRelacionado As CLS_DoctoRelacionado In item.Documentos
                            If IDDoc = DoctoRelacionado.IdDocumento Then
                                If CDbl(DoctoRelacionado.ImpSaldoInsoluto) > 0 Then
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
    ''' Shows the payment's documents as child rows of complement IdRel. On the first call the
    ''' tables are put into ds and related; after that, only documents not yet listed for that
    ''' complement are inserted.
    ''' </summary>
    Private Sub setDoctoRel(Pago As CLS_Pago, IdRel As String)

        ' A DataTable can belong to only one DataSet, and a relation name can be added only once,
        ' so this setup must run a single time. Contador records that it has run.
        If Contador = 0 Then
            ds.Tables.Add(DtComplementos)
            ds.Tables.Add(DtDocRelacionados)
            ' The final False creates the relation without constraints, so document rows are not
            ' forced to have a matching complement row.
            Dim relacion = New DataRelation("Doc", DtComplementos.Columns("ID"), DtDocRelacionados.Columns("ID"), False)
            ds.Relations.Add(relacion)
            Contador += 1
        End If


        ' IdRel is placed straight into the filter text; for example, complement 3 gives "ID = 3".
        Dim currentRowRel As Data.DataRow() = DtDocRelacionados.Select($"ID = {IdRel}")

        If currentRowRel IsNot Nothing AndAlso currentRowRel.Length > 0 Then

            Dim IsunderAdd As Boolean = False
            Dim DocRel As New CLS_DoctoRelacionado

            ' For each payment document, the inner loop exits on the first existing row with the
            ' same IdDocumento, so IsunderAdd ends True only when no row matched. Example:
            ' existing rows for X and Y with payment documents X, Y and Z insert only Z.
            For Each tmpdocRel As CLS_DoctoRelacionado In Pago.Documentos
                For Each relrow As Data.DataRow In currentRowRel
                    If relrow("IdDocumento").ToString().Trim() = tmpdocRel.IdDocumento Then
                        IsunderAdd = False
                        Exit For
                    Else
                        IsunderAdd = True
                        DocRel = tmpdocRel
                    End If
                Next

                If IsunderAdd Then
                    InsertarDoctoRel(DocRel, IdRel)
                    ' The table names are set before binding, because the grid is bound by looking
                    ' up "Compl" in ds.
                    DtComplementos.TableName = "Compl"
                    DtDocRelacionados.TableName = "Doc"

                    GridControlComplementos.DataSource = ds.Tables("Compl")
                End If
            Next

        Else

            ' This complement has no rows yet, so every document of the payment is inserted.
            For Each docREl As CLS_DoctoRelacionado In Pago.Documentos
                InsertarDoctoRel(docREl, IdRel)

                DtComplementos.TableName = "Compl"
                DtDocRelacionados.TableName = "Doc"
                GridControlComplementos.DataSource = ds.Tables("Compl")
            Next
        End If

        ' The refresh shows the new child rows even when the data source was not rebound.
        GridControlComplementos.RefreshDataSource()
    End Sub


#Region "Nuevo Codigo"

    ''' <summary>
    ''' Defines the 19 complement columns, all as text. InsertarComplemento relies on this column
    ''' order and ActualizaComplementos on these names.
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

    ''' <summary>
    ''' The new ID is the last row's ID plus one. An empty table gives 1 and "Complemento 1", and a
    ''' last row with ID 3 gives 4. After the last complement is deleted, its ID is handed out
    ''' again.
    ''' </summary>
    Private Sub InsertarComplemento()
        Dim ID As Integer = 0

        If DtComplementos IsNot Nothing AndAlso DtComplementos.Rows.Count > 0 Then
            ID = CInt(DtComplementos.Rows(DtComplementos.Rows.Count - 1)("ID"))
        End If

        Dim CurrentRow As DataRow = DtComplementos.NewRow()
        ' Values are set by position, index 0 to 18, matching the column order in
        ' CargarTablaComplementos. TipoCambioP, Monto and NumOperacion start at "0" and the rest
        ' start empty.
        CurrentRow(0) = ID + 1
        CurrentRow(1) = "Complemento " & CStr(ID + 1)
        CurrentRow(2) = ""
        CurrentRow(3) = ""
        CurrentRow(4) = ""
        CurrentRow(5) = "0"
        CurrentRow(6) = "0"
        CurrentRow(7) = "0"
        CurrentRow(8) = ""
        CurrentRow(9) = ""
        CurrentRow(10) = ""
        CurrentRow(11) = ""
        CurrentRow(12) = ""
        CurrentRow(13) = ""
        CurrentRow(14) = ""
        CurrentRow(15) = ""
        CurrentRow(16) = ""
        CurrentRow(17) = ""
        CurrentRow(18) = ""

        DtComplementos.Rows.Add(CurrentRow)

    End Sub
#End Region

    ''' <summary>
    ''' Defines the related-document columns in the order InsertarDoctoRel fills them by index.
    ''' Several names begin with a space, and any lookup of those columns by name must include it.
    ''' </summary>
    Private Sub CargarTablaDocRel()

        DtDocRelacionados.Columns.Add("ID")
        DtDocRelacionados.Columns.Add("Eliminar", System.Type.GetType("System.Boolean"))
        DtDocRelacionados.Columns.Add("IdDocumento")
        DtDocRelacionados.Columns.Add("Serie")
        DtDocRelacionados.Columns.Add(" Folio")
        DtDocRelacionados.Columns.Add(" MonedaDR")
        DtDocRelacionados.Columns.Add("TipoCambioDR")
        DtDocRelacionados.Columns.Add(" MetodoDePagoDR")
        DtDocRelacionados.Columns.Add("NumParcialidad")
        DtDocRelacionados.Columns.Add("ImpSaldoAnt")
        DtDocRelacionados.Columns.Add("ImpPagado")
        DtDocRelacionados.Columns.Add("ImpSaldoInsoluto")

    End Sub

    ''' <summary>
    ''' Appends one related-document row under complement idRel, filling the columns by position,
    ''' with the Eliminar flag starting False.
    ''' </summary>
    Private Sub InsertarDoctoRel(DoctoRel As CLS_DoctoRelacionado, idRel As String)
        Dim CurrentRow As DataRow = DtDocRelacionados.NewRow()
        Dim CurrentDoctoRel As CLS_DoctoRelacionado = DoctoRel

        CurrentRow(0) = idRel 'LLENAR ID DE COMEPMENTO
        CurrentRow(1) = False
        CurrentRow(2) = CurrentDoctoRel.IdDocumento 'UUID
        CurrentRow(3) = CurrentDoctoRel.Serie
        CurrentRow(4) = CurrentDoctoRel.Folio
        CurrentRow(5) = CurrentDoctoRel.MonedaDR
        ' A blank document exchange rate is stored as 1.
        CurrentRow(6) = If(String.IsNullOrWhiteSpace(CurrentDoctoRel.TipoCambioDR), 1, CurrentDoctoRel.TipoCambioDR)
        CurrentRow(7) = CurrentDoctoRel.MetodoDePagoDR
        CurrentRow(8) = CurrentDoctoRel.NumParcialidad
        CurrentRow(9) = CurrentDoctoRel.ImpSaldoAnt
        CurrentRow(10) = CurrentDoctoRel.ImpPagado
        CurrentRow(11) = CurrentDoctoRel.ImpSaldoInsoluto

        CurrentDoctoRel = Nothing
        DtDocRelacionados.Rows.Add(CurrentRow)

    End Sub




    ''' <summary>
    ''' Copies the payment's fields into the grid row of the single checked complement. Writing
    ''' through the view puts the values into the bound DtComplementos row. Nothing happens unless
    ''' exactly one complement is checked, which is why callers clear the selection only afterwards.
    ''' </summary>
    Private Sub ActualizaComplementos(Pago As CLS_Pago)
        Dim IDSelect As Integer = 0

        If TempGridCheckMarksSelectionComplemento IsNot Nothing AndAlso TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then

            IDSelect = CType(CType(TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView).Row("ID").ToString(), Integer)

            For row As Integer = 0 To GridViewComplementos.DataRowCount - 1
                If GridViewComplementos.GetRowCellValue(row, "ID") = IDSelect Then
                    GridViewComplementos.SetRowCellValue(row, "CuentaPago", Pago.CuentaPago)
                    GridViewComplementos.SetRowCellValue(row, "FormaDePagoP", Pago.FormaDePagoP)
                    GridViewComplementos.SetRowCellValue(row, "MonedaP", Pago.MonedaP)
                    ' A blank payment exchange rate is shown as 1, the same default used for
                    ' documents.
                    GridViewComplementos.SetRowCellValue(row, "TipoCambioP", If(String.IsNullOrWhiteSpace(Pago.TipoCambioP), 1, Pago.TipoCambioP))
                    GridViewComplementos.SetRowCellValue(row, "Monto", Pago.Monto)
                    GridViewComplementos.SetRowCellValue(row, "NumOperacion", Pago.NumOperacion)
                    GridViewComplementos.SetRowCellValue(row, "RfcEmisorCtaOrd", Pago.RfcEmisorCtaOrd)
                    GridViewComplementos.SetRowCellValue(row, "NomBancoOrdExt", Pago.NomBancoOrdExt)
                    GridViewComplementos.SetRowCellValue(row, "CtaOrdenante", Pago.CtaOrdenante)
                    GridViewComplementos.SetRowCellValue(row, "RfcEmisorCtaBen", Pago.RfcEmisorCtaBen)
                    GridViewComplementos.SetRowCellValue(row, "CtaBeneficiario", Pago.CtaBeneficiario)
                    GridViewComplementos.SetRowCellValue(row, "TipoCadPago", Pago.TipoCadPago)
                    GridViewComplementos.SetRowCellValue(row, "CertPago", Pago.CertPago)
                    GridViewComplementos.SetRowCellValue(row, "CadPago", Pago.CadPago)
                    GridViewComplementos.SetRowCellValue(row, "SelloPago", Pago.SelloPago)
                    GridViewComplementos.SetRowCellValue(row, "RFC", Pago.RFC)
                    GridViewComplementos.SetRowCellValue(row, "FechaPago", Pago.FechaPago)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Merges a newly generated payment into the complement's stored payment at PagoList index
    ''' IDSelect, but only when the document count changed; with the same count nothing is updated.
    ''' Every field is taken from the new payment except Monto, which adds both amounts: 100 stored
    ''' plus 50 new gives 150.
    ''' </summary>
    Private Sub ActualizaCompDocRel(PagoSeleccioando As CLS_Pago, Pago As CLS_Pago, IDSelect As Integer)

        If Not PagoSeleccioando.Documentos.Count = Pago.Documentos.Count Then
            PagoList(IDSelect).CadPago = Pago.CadPago
            PagoList(IDSelect).CertPago = Pago.CertPago
            PagoList(IDSelect).ComprobanteBookId = Pago.ComprobanteBookId
            PagoList(IDSelect).ComprobanteId = Pago.ComprobanteId
            PagoList(IDSelect).CtaBeneficiario = Pago.CtaBeneficiario
            PagoList(IDSelect).CtaOrdenante = Pago.CtaOrdenante
            PagoList(IDSelect).CuentaPago = Pago.CuentaPago
            PagoList(IDSelect).FechaPago = Pago.FechaPago
            PagoList(IDSelect).FormaDePagoP = Pago.FormaDePagoP
            PagoList(IDSelect).GranTotalPago = Pago.GranTotalPago
            PagoList(IDSelect).Id = Pago.Id
            PagoList(IDSelect).Impuestos = Pago.Impuestos
            PagoList(IDSelect).IsGenerated = Pago.IsGenerated
            PagoList(IDSelect).MonedaP = Pago.MonedaP
            PagoList(IDSelect).Monto = CDbl(PagoSeleccioando.Monto) + CDbl(Pago.Monto)
            PagoList(IDSelect).NomBancoOrdExt = Pago.NomBancoOrdExt
            PagoList(IDSelect).NumOperacion = Pago.NumOperacion
            PagoList(IDSelect).OperacionId = Pago.OperacionId
            PagoList(IDSelect).RFC = Pago.RFC
            PagoList(IDSelect).RfcEmisorCtaBen = Pago.RfcEmisorCtaBen
            PagoList(IDSelect).RfcEmisorCtaOrd = Pago.RfcEmisorCtaOrd
            PagoList(IDSelect).SelloPago = Pago.SelloPago
            PagoList(IDSelect).TipoCadPago = Pago.TipoCadPago
            PagoList(IDSelect).TipoCambioP = Pago.TipoCambioP
            PagoList(IDSelect).TotalPropina = Pago.TotalPropina
            ' The stored document list is emptied and then replaced by the new payment's list, so
            ' the documents now come only from the new payment.
            PagoList(IDSelect).Documentos.Clear()
            PagoList(IDSelect).Documentos = Pago.Documentos
            ' The extra text from this generation replaces the complement's previous entry.
            PagoInfoExtra(IDSelect) = Extra

            ' IDSelect is the PagoList index, so PagoComplementoIds gives back the complement ID.
            setDoctoRel(Pago, PagoComplementoIds(IDSelect))
            ' Relies on the complement still being checked, so the selections are cleared only
            ' after its grid row is updated.
            ActualizaComplementos(Pago)
            TempGridCheckMarksSelection.ClearSelection()
            TempGridCheckMarksSelectionComplemento.ClearSelection()
        End If
    End Sub

#End Region

End Class
