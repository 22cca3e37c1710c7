Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

''' <summary>
''' An issued invoice (stamped as TimbradoTests stamps it) after its issue: its SAT status, its cancellation as
''' CLS_Invoices.Cancel runs it (CLS_ComprobanteBAL.CancelaComprobante), and its sending by e-mail. Against the SQL Server
''' stand-in, the stamping stand-in (stubs/Pac on 127.0.0.1:8080, which also answers the SAT's status service and
''' InvoiceOne's cancel) and the SMTP receiver (stubs/Smtp on 127.0.0.1:2525, its folder in SMTP_MAILDIR).
''' </summary>
Public Class ComprobanteEmitidoTests
    Shared Sub New()
        ' The lib's settings are read from the running program's .config, which the test host is not: the SAT status
        ' service and the maker's invoice-control service are pointed at the stand-in here, as Facturak.exe.config does.
        Dim settings = CType(GetType(CLS_ComprobanteBAL).Assembly.GetType("LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        settings("ConsultaCFDI_ConsultaCFDIService") = "http://127.0.0.1:8080/ConsultaCFDIService.svc"
        settings("eFacturasCore_FacturakCFDIService_Service") = "http://127.0.0.1:8080/eFacturasCore_FacturakCFDIService_Service/"
    End Sub

    ''' <summary>A pre-invoice of serie A stamped after the test's own folio purchase; the issued voucher as saved.</summary>
    Private Shared Function NewInvoice(ByRef cs As String, Optional email As String = "", Optional enProduccion As Boolean = False) As CLS_ComprobanteInfo
        Dim serie As CLS_SerieInfo = Nothing
        Dim op = TimbradoTests.NewPreInvoice(cs, serie)
        Call New CLS_FoliosControlBAL().AddFolios(10)
        ' The settings screen's (xFEC670011) decimals of the CFD (its default 2) and mode.
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.NoDecimalesCFD = "2"
        config.CFDIEnProduccion = enProduccion
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim pre = bal.GetOperacion(serie, op.Id)
        pre.Receptor.Email = email
        bal.CreateCfdWithLorvavexLibrary2(pre)
        Return New CLS_ComprobanteBAL With {.ConnectionString = cs}.GetComprobante("A", op.Id, 12)
    End Function

    ''' <summary>The client configuration's SMTP server (the receiver) and the invoices' mail template, sending XML and PDF.</summary>
    Private Shared Sub SetUpMail(operationType As Integer)
        Dim client = New CLS_ClientConfiguration().GetConfig()
        client.SmtpServer = "127.0.0.1"
        client.SmtpPort = 2525
        Call New CLS_ClientConfiguration().Save(client)
        Dim tipo = New CLS_TipoComprobanteBAL().GetTipoComprobante(operationType)
        ' The type's template (the setup made one for each type), as the mail templates screen edits it.
        Dim template = If(New CLS_MailTemplateBAL().GetMailTemplateByTipoComprobante(tipo), New CLS_MailTemplateInfo With {.OperationType = tipo.Id})
        With template
            .DisplayName = "Facturas" : .Email = "facturas@emisor.example" : .Subject = "Factura" : .Body = "Le enviamos su factura." : .SendPdfFile = True : .SendXmlFile = True
        End With
        Call New CLS_MailTemplateBAL().Save(template)
        MOD_General.gSystemConfig.TempDirectory = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    End Sub

    Private Shared Function Reload(voucher As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Return New CLS_ComprobanteBAL().GetComprobante(New CLS_ComprobanteInfo With {.Id = voucher.Id, .ComprobanteBookId = voucher.ComprobanteBookId})
    End Function

    ' The SAT knows the stamped invoice as current and cancellable without acceptance, and a UUID nobody stamped as not found.
    <Fact>
    Public Sub SatStatus_StampedIsCurrentAndCancellable_OtherUuidIsNotFound()
        Dim cs As String = Nothing
        Dim invoice = NewInvoice(cs)
        Dim status = CLS_ComprobanteBAL.GetCfdiStatus(invoice.EmisorRFC, invoice.ReceptorRfc, invoice.Total, invoice.UUID)
        Assert.Equal("Vigente", status.Estado)
        Assert.Equal(CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION, CLS_CancelacionCFDI.GetEnumEsCancelable(status.EsCancelable))
        Dim other = CLS_ComprobanteBAL.GetCfdiStatus(invoice.EmisorRFC, invoice.ReceptorRfc, invoice.Total, Guid.NewGuid().ToString().ToUpperInvariant())
        Assert.Equal("No Encontrado", other.Estado)
    End Sub

    ' In production the cancellation goes to the PAC (InvoiceOne's cancel): the voucher is cancelled in the system and at
    ' the SAT, whose status (through the WCF client ConsultaCFDI) then reads cancelled.
    <Fact>
    Public Sub Cancel_InProduction_IsSentToThePacAndTheSatStatusReadsCancelled()
        Dim cs As String = Nothing
        Dim invoice = NewInvoice(cs, enProduccion:=True)
        Dim bal As New CLS_ComprobanteBAL With {.ConnectionString = cs}
        Assert.Equal(1, bal.CancelaComprobante(Reload(invoice), "02", Nothing, False))
        Dim saved = Reload(invoice)
        Assert.True(saved.IsCancelled)
        Assert.True(saved.isCancelledSAT)
        Assert.Equal("CANCELADO", bal.EstatusAnteSAT(invoice.EmisorRFC, invoice.ReceptorRfc, invoice.Total, invoice.UUID))
    End Sub

    ' In test mode the voucher is cancelled in the system only, the caller is told so, and the SAT still has it current.
    <Fact>
    Public Sub Cancel_InTestMode_CancelsInTheSystemOnlyAndSaysSo()
        Dim cs As String = Nothing
        Dim invoice = NewInvoice(cs)
        Dim bal As New CLS_ComprobanteBAL With {.ConnectionString = cs}
        Dim told = Assert.ThrowsAny(Of Exception)(Function() bal.CancelaComprobante(Reload(invoice), "02", Nothing, False))
        Assert.Contains("modo Prueba la cancelación solo se realiza en el Sistema", told.Message)
        Dim saved = Reload(invoice)
        Assert.True(saved.IsCancelled)
        Assert.False(saved.isCancelledSAT)
        Assert.Equal("Vigente", CLS_ComprobanteBAL.GetCfdiStatus(invoice.EmisorRFC, invoice.ReceptorRfc, invoice.Total, invoice.UUID).Estado)
    End Sub

    ' With a mail template for invoices and the client configuration's SMTP server, the invoice is mailed to its
    ' customer's address with its XML attached.
    <Fact>
    Public Sub PrintAndSendByMail_LeavesOneMessageForTheCustomerWithTheXml()
        Dim mailDir = Environment.GetEnvironmentVariable("SMTP_MAILDIR")
        Assert.False(String.IsNullOrEmpty(mailDir), "SMTP_MAILDIR: the SMTP receiver's folder (stubs/Smtp)")
        Dim cs As String = Nothing
        Dim customer = "cliente" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@correo.example"
        Dim invoice = NewInvoice(cs, customer)
        SetUpMail(invoice.OperationType)

        Call New CLS_ComprobanteBAL With {.ConnectionString = cs}.PrintAndSendByMail(invoice, False, True)

        Dim mail = Assert.Single(Directory.GetFiles(mailDir, "*.eml").Select(Function(f) File.ReadAllText(f)).Where(Function(m) m.Contains(customer)))
        Assert.Matches("(?m)^To: .*" & Regex.Escape(customer), mail)
        ' The XML part: its name ends in .xml and its (base-64) content is the stamped CFDI.
        Dim part = Regex.Match(mail, "name=""?[^""\r\n]+\.xml""?\r?\n(?:[^\r\n]+\r?\n)*\r?\n([A-Za-z0-9+/=\r\n]+)")
        Assert.True(part.Success, "no .xml attachment")
        Dim xml = Text.Encoding.UTF8.GetString(Convert.FromBase64String(part.Groups(1).Value.Replace(vbCr, "").Replace(vbLf, "")))
        Assert.Contains(invoice.UUID, xml)
    End Sub

    ''' <summary>TimbradoTests' pre-invoice, and copies of it up to count, for a customer of the clients' book named by its id
    ''' (IDCliente, as CA's RFC help picks one) and mailed at email; folios bought, the CFD's decimals the settings' 2.</summary>
    Private Shared Function NewPreInvoices(ByRef cs As String, ByRef serie As CLS_SerieInfo, email As String, count As Integer) As List(Of Integer)
        Dim op = TimbradoTests.NewPreInvoice(cs, serie)
        Call New CLS_FoliosControlBAL().AddFolios(10)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.NoDecimalesCFD = "2"
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim pre = bal.GetOperacion(serie, op.Id)
        pre.IDCliente = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client().Save(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo With {
            .RFC = pre.Receptor.Rfc, .RazonSocial = pre.Receptor.RazonSocial, .RegimenFiscalReceptor = "616", .CodigoPostal = "42501", .Email = email})
        pre.Receptor.Email = email
        bal.Save(serie, pre)
        Dim ids As New List(Of Integer) From {op.Id}
        While ids.Count < count
            pre.Id = 0
            ids.Add(bal.Save(serie, pre))
        End While
        Return ids
    End Function

    ''' <summary>Shows the screen, does act on it and answers its questions Yes; returns each box shown (caption|text).</summary>
    Friend Shared Function OnScreen(screen As Form, act As Action(Of Form)) As List(Of String)
        Dim boxes As New List(Of String)
        Dim answer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If f Is screen OrElse Not f.Visible OrElse f.InvokeRequired Then Continue For
                                             Dim box = Function(field As String) f.GetType().GetField(field, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)
                                             boxes.Add(f.Text & "|" & Convert.ToString(box("msgbox_text")))
                                             If {MessageBoxButtons.YesNo, MessageBoxButtons.YesNoCancel}.Contains(If(box("msgbox_buttons"), MessageBoxButtons.OK)) Then f.DialogResult = DialogResult.Yes Else f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, answer
        Try
            Using screen
                screen.Show()
                Application.DoEvents()
                act(screen)
            End Using
        Finally
            RemoveHandler Application.Idle, answer
        End Try
        Return boxes
    End Function

    ''' <summary>A control or field of the screen, by name.</summary>
    Friend Shared Function Member(Of T)(o As Object, name As String) As T
        Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim p = o.GetType().GetProperty(name, Flags)
        Return CType(If(p IsNot Nothing, p.GetValue(o), o.GetType().GetField(name, Flags).GetValue(o)), T)
    End Function

    ' The customer's messages, each with the voucher's XML and PDF attached.
    Private Shared Function MailsTo(customer As String) As List(Of String)
        Dim mails = Directory.GetFiles(Environment.GetEnvironmentVariable("SMTP_MAILDIR"), "*.eml").Select(Function(f) File.ReadAllText(f)).Where(Function(m) m.Contains(customer)).ToList()
        For Each m In mails
            Assert.Matches("name=""?[^""\r\n]+\.xml", m)
            Assert.Matches("name=""?[^""\r\n]+\.pdf", m)
        Next
        Return mails
    End Function

    ' CCAB's issue action (xFEC500110) on two ticked pre-invoices, with print and send on generate: both are stamped, each
    ' printed (a job in the printer stand-in's folder) and mailed to its customer, and only the success box is shown.
    <Fact>
    Public Sub IssueAction_StampsEveryTickedPreInvoiceThenPrintsAndMailsEach()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        Dim customer = "cliente" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@correo.example"
        Dim ids = NewPreInvoices(cs, serie, customer, 2)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.SeImprimeAlGenerar = True
        config.SeEnviaAlGenerar = True
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        SetUpMail(serie.OperationType)
        Dim printer = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Minetra", "Printer")
        Dim printed = If(Directory.Exists(printer), Directory.GetFiles(printer).Length, 0)

        Dim boxes = OnScreen(New eFacturasWinForms.xFEC500110, Sub(f)
                                                                   Dim ticks = Member(Of LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection)(f, "TempGridCheckMarksSelection")
                                                                   ticks.SelectRow(0, True) : ticks.SelectRow(1, True)
                                                                   Member(Of DevExpress.XtraBars.BarButtonItem)(f, "bbtnCFD").PerformClick()
                                                               End Sub)

        Assert.Equal({"Presione el boton para continuar| generado(s) correctamente. "}, boxes)
        For Each id In ids
            Assert.NotNull(New CLS_ComprobanteBAL With {.ConnectionString = cs}.GetComprobante("A", id, 12)?.UUID)
        Next
        Assert.Equal(2, MailsTo(customer).Count)
        Assert.Equal(printed + 2, Directory.GetFiles(printer).Length)
    End Sub

    ' CCB's Reenviar (xFEC540011) of an invoice whose customer is named by its id sends it to the customer again.
    <Fact>
    Public Sub Resend_OfCustomerNamedById_MailsTheInvoiceAgain()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        Dim customer = "cliente" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@correo.example"
        Dim id = NewPreInvoices(cs, serie, customer, 1).Single()
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        bal.CreateCfdWithLorvavexLibrary2(bal.GetOperacion(serie, id))
        SetUpMail(serie.OperationType)

        Dim boxes = OnScreen(New eFacturasWinForms.xFEC540011, Sub(f)
                                                                   Member(Of DevExpress.XtraEditors.ComboBoxEdit)(f, "MonthComboBoxEdit").SelectedIndex = Date.Today.Month - 1
                                                                   Member(Of DevExpress.XtraEditors.SimpleButton)(f, "SearchSimpleButton").PerformClick()
                                                                   Member(Of LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection)(f, "TempGridCheckMarksSelection").SelectRow(0, True)
                                                                   Member(Of DevExpress.XtraBars.BarButtonItem)(f, "ReSendBarButtonItem").PerformClick()
                                                               End Sub)

        Assert.Contains("Presione el boton para continuar|Proceso de envío terminado correctamente.", boxes)
        Assert.Single(MailsTo(customer))
    End Sub

    ' The period list of issued invoices (xFEC820110) accepts a single day: from today to today it holds the invoice
    ' stamped today.
    <Fact>
    Public Sub IssuedList_OfASingleDay_HoldsThatDaysInvoice()
        Dim cs As String = Nothing
        Dim invoice = NewInvoice(cs)
        Dim day = invoice.InvoiceDate.Date
        Dim list = New CLS_ComprobanteBAL().GetComprobantesTable(day, day, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
        Assert.Contains(invoice.UUID, list.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r("UUID"))))
    End Sub

    ' Three advances applied to a stamped invoice of 1508 (240.35, 1084.06 and 183.59, related to it as the related-documents
    ' screen xFEC590010 saves them for the credit note) add up to its total: once the note is stamped, SetEstatusRelacion (as
    ' xFEC500110 then calls it) marks the invoice fully related.
    <Fact>
    Public Sub SetEstatusRelacion_AdvancesAddingUpToTheTotal_MarkTheInvoiceRelated()
        Dim cs As String = Nothing
        Dim invoice = NewInvoice(cs)
        Dim note As New CLS_ComprobanteInfo With {.OperationBookId = invoice.OperationBookId, .OperationId = invoice.OperationId + 1}
        Dim relations As New CLS_DocumentoRelacionBAL With {.ConnectionString = cs}
        For Each monto In {240.35, 1084.06, 183.59}
            relations.Save(New CLS_DocumentoRelacionInfo With {.ComprobanteBookId = invoice.ComprobanteBookId, .ComprobanteId = invoice.Id,
                .FechaTimbrado = invoice.FechaTimbrado, .FolioNumber = invoice.FolioNumber, .FolioSeries = invoice.FolioSeries, .InvoiceDate = invoice.InvoiceDate,
                .IVA = invoice.Iva, .Moneda = invoice.Moneda, .Paridad = invoice.Paridad, .ReceptorName = invoice.ReceptorName, .ReceptorRFC = invoice.ReceptorRfc,
                .SubTotal = invoice.SubTotal, .Total = invoice.Total, .UUID = invoice.UUID, .TipoRelacion = "07", .Monto = monto,
                .OperationBookId = note.OperationBookId, .OperationId = note.OperationId})
        Next

        relations.SetEstatusRelacion(note, True)

        Assert.True(Reload(invoice).EstatusRelacion)
    End Sub

    ' Mailing an invoice (PrintAndSendByMail) drops its QR code through CLS_QRCodeBAL.DeleteQRCode; when that QR code is
    ' not the book's latest, the next QR code saved still takes a number of its own.
    <Fact>
    Public Sub DeleteQRCode_OfAnOlderInvoice_KeepsTheNextQRCodeNumberFree()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim qr As New CLS_QRCodeBAL With {.ConnectionString = cs}
        Dim direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
        qr.Save(New CLS_QRCodeInfo With {.ComprobanteId = 1, .ComprobanteBookId = 12, .Direction = direction, .QRCode = {1}})
        Dim latest As Integer = qr.Save(New CLS_QRCodeInfo With {.ComprobanteId = 2, .ComprobanteBookId = 12, .Direction = direction, .QRCode = {2}})

        qr.DeleteQRCode(New CLS_ComprobanteInfo With {.Id = 1, .ComprobanteBookId = 12})

        Dim [next] As Integer = qr.Save(New CLS_QRCodeInfo With {.ComprobanteId = 3, .ComprobanteBookId = 12, .Direction = direction, .QRCode = {3}})
        Assert.Equal(latest + 1, [next])
    End Sub

    ' Printing an invoice with sending off (PrintAndSendByMail's send False) leaves it unsent, so it is still to be mailed.
    <Fact>
    Public Sub PrintAndSendByMail_WithSendingOff_LeavesTheInvoiceUnsent()
        Dim cs As String = Nothing
        Dim invoice = NewInvoice(cs, "cliente" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@correo.example")
        SetUpMail(invoice.OperationType)

        Call New CLS_ComprobanteBAL With {.ConnectionString = cs}.PrintAndSendByMail(invoice, False, False)

        Assert.False(Reload(invoice).IsSent)
    End Sub

    ' An invoice line with two pedimentos, as the print data (GetReportDataSource) splits its Book_Detail: one line for each
    ' pedimento with its date and customs office, and the Book_Detail line keeps both.
    <Fact>
    Public Sub BookDetailInfoAduanera_LineWithTwoPedimentos_GivesOneLineEachAndKeepsTheDetail()
        Dim detail As New DataTable("Book_Detail")
        For Each column In {"cont_det", "Pedimento", "FhaPedimento", "Aduana"}
            detail.Columns.Add(column)
        Next
        detail.Rows.Add(0, "21 47 3807 1000001,21 47 3807 1000002", "01/02/2021,03/02/2021", "NUEVO LAREDO,MANZANILLO")

        Dim split = New CLS_ComprobanteBAL().GetBookDetailInfoAduanera(detail)

        Assert.Equal({"21 47 3807 1000001|01/02/2021|NUEVO LAREDO", "21 47 3807 1000002|03/02/2021|MANZANILLO"},
                     split.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r("Pedimento"), r("FhaPedimento"), r("Aduana"))))
        Assert.Equal("21 47 3807 1000001,21 47 3807 1000002", detail.Rows(0)("Pedimento"))
    End Sub

    ' Grupo Dalmelio's interface (CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory) copies an issued invoice's XML
    ' from its series folder into the output folder under the interface file's name, also when the output folder is set
    ' without its trailing separator.
    <Fact>
    Public Sub GrupoDalmelioSaveFile_OutputFolderWithoutTrailingSeparator_CopiesIntoIt()
        Dim cs As String = Server & FacturakDatabase()
        Call OperacionTests.NewSerie(cs, "D")
        Dim output As String = Path.Combine(Path.GetTempPath(), "dalmelio_" & Guid.NewGuid().ToString("N"))
        Dim serieFolder As String = Path.Combine(output, "_202603", "_D")
        Directory.CreateDirectory(serieFolder)
        File.WriteAllText(Path.Combine(serieFolder, "D7.xml"), "<a/>")
        Dim before As String = MOD_General.gSystemConfig.OutputDirectory
        MOD_General.gSystemConfig.OutputDirectory = output
        Try
            BusinessLayer.Interfaces.CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory(New CLS_InterfaseGenericOperationInfo With {.FacturakFileNameTXT = "F001.txt"},
                New CLS_ComprobanteInfo With {.FolioSeries = "D", .FolioNumber = 7, .InvoiceDate = New Date(2026, 3, 5)})
        Finally
            MOD_General.gSystemConfig.OutputDirectory = before
        End Try

        Assert.True(File.Exists(Path.Combine(output, "F001.xml")))
    End Sub

    ' In production a voucher with no operation behind it (OperationId 0, as an imported one has) is cancelled at the PAC
    ' and in the system alike.
    <Fact>
    Public Sub Cancel_InProduction_OfAVoucherWithoutOperation_IsCancelledInTheSystemToo()
        Dim cs As String = Nothing
        Dim invoice = NewInvoice(cs, enProduccion:=True)
        Dim voucher = Reload(invoice)
        voucher.OperationId = 0
        Dim bal As New CLS_ComprobanteBAL With {.ConnectionString = cs}
        Assert.Equal(1, bal.CancelaComprobante(voucher, "02", Nothing, False))
        Dim saved = Reload(invoice)
        Assert.True(saved.IsCancelled)
        Assert.True(saved.isCancelledSAT)
    End Sub
End Class
