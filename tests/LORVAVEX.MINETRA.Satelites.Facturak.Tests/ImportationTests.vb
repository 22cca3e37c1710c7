' Runs the import pipeline end to end against a new SQL Server database and a temporary folder,
' both created for each test instance. The constructor builds the database, points the global
' configuration and user at it, verifies the Zalrevik and field-map book structures, and fills
' default rows, the general configuration and the company row. Write and the inline XML strings
' put CFDI files in the folder, the business classes under test read them, and Rows reads back the
' header or detail table of a book. Dispose removes the folder but leaves the database in place.
Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

''' <summary>
''' The Zalrevik import as the screens run it (CLS_ImportationBAL.Start on a stamped CFDI's file), against the SQL Server
''' stand-in: the Zalrevik books of CLS_Zalrevik's structure and its default rows, the field map book of Facturak's setup
''' filled as Facturak's start fills it, the company and the Zalrevik configuration.
''' </summary>
Public Class ImportationTests
    Implements IDisposable

    ''' <summary>
    ''' The company's RFC. It is inserted into the company book, and each test uses it as emitter or
    ''' receiver so the import can tell an issued CFDI from a received one. A CFDI naming it on
    ''' neither side is refused.
    ''' </summary>
    Private Const Company As String = "AAA010101AAA"
    ''' <summary>
    ''' The GUID in "N" format has no hyphens, so each instance gets its own folder and parallel
    ''' test classes never share files. Every file a test writes goes under it so that Dispose
    ''' removes them all.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "zalrevik-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Holds the connection string to the database the constructor creates. Every book read and
    ''' write in these tests goes through it.
    ''' </summary>
    Private ReadOnly cs As String

    ''' <summary>
    ''' xUnit builds a new instance for each test method, so each test starts with an empty
    ''' database. The order matters: the database must exist before the global configuration points
    ''' at it, and the book structures must be verified before default data is written into them.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(dir)
        ' The prefix keeps the name starting with a letter. Because the GUID has no hyphens, the
        ' name can go unquoted into CREATE DATABASE.
        Dim name As String = "Zalrevik_" & Guid.NewGuid().ToString("N")
        ' Connects to master because the target database does not exist yet.
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        cs = Server & name
        ' These are process-wide globals, so each instance overwrites them. This works because
        ' xUnit runs the tests of one class one after another by default. The login "test" is what
        ' the first test expects in the master row's USUARIO column.
        PROCNASA.GLOBAL.CONFIG = New PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        PROCNASA.GLOBAL.gUsuario = New PROCNASA.Classes.CLS_USUARIO With {.Login = "test"}
        Dim book As New CLS_Book(cs)
        ' Every structure returned by GetDefaultBookStruct is verified before any Zalrevik row is
        ' written.
        For Each s In New CLS_Zalrevik().GetDefaultBookStruct()
            book.VerifyBookStruct(s)
        Next
        ' Verifies the structure of the field map book that ImportarCSV fills at the end of the
        ' constructor.
        book.VerifyBookStruct(New CLS_FieldsImport_BAL().GetBookStructure("Facturak"))
        Call New CLS_gOrigen().FillDefaulDataBase()
        Call New CLS_gTipoComprobante().FillDefaulDataBase()
        ' The default groupings are what GetAgrupacionSinClasificar later finds for
        ' "Clientes"/"ingreso" and "Proveedores"/"pago".
        Call New CLS_AgrupacionesBAL().FillDefaulDataBase()
        ' TipoFecha "Fecha de Timbrado" makes the import date documents by their stamp date. For
        ' example, Write stamps 2024-04-01 while the invoice date is in March, so the first test
        ' expects Mes "Abril".
        Call New Data.CLS_GeneralConfigDAL().Insert(New Entity.CLS_GeneralConfigInfo With {.AutoImportClient = True, .TipoFecha = "Fecha de Timbrado"})
        ' This company row is what decides whether a CFDI is issued or received.
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName,
            New List(Of CLS_FieldValues) From {New CLS_FieldValues("rfc", Company, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, cs)
        ' Fills the field map book after its structure and the company exist.
        Call New CLS_FieldsImport_BAL("").ImportarCSV()
    End Sub

    ''' <summary>
    ''' Deletes the folder recursively, with every file the test wrote.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Builds a stamped CFDI 4.0 with a fixed header: SubTotal 100, Total 116 and a single 16%
    ''' transfer of 16 on a base of 100. The caller supplies the type, emitter, receiver, UUID,
    ''' concept XML and an optional complement. The complement goes inside Complemento, ahead of the
    ''' TimbreFiscalDigital. Returns the full path of the file.
    ''' </summary>
    Private Function Write(name As String, tipo As String, emisor As String, receptor As String, uuid As String, conceptos As String, Optional complemento As String = "") As String
        Dim xml As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:pago20=""http://www.sat.gob.mx/Pagos20"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital""" &
            " Version=""4.0"" Serie=""A"" Folio=""7"" Fecha=""2024-03-05T10:00:00"" FormaPago=""03"" SubTotal=""100.00"" Moneda=""MXN"" Total=""116.00""" &
            " TipoDeComprobante=""" & tipo & """ MetodoPago=""PUE"" LugarExpedicion=""64000"">" &
            "<cfdi:Emisor Rfc=""" & emisor & """ Nombre=""EMISORA"" RegimenFiscal=""601""/>" &
            "<cfdi:Receptor Rfc=""" & receptor & """ Nombre=""RECEPTORA"" DomicilioFiscalReceptor=""01000"" RegimenFiscalReceptor=""601"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos>" & conceptos & "</cfdi:Conceptos><cfdi:Impuestos TotalImpuestosTrasladados=""16.00""><cfdi:Traslados>" &
            "<cfdi:Traslado Base=""100"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""16.00""/></cfdi:Traslados></cfdi:Impuestos>" &
            "<cfdi:Complemento>" & complemento & "<tfd:TimbreFiscalDigital Version=""1.1"" UUID=""" & uuid & """ FechaTimbrado=""2024-04-01T09:00:00"" RfcProvCertif=""SAT970701NN3""/></cfdi:Complemento>" &
            "</cfdi:Comprobante>"
        ' Writing into the test's own folder keeps files from different tests apart.
        Dim file As String = Path.Combine(dir, name)
        IO.File.WriteAllText(file, xml)
        Return file
    End Function

    ''' <summary>
    ''' One concept of quantity 2 at 50, giving an Importe of 100 that matches the header's
    ''' SubTotal. The first test reads back "Tornillo", "2" and "100" from the detail table.
    ''' </summary>
    Private Const Concepto As String = "<cfdi:Concepto ClaveProdServ=""01010101"" NoIdentificacion=""P1"" Cantidad=""2"" ClaveUnidad=""H87"" Descripcion=""Tornillo"" ValorUnitario=""50"" Importe=""100"" ObjetoImp=""02""/>"

    ''' <summary>
    ''' CLS_MAESTRA resolves the physical table: the detail table when detail is True, otherwise the
    ''' header table. The NUM_DOC &gt; 0 filter skips any unnumbered rows, and ORDER BY NUM_DOC
    ''' makes Rows(0) the first document stored.
    ''' </summary>
    Private Function Rows(bookName As String, Optional detail As Boolean = False) As DataTable
        Dim m As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}
        Dim table As String = If(detail, m.GetDetailTableName(bookName), m.GetHeaderTableName(bookName))
        Dim t As New DataTable
        Using a As New SqlDataAdapter("SELECT * FROM " & table & " WHERE NUM_DOC > 0 ORDER BY NUM_DOC", cs)
            a.Fill(t)
        End Using
        Return t
    End Function

    ''' <summary>An issued invoice: its master row, header, line and tax stored in the Zalrevik books, linked by number.</summary>
    <Fact>
    Public Sub Start_IssuedInvoice_StoresMasterHeaderLinesAndTaxes()
        ' The emitter is Company, so the invoice counts as issued and is grouped under "Clientes".
        Call New Business.Zalrevik.CLS_ImportationBAL(cs).Start(Write("a.xml", "I", Company, "BBB020202BBB", "uuid-a", Concepto))

        Dim m As DataRow = Rows("gMaestra").Rows(0)
        Dim ingreso = New CLS_AgrupacionesBAL With {.ConnectionString = cs}.GetAgrupacionSinClasificar("Clientes", "ingreso")
        ' The lowercase "uuid-a" comes back as "UUID-A", the month and year come from the April
        ' stamp date, and the total 116 comes from the header.
        Assert.Equal(New Object() {"UUID-A", "Clientes", "ingreso", ingreso.Id.ToString(), "Abril", "2024", "116", "test"},
            New Object() {m("UUID"), m("Origen"), m("TipoComprobante"), m("AgrupacionId").ToString(), m("Mes"), m("Anio").ToString(), m("Total").ToString(), m("USUARIO")})
        Dim enc As DataRow = Rows("gComprobanteENC").Rows(0)
        ' The header row points at its master row through IdgMaestra.
        Assert.Equal(m("NUM_DOC").ToString(), enc("IdgMaestra").ToString())
        Assert.Equal("BBB020202BBB", enc("ReceptorRFC"))
        Dim det As DataRow = Rows("gComprobanteENC", True).Rows(0)
        ' The detail row carries the NUM_DOC of its header row.
        Assert.Equal(New Object() {"Tornillo", "2", "100", enc("NUM_DOC").ToString()}, New Object() {det("Descripcion"), det("Cantidad").ToString(), det("Importe").ToString(), det("NUM_DOC").ToString()})
        Dim iva As DataRow = Rows("vTraslados").Rows(0)
        ' The tax row links to the master row's NUM_DOC. The rate 0.160000 in the XML reads back
        ' as "0.16".
        Assert.Equal(New Object() {m("NUM_DOC").ToString(), "002", "Tasa", "0.16", "16", "100"},
            New Object() {iva("IdComprobante").ToString(), iva("Clave_Impuesto"), iva("Tipo Factor"), iva("tasa").ToString(), iva("importe").ToString(), "100"})
        ' A successful import leaves no failed-import row.
        Assert.Equal(0, Rows("gImportFail").Rows.Count)
    End Sub

    ''' <summary>A received payment with two Pago nodes: each becomes its own master document, its payment row and related document linked to it.</summary>
    <Fact>
    Public Sub Start_ReceivedPayment_SecondPagoBecomesItsOwnMasterDocument()
        ' Two Pago nodes, of 100 and 200. Only the first has a related document, and its
        ' IdDocumento is padded with spaces.
        Dim pagos As String = "<pago20:Pagos Version=""2.0""><pago20:Totales MontoTotalPagos=""300""/>" &
            "<pago20:Pago FechaPago=""2024-03-01T00:00:00"" FormaDePagoP=""03"" MonedaP=""MXN"" Monto=""100"">" &
            "<pago20:DoctoRelacionado IdDocumento="" DOC1 "" MonedaDR=""MXN"" NumParcialidad=""1"" ImpSaldoAnt=""100"" ImpPagado=""100"" ImpSaldoInsoluto=""0"" ObjetoImpDR=""01""/></pago20:Pago>" &
            "<pago20:Pago FechaPago=""2024-03-02T00:00:00"" FormaDePagoP=""03"" MonedaP=""MXN"" Monto=""200""/></pago20:Pagos>"
        ' Company is the receiver, so the payment is received and grouped under "Proveedores".
        ' Start returns an empty string when the import succeeds.
        Assert.Equal("", New Business.Zalrevik.CLS_ImportationBAL(cs).Start(Write("p.xml", "P", "CCC030303CCC", Company, "UUID-P", "", pagos)))
        Dim m As DataTable = Rows("gMaestra")
        Dim pago = New CLS_AgrupacionesBAL With {.ConnectionString = cs}.GetAgrupacionSinClasificar("Proveedores", "pago")
        ' The first master row keeps UUID-P and the amount 100. The second Pago becomes its own
        ' master row with the UUID suffixed "-1", the same emitter RFC and the amount 200.
        Assert.Equal(New Object() {"UUID-P", "Proveedores", pago.Id.ToString(), "100", "UUID-P-1", "CCC030303CCC", "200"},
            New Object() {m.Rows(0)("UUID"), m.Rows(0)("Origen"), m.Rows(0)("AgrupacionId").ToString(), m.Rows(0)("MontoPago").ToString(), m.Rows(1)("UUID"), m.Rows(1)("RFCEmisor"), m.Rows(1)("MontoPago").ToString()})
        Dim p As DataTable = Rows("ComplementosPagosPago")
        ' Each payment row's OperacionId equals the NUM_DOC of the master row made for that Pago,
        ' in document order.
        Assert.Equal(New String() {m.Rows(0)("NUM_DOC").ToString(), m.Rows(1)("NUM_DOC").ToString()}, New String() {p.Rows(0)("OperacionId").ToString(), p.Rows(1)("OperacionId").ToString()})
        Dim docto As DataRow = Rows("ComplementosPagosDoctoRelacionado").Rows(0)
        ' The padded IdDocumento is stored trimmed as "DOC1". It is linked to the first payment
        ' row's NUM_DOC, not to a master row.
        Assert.Equal(New Object() {"DOC1", p.Rows(0)("NUM_DOC").ToString()}, New Object() {docto("IdDocumento"), docto("OperacionId").ToString()})
    End Sub

    ''' <summary>A CFDI neither issued nor received by the company and a broken file are stored as failed imports, with no master row.</summary>
    <Fact>
    Public Sub Start_RefusedDocuments_AreStoredAsFailedImports()
        ' Both RFCs differ from Company, so this document is neither issued nor received.
        Dim foreign As String = Write("f.xml", "I", "DDD040404DDD", "EEE050505EEE", "UUID-F", Concepto)
        Dim broken As String = Path.Combine(dir, "b.xml")
        ' A truncated root element that cannot be parsed as XML.
        IO.File.WriteAllText(broken, "<cfdi:Comprobante")
        Dim bal As New Business.Zalrevik.CLS_ImportationBAL(cs)
        ' Concatenating both results and expecting an empty string shows that neither refusal is
        ' returned to the caller; each is recorded instead.
        Dim result As String = bal.Start(foreign) & bal.Start(broken)

        Assert.Equal("", result)
        Dim fail As DataTable = Rows("gImportFail")
        Assert.Equal(2, fail.Rows.Count)
        Assert.Contains("no es emitido ni recibido", fail.Rows(0)("Mensaje").ToString())
        ' Failed imports are numbered 1 and 2 in the order Start was called.
        Assert.Equal(New Object() {"1", "2"}, New Object() {fail.Rows(0)("NUM_DOC").ToString(), fail.Rows(1)("NUM_DOC").ToString()})
        Assert.Equal(0, Rows("gMaestra").Rows.Count)
    End Sub

    ''' <summary>A 3.3 invoice that relates to no other CFDI (no CfdiRelacionados node) still gives its summary.</summary>
    <Fact>
    Public Sub CreategComprobanteObject3_3_InvoiceWithoutRelatedCfdi_GivesItsSummary()
        Dim file As String = Path.Combine(dir, "r.xml")
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""3.3"" Serie=""A"" Folio=""7""" &
            " Fecha=""2021-03-05T10:00:00"" FormaPago=""03"" SubTotal=""100.00"" Moneda=""MXN"" Total=""116.00"" TipoDeComprobante=""I"" MetodoPago=""PUE"" LugarExpedicion=""64000"">" &
            "<cfdi:Emisor Rfc=""" & Company & """ Nombre=""EMISORA"" RegimenFiscal=""601""/><cfdi:Receptor Rfc=""BBB020202BBB"" Nombre=""RECEPTORA"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos>" & Concepto & "</cfdi:Conceptos><cfdi:Impuestos TotalImpuestosTrasladados=""16.00""><cfdi:Traslados>" &
            "<cfdi:Traslado Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""16.00""/></cfdi:Traslados></cfdi:Impuestos><cfdi:Complemento>" &
            "<tfd:TimbreFiscalDigital Version=""1.1"" UUID=""UUID-R"" FechaTimbrado=""2021-03-05T10:05:00"" RfcProvCertif=""SAT970701NN3"" SelloCFD=""S"" NoCertificadoSAT=""1"" SelloSAT=""T""/>" &
            "</cfdi:Complemento></cfdi:Comprobante>")

        ' Reads the file by path. The third argument comes back as IdgMaestra, which the assertion
        ' checks as 5.
        Dim info = Business.CLS_IoXMLBAL.CreategComprobanteObject3_3(Nothing, file, 5)

        Assert.Equal(New Object() {"UUID-R", "BBB020202BBB", 5}, New Object() {info.UUID, info.ReceptorRFC, info.IdgMaestra})
    End Sub

    ''' <summary>A master record saved into another database, as the Zalrevik screens save theirs, leaves the system database's record of the same number as it was.</summary>
    <Fact>
    Public Sub Save_IntoOtherDatabase_LeavesSystemRecordAlone()
        Dim other As String = "Zalrevik_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & other, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        ' Only the master book's structure is created in the second database, which is all Save
        ' needs there.
        Call New CLS_Book(Server & other).VerifyBookStruct(New CLS_gMaestraBAL().GetBookStructure("Facturak"))
        Dim bal As New CLS_gMaestraBAL
        bal.Save(New Entity.CLS_gMaestraInfo With {.uuid = "UUID-S"}, Nothing, Nothing, cs)
        ' Both databases start empty, so this save can take the same number as the one before it.
        ' The assertion checks that the system database's row still holds UUID-S.
        bal.Save(New Entity.CLS_gMaestraInfo With {.uuid = "UUID-O"}, Nothing, Nothing, Server & other)

        Assert.Equal("UUID-S", Rows("gMaestra").Rows(0)("UUID"))
    End Sub

    ''' <summary>The batch import over a stored master record ends without error.</summary>
    <Fact>
    Public Sub FillMissingInformation_StoredRecord_EndsWithoutError()
        Call New CLS_gMaestraBAL().Save(New Entity.CLS_gMaestraInfo With {.uuid = "UUID-M"}, Nothing, Nothing, cs)

        ' The test passes as long as no exception escapes FillMissingInformation.
        Call New CLS_AdditionalComponentsBAL().FillMissingInformation()
    End Sub

    ''' <summary>The order number in an invoice's text is found after a keyword of several words, and after a Windows line break.</summary>
    <Fact>
    Public Sub FindOCNHByKeyWord_MultiWordKeywordOrCrLf_FindsTheOrderNumber()
        Dim bal As New BusinessLayer.Interfaces.CLS_ImportCFDBAL()

        Assert.Equal("4500123456", bal.FindOCNHByKeyWord("ORDEN DE COMPRA: 4500123456", "ORDEN DE COMPRA"))
        ' vbCrLf is a carriage return followed by a line feed, so the number starts on the next
        ' line.
        Assert.Equal("4500123456", bal.FindOCNHByKeyWord("OC" & vbCrLf & "4500123456", "OC"))
    End Sub

    ''' <summary>The internal NH check enabled (TorlaTia.xml) and an invoice given: revalidating a row that the SAT found not valid ends
    ''' without error, and the row keeps its own number.</summary>
    <Fact>
    Public Sub NH_Revalidate_EnabledAndCompleted_EndsWithoutError()
        Dim before As String = Environment.CurrentDirectory
        ' CurrentDirectory is process-wide. Pointing it at the test folder makes whatever
        ' SaveConfig writes by relative path land where Dispose deletes it. The Finally block
        ' restores it even when an assertion fails.
        Environment.CurrentDirectory = dir
        Try
            EntityObjects.Clientes.ValroNor.CLS_TorlaTia_Info.SaveConfig(New EntityObjects.Clientes.ValroNor.CLS_TorlaTia_Info.GeneralConfig With {.EnableValInterna = True})
            Dim t As New DataTable
            ' All three columns are untyped, so they hold strings, as an import grid row would.
            For Each c In {"NUM_DOC", "IsValid", "ResultMessage"}
                t.Columns.Add(c)
            Next
            ' The row starts out as not valid, with NUM_DOC "3".
            Dim row As DataRow = t.Rows.Add("3", "False", "")

            Call New BusinessLayer.Interfaces.CLS_ImportCFDBAL().NH_Revalidate(New CLS_ComprobanteInfo With {.Id = 41}, row)

            ' NH_Revalidate must not replace the row's NUM_DOC with the invoice's Id of 41.
            Assert.Equal("3", row("NUM_DOC").ToString())
        Finally
            Environment.CurrentDirectory = before
        End Try
    End Sub

    ''' <summary>The administrators' result table of an import lists a row whose total is unknown with a total of 0.</summary>
    <Fact>
    Public Sub CreateHTMLResultBodyAdmin_RowWithoutTotal_ShowsZero()
        Dim t As New DataTable
        ' These columns are untyped and hold strings. TotalAmount is Decimal and the check flags
        ' are Boolean.
        For Each c In {"EmisorRFC", "CFDXMLString", "FileName", "NUM_DOC", "Version", "Serie", "Folio", "InvoiceDate", "EmisorClave", "EmisorRazonSocial", "ReceptorRFC", "Complemento", "ResultMessage"}
            t.Columns.Add(c)
        Next
        t.Columns.Add("TotalAmount", GetType(Decimal))
        For Each c In {"CFDStruct", "OriginalString", "Certificate", "Folios", "DigitalSeal", "BasicContent", "IsValid", "Imported"}
            t.Columns.Add(c, GetType(Boolean))
        Next
        ' Only EmisorRFC and NUM_DOC are set, so TotalAmount stays DBNull. The expected cell shows
        ' 0.
        Dim row As DataRow = t.Rows.Add()
        row("EmisorRFC") = "BBB020202BBB"
        row("NUM_DOC") = "7"

        Dim html As String = New BusinessLayer.Interfaces.CLS_ImportCFDBAL().CreateHTMLResultBodyAdmin(New DataRow() {row})

        Assert.Contains("<td align=""center"">BBB020202BBB</td>", html)
        Assert.Contains("<td align=""center"">0</td>", html)
    End Sub

    ''' <summary>A 3.3 invoice without the optional taxes block (a sale with no tax) still gives its summary, by both 3.3 readers, with no VAT.</summary>
    <Fact>
    Public Sub CreategComprobanteObject3_3_InvoiceWithoutTaxes_GivesItsSummary()
        Dim file As String = Path.Combine(dir, "s.xml")
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""3.3"" Serie=""A"" Folio=""8""" &
            " Fecha=""2021-03-05T10:00:00"" FormaPago=""03"" SubTotal=""100.00"" Moneda=""MXN"" Total=""100.00"" TipoDeComprobante=""I"" MetodoPago=""PUE"" LugarExpedicion=""64000"">" &
            "<cfdi:Emisor Rfc=""" & Company & """ Nombre=""EMISORA"" RegimenFiscal=""601""/><cfdi:Receptor Rfc=""BBB020202BBB"" Nombre=""RECEPTORA"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos>" & Concepto & "</cfdi:Conceptos><cfdi:Complemento>" &
            "<tfd:TimbreFiscalDigital Version=""1.1"" UUID=""UUID-S"" FechaTimbrado=""2021-03-05T10:05:00"" RfcProvCertif=""SAT970701NN3"" SelloCFD=""S"" NoCertificadoSAT=""1"" SelloSAT=""T""/>" &
            "</cfdi:Complemento></cfdi:Comprobante>")

        ' The first reader takes a Comprobante already loaded from the file.
        Dim info = Business.CLS_IoXMLBAL.CreategComprobanteObject3_3(Nothing, EntityObjects.cfdv3_3.Comprobante.LoadFromFile(file), file)
        ' The second reader takes the path and an IdgMaestra of 5. Both must cope with the missing
        ' Impuestos block.
        Dim read = Business.CLS_IoXMLBAL.CreategComprobanteObject3_3(Nothing, file, 5)

        Assert.Equal(New Object() {"UUID-S", "BBB020202BBB", 0.0}, New Object() {info.UUID, info.ReceptorRFC, info.Iva})
        Assert.Equal(New Object() {"UUID-S", "BBB020202BBB", 0.0}, New Object() {read.UUID, read.ReceptorRFC, read.Iva})
    End Sub

    ''' <summary>A 3.3 invoice whose local taxes complement holds two payroll-tax retention elements gives both retentions.</summary>
    <Fact>
    Public Sub GetRetencionesLocales33_TwoRetentionElements_GivesBoth()
        Dim file As String = Path.Combine(dir, "l.xml")
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:implocal=""http://www.sat.gob.mx/implocal"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""3.3""" &
            " Serie=""A"" Folio=""9"" Fecha=""2021-03-05T10:00:00"" FormaPago=""03"" SubTotal=""100.00"" Moneda=""MXN"" Total=""95.00"" TipoDeComprobante=""I"" MetodoPago=""PUE"" LugarExpedicion=""64000"">" &
            "<cfdi:Emisor Rfc=""" & Company & """ Nombre=""EMISORA"" RegimenFiscal=""601""/><cfdi:Receptor Rfc=""BBB020202BBB"" Nombre=""RECEPTORA"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos>" & Concepto & "</cfdi:Conceptos><cfdi:Complemento>" &
            "<implocal:ImpuestosLocales version=""1.0"" TotaldeRetenciones=""5.00"" TotaldeTraslados=""0.00"">" &
            "<implocal:RetencionesLocales ImpLocRetenido=""ISN"" TasadeRetencion=""3.00"" Importe=""3.00""/>" &
            "<implocal:RetencionesLocales ImpLocRetenido=""ISN"" TasadeRetencion=""2.00"" Importe=""2.00""/></implocal:ImpuestosLocales>" &
            "<tfd:TimbreFiscalDigital Version=""1.1"" UUID=""UUID-L"" FechaTimbrado=""2021-03-05T10:05:00"" RfcProvCertif=""SAT970701NN3"" SelloCFD=""S"" NoCertificadoSAT=""1"" SelloSAT=""T""/>" &
            "</cfdi:Complemento></cfdi:Comprobante>")

        ' Passes 9 as the invoice's id and the loaded document, whose ImpuestosLocales holds two
        ' RetencionesLocales elements.
        Dim retenciones = New Business.CLS_IoXMLBAL().GetRetencionesLocales33(9, EntityObjects.cfdv3_3.Comprobante.LoadFromFile(file))

        ' Both retentions come back in document order, 3 and then 2, rather than only one of them.
        Assert.Equal(New Decimal() {3D, 2D}, retenciones.Select(Function(r) r.importe).ToArray())
    End Sub

    ''' <summary>A 3.3 invoice without the optional taxes block, read into an import grid that has a Retencion column, is a valid row.</summary>
    <Fact>
    Public Sub GetXmlFileInfo_InvoiceWithoutTaxes_IsAValidRow()
        Dim file As String = Path.Combine(dir, "n.xml")
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""3.3"" Serie=""A"" Folio=""8""" &
            " Fecha=""2021-03-05T10:00:00"" FormaPago=""03"" SubTotal=""100.00"" Moneda=""MXN"" Total=""100.00"" TipoDeComprobante=""I"" MetodoPago=""PUE"" LugarExpedicion=""64000"">" &
            "<cfdi:Emisor Rfc=""" & Company & """ Nombre=""EMISORA"" RegimenFiscal=""601""/><cfdi:Receptor Rfc=""BBB020202BBB"" Nombre=""RECEPTORA"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos>" & Concepto & "</cfdi:Conceptos><cfdi:Complemento>" &
            "<tfd:TimbreFiscalDigital Version=""1.1"" UUID=""UUID-N"" FechaTimbrado=""2021-03-05T10:05:00"" RfcProvCertif=""SAT970701NN3"" SelloCFD=""S"" NoCertificadoSAT=""1"" SelloSAT=""T""/>" &
            "</cfdi:Complemento></cfdi:Comprobante>")
        Dim grid As New DataTable
        ' All columns are untyped strings, including Retencion, which a document with no taxes
        ' block leaves with nothing to read.
        For Each c In {"FullFileName", "FileName", "Origen", "TipoComprobante", "Serie", "Folio", "FechaTimbrado", "UUID", "FechaFacturacion", "RFCEmisor", "RFCReceptor", "Subtotal",
                       "Total", "Iva", "Retencion", "Xml", "RazonSocialEmisor", "RazonSocialReceptor", "Anio", "Mes", "Moneda", "TipoCambio", "FormaDePago", "MetodoDePago",
                       "IsValid", "Version", "ResultMessage", "IdBitacora"}
            grid.Columns.Add(c)
        Next

        Dim row As DataRow = New Business.CLS_IoXMLBAL().GetXmlFileInfo("Fecha de Timbrado", file, "", grid, Nothing)

        ' IsValid reads back as "1", with an empty ResultMessage.
        Assert.Equal(New Object() {"1", "UUID-N", ""}, New Object() {row("IsValid").ToString(), row("UUID").ToString(), row("ResultMessage").ToString()})
    End Sub

    ''' <summary>A folder holding a file whose name has an address and a ")" before its "(" still loads, with its other files.</summary>
    <Fact>
    Public Sub LoadFilesFromDirectory_NameWithAddressAndClosingParenthesisFirst_LoadsTheFolder()
        ' The ")" comes before the "(" in this name, with an address between them.
        IO.File.WriteAllText(Path.Combine(dir, "Pedido 12) compras@cliente.com (copia.xml"), "<a/>")
        ' The address sits between the parentheses, and it is expected in the EmisorEmail column.
        ' Neither file is a CFDI.
        IO.File.WriteAllText(Path.Combine(dir, "Factura (ventas@proveedor.com).xml"), "<a/>")
        Dim bal As New BusinessLayer.Interfaces.CLS_ImportCFDBAL(dir)

        Assert.True(bal.LoadFilesFromDirectory(dir))

        ' Directory enumeration order is not guaranteed, so the rows are sorted by FileName before
        ' comparing.
        Dim rows = bal.ImportCFDXMLTable.Rows.Cast(Of DataRow)().OrderBy(Function(r) CStr(r("FileName"))).ToList()
        Assert.Equal(New String() {"Factura (ventas@proveedor.com).xml", "Pedido 12) compras@cliente.com (copia.xml"}, rows.Select(Function(r) CStr(r("FileName"))).ToArray())
        Assert.Equal("ventas@proveedor.com", rows(0)("EmisorEmail"))
    End Sub

    ''' <summary>A payment layout whose client RFC (field 5 after the "H") is empty is reported for that field.</summary>
    <Fact>
    Public Sub VerificarCamposObligatoriosPagos_EmptyClientRfc_ReportsRfcCliente()
        ' Index 0 is "H" and index 5, the client RFC, is empty. Padding to 49 fields with "x"
        ' leaves that field as the only empty one.
        Dim fields As New List(Of String) From {"H", "2.0", "PAG1", "CTA", Company, "", "RECEPTORA", "a@b.mx", "2024-03-01", "03", "MXN", "1", "1", "OP1"}
        Do While fields.Count < 49
            fields.Add("x")
        Loop

        Dim res = New DataLayer.Interfaces.CLS_FilesGenericDAO(cs).VerificarCamposObligatoriosPagos(fields.ToArray())

        ' res(0) holds the code "006" and res(2) the message naming the missing field.
        Assert.Equal("006", res(0))
        Assert.Contains("(RFC Cliente,)", res(2))
    End Sub

    ''' <summary>A Velrazo amount field holding text that is not a number is refused, not imported as 0; a number still reads.</summary>
    <Fact>
    Public Sub VelrazoGetDecimalValue_TextThatIsNotANumber_IsRefused()
        Dim dao As New DataLayer.Interfaces.CLS_VelrazoDAO(cs)

        ' Text that is not a number must throw rather than read as 0.
        Assert.Throws(Of Exception)(Function() dao.GetDecimalValue("PENDIENTE |", 1, 10))
        ' The comma group separator and the trailing spaces are accepted, giving 1234.5.
        Assert.Equal(1234.5D, dao.GetDecimalValue("1,234.50  |", 1, 10))
    End Sub

    ''' <summary>An imported file whose name has an apostrophe is marked processed in BDVELLETOR; another file is not.</summary>
    <Fact>
    Public Sub BitacoraMultiempresaUpdateStatuImport_NameWithApostrophe_MarksThatFile()
        ' The doubled apostrophe is how a T-SQL string literal escapes a single one, so the stored
        ' name has one apostrophe. Both rows start with Procesado 0.
        Using cn As New SqlConnection(cs), cmd As New SqlCommand("CREATE TABLE BDVELLETOR (StrNombreDocumentoXml_Historico varchar(260), Procesado int); " &
                                                                  "INSERT INTO BDVELLETOR VALUES ('Factura d''Ana.xml', 0), ('b.xml', 0)", cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using

        Call New CLS_BitacoraMultiempresa_BAL().UpdateStatuImport("Factura d'Ana.xml")

        Dim t As New DataTable
        ' Only rows marked processed are read back. The expected array holds just the apostrophe
        ' name, so b.xml must stay at 0.
        Using a As New SqlDataAdapter("SELECT StrNombreDocumentoXml_Historico FROM BDVELLETOR WHERE Procesado = 1", cs)
            a.Fill(t)
        End Using
        Assert.Equal(New String() {"Factura d'Ana.xml"}, t.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
    End Sub
End Class
