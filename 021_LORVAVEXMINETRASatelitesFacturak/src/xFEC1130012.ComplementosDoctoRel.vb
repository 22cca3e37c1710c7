' Keeps two in-memory tables, payment complements and their related documents, joined in a DataSet
' and shown in a master-detail grid, and adds a lookup helper for the header table of a book.
' InsertarSegundoComplemento checks each operation in Auto_OperacionList and then generates a
' payment with CLS_RecepcionPagos.GenerarPagoMulti. It either refreshes an existing PagoList entry
' through ActualizaCompDocRel or appends a new one; both paths end in setDoctoRel and
' ActualizaComplementos, which write into the tables and the grid. CargarTablaComplementos and
' CargarTablaDocRel must create the columns before any row is inserted, because rows are filled by
' column index. PagoList and PagoInfoExtra are kept index-aligned, and the form-level ID,
' ComplementoId and bEnableEvents carry state between the methods.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class xFEC1130012
    Inherits eBookGeneralRibbonForm

#Region " Miembros "

#End Region

#Region " Metodos "

    ''' <summary>
    ''' Builds a CLS_TabEstInfo from the book's header table and up to six of its base fields,
    ''' builds a row filter, and runs CLS_PERFORMHELP against the sender control. It runs only while
    ''' bEnableEvents is True and clears the flag while working, so events raised when the help
    ''' fills the sender do not re-enter it; the Finally block restores both the flag and the
    ''' cursor.
    ''' </summary>
    Private Sub CargarAyuda(sender As Object, BookName As String, HeaderFields As CLS_Template_Field_Collection)

        '1. Obtener las propiedades para pintar la ayuda.
        Dim baseFieldCol As New CLS_Template_Field_Collection
        Dim filter As String = ""

        If Me.bEnableEvents Then
            Try
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                '1. Obtener la plantilla con sus datos del encabezado.
                Dim HeaderTable As String = New CLS_Book().GetBook(BookName).HeaderTableName

                '2. Crear el objeto de tablas con sus propiedades.
                Dim tab As New CLS_TabEstInfo
                With tab
                    .Description = "Ayuda de Sucursales"
                    .TableName = HeaderTable

                    '3. Llenar los valores del encabezado.
                    If HeaderFields IsNot Nothing AndAlso HeaderFields.Count > 0 Then
                        ' Only the first six base fields reach Field1..Field6 and
                        ' Header1..Header6; later ones fall through the Select Case. The index
                        ' advances only for non-null fields, so a Nothing entry leaves no empty
                        ' slot.
                        baseFieldCol = CLS_Template_Field_Collection.getBaseFields(HeaderFields)

                        If baseFieldCol IsNot Nothing AndAlso baseFieldCol.Count > 0 Then
                            Dim index As Integer = 0
                            For Each fld As CLS_Template_Fields In baseFieldCol
                                If fld IsNot Nothing Then
                                    Select Case index
                                        Case 0
                                            .Field1 = fld.FieldName
                                            .Header1 = fld.Description
                                        Case 1
                                            .Field2 = fld.FieldName
                                            .Header2 = fld.Description
                                        Case 2
                                            .Field3 = fld.FieldName
                                            .Header3 = fld.Description
                                        Case 3
                                            .Field4 = fld.FieldName
                                            .Header4 = fld.Description
                                        Case 4
                                            .Field5 = fld.FieldName
                                            .Header5 = fld.Description
                                        Case 5
                                            .Field6 = fld.FieldName
                                            .Header6 = fld.Description
                                    End Select
                                    index += 1
                                End If
                            Next
                        End If
                    End If

                    '6. Filtrar por usuario que genero las facturas y por estatus.
                    filter = CStr(IIf(PredefinedFilter.Trim() <> String.Empty, "(" & PredefinedFilter & ") AND ", ""))
                    ' Users without the all-branches permission who are pre-invoicers see only
                    ' their own documents; single quotes in the login are doubled so the value
                    ' stays inside the quoted literal.
                    If gUsuario.Permisos(CInt(eFXPermisos.USUARIO_TODAS_SUCURSALES)) = False AndAlso gUsuario.Permisos(eFXPermisos.USUARIO_ES_PREFACTURISTA) Then
                        filter &= "usuario = '" & Replace(gUsuario.Login, "'", "''") & "' and num_doc > 0"
                    Else
                        filter &= "num_doc > 0"
                    End If

                    '7. Realizar ayuda.
                    Dim HelpClass As New CLS_PERFORMHELP(sender, tab, False, filter, 0)
                    HelpClass.PerformHelp()

                    '8. Si ayudo entonces hacer el siguiente control para que salte el enfoque.
                    If sender.Text.Trim <> "" Then
                        bEnableEvents = True
                        Me.ProcessTabKey(True)
                        bEnableEvents = False
                    End If

                End With
            Catch ex As Exception
                ' Only the message is kept, prefixed with the method name; the original exception
                ' is not attached as InnerException.
                Throw New Exception(String.Format("CargarAyuda: {0}", ex.Message))
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Adds the payment's documents to DtDocRelacionados under complement IdRel, skipping any
    ''' IdDocumento already stored for it. For example, with stored A and B and incoming A and C, A
    ''' hits a match and exits the inner loop with agregar False, while C matches no row and is
    ''' inserted.
    ''' </summary>
    Private Sub setDoctoRel(Pago As CLS_Pago, IdRel As String)
        ' Contador at 0 marks the first call. The tables join ds and the "Doc" relation links them
        ' by ID, without constraints. Adding a table or relation of the same name a second time
        ' would throw, so this runs once.
        If Contador = 0 Then
            ds.Tables.Add(DtComplementos)
            ds.Tables.Add(DtDocRelacionados)
            Dim dr1 = New DataRelation("Doc", DtComplementos.Columns("ID"), DtDocRelacionados.Columns("ID"), False)
            ds.Relations.Add(dr1)
            Contador += 1
        End If
        ' Rows already stored for this complement; an empty result sends every document to the
        ' Else branch.
        Dim Docto() As DataRow = DtDocRelacionados.Select(String.Format("ID = {0}", IdRel))
        If Docto IsNot Nothing AndAlso Docto.Length > 0 Then
            Dim agregar = False
            Dim DoctoEncontrado As New CLS_DoctoRelacionado
            For Each Docto_Rel As CLS_DoctoRelacionado In Pago.Documentos
                For Each dr As DataRow In Docto
                    If dr("IdDocumento").ToString.Trim = Docto_Rel.IdDocumento Then
                        agregar = False
                        Exit For
                    Else
                        agregar = True
                        DoctoEncontrado = Docto_Rel
                    End If
                Next
                If agregar = True Then
                    InsertarDoctoRel(DoctoEncontrado, IdRel)
                    ' Names are set before binding so ds.Tables("Compl") resolves, and the grid
                    ' gets the master table whose "Doc" relation leads to the document rows.
                    DtComplementos.TableName = "Compl"
                    DtDocRelacionados.TableName = "Doc"
                    GridControlComplementos.DataSource = ds.Tables("Compl")
                End If
            Next
        Else
            For Each Docto_Rel In Pago.Documentos
                InsertarDoctoRel(Docto_Rel, IdRel)
                DtComplementos.TableName = "Compl"
                DtDocRelacionados.TableName = "Doc"
                GridControlComplementos.DataSource = ds.Tables("Compl")
            Next
        End If
        ' Rows were added straight to the DataTables, so the grid is told to re-read its source.
        GridControlComplementos.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Columns are added by name only, so each holds strings. InsertarComplemento writes by
    ''' position 0..18, so a new column must go at the end or the indexes shift.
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
    ''' New ID is the last row's ID plus one, or 1 for an empty table; with last ID 3 the row
    ''' becomes ID 4, "Complemento 4". It reads the last row, not the highest ID. Amount-like fields
    ''' start at "0" and the rest empty.
    ''' </summary>
    Private Sub InsertarComplemento()

        Dim rowId As Integer = CInt(If(DtComplementos IsNot Nothing AndAlso DtComplementos.Rows.Count > 0, DtComplementos.Rows(DtComplementos.Rows.Count - 1)("ID"), 0))

        Dim DR2 As DataRow = DtComplementos.NewRow()
        DR2(0) = rowId + 1
        DR2(1) = "Complemento " & CStr(rowId + 1)  'agregar consecutivo 
        DR2(2) = ""
        DR2(3) = ""
        DR2(4) = ""
        DR2(5) = "0"
        DR2(6) = "0"
        DR2(7) = "0"
        DR2(8) = ""
        DR2(9) = ""
        DR2(10) = ""
        DR2(11) = ""
        DR2(12) = ""
        DR2(13) = ""
        DR2(14) = ""
        DR2(15) = ""
        DR2(16) = ""
        DR2(17) = ""
        DR2(18) = ""
        DtComplementos.Rows.Add(DR2)

    End Sub
    ''' <summary>
    ''' Column order matches the positions 0..10 written by InsertarDoctoRel.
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

    Private Sub InsertarDoctoRel(ByVal DoctoRel As CLS_DoctoRelacionado, ByVal idRel As String)

        Dim DR As DataRow = DtDocRelacionados.NewRow()

        With DoctoRel

            ' The complement ID links this row to its parent through the "Doc" relation.
            DR(0) = idRel
            DR(1) = .IdDocumento
            DR(2) = .Serie
            DR(3) = .Folio
            DR(4) = .MonedaDR
            ' A blank exchange rate is stored as 1.
            DR(5) = If(String.IsNullOrWhiteSpace(.TipoCambioDR), 1, .TipoCambioDR)
            DR(6) = .MetodoDePagoDR
            DR(7) = .NumParcialidad
            DR(8) = .ImpSaldoAnt
            DR(9) = .ImpPagado
            DR(10) = .ImpSaldoInsoluto

        End With
        DtDocRelacionados.Rows.Add(DR)

    End Sub

    ''' <summary>
    ''' Copies the payment header into every grid row whose ID cell equals the form-level ID. With
    ''' InitialPag set, ID is forced to 1; otherwise it needs a focused row (handle &gt;= 0) or
    ''' Auto, and does nothing without them.
    ''' </summary>
    Private Sub ActualizaComplementos(Pago As CLS_Pago)
        Dim rowselect As Integer
        rowselect = GridViewComplementos.FocusedRowHandle

        If InitialPag IsNot Nothing Then
            ID = 1
        Else
            If rowselect >= 0 Or Auto = True Then
            Else
                Exit Sub
            End If
        End If

        For x = 0 To GridViewComplementos.DataRowCount - 1
            ' Writing through the view updates the bound DataRow in DtComplementos.
            If GridViewComplementos.GetRowCellValue(x, "ID") = (ID) Then

                GridViewComplementos.SetRowCellValue(x, "CuentaPago", Pago.CuentaPago)
                GridViewComplementos.SetRowCellValue(x, "FormaDePagoP", Pago.FormaDePagoP)
                GridViewComplementos.SetRowCellValue(x, "MonedaP", Pago.MonedaP)
                ' A blank payment exchange rate is shown as 1, as for the documents.
                GridViewComplementos.SetRowCellValue(x, "TipoCambioP", If(String.IsNullOrWhiteSpace(Pago.TipoCambioP), 1, Pago.TipoCambioP))
                GridViewComplementos.SetRowCellValue(x, "Monto", Pago.Monto)
                GridViewComplementos.SetRowCellValue(x, "NumOperacion", Pago.NumOperacion)
                GridViewComplementos.SetRowCellValue(x, "RfcEmisorCtaOrd", Pago.RfcEmisorCtaOrd)
                GridViewComplementos.SetRowCellValue(x, "NomBancoOrdExt", Pago.NomBancoOrdExt)
                GridViewComplementos.SetRowCellValue(x, "CtaOrdenante", Pago.CtaOrdenante)
                GridViewComplementos.SetRowCellValue(x, "RfcEmisorCtaBen", Pago.RfcEmisorCtaBen)
                GridViewComplementos.SetRowCellValue(x, "CtaBeneficiario", Pago.CtaBeneficiario)
                GridViewComplementos.SetRowCellValue(x, "TipoCadPago", Pago.TipoCadPago)
                GridViewComplementos.SetRowCellValue(x, "CertPago", Pago.CertPago)
                GridViewComplementos.SetRowCellValue(x, "CadPago", Pago.CadPago)
                GridViewComplementos.SetRowCellValue(x, "SelloPago", Pago.SelloPago)
                GridViewComplementos.SetRowCellValue(x, "RFC", Pago.RFC)
                GridViewComplementos.SetRowCellValue(x, "FechaPago", Pago.FechaPago)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Overwrites PagoList(rwSelected) field by field with the newly generated payment, keeping the
    ''' same object in the list. The caller passes a zero-based index and the one-based complement
    ''' ID, e.g. 1 and 2.
    ''' </summary>
    Private Sub ActualizaCompDocRel(ByVal PagoSeleccioando As CLS_Pago, ByVal Pago As CLS_Pago, ByVal rwSelected As Integer, ByVal IDSelect As Integer)

        PagoList(rwSelected).CadPago = Pago.CadPago
        PagoList(rwSelected).CertPago = Pago.CertPago
        PagoList(rwSelected).ComprobanteBookId = Pago.ComprobanteBookId
        PagoList(rwSelected).ComprobanteId = Pago.ComprobanteId
        PagoList(rwSelected).CtaBeneficiario = Pago.CtaBeneficiario
        PagoList(rwSelected).CtaOrdenante = Pago.CtaOrdenante
        PagoList(rwSelected).CuentaPago = Pago.CuentaPago
        PagoList(rwSelected).FechaPago = Pago.FechaPago
        PagoList(rwSelected).FormaDePagoP = Pago.FormaDePagoP
        PagoList(rwSelected).GranTotalPago = Pago.GranTotalPago
        PagoList(rwSelected).Id = Pago.Id
        PagoList(rwSelected).Impuestos = Pago.Impuestos
        PagoList(rwSelected).IsGenerated = Pago.IsGenerated
        PagoList(rwSelected).MonedaP = Pago.MonedaP
        ' The round trip through Double normalises the text; under a culture with dot decimals
        ' "100.50" becomes "100.5". Text that isn't a number throws here.
        PagoList(rwSelected).Monto = CStr(CDbl(Pago.Monto))
        PagoList(rwSelected).NomBancoOrdExt = Pago.NomBancoOrdExt
        PagoList(rwSelected).NumOperacion = Pago.NumOperacion
        PagoList(rwSelected).OperacionId = Pago.OperacionId
        PagoList(rwSelected).RFC = Pago.RFC
        PagoList(rwSelected).RfcEmisorCtaBen = Pago.RfcEmisorCtaBen
        PagoList(rwSelected).RfcEmisorCtaOrd = Pago.RfcEmisorCtaOrd
        PagoList(rwSelected).SelloPago = Pago.SelloPago
        PagoList(rwSelected).TipoCadPago = Pago.TipoCadPago
        PagoList(rwSelected).TipoCambioP = Pago.TipoCambioP
        PagoList(rwSelected).TotalPropina = Pago.TotalPropina
        ' Clear empties the list the entry held, then the entry takes Pago's own document list.
        PagoList(rwSelected).Documentos.Clear()
        PagoList(rwSelected).Documentos = Pago.Documentos
        ' PagoInfoExtra must stay index-aligned with PagoList; it receives the form-level Extra
        ' handed to GenerarPagoMulti.
        PagoInfoExtra(rwSelected) = Extra

        ' setDoctoRel only adds documents not yet stored for this ID, so rows for documents no
        ' longer in the payment remain.
        setDoctoRel(Pago, CStr(IDSelect))
        ActualizaComplementos(Pago)
    End Sub

    ''' <summary>
    ''' Needs at least one complement row. The check loop throws on the first operation that fails,
    ''' and the Catch shows that message, so nothing is generated for any operation.
    ''' </summary>
    Private Sub InsertarSegundoComplemento()
        Dim rowselect As Integer
        Try

            bEnableEvents = True

            If DtComplementos.Rows.Count > 0 Then

                OperacionList = Auto_OperacionList

                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()

                'Configurar la conexión
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
                ' The configuration and the accounting connection string load lazily, only when
                ' missing.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If
                If gGeneralConfig IsNot Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then GetSinfConnectionString()
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                Dim UseBooksBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
                ' A client is looked up by RFC alone when IDCliente is 0, otherwise by RFC and ID.
                ' The invoice balance is then read from the accounting system using the client's
                ' account.
                For index = 0 To OperacionList.Count - 1
                    Dim Cliente As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                    If OperacionList(index).IDCliente = 0 Then
                        Cliente = UseBooksBAL.GetClient(OperacionList(index).Receptor.Rfc)
                    Else
                        Cliente = UseBooksBAL.GetClient(OperacionList(index).Receptor.Rfc, OperacionList(index).IDCliente)
                    End If

                    Dim SaldoFac As Double

                    If Cliente Is Nothing OrElse String.IsNullOrEmpty(Cliente.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", OperacionList(index).Receptor.Rfc))
                    Else
                        SaldoFac = Convert.ToDouble(New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}.GetSaldoFactura(Cliente.CveCtaContable, OperacionList(index).FolioNumber))
                    End If

                    ' An empty or "0" receivables policy folio means the invoice was never posted.
                    If String.IsNullOrEmpty(OperacionList(index).cxcFolioPoliza) OrElse OperacionList(index).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", OperacionList(index).FolioNumber))
                    End If

                    ' A zero or negative balance means the invoice is already fully paid.
                    If SaldoFac <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If

                Next


                Dim Pago As CLS_Pago
                Pago = New CLS_Pago

                ' In Auto mode the ID is the row count, so 2 rows give ID 2, which matches the row
                ' IDs only while they run 1, 2, .... Manual mode reads the ID of the last row.
                If Auto = True Then
                    ID = GridViewComplementos.DataRowCount
                    ComplementoId = ID
                Else
                    rowselect = GridViewComplementos.DataRowCount
                    ComplementoId = CInt(GridViewComplementos.GetRowCellValue(rowselect - 1, "ID").ToString)
                    ID = CInt(GridViewComplementos.GetRowCellValue(rowselect - 1, "ID").ToString)
                End If

                ' ComplementoId is one-based into PagoList. With 2 payments, ID 2 picks
                ' PagoList(1) to regenerate, while ID 3 leaves Pago as Nothing and yields a new
                ' payment.
                If PagoList.Count > 0 Then
                    If PagoList.Count >= ComplementoId Then
                        Pago = PagoList(ComplementoId - 1)
                    Else
                        Pago = Nothing
                    End If
                Else
                    Pago = Nothing
                End If

                Dim PagoGenerado As New CLS_Pago


                If OperacionList IsNot Nothing AndAlso OperacionList.Count >= 0 Then

                    Extra = String.Empty

                    ' The existing payment (or Nothing) and the whole PagoList go in together, so
                    ' GenerarPagoMulti can work from prior payments.
                    PagoGenerado = New CLS_RecepcionPagos() With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}.GenerarPagoMulti(OperacionList, Pago, PagoList, Extra, "17", False, Nothing)

                    If Pago IsNot Nothing Then
                        If PagoGenerado IsNot Nothing Then
                            ActualizaCompDocRel(Pago, PagoGenerado, ComplementoId - 1, ComplementoId)
                        End If
                    Else
                        ' New payment: both lists grow together, its documents and header fill the
                        ' grid, and Auto_OperacionList is rebuilt against the updated PagoList.
                        If PagoGenerado IsNot Nothing Then
                            PagoList.Add(PagoGenerado)
                            PagoInfoExtra.Add(Extra)
                            setDoctoRel(PagoGenerado, CStr(ComplementoId))
                            ActualizaComplementos(PagoGenerado)
                            Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList)
                        Else
                            ' When nothing was generated, the last grid row is dropped if it holds
                            ' this ID, using the grid row position as the DataTable index.
                            If GridViewComplementos.RowCount > 0 AndAlso CInt(GridViewComplementos.GetRowCellValue(GridViewComplementos.RowCount - 1, "ID")) = ID Then
                                DtComplementos.Rows.RemoveAt(GridViewComplementos.RowCount - 1)
                                GridControlComplementos.RefreshDataSource()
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
            ' Errors end here as a message box and are not passed to the caller.
            MessageBox.Show(ex.Message, "Facturas", MessageBoxButtons.OK)
        Finally
            ' Runs on every path, including the no-rows message and a thrown check, leaving events
            ' on and the wait form closed.
            bEnableEvents = True
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

        End Try
    End Sub

#End Region

End Class
