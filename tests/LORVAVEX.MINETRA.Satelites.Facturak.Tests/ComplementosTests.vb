' Tests the Facturak complements against real databases. Many tests make a fresh database with
' NewDatabase and create, through CLS_Book.CreateBook, the books the business object under test
' describes. They then save through the business or data layer and read the rows back with plain
' SQL on the header table that CLS_MAESTRA names for each book. NewDatabase repoints the
' process-wide [GLOBAL].CONFIG and gUsuario, so it runs before any business object that may read
' them. The payroll tests feed one retirement complement, as entities or as XML, through each CFDI
' version's path and compare the movement rows produced.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA

''' <summary>
''' The complements of an operation, each in its book, against the SQL Server stand-in (a database per test).
''' </summary>
Public Class ComplementosTests
    ''' <summary>
    ''' The GUID in N format is 32 hex digits without dashes, so the name is unique per call and
    ''' valid as an unquoted identifier in CREATE DATABASE. The statement runs on a connection to
    ''' master because the new database does not exist yet.
    ''' </summary>
    Private Shared Function NewDatabase() As String
        Dim name As String = "FacturakLib_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        ' Both globals are replaced on every call, so a test that calls NewDatabase twice, as
        ' ReceiptOfAPaymentInAnotherDatabaseIsReadThere does, leaves them pointing at the database
        ' made last.
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = Server & name}
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "test"}
        ' Callers get a full connection string, not the bare name, so it can go straight to
        ' CLS_Book and the business objects.
        Return Server & name
    End Function

    ''' <summary>
    ''' Local taxes of an imported CFDI (as CLS_IoXMLBAL saves them for Zalrevik): the header saved first, its withheld
    ''' and transferred taxes linked to the header's id, and a re-import clearing the old header.
    ''' </summary>
    <Fact>
    Public Sub SavesTheHeaderAndLinksItsTaxesThenDeleteOldClearsIt()
        Dim cs As String = NewDatabase()
        Dim impuestos As New CLS_ImpuestosLocalesBAL With {.TypeModule = CLS_ImpuestosLocalesBAL.TypeSystem.Zalrevik}
        Dim retenciones As New CLS_RetencionesLocalesBAL With {.TypeModule = CLS_RetencionesLocalesBAL.TypeSystem.Zalrevik}
        Dim traslados As New CLS_TrasladosLocalesBAL With {.TypeModule = CLS_TrasladosLocalesBAL.TypeSystem.Zalrevik}
        ' All three books must exist before any Save, because the header, the withheld taxes and
        ' the transferred taxes are written to separate books.
        For Each s In {impuestos.GetBookStructure("Facturak"), retenciones.GetBookStructure("Facturak"), traslados.GetBookStructure("Facturak")}
            Call New CLS_Book(cs).CreateBook(s)
        Next

        ' The header's Save returns its new id, which both tax rows below carry as
        ' IdImpuestoLocal. All three rows share IdComprobante 41, the key DeleteOld takes later.
        ' Amounts go in as strings.
        Dim id As Integer = impuestos.Save(New CLS_ImpuestosLocalesInfo With {.IdComprobante = 41, .Version = "1.0", .TotaldeRetenciones = "15.00", .TotaldeTraslados = "8.00"}, cs)
        Assert.True(id > 0)
        retenciones.Save(New CLS_RetencionesLocalesInfo With {.IdComprobante = 41, .IdImpuestoLocal = id, .ImpLocRetenido = "ISN", .TasadeRetencion = "3", .Importe = "15.00"}, cs)
        traslados.Save(New CLS_TrasladosLocalesInfo With {.IdComprobante = 41, .IdImpuestoLocal = id, .ImpLocTrasladado = "ISH", .TasadeTraslado = "2", .Importe = "8.00"}, cs)

        ' Reads a book's rows from the header table name CLS_MAESTRA resolves for it, keeping only
        ' rows whose NUM_DOC is positive.
        Dim rows = Function(book As String) DataAccess.SqlHelper.ExecuteDatatable("select * from " &
            New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName(book) & " where NUM_DOC > 0", cs)
        Dim header = rows(CLS_ImpuestosLocalesBAL.BookName)
        Assert.Equal(1, header.Rows.Count)
        ' The string 15.00 saved as TotaldeRetenciones comes back and is compared as the decimal
        ' 15 after CDec.
        Assert.Equal(15D, CDec(header.Rows(0)("TotaldeRetenciones")))
        ' The withheld tax row must hold the header id returned by Save, so the link is by id and
        ' not only by IdComprobante.
        Assert.Equal(id, CInt(rows(CLS_RetencionesLocalesBAL.BookName).Rows(0)("IdImpuestoLocal")))
        Assert.Equal("ISH", rows(CLS_TrasladosLocalesBAL.BookName).Rows(0)("ImpLocTrasladado").ToString())

        ' DeleteOld is given the voucher id 41, not the header id, and afterwards the header query
        ' must find no rows.
        impuestos.DeleteOld(41)
        Assert.Equal(0, rows(CLS_ImpuestosLocalesBAL.BookName).Rows.Count)
    End Sub

    ''' <summary>The used-vehicle complement: saved for an operation and found again by that operation only.</summary>
    <Fact>
    Public Sub VehiculoUsadoIsFoundByItsOperation()
        ' The database comes from Server & FacturakDatabase() rather than NewDatabase, so the
        ' globals are not repointed. The DAO gets this connection string, while the business
        ' object is given none.
        Dim cs As String = Server & FacturakDatabase()
        Dim bal As New CLS_VehiculosUsadosBAL
        Dim dao As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_VehiculosUsadosDAO With {.ConnectionString = cs}
        ' Stored under book 5, operation 9; the lookup below must match both numbers.
        dao.Insert(New CLS_VehiculoUsadoInfo With {.OperacionBookId = 5, .OperacionId = 9, .Marca = "Nissan", .NIV = "3N1AB7AP5KY000001", .MontoAdquisicion = 120000D})

        Dim found = bal.GetComplementoByOperationId(5, 9)
        Assert.Equal("Nissan", found.Marca)
        Assert.Equal("3N1AB7AP5KY000001", found.NIV)
        Assert.Equal(120000D, found.MontoAdquisicion)
        ' Same book, operation 10: nothing was saved for it, so the lookup returns Nothing rather
        ' than the complement of operation 9.
        Assert.Null(bal.GetComplementoByOperationId(5, 10))
    End Sub

    ''' <summary>A payroll 1.2 complement with two other payments, only the first with an employment subsidy: the second keeps none.</summary>
    <Fact>
    Public Sub PayrollSubsidyStaysWithItsOwnOtherPayment()
        ' Only a bare configuration is set; this test makes no database of its own and builds the
        ' complement from a DataSet.
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99()
        Dim ds As New DataSet
        ' ReadXml infers one table per element. The SubsidioAlEmpleo row is nested under the first
        ' OtroPago only, so the second payment has no child row to map.
        ds.ReadXml(New IO.StringReader("<Nomina Version=""1.2"" TipoNomina=""O""><OtrosPagos>" &
            "<OtroPago TipoOtroPago=""002"" Clave=""A"" Concepto=""Subsidio"" Importe=""10""><SubsidioAlEmpleo SubsidioCausado=""10""/></OtroPago>" &
            "<OtroPago TipoOtroPago=""999"" Clave=""B"" Concepto=""Otro"" Importe=""5""/></OtrosPagos></Nomina>"))
        Dim comprobante As New Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante With {.Complemento = New Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteComplemento}

        Dim nomina = New Satelites.Facturak.Business.CLS_ReciboBAL().CreateNomina12Object3_3(ds, comprobante)

        Assert.Equal(10D, nomina.OtrosPagos(0).SubsidioAlEmpleo.SubsidioCausado)
        ' The second payment must not borrow the first payment's subsidy: its SubsidioAlEmpleo
        ' stays Nothing.
        Assert.Null(nomina.OtrosPagos(1).SubsidioAlEmpleo)
    End Sub

    ''' <summary>The receipts' book (gRecibos) as the Zalrevik setup makes it, in a database of the test's own.</summary>
    Private Shared Function NewRecibosBook() As Satelites.Facturak.Business.CLS_ReciboBAL
        ' Through NewDatabase, this also repoints the globals at the new database before the
        ' receipts' book is created there.
        Dim cs As String = NewDatabase()
        Dim recibos As New Satelites.Facturak.Business.CLS_ReciboBAL
        Call New CLS_Book(cs).CreateBook(recibos.GetBookStructure("Facturak"))
        Return recibos
    End Function

    ''' <summary>A payroll 1.2 complement of two perceptions and a retirement paid in one exhibition, as the 3.3 and 4.0 imports
    ''' build it.</summary>
    Private Shared Function NominaConJubilacionEntity() As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        ' The figures match the XML constant below: gravado 2000 + 1500 = 3500, the TotalGravado
        ' and TotalPercepciones there, and TotalUnaExhibicion 1500 equals the retirement
        ' perception's amount. So the 3.2, 3.3 and 4.0 paths start from the same numbers.
        Return New CFDLib.Entities.Complementos.Nomina12.NominaEntity With {
            .Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity With {.NumEmpleado = "7"},
            .Percepciones = New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity With {
                .Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity) From {
                    New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity With {.TipoPercepcion = "001", .Clave = "P1", .Concepto = "Sueldo", .ImporteGravado = 2000D},
                    New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity With {.TipoPercepcion = "039", .Clave = "P2", .Concepto = "Jubilacion", .ImporteGravado = 1500D}},
                .JubilacionPensionRetiro = New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity With {.TotalUnaExhibicion = 1500D}}}
    End Function

    ''' <summary>The same complement as the XML of a 3.2 receipt holds it.</summary>
    Private Const NominaConJubilacion As String = "<nomina12:Nomina xmlns:nomina12=""http://www.sat.gob.mx/nomina12"" Version=""1.2"" TipoNomina=""O"" " &
        "FechaPago=""2024-01-15"" FechaInicialPago=""2024-01-01"" FechaFinalPago=""2024-01-15"" NumDiasPagados=""15"" TotalPercepciones=""3500"">" &
        "<nomina12:Receptor Curp=""XEXX010101HNEXXXA4"" NumEmpleado=""7"" TipoContrato=""01"" TipoRegimen=""02"" PeriodicidadPago=""04"" ClaveEntFed=""JAL""/>" &
        "<nomina12:Percepciones TotalJubilacionPensionRetiro=""1500"" TotalGravado=""3500"" TotalExento=""0"">" &
        "<nomina12:Percepcion TipoPercepcion=""001"" Clave=""P1"" Concepto=""Sueldo"" ImporteGravado=""2000"" ImporteExento=""0""/>" &
        "<nomina12:Percepcion TipoPercepcion=""039"" Clave=""P2"" Concepto=""Jubilacion"" ImporteGravado=""1500"" ImporteExento=""0""/>" &
        "<nomina12:JubilacionPensionRetiro TotalUnaExhibicion=""1500"" IngresoAcumulable=""1500"" IngresoNoAcumulable=""0""/>" &
        "</nomina12:Percepciones></nomina12:Nomina>"

    ''' <summary>A CFDI 4.0 payroll receipt with two perceptions and a retirement node: one retirement (J) row, after both
    ''' perception rows.</summary>
    <Fact>
    Public Sub Payroll40WithTwoPerceptionsGivesOneRetirementRow()
        Dim recibos = NewRecibosBook()
        Dim comprobante As New CFDlibSerializer.Entities.Cfd40.Comprobante With {.Serie = "N", .Folio = "1", .Moneda = "MXN",
            .Receptor = New CFDlibSerializer.Entities.Cfd40.ComprobanteReceptor With {.Rfc = "XEXX010101000", .Nombre = "Ana"},
            .Conceptos = {New CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto With {.Descripcion = "Pago de nomina"}}}

        ' An empty file path is passed with the entity and the voucher; the movement types of the
        ' header rows are collected in row order.
        Dim tipos = recibos.GetNomina12BookDataSet4_0_List("", NominaConJubilacionEntity(), comprobante, "UUID-1").HeaderTable.Rows.
            Cast(Of DataRow)().Select(Function(r) r("TipoMovimiento").ToString()).ToArray()

        ' Order and count both matter: one P row per perception, then a single J row from the one
        ' JubilacionPensionRetiro node, not one per perception.
        Assert.Equal({"P", "P", "J"}, tipos)
    End Sub

    ''' <summary>A CFDI 3.2 payroll receipt (file and complement) with two perceptions and a retirement node: one retirement
    ''' (J) row of 1500.</summary>
    <Fact>
    Public Sub Payroll32WithTwoPerceptionsGivesOneRetirementRow()
        Dim recibos = NewRecibosBook()
        ' GetTempFileName creates an empty file. The 3.2 path takes both the file path and the
        ' complement element, so the same XML text is written to the file and parsed into the
        ' element.
        Dim file As String = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllText(file, NominaConJubilacion)
            Dim complemento As New Xml.XmlDocument
            complemento.LoadXml(NominaConJubilacion)
            Dim comprobante As New Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante With {.serie = "N", .folio = "1", .Moneda = "MXN",
                .Receptor = New Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor With {.rfc = "XEXX010101000", .nombre = "Ana"},
                .Conceptos = New List(Of Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto) From {New Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto With {.descripcion = "Pago de nomina"}},
                .Complemento = New Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento With {.Any = New List(Of Xml.XmlElement) From {complemento.DocumentElement}}}

            Dim rows = recibos.GetNomina12BookDataSet(file, comprobante, "UUID-1").HeaderTable.Rows.Cast(Of DataRow)()

            ' Assert.Single fails on zero or on several J rows; the one J row's JubTotalPagado
            ' must equal TotalUnaExhibicion, 1500.
            Assert.Equal(1500D, CDec(Assert.Single(rows, Function(r) r("TipoMovimiento").ToString() = "J")("JubTotalPagado")))
        Finally
            ' Runs even when an assertion fails, so no temporary file is left behind.
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>A CFDI 3.3 payroll receipt with two perceptions and a retirement node: one retirement (J) row, after both
    ''' perception rows.</summary>
    <Fact>
    Public Sub Payroll33WithTwoPerceptionsGivesOneRetirementRow()
        Dim recibos = NewRecibosBook()
        Dim comprobante As New Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante With {.Serie = "N", .Folio = "1", .Moneda = "MXN",
            .Receptor = New Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteReceptor With {.Rfc = "XEXX010101000", .Nombre = "Ana"},
            .Conceptos = New List(Of Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto) From {New Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto With {.Descripcion = "Pago de nomina"}}}

        Dim tipos = recibos.GetNomina12BookDataSet3_3_List("", NominaConJubilacionEntity(), comprobante, "UUID-1").HeaderTable.Rows.
            Cast(Of DataRow)().Select(Function(r) r("TipoMovimiento").ToString()).ToArray()

        ' Same expectation as the 4.0 path: two P rows, then one J row.
        Assert.Equal({"P", "P", "J"}, tipos)
    End Sub

    ''' <summary>An invoice with a stamped credit note in each of two credit-note series (each series its own book): the payment
    ''' complement finds both notes.</summary>
    <Fact>
    Public Sub CreditNotesOfAnInvoiceAreFoundInEveryCreditNoteSeries()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        ' Each series gets its own book, so two notes can only be found if the lookup reads every
        ' credit-note series' book.
        For Each s In {"NCA", "NCB"}
            ' Each series is of type Egreso, with folios 1 to 1000, next folio 1, active, and with
            ' TimbraFactura set.
            Dim serie As New CLS_SerieInfo With {.Serie = s, .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Egreso, .FirstFolio = 1,
                .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
                .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}
            Call New CLS_SerieBAL With {.ConnectionString = cs}.Save(serie, True)
            Dim op As New CLS_OperacionInfo With {.FormaPago = "01", .MetodoPago = "PUE", .Moneda = "MXN", .UUIDCFDIRelacionado = "UUID-FACTURA-1",
                .Subtotal = 100D, .TotalIva = 16D, .TotalImporte = 116D}
            op.Receptor.Rfc = "XAXX010101000"
            op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Descuento", .Cantidad = 1D, .ValorUnitario = 100D, .Importe = 100D})
            ' Save returns the new operation's id, and GetOperacion reloads the note from the
            ' series so the update below works on the stored record.
            Dim nota As CLS_OperacionInfo = bal.GetOperacion(serie, bal.Save(serie, op))
            ' IsGenerated and InvoiceDate are set before UpdateStatusGenerado. Both notes point at
            ' the invoice through UUIDCFDIRelacionado UUID-FACTURA-1.
            nota.IsGenerated = True
            nota.InvoiceDate = Now
            bal.UpdateStatusGenerado(nota)
        Next

        ' The lookup takes only the invoice's UUID, not a series or book.
        Dim notas As DataTable = New Satelites.Facturak.DataLayer.Complementos.CLS_RecepcionPagosDAO With {.ConnectionString = cs}.GetNotasCreditoByUUUID("UUID-FACTURA-1")

        Assert.Equal(2, notas.Rows.Count)
    End Sub

    ''' <summary>An immediate payment of an invoice of 1000.00 whose earlier amounts (relation 07) of 400.00 and 250.00 are
    ''' recorded against it: it pays the 350.00 left, which is also its previous balance, so nothing is left unpaid.</summary>
    <Fact>
    Public Sub PagoInmediatoOfTheRemainderLeavesNothingUnpaid()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim relaciones As New CLS_DocumentoRelacionBAL With {.ConnectionString = cs}
        ' Both amounts are recorded against book 12, operation 7, the same pair the operation
        ' below carries as BookId and Id.
        For Each monto In {400D, 250D}
            relaciones.Save(New CLS_DocumentoRelacionInfo With {.OperationBookId = 12, .OperationId = 7, .TipoRelacion = "07", .Monto = monto,
                .FolioSeries = "A", .FolioNumber = "1", .Moneda = "MXN", .Paridad = 1, .InvoiceDate = Date.Today, .FechaTimbrado = Date.Today})
        Next
        ' Worked figures: 1000 - 400 - 250 = 350 remains. The payment pays 350 with a previous
        ' balance of 350, leaving 350 - 350 = 0 unpaid.
        Dim op As New CLS_OperacionInfo With {.BookId = 12, .Id = 7, .FormaPago = "03", .MetodoPago = "PPD", .Moneda = "MXN", .TotalImporte = 1000D,
            .TipoRelacionCFDIRelacionado = "07", .UUIDCFDIRelacionado = "UUID-ANTICIPO-1", .FechaFactura = Date.Today}
        op.Receptor.Rfc = "XAXX010101000"

        ' The first related document of the returned payment is the one checked.
        Dim docto = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = cs}.InsPagoInmediato(op).Documentos(0)

        Assert.Equal(350D, CDec(docto.ImpPagado))
        Assert.Equal(350D, CDec(docto.ImpSaldoAnt))
        Assert.Equal(0D, CDec(docto.ImpSaldoInsoluto))
    End Sub

    ''' <summary>An immediate payment (CLS_ComplementosPagosBAL) of invoice 7 of the CFDI book 300: its payment row points at invoice 7 of
    ''' book 300.</summary>
    <Fact>
    Public Sub PagoInmediatoPointsAtTheInvoiceAndItsBook()
        Dim cs As String = NewDatabase()
        Dim bal As New Satelites.Facturak.Business.CLS_ComplementosPagosBAL
        ' The books from GetBookStructure2 and GetBookStructure3 must exist before
        ' InsPagoInmediato writes to them.
        For Each s In {bal.GetBookStructure2("Facturak"), bal.GetBookStructure3("Facturak")}
            Call New CLS_Book(cs).CreateBook(s)
        Next
        Dim op As New CLS_OperacionInfo With {.CfdId = 7, .CfdBookId = 300, .FormaPago = "03", .MetodoPago = "PUE", .Moneda = "MXN", .TotalImporte = 116D,
            .FechaFactura = Date.Today, .UUID = "UUID-FACTURA-7"}
        op.Receptor.Rfc = "XAXX010101000"

        ' The returned id is used as the NUM_DOC of the payment row fetched below.
        Dim id As Integer = bal.InsPagoInmediato(op)

        Dim pago As DataRow = DataAccess.SqlHelper.ExecuteDatatable("select * from " &
            New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName("ComplementosPagosPago") & " where NUM_DOC = " & id, cs).Rows(0)
        ' Compared as strings, so the check does not depend on the column types. CfdId 7 must land
        ' in ComprobanteId and CfdBookId 300 in ComprobanteBookId.
        Assert.Equal("7", pago("ComprobanteId").ToString())
        Assert.Equal("300", pago("ComprobanteBookId").ToString())
    End Sub

    ''' <summary>The receipts of invoice UUID-FACTURA-7 looked up in another database (Zalrevik's call): the receipt its payment points
    ''' at (invoice 7 of book 300) is read from that database, not from the object's own.</summary>
    <Fact>
    Public Sub ReceiptOfAPaymentInAnotherDatabaseIsReadThere()
        Dim own As String = NewDatabase()
        ' After this second call the globals point at other, and only other gets the payment
        ' books.
        Dim other As String = NewDatabase()
        Dim bal As New Satelites.Facturak.Business.CLS_ComplementosPagosBAL
        For Each s In {bal.GetBookStructure2("Facturak"), bal.GetBookStructure3("Facturak")}
            Call New CLS_Book(other).CreateBook(s)
        Next
        Dim op As New CLS_OperacionInfo With {.CfdId = 7, .CfdBookId = 300, .FormaPago = "03", .MetodoPago = "PUE", .Moneda = "MXN", .TotalImporte = 116D,
            .FechaFactura = Date.Today, .UUID = "UUID-FACTURA-7"}
        ' bal is given no ConnectionString; the payment books exist only in other.
        bal.InsPagoInmediato(op)
        For Each db In {own, other}
            ' dbENC300 is made in both databases with the same num_doc 7 but a different UUID, so
            ' the UUID that comes back shows which database was read. Its 300 matches CfdBookId
            ' 300.
            DataAccess.SqlHelper.ExecuteNonQuery("create table dbENC300 (num_doc int, UUID varchar(40)); insert into dbENC300 values (7, '" & If(db = other, "UUID-RECIBO-7", "UUID-OTRO") & "')", db)
        Next

        ' The DAL's own connection is own, while other is passed as the database to read the
        ' receipts from.
        Dim dt As DataTable = New Satelites.Facturak.Data.CLS_ComplementosPagosDAL With {.ConnectionString = own}.GetComprobantesByUUID("UUID-FACTURA-7", other)

        ' Exactly one row, and its PUUID must be other's value, not own's UUID-OTRO.
        Assert.Equal("UUID-RECIBO-7", Assert.Single(dt.Rows.Cast(Of DataRow)())("PUUID"))
    End Sub

    ''' <summary>A 4.0 payment of an invoice whose related document carries a transferred VAT of 16.00: the CFDI's related document is
    ''' taxable (02) and carries that VAT.</summary>
    <Fact>
    Public Sub RelatedDocumentWithTaxesKeepsThemInTheCfdiPayment()
        ' The current global is kept and put back in Finally, so later tests do not run with the
        ' CFDI40 setting made here.
        Dim config = Satelites.Facturak.MOD_General.gGeneralConfig
        Satelites.Facturak.MOD_General.gGeneralConfig = New CLS_GeneralConfigInfo With {.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40}
        Try
            Dim docto As New CLS_DoctoRelacionado With {.IdDocumento = "UUID-FACTURA-1", .MonedaDR = "MXN", .MetodoDePagoDR = "PPD", .NumParcialidad = "1",
                .ImpSaldoAnt = "116", .ImpPagado = "116", .ImpSaldoInsoluto = "0"}
            ' Worked figures: a base of 100 at rate 0.16 gives 16.00 transferred, which is also
            ' TotalImpuestosTraslados.
            docto.ImpuestosDR.TotalImpuestosTraslados = 16D
            docto.ImpuestosDR.Traslados = New CFDLib.Entities.Cfd40.Traslados With {.Traslado = New List(Of CFDLib.Entities.Cfd40.Traslado) From {
                New CFDLib.Entities.Cfd40.Traslado With {.Base = 100D, .Impuesto = "002", .TipoFactor = "Tasa", .TasaOCuota = 0.16D, .Importe = 16D}}}
            Dim pago As New CLS_Pago With {.FormaDePagoP = "03", .MonedaP = "MXN", .Monto = "116"}
            pago.Documentos.Add(docto)

            ' One payment with one document goes in; the first payment's first converted document
            ' is checked.
            Dim cfdDocto = New CLS_RecepcionPagosBAL().ConvertPagotoCFDPago(New List(Of CLS_Pago) From {pago})(0).Documentos(0)

            Assert.Equal("02", cfdDocto.ObjetoImpDR)
            Assert.Equal(16D, Assert.Single(cfdDocto.ImpuestosDR.Traslados.Traslado).Importe)
        Finally
            Satelites.Facturak.MOD_General.gGeneralConfig = config
        End Try
    End Sub

    ''' <summary>A foreign-trade (CCE) file of the flat-file interface, one goods block, its line ending in a pipe, without exchange
    ''' rate or USD total: both read as 0 and the one good is read.</summary>
    <Fact>
    Public Sub CceFileWithoutExchangeRateReadsZeroAndItsGood()
        Dim file As String = IO.Path.GetTempFileName()
        Try
            ' 43 empty fields are joined with pipes and a trailing pipe is added, giving 43 pipes
            ' in all. Only the indexes set below are filled; every other field, including the
            ' exchange rate and USD total, stays empty.
            Dim fields As String() = Enumerable.Repeat("", 43).ToArray()
            fields(1) = "1.1" : fields(2) = "2" : fields(3) = "A1" : fields(7) = "FOB"
            fields(31) = "P1" : fields(32) = "84713001" : fields(33) = "2" : fields(34) = "06" : fields(35) = "10" : fields(36) = "20"
            IO.File.WriteAllText(file, String.Join("|", fields) & "|")
            Dim info As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_FileInfo With {.FileCCE = file}

            ' Reads the file named in FileCCE and fills info.CCE.
            Call New Satelites.Facturak.BusinessLayer.Interfase.CLS_InterfaseBAL().GetInfoCCEFromFile(info)

            Assert.Equal(0D, info.CCE(0).TipoCambioUSD)
            Assert.Equal(0D, info.CCE(0).TotalUSD)
            ' Assert.Single fails unless exactly one good was read from the one goods block.
            Assert.Equal("P1", Assert.Single(info.CCE(0).Mercancias).NoIdentificacion)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>A foreign-trade complement saved again for its operation with a second specific description on its stored
    ''' good: the new description is stored beside the first, and the first is not stored twice.</summary>
    <Fact>
    Public Sub CceSavedAgainStoresANewDescriptionOfAStoredGood()
        Dim cs As String = NewDatabase()
        ' The complement, its goods and their specific descriptions each have a book, and all
        ' three must exist before SaveTo.
        For Each s In {New CLS_ComercioExteriorBAL().GetBookStructure("Facturak"), New CLS_MercanciaBAL().GetBookStructure("Facturak"), New CLS_DescripcionEspecificaBAL().GetBookStructure("Facturak")}
            Call New CLS_Book(cs).CreateBook(s)
        Next
        Dim good As New Satelites.Facturak.Entity.CLS_Mercancia With {.NoIdentificacion = "P1", .FraccionArancelaria = "84713001", .CantidadAduana = 1D}
        good.DescripcionesEspecificas.Add(New Satelites.Facturak.Entity.CLS_DescripcionEspecifica With {.Marca = "ACME", .Modelo = "M1"})
        Dim op As New CLS_OperacionInfo With {.Id = 9, .BookId = 5,
            .CCE = New List(Of CLS_ComercioExteriorInfo) From {New CLS_ComercioExteriorInfo With {.CertificadoOrigen = 0, .Subdivision = 0}}}
        op.CCE(0).Receptor.Domicilio = New CLS_Domicilio
        op.CCE(0).Destinatario.Domicilio = New CLS_Domicilio
        op.CCE(0).Mercancias.Add(good)
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        ' The same op, holding the same good object, is saved twice. Between the saves only
        ' description M2 is added, so the second save must add M2 without writing M1 again.
        bal.SaveTo(CLS_ComercioExteriorBAL.BookName, op)
        good.DescripcionesEspecificas.Add(New Satelites.Facturak.Entity.CLS_DescripcionEspecifica With {.Marca = "ACME", .Modelo = "M2"})
        bal.SaveTo(CLS_ComercioExteriorBAL.BookName, op)

        ' Ordering by NUM_DOC gives insertion order, so exactly M1 then M2 means M1 is stored
        ' once.
        Dim stored = DataAccess.SqlHelper.ExecuteDatatable("select Modelo from " & New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.
            GetHeaderTableName(CLS_DescripcionEspecificaBAL.BookName) & " where NUM_DOC > 0 order by NUM_DOC", cs)
        Assert.Equal({"M1", "M2"}, stored.Rows.Cast(Of DataRow)().Select(Function(r) r("Modelo").ToString()).ToArray())
    End Sub
End Class
