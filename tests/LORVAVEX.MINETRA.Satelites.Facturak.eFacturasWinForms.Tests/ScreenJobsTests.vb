' Drives the application's capture, list and wizard screens from xUnit facts with no user present.
' Each fact builds a screen, fills its editors or grid data, presses its buttons or calls its
' non-public handlers through reflection, and then checks the bound DataRow, the stored
' configuration, the database or the captured message texts. Modal message boxes and dialogs would
' block the test thread, so handlers hooked to Application.Idle close them, and each fact removes
' its handler in a Finally block so it cannot act during the next fact. Several facts change
' process-wide state, such as the current directory, the thread culture or global configuration
' objects, and set it back in Finally.
Imports System.Data
Imports System.Reflection
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor

' Small capture screens, run through their own buttons: what they hand back.
Public Class ScreenJobsTests
    ''' <summary>
    ''' Looks a control or component up as a non-public instance property of the form, by its exact
    ''' designer name, and casts it to T. A misspelt name makes GetProperty return Nothing and the
    ''' GetValue call throw NullReferenceException. A wrong T makes CType throw
    ''' InvalidCastException. The facts therefore fail at run time, not at compile time, when a
    ''' designer name changes.
    ''' </summary>
    Private Shared Function Control(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    ' xFEC1070010 / xFEC1090010 (a payment's taxes and withholdings): Guardar writes the edits into the book row.
    <Fact>
    Public Sub PaymentTaxEditors_SaveWriteTheRow()
        ' The table carries only the two total columns the taxes editor binds. NewRow creates the
        ' row without adding it to the table, so the screen writes into a detached row.
        Dim taxes As New DataTable()
        taxes.Columns.Add("TotalImpuestosRetenidos", GetType(Decimal))
        taxes.Columns.Add("TotalImpuestosTrasladados", GetType(Decimal))
        Dim row = taxes.NewRow()
        ' EditingRow is set through the object initializer, before Show, so the row is already in
        ' place when Show raises the form's Load event.
        Using screen As New xFEC1070010 With {.EditingRow = row}
            screen.Show()
            ' Only the transferred-taxes editor is set. The withheld total is never touched, so
            ' the fact expects the save to write 0 for it rather than leaving DBNull in the row.
            Control(Of SpinEdit)(screen, "TrasladadosSpinEdit").EditValue = 16D
            Control(Of SimpleButton)(screen, "SaveSimpleButton").PerformClick()
            ' PerformClick runs the button's Click handler synchronously, so DialogResult can be
            ' checked on the next line, while the form is still open.
            Assert.Equal(DialogResult.OK, screen.DialogResult)
        End Using
        ' These checks run after Using has disposed the screen, so the values must already be
        ' stored in the row itself, not only in the editors.
        Assert.Equal(16D, row("TotalImpuestosTrasladados"))
        Assert.Equal(0D, row("TotalImpuestosRetenidos"))

        Dim withholdings As New DataTable()
        withholdings.Columns.Add("Impuesto")
        withholdings.Columns.Add("Importe", GetType(Decimal))
        ' Rows.Add fills the columns in order, Impuesto "001" and Importe 10. Unlike the first
        ' row, this one is attached to its table.
        row = withholdings.Rows.Add("001", 10D)
        Using screen As New xFEC1090010 With {.EditingRow = row}
            screen.Show()
            ' Checks the load direction first: the text editor must show the row's Impuesto before
            ' anything is edited.
            Assert.Equal("001", Control(Of TextEdit)(screen, "ImpuestoTextEdit").Text)
            Control(Of SpinEdit)(screen, "ImporteSpinEdit").EditValue = 12.5D
            Control(Of SimpleButton)(screen, "SaveSimpleButton").PerformClick()
        End Using
        Assert.Equal(12.5D, row("Importe"))
    End Sub
    ' xFEC910010 / xFED110010 (a complement row of Comercio Exterior, Por cuenta de terceros): the row's fields but its keys are edited, Guardar writes them.
    <Fact>
    Public Sub ComplementRowEditors_SaveWriteTheFields()
        Dim book As New DataTable()
        ' All seven columns are untyped, so they hold strings. The first four are key columns and
        ' Version, RFC and Nombre are plain fields.
        For Each name In {"NUM_DOC", "OperacionId", "OperacionBookId", "ConceptoId", "Version", "RFC", "Nombre"}
            book.Columns.Add(name)
        Next
        ' Nothing passed to Rows.Add leaves Nombre as DBNull, so the value asserted later can only
        ' come from the screen's save.
        Dim row = book.Rows.Add("7", "1", "2", "3", "1.1", "XAXX010101000", Nothing)
        For Each screen As Form In {New xFEC910010 With {.EditingRow = row}, New xFED110010 With {.EditingRow = row}}
            Using screen
                screen.Show()
                ' The editors are found in a TableLayoutPanel placed directly on the form. Single
                ' throws if there is no such panel, or more than one.
                Dim fields = screen.Controls.OfType(Of TableLayoutPanel).Single().Controls
                ' Collects the captions of every label in the panel. The key columns checked on
                ' the next lines must not appear among them.
                Dim labels = fields.OfType(Of LabelControl).Select(Function(l) l.Text).ToList()
                Assert.DoesNotContain("NUM_DOC", labels)
                Assert.DoesNotContain("OperacionId", labels)
                ' Finds the label whose caption is Nombre and takes the control right after it in
                ' the panel's Controls collection as its editor. This relies on each label being
                ' added immediately before its editor: a label at index 4 means the editor is at
                ' index 5.
                CType(fields(fields.IndexOf(fields.OfType(Of LabelControl).First(Function(l) l.Text = "Nombre")) + 1), TextEdit).Text = screen.GetType().Name
                Control(Of SimpleButton)(screen, "SaveSimpleButton").PerformClick()
                Assert.Equal(DialogResult.OK, screen.DialogResult)
            End Using
            ' Read after the form is disposed: the row must now hold the type name of the screen
            ' that just saved.
            Assert.Equal(screen.GetType().Name, row("Nombre"))
            ' NUM_DOC has no editor, so the save must leave the loaded "7" untouched.
            Assert.Equal("7", row("NUM_DOC"))
        Next
    End Sub
    ' xFEC113010 (data the CFDI 3.3 change asks for): contact name, a valid e-mail and the distributor are required, the phone is not.
    <Fact>
    Public Sub Cfdi33ChangeCapture_RequiresContactMailAndDistributor()
        ' The form is never shown. ValidaCampos is public and is called directly on the unloaded
        ' form, with its editors empty at first.
        Using screen As New xFEC113010()
            Dim field = Function(name As String) Control(Of TextEdit)(screen, name)
            ' All the editors are empty here, so validation must fail.
            Assert.False(screen.ValidaCampos())
            field("NombreContactoTextEdit").Text = "Ana"
            field("CorreoTextEdit").Text = "ana@"
            ' A contact name with an address that has nothing after the @ must still fail.
            Assert.False(screen.ValidaCampos())
            field("CorreoTextEdit").Text = "ana@example.com"
            ' A well-formed address without a distributor must still fail, which shows that the
            ' distributor is checked separately from the mail.
            Assert.False(screen.ValidaCampos())
            field("DistribuidorTextEdit").Text = "Distribuidora"
            ' The phone editor is never filled, so passing here shows the phone is not required.
            Assert.True(screen.ValidaCampos())
        End Using
    End Sub
    ' xFEC930010 (a good of the Comercio Exterior complement): Guardar writes the row, an empty optional field as null,
    ' the dollar value without the trailing dot its mask allows.
    <Fact>
    Public Sub ForeignTradeGoodEditor_SaveWritesTheRow()
        Dim goods As New DataTable()
        For Each name In {"NoIdentificacion", "FraccionArancelaria", "CantidadAduana", "UnidadAduana", "ValorUnitarioAduana", "ValorDolares"}
            goods.Columns.Add(name)
        Next
        ' Rows.Add fills the columns in order: quantity "3", dollar value "30", and the tariff
        ' fraction and other fields with their loaded strings.
        Dim row = goods.Rows.Add("P-1", "01012101", "3", "06", "10", "30")
        Using screen As New xFEC930010 With {.EditingRow = row}
            screen.Show()
            Control(Of TextEdit)(screen, "CantidadAduanaTextEdit").Text = ""
            Control(Of TextEdit)(screen, "ValorDolaresTextEdit").Text = "12."
            ' On this screen Guardar is a bar item, not a SimpleButton. Its PerformClick raises
            ' ItemClick.
            Control(Of BarButtonItem)(screen, "SaveBarButtonItem").PerformClick()
            Assert.Equal(DialogResult.OK, screen.DialogResult)
        End Using
        ' The columns are untyped, so the stored value is compared as the string "12", not as a
        ' number.
        Assert.Equal("12", row("ValorDolares"))
        Assert.Equal(DBNull.Value, row("CantidadAduana"))
        ' The tariff fraction is never edited, so finding its loaded value here confirms a full
        ' load-then-save round trip.
        Assert.Equal("01012101", row("FraccionArancelaria"))
    End Sub
    ' xFED130010 (a part of the Por cuenta de terceros complement): a row without identification number opens with its fields.
    <Fact>
    Public Sub ThirdPartyPartEditor_RowWithoutIdShowsItsFields()
        FacturakDatabase()
        Dim parts As New DataTable()
        For Each name In {"NoIdentificacion", "Descripcion", "Cantidad", "Unidad", "ValorUnitario", "Importe"}
            parts.Columns.Add(name)
        Next
        ' Nothing leaves NoIdentificacion as DBNull, which is the case the fact covers. The
        ' remaining fields are plain strings.
        Dim row = parts.Rows.Add(Nothing, "Tornillo", "3", "PZA", "2", "6")
        Using screen As New xFED130010 With {.EditingRow = row}
            screen.Show()
            ' Two of the loaded fields are enough to show that the screen filled its editors
            ' instead of opening blank.
            Assert.Equal("Tornillo", Control(Of TextEdit)(screen, "DescripcionTextEdit").Text)
            Assert.Equal("3", Control(Of TextEdit)(screen, "CantidadTextEdit").Text)
        End Using
    End Sub
    ' xFEC790010 (the configuration wizard): CFDI 4.0 without the company's tax regime does not pass the general page.
    <Fact>
    Public Sub ConfigWizard_Cfdi40NeedsTheTaxRegime()
        ' On each Idle it closes every open form whose type name is MessageBoxForm. The type is
        ' matched by name as a string, not as a referenced type. ToList copies the matches first,
        ' because closing a form removes it from Application.OpenForms while that collection is
        ' being walked.
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             f.Close()
                                         Next
                                     End Sub
        ' A modal message box runs its own message loop, which raises Application.Idle. The
        ' handler therefore gets the chance to close the box, and the call that showed it returns.
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC790010()
                ' Picks the CFDI 4.0 version and leaves the tax regime empty, without showing the
                ' wizard.
                Control(Of ComboBoxEdit)(screen, "CFDVersionComboBoxEdit").EditValue = "CFDI40"
                ' The page-validating handler reports its decision through args.Valid.
                ' Direction.Forward is used because the rule applies when leaving the general page
                ' forward.
                Dim args As New DevExpress.XtraWizard.WizardPageValidatingEventArgs(DevExpress.XtraWizard.Direction.Forward)
                ' The handler is called with a Nothing sender, so this only works while the
                ' handler does not read its sender.
                screen.GetType().GetMethod("GeneralConfigWizardPage_PageValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, {Nothing, args})
                Assert.False(args.Valid)
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
    End Sub

    ' xFEC1170010 (supplier import settings, opened from the menu with no field list): Guardar keeps the stored company key
    ' field, which the empty combo shows only as text.
    <Fact>
    Public Sub SupplierImportSettings_SaveKeepsTheKeyField()
        ' The current directory is saved and changed to a temporary folder before any
        ' configuration call, and it is restored last in the Finally block.
        Dim before = Environment.CurrentDirectory
        ' CreateDirectory returns the folder whether or not it already exists, so every run uses
        ' the same folder name.
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "efw_xfec1170010")).FullName
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            ' Seeds the stored configuration with the key field "Empresa" before the screen opens,
            ' so the screen starts from a known stored value.
            CLS_TorlaTia_Info.SaveConfig(New CLS_TorlaTia_Info.GeneralConfig With {.CodeField = "Empresa"})
            Using screen As New xFEC1170010()
                screen.Show()
                ' Processes pending window messages, so whatever the screen queues when it is
                ' shown is handled before Guardar is clicked.
                Application.DoEvents()
                Control(Of BarButtonItem)(screen, "GuardarBarButtonItem").PerformClick()
            End Using
            ' Reloads the configuration from storage. The key field must still be "Empresa" after
            ' the save, not the empty text of the combo.
            Assert.Equal("Empresa", CLS_TorlaTia_Info.LoadConfig().CodeField)
        Finally
            RemoveHandler Application.Idle, closer
            Environment.CurrentDirectory = before
        End Try
    End Sub

    ' xFEC510011 (invoices not sent to the concentrator) under an English regional setting: the preset month is one its
    ' search knows, this month, not month 0.
    <Fact>
    Public Sub NotSentInvoices_PresetMonthIsKnownUnderAnyCulture()
        ' Keeps the thread's culture so the Finally block can put it back. Other facts on the same
        ' thread would otherwise run under en-US.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' en-US has English month names, so the preset month text differs from the names the
        ' screen's search may expect.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Using screen As New xFEC510011()
                screen.Show()
                ' EditValue holds the preset month as the bar editor shows it. ToString turns it
                ' into the text that the search receives.
                Dim month = Control(Of BarEditItem)(screen, "BarEditItemMes").EditValue.ToString()
                ' GetMesNumber turns the month text back into its number. In a March run, for
                ' example, the preset text must map back to 3, not 0.
                Dim number = screen.GetType().GetMethod("GetMesNumber", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, {month})
                Assert.Equal(Now.Month, CInt(number))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ' xFEC830010 (cancellation reason 01, by substitution): the replacing folio must be a UUID and nothing more.
    <Fact>
    Public Sub CancellationBySubstitution_RefusesAFolioWithExtraText()
        ' OnlyBySustitution is set before Show, so the form opens in substitution-only mode.
        Using screen As New Forms.xFEC830010 With {.OnlyBySustitution = True}
            screen.Show()
            ' FormIsValid is private and is reached through reflection. Any exception it throws
            ' comes back wrapped in TargetInvocationException.
            Dim isValid = Function() screen.GetType().GetMethod("FormIsValid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, Nothing)
            ' A bare 36-character UUID in the 8-4-4-4-12 hexadecimal form must validate.
            Control(Of TextEdit)(screen, "UUIDTextEdit").Text = "6F1B0C3E-2A4D-4B5E-8C7F-9A0B1C2D3E4F"
            Assert.True(CBool(isValid()))
            ' The same UUID with one extra character at each end (38 characters). The refusal
            ' shows as an exception from FormIsValid, which reflection wraps.
            Control(Of TextEdit)(screen, "UUIDTextEdit").Text = "A6F1B0C3E-2A4D-4B5E-8C7F-9A0B1C2D3E4F0"
            Assert.Throws(Of TargetInvocationException)(Function() isValid())
        End Using
    End Sub

    ' xFEC840111 (fixed pre-invoices, Aplicar): a monthly template is due in its next date's month, not while that date is
    ' in a later year, whatever its month (a message says so).
    <Fact>
    Public Sub FixedInvoiceMonthlyTemplate_NotDueInALaterYear()
        ' Both template rows share the same Periodicidad value and differ only in SiguienteFecha,
        ' so SiguienteFecha alone decides the result.
        Dim templates As New DataTable()
        templates.Columns.Add("num_doc")
        templates.Columns.Add("Periodicidad")
        templates.Columns.Add("SiguienteFecha", GetType(Date))
        templates.Columns.Add("UltimaEjecucion", GetType(Date))
        Dim boxes As New List(Of String)
        ' Records the title of every visible form owned by the UI thread and closes it. The screen
        ' itself is never shown, so it is not visible and the handler does not close it.
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             ' In a single-line If, every statement after the
                                             ' colon belongs to the Then, so the form is only
                                             ' added and closed when the condition holds.
                                             If f.Visible AndAlso Not f.InvokeRequired Then boxes.Add(f.Text) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms.xFEC840111()
                ' Today's date falls in the current month, so the first template is due.
                Assert.True(screen.ValidateDocument(templates.Rows.Add("1", "0", Now.Date, DBNull.Value)))
                ' The same day one year later, so the month matches but the year does not. The
                ' template must be refused, and the refusal shows one message.
                Assert.False(screen.ValidateDocument(templates.Rows.Add("2", "0", Now.Date.AddYears(1), DBNull.Value)))
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        ' Exactly one message is expected: the one for the refused template. The accepted template
        ' must show none.
        Assert.Single(boxes)
    End Sub

    ' xFEC840111 (fixed pre-invoices) with no folio series: Aplicar asks for the documents to apply, and the screen takes
    ' clicks again after it.
    <Fact>
    Public Sub FixedInvoices_NoSeries_AplicarAsksForDocuments()
        NewFacturakDatabase()
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             ' Closes every visible form except the screen itself,
                                             ' keeping the text from the form's private
                                             ' msgbox_text field. When the field is missing, ?.
                                             ' gives Nothing and Convert.ToString turns that into
                                             ' an empty string.
                                             If f.Visible AndAlso Not f.InvokeRequired AndAlso Not TypeOf f Is LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms.xFEC840111 Then
                                                 boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                             End If
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms.xFEC840111()
                screen.Show()
                ' Emptied after Show, so messages raised while the screen loads are not counted
                ' against Aplicar.
                boxes.Clear()
                Control(Of BarButtonItem)(screen, "AplicarBarButtonItem").PerformClick()
                ' The screen turns its event flag off while it works. The flag must be True again
                ' after the message, or later clicks would be ignored.
                Assert.True(screen.bEnableEvents)
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        ' The array and the list are compared element by element, so exactly one message with
        ' exactly this text is expected.
        Assert.Equal({"Debe seleccionar los documentos que desea aplicar."}, boxes)
    End Sub

    ' xFEC840111 (fixed pre-invoices), Actualizar datos del cliente on a pre-invoice whose RFC is null in the book: the
    ' client's data is written to it, and the run does not stop on the comparison.
    <Fact>
    Public Sub FixedInvoices_UpdateCustomerData_NullRfcTakesTheClients()
        Dim db = NewFacturakDatabase()
        ' Creates series A, active, with folios 1 to 1000, before the fixed pre-invoices are
        ' checked.
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().Save(New LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = LORVAVEX.MINETRA.Satelites.Facturak.TypeCFD.Ingreso,
            .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .Folios = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo) From {New LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}, True)
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturasFijasBAL().VerifyFacturasFijas()
        Dim client = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL().Insert(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = "CUN010101AB1", .RazonSocial = "Cliente Uno", .NombreComercial = "Cliente Uno"})
        ' Adds a header to the fixed pre-invoices book with only RazonSocial set, so its RFC stays
        ' empty. The returned id is that document's NUM_DOC.
        Dim id = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("eFact_FacturasFijas", New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", "Anterior", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, Server & db)
        Dim invoices As New DataTable()
        For Each name In {"NUM_DOC", "IDCliente", "RFC"}
            invoices.Columns.Add(name)
        Next
        ' The grid row mirrors the stored pre-invoice, with DBNull for RFC, which is the null case
        ' under test.
        invoices.Rows.Add(id, client, DBNull.Value)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms.xFEC840111()
                screen.Show()
                ' The grid's data source is replaced after Show, so the button works on these rows
                ' instead of on what the screen loaded.
                Control(Of DevExpress.XtraGrid.GridControl)(screen, "PrefacturasGridControl").DataSource = invoices
                ' The stand-in does not run the screen's own list query, so the selection is made over these rows.
                Dim selection As New LORVAVEX.MINETRA.WinForms.Common.GridBandedCheckMarksSelection(Control(Of DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)(screen, "FacturasFijasBandedGridView"))
                ' The screen's private selection field is replaced, so the button handler reads
                ' its ticked rows from this grid view and these rows.
                screen.GetType().GetField("CheckMarkGridSelection", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(screen, selection)
                selection.SelectAll()
                Control(Of BarButtonItem)(screen, "UpdateCustomerDataBarButtonItem").PerformClick()
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        ' Opens the fixed pre-invoices book as a document and points it at the new NUM_DOC. dtEnc
        ' row 0 is then that document's header.
        Dim document As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eFact_FacturasFijas"))
        document.SetNumDocto(id)
        ' The client's RFC must now be stored on the pre-invoice in place of the null.
        Assert.Equal("CUN010101AB1", document.dtEnc.Rows(0)("RFC").ToString())
    End Sub

    ' CLS_ImportCFD (the import screens' replies to suppliers) with the reply template removed: a file without RFC is passed
    ' over and the next supplier's invoice is still marked as not answered.
    <Fact>
    Public Sub SupplierReplies_NoTemplate_GoOnPastAFileWithoutRfc()
        ' Server followed by the new database name forms the connection string. Deleting the reply
        ' template sets up the no-template case. The colon separates two statements on one line.
        Using cn As New SqlClient.SqlConnection(Server & NewFacturakDatabase()), cmd As New SqlClient.SqlCommand("DELETE FROM dbEmailTemplate WHERE Name = 'ResultSupplierEmail'", cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Dim table As New DataTable()
        ' These columns are untyped; IsResultSent is added next as Boolean. Each Rows.Add below
        ' gives eight values, which fill the columns up to FileName. Complemento, UUID,
        ' ResultMessage and IsResultSent stay DBNull until the method writes them.
        For Each name In {"EmisorRFC", "EmisorRazonSocial", "Serie", "Folio", "CFDXMLString", "EmisorEmail", "EmisorClave", "FileName", "Complemento", "UUID", "ResultMessage"}
            table.Columns.Add(name)
        Next
        table.Columns.Add("IsResultSent", GetType(Boolean))
        ' This file's RFC, name, series and folio are empty strings: the file the process must
        ' pass over without stopping.
        table.Rows.Add("", "", "", "", "<x/>", "prov@example.com", "", "roto.xml")
        Dim supplier = table.Rows.Add("AAA010101AAA", "Proveedor", "A", "1", "<cfdi/>", "prov@example.com", "", "a.xml")
        ' The returned count must be 0: no reply is sent for either row, since the template is
        ' gone.
        Assert.Equal(0, New CLS_ImportCFD().SendResultsToSuppliers(table))
        ' Comparing False with an Object fails on DBNull, so the method must have reached this
        ' second row and written False into it.
        Assert.Equal(False, supplier("IsResultSent"))
    End Sub

    ' CLS_ImportCFD with the acknowledgement PDF asked for but no .rpt stored for its report: the reply goes out without
    ' it, and the invoice is not marked as answered correctly.
    <Fact>
    Public Sub SupplierReplies_AcknowledgementNotMade_NotMarkedSent()
        Dim db = NewFacturakDatabase()
        ' The company book gets a row with a company name, which the reply can use as its sender's
        ' name.
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("razonSocial", "RECEPTOR", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String)}, Nothing, Server & db)
        Dim client = New LORVAVEX.MINETRA.CoreFoundation.Estuder.Businesslayer.CLS_ClientConfiguration().GetConfig()
        ' The SMTP server, port and login are overwritten and saved, so the reply goes through the
        ' mail endpoint this fact expects.
        client.SmtpServer = "127.0.0.1" : client.SmtpPort = 2525 : client.SmtpLogin = "recepcion@receptor.example"
        Call New LORVAVEX.MINETRA.CoreFoundation.Estuder.Businesslayer.CLS_ClientConfiguration().Save(client)
        ' AttachResultFile True asks for the acknowledgement file. The Finally block sets the
        ' global back to Nothing.
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gInterfaseBetaConfig = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo With {.AttachResultFile = True}
        Try
            ' The received invoices' import table, as the import screens fill it.
            Dim table = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO(LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, True).ImportCFDXMLTable
            Dim supplier = table.NewRow()
            supplier("EmisorRFC") = "AAA010101AAA" : supplier("EmisorRazonSocial") = "Proveedor" : supplier("EmisorEmail") = "prov@example.com"
            supplier("Serie") = "A" : supplier("Folio") = "1" : supplier("FileName") = "a.xml" : supplier("UUID") = "6F1B2C3D-0000-4000-8000-000000000001"
            ' A minimal document with a certificate number and amounts, enough for the reply to be
            ' composed.
            supplier("CFDXMLString") = "<Comprobante NoCertificado=""30001000000500003416"" SubTotal=""100"" Total=""116""/>"
            table.Rows.Add(supplier)
            ' One reply counts as sent even though the acknowledgement could not be made.
            Assert.Equal(1, New CLS_ImportCFD().SendResultsToSuppliers(table))
            ' The row is still marked as not answered correctly, since the acknowledgement was
            ' missing.
            Assert.Equal(False, supplier("IsResultSent"))
        Finally
            LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gInterfaseBetaConfig = Nothing
        End Try
    End Sub

    ' xFEC680110 (reception interface settings): with result e-mails off, an empty address does not stop the save.
    <Fact>
    Public Sub ReceptionInterfaceSettings_NoAddressNeededWithResultMailsOff()
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC680110()
                ' Both folder paths are filled so that only the e-mail address is left empty.
                Control(Of ButtonEdit)(screen, "ImportPathButtonEdit").Text = "C:\in"
                Control(Of ButtonEdit)(screen, "ProcessedPathButtonEdit").Text = "C:\out"
                Control(Of CheckEdit)(screen, "SendEmailResultsCheckEdit").Checked = False
                ' Invoke returns Object. CBool turns the private validator's answer into the
                ' Boolean the assertion needs.
                Assert.True(CBool(GetType(xFEC680110).GetMethod("FormIsValid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, Nothing)))
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
    End Sub
    ' xFEC500210 (pre-invoices, Micros POS import) with two tickets in the input folder whose "M" line lacks its fields:
    ' each goes to the Error folder, and the first does not stop the second.
    <Fact>
    Public Sub MicrosImport_UnreadableTicketsGoToErrorOneByOne()
        Dim db = NewFacturakDatabase()
        ' The folder is named from the first eight hexadecimal digits of a new GUID, so parallel
        ' or repeated runs do not share tickets.
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "micros_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(folder)
        For Each name In {"a.tck", "b.tck"}
            ' Each ticket has a T line with eleven pipe-separated fields and an M line with only
            ' two, which is the short line that cannot be read.
            IO.File.WriteAllText(IO.Path.Combine(folder, name), "T|1|x|100|x|x|x|x|x|x|116" & vbCrLf & "M|1" & vbCrLf)
        Next
        Call New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().VerifyBookStruct(LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL.GetBookStructure("LORVAVEX.MINETRA.Satelites.Facturak"), False)
        ' The configuration row points the import at the temporary folder, with VAT 16, ISH 0 and
        ' series A.
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DirectorioDeEntrada", folder, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IVAPorcentaje", 16, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero),
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHPorcentaje", 0, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero),
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Serie", "A", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, Server & db)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             ' Closes every visible dialog except the import
                                             ' screen, not only message boxes, so whatever the
                                             ' failed tickets bring up cannot stall the import.
                                             If f.Visible AndAlso Not f.InvokeRequired AndAlso Not TypeOf f Is xFEC500210 Then f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC500210()
                screen.Show()
                Control(Of BarButtonItem)(screen, "bbtnImportMicrosPOS").PerformClick()
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        ' No .tck file may remain in the input folder: both tickets must have been moved out, the
        ' second despite the first failing.
        Assert.Empty(IO.Directory.GetFiles(folder, "*.tck"))
    End Sub

    ' xFEC670011 (general settings) with the history project field left empty: the fields after it are still taken, so
    ' the save does not store stale values.
    <Fact>
    Public Sub GeneralSettings_EmptyHistoryProject_LaterFieldsStillTaken()
        NewFacturakDatabase()
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC670011()
                screen.Show()
                ' Calls the Activated handler directly, with the screen as its sender, so the
                ' settings are loaded into the editors and into GeneralConfigInfo.
                GetType(xFEC670011).GetMethod("xFEC670011_Activated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, {screen, EventArgs.Empty})
                ' Empties the history project editor, which comes before the payment mails field.
                Control(Of ButtonEdit)(screen, "IdProyectoHistrorialButtonEdit").Text = ""
                Control(Of TextEdit)(screen, "CorreosPagoTextEdit").Text = "pagos@example.com"
                ' EndCurrentEdit pushes the editors' values into the private GeneralConfigInfo,
                ' which is the step the save depends on.
                GetType(xFEC670011).GetMethod("EndCurrentEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, Nothing)
                Dim info = GetType(xFEC670011).GetField("GeneralConfigInfo", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(screen)
                ' CallByName reads CorreosPago late-bound from the private object, which is typed
                ' only as Object here. The typed address must be there.
                Assert.Equal("pagos@example.com", CStr(CallByName(info, "CorreosPago", CallType.Get)))
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
    End Sub

    ' xFEC1120010 (the payment editor): a payment dated tomorrow is refused, since the payment date can't be after today.
    <Fact>
    Public Sub PaymentEditor_RefusesTomorrowsDate()
        FacturakDatabase()
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC1120010()
                ' The client account and the other required fields are filled so that the payment
                ' date is the only check that can fail.
                GetType(xFEC1120010).GetField("CuentaContableCliente", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(screen, "1105")
                Control(Of ButtonEdit)(screen, "LugarExpedicionButtonEdit").Text = "Matriz"
                Control(Of ButtonEdit)(screen, "CuentaPagoButtonEdit").EditValue = "1102"
                Dim fecha = Control(Of DateEdit)(screen, "FechaPagoTextEdit")
                ' Tomorrow is one day past Today, so the payment date is after today.
                fecha.EditValue = Today.AddDays(1)
                ' The stand-in's date picker shows its text once it has a window, as the real editor always does.
                Dim picker = CType(GetType(DateEdit).GetProperty("Picker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fecha), Control).Handle
                ' The refusal comes as an exception from the private validator. Reflection wraps
                ' it, and the original is its InnerException.
                Dim refused = Assert.Throws(Of TargetInvocationException)(Function() GetType(xFEC1120010).GetMethod("FormIsValid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, Nothing))
                ' StartsWith is used so that any text after the refusal sentence does not matter.
                Assert.StartsWith("La fecha de pago no puede ser mayor a la fecha de hoy.", refused.InnerException.Message)
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
    End Sub

    ' xFEC1120110 (the payment editor with tips): a dollar invoice whose exchange rate came empty from the book; typing the
    ' payment's exchange rate recalculates the amount from the other invoice.
    <Fact>
    Public Sub TipPaymentEditor_DocumentWithoutRate_RecalculatesTheAmount()
        FacturakDatabase()
        Using screen As New xFEC1120110()
            ' The dollar invoice has no exchange rate (Nothing) and 0 paid. The peso invoice has
            ' rate 1 and 50 paid.
            screen.SetDocuments(New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado) From {
                New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado With {.IdDocumento = "6F1B2C3D-0000-4000-8000-000000000001", .MonedaDR = "USD", .TipoCambioDR = Nothing, .MetodoDePagoDR = "PPD", .ImpSaldoAnt = "100", .ImpPagado = "0", .ImpSaldoInsoluto = "100"},
                New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado With {.IdDocumento = "6F1B2C3D-0000-4000-8000-000000000002", .MonedaDR = "MXN", .TipoCambioDR = "1", .MetodoDePagoDR = "PUE", .ImpSaldoAnt = "50", .ImpPagado = "50", .ImpSaldoInsoluto = "0"}})
            ' An empty currency list means no currency lookup can supply a rate.
            screen.Monedas = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_CFDIMonedaInfo)
            Control(Of ButtonEdit)(screen, "MonedaButtonEdit").EditValue = "MXN"
            ' Typing the payment's rate is what triggers the amount's recalculation.
            Control(Of TextEdit)(screen, "TipoCambioTextEdit").Text = "1"
            ' 0 paid on the dollar invoice plus 50 on the peso invoice gives 50, so the missing
            ' dollar rate must not stop the recalculation.
            Assert.Equal(50.0, Convert.ToDouble(Control(Of SpinEdit)(screen, "MontoSpinEdit").EditValue))
        End Using
    End Sub

    ' xFEC540011 (issued invoices, Validar vs SAT) with ticked invoices that the lookup by UUID does not find: the validation
    ' goes on past them to its summary instead of stopping on an error.
    <Fact>
    Public Sub IssuedInvoices_SatValidation_GoesOnPastAnInvoiceNotFound()
        NewFacturakDatabase()
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC540011()
                screen.Show()
                Dim invoices As New DataTable()
                invoices.Columns.Add("UUID")
                invoices.Columns.Add("isCancelled", GetType(Boolean))
                invoices.Columns.Add("EstatusCancelacion", GetType(Integer))
                invoices.Rows.Add("6F1B2C3D-0000-4000-8000-00000000000A", False, 0)
                invoices.Rows.Add("6F1B2C3D-0000-4000-8000-00000000000B", False, 0)
                ' Both UUIDs are unknown to the new database, so the lookup finds neither invoice.
                Control(Of DevExpress.XtraGrid.GridControl)(screen, "InvoicesGridControl").DataSource = invoices
                ' Reads the screen's private selection object, which is bound to the invoices
                ' grid, in order to tick rows as a user would.
                Dim selection = CType(GetType(xFEC540011).GetField("TempGridCheckMarksSelection", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(screen), LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection)
                selection.SelectAll()
                ' Both rows must be ticked before the click, or the validation would have nothing
                ' to go past.
                Assert.Equal(2, selection.SelectedCount)
                boxes.Clear()
                Control(Of BarButtonItem)(screen, "ValidarVsSATBarButtonItem").PerformClick()
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        ' A message beginning with ValidateEstatusOnSAT is the error the fact guards against, so
        ' none may appear.
        Assert.DoesNotContain(boxes, Function(b) b.StartsWith("ValidateEstatusOnSAT"))
        ' The summary must be reached. The text is matched as the screen writes it.
        Assert.Contains(boxes, Function(b) b.StartsWith("El proceso de valicación ha finalizado"))
    End Sub

    ' xFEC540011 (issued invoices) opened on a project whose Facturak books are not made yet: Load reports its error, and
    ' the screen still closes.
    <Fact>
    Public Sub IssuedInvoices_LoadFailed_ScreenStillCloses()
        ' The project configuration, the user and the general configuration are kept in one
        ' statement, so the Finally block can restore all three.
        Dim config = LORVAVEX.PROCNASA.GLOBAL.CONFIG, user = LORVAVEX.PROCNASA.GLOBAL.gUsuario, general = LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig
        Use(NewProjectDatabase("efw_issued"))
        ' With no general configuration loaded, the screen's Load is expected to fail.
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig = Nothing
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC540011()
                screen.Show()
                ' Closing a shown modeless form disposes it, so IsDisposed shows that the close
                ' was not cancelled after the failed Load.
                screen.Close()
                Assert.True(screen.IsDisposed)
            End Using
        Finally
            RemoveHandler Application.Idle, closer
            LORVAVEX.PROCNASA.GLOBAL.CONFIG = config : LORVAVEX.PROCNASA.GLOBAL.gUsuario = user
            LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig = general
        End Try
        ' The failure is reported in a message that starts with the Load handler's name.
        Assert.Contains(boxes, Function(b) b.StartsWith("xFEC540011_Load"))
    End Sub

    ' xFEC810010 (pre-invoice import wizard): going back and forward again keeps the Importe edited in the sheet.
    <Fact>
    Public Sub PreinvoiceImportWizard_KeepsTheEditedImporte()
        Dim sheet As New DataTable()
        ' The column names must match the ones the wizard reads, spelling included. Every column
        ' is typed Object.
        For Each name In {"Id", "Serie", "Sucursal", "FormadePago", "CondicionesDePago", "MetodoDePago", "NumCtaPago", "IdCliente", "ReceptorRFC", "Moneda", "TipoDeCambio",
                          "Subtotal", "Descuento", "Iva", "IvaCalvulado", "TotalAPagar", "Cantidad", "Unidad", "NoIndentificacion", "Descripcion", "ValorUnitario", "Importe"}
            sheet.Columns.Add(name, GetType(Object))
        Next
        ' The edited row is consistent: 2 units at 100 give an Importe of 200, plus 32 of VAT, for
        ' a total of 232.
        Dim edited = sheet.Rows.Add(1, "A", 1, "PUE", "", "01", "", 7, "XAXX010101000", "MXN", 1, 200D, 0D, 16D, 32D, 232D, 2, "PZA", 1, "Tornillo", 100D, 200D)
        ' The fresh row comes from a clone of the schema, with every field DBNull, like a row just
        ' read again from the sheet.
        Dim fresh = sheet.Clone().NewRow()
        Using screen As New xFEC810010()
            ' VerifyDtInformation gets the fresh row and the edited row and returns the row the
            ' wizard keeps.
            Dim row = CType(GetType(xFEC810010).GetMethod("VerifyDtInformation", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, {fresh, edited}), DataRow)
            Assert.Equal(100D, row("ValorUnitario"))
            ' Keeping 200 rather than DBNull from the fresh row shows that the edited Importe
            ' survives going back and forward.
            Assert.Equal(200D, row("Importe"))
        End Using
    End Sub

    ' xFEC240410 (folio file of a series): a last folio above the 32-bit range, which the series stores as a Long, passes.
    <Fact>
    Public Sub FolioFile_TakesALastFolioAboveInt32()
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             boxes.Add(f.Text) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC240410()
                screen.Show()
                Control(Of TextEdit)(screen, "TextEditRFC").Text = "AAA010101AAA"
                Control(Of TextEdit)(screen, "TextEditSerie").Text = "A"
                Control(Of TextEdit)(screen, "TextEditNodeAprobacion").Text = "123"
                Control(Of TextEdit)(screen, "TextEditAnodeAprobacion").Text = "2026"
                Control(Of TextEdit)(screen, "TextEditFolioInicial").Text = "1"
                ' 3000000000 is above Int32.MaxValue (2147483647) but fits in a Long, so a
                ' conversion to Integer would overflow.
                Control(Of TextEdit)(screen, "TextEditFolioFinal").Text = "3000000000"
                Control(Of TextEdit)(screen, "TextEditIdLicencia").Text = "7"
                Control(Of TextEdit)(screen, "TextEditIdProyecto").Text = "9"
                Assert.True(CBool(GetType(xFEC240410).GetMethod("FormIsValid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, Nothing)))
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        ' No message may appear, so the large folio must raise no warning either.
        Assert.Empty(boxes)
    End Sub

    ' xFEC240210 (activating a series from its file): RETENCIONES chosen, then, back on the type page, another type: the
    ' series is no longer a retention series.
    <Fact>
    Public Sub SeriesActivation_AnotherTypeChosenIsNoRetention()
        FacturakDatabase()
        Using screen As New xFEC240210()
            screen.Show()
            Dim tipo = Control(Of ComboBox)(screen, "cmbTipo")
            ' Invokes the page-changing handler as if moving forward from the type page to the
            ' info page, with a Nothing sender. This is where the series is built from the chosen
            ' type.
            Dim leaveTypePage = Sub() GetType(xFEC240210).GetMethod("WizardControl1_SelectedPageChanging", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, {Nothing,
                New DevExpress.XtraWizard.WizardPageChangingEventArgs(Control(Of DevExpress.XtraWizard.WizardPage)(screen, "wpTipoDocumentos"), Control(Of DevExpress.XtraWizard.WizardPage)(screen, "wpInfo"), DevExpress.XtraWizard.Direction.Forward)})
            ' Reads the private series object the wizard fills, in order to see its retention
            ' flag.
            Dim serie = Function() CType(GetType(xFEC240210).GetField("m_SerieInfo", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(screen), LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo)
            Dim retenciones = tipo.FindStringExact("RETENCIONES")
            ' FindStringExact returns -1 when no item matches, so this checks that the RETENCIONES
            ' item exists before selecting it.
            Assert.True(retenciones >= 0)
            tipo.SelectedIndex = retenciones
            leaveTypePage()
            Assert.True(serie().IsRetencion)
            ' Picks item 0 unless RETENCIONES is item 0, in which case it picks item 1, so the
            ' list needs at least two items.
            tipo.SelectedIndex = If(retenciones = 0, 1, 0)
            leaveTypePage()
            ' Choosing another type must clear the retention flag that the first pass set.
            Assert.False(serie().IsRetencion)
        End Using
    End Sub
    ' xFEC1000110 (re-stamping payments): each payment's operation header (here its fiscal residence) comes from its own
    ' related invoice, not from the one re-stamped before it on the same form.
    <Fact>
    Public Sub PaymentRestamp_EachPaymentTakesItsOwnOperation()
        NewFacturakDatabase()
        Dim serie As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = LORVAVEX.MINETRA.Satelites.Facturak.TypeCFD.Ingreso,
            .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo) From {New LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().Save(serie, True)
        ' Reloads the saved series to get its Id and BookId, which the invoices below refer to.
        serie = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().GetSeriesBySerie("A")
        Dim payments As New List(Of List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago))
        For Each residence In {"USA", "CAN"}
            ' Each operation differs only in its fiscal residence, so the residence shows which
            ' invoice an operation header was taken from.
            Dim op As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo With {.Moneda = "MXN", .TotalImporte = 116D, .ResidenciaFiscal = residence}
            op.Receptor.Rfc = "XEXX010101000"
            Dim opId = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_OperacionBAL().Save(serie, op)
            Dim uuid = Guid.NewGuid().ToString().ToUpper()
            ' FolioNumber follows the list's size, so the two invoices get folios "1" and "2".
            Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().Save(New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo With {
                .FolioSeries = "A", .FolioNumber = CStr(payments.Count + 1), .InvoiceDate = Date.Today, .SerieId = serie.Id, .OperationBookId = serie.BookId, .OperationId = opId, .ReceptorRfc = "XEXX010101000", .UUID = uuid})
            ' Each payment relates only the invoice just saved, through its UUID.
            payments.Add(New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago) From {New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago With {
                .Documentos = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado) From {New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado With {.IdDocumento = uuid, .Serie = "A"}}}})
        Next
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Dim residences As New List(Of String)
        Try
            Using screen As New xFEC1000110()
                For Each payment In payments
                    Try
                        ' Each payment is generated with a new payment CFDI for the same foreign
                        ' receiver, on the same form instance, so any state kept from the first
                        ' call would show up in the second.
                        GetType(xFEC1000110).GetMethod("GenerarPago", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, {payment, New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo With {.FolioSeries = "PAG", .ReceptorRfc = "XEXX010101000"}})
                    Catch ex As TargetInvocationException
                        ' Stamping the payment is not the point here; its operation header is made before it.
                    End Try
                    ' OperacionPago is read after every call, so its residence is recorded even
                    ' when stamping threw.
                    residences.Add(screen.OperacionPago.ResidenciaFiscal)
                Next
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        ' The order matters: the first payment must give USA and the second CAN.
        Assert.Equal({"USA", "CAN"}, residences)
    End Sub

    ' CLS_InvoicesPagos.CancelarPago of a CFDI 4.0 payment cancelled in the system but not yet at the SAT, reason 02 chosen,
    ' under the CFDI 4.0 configuration:
    ' it goes to the SAT cancellation (in test mode it is marked cancelled there), not to the CFD branch that skips the PAC.
    <Fact>
    Public Sub CancelPayment_Cfdi40CancelledOnlyInTheSystem_GoesToTheSatCancellation()
        Dim db = NewFacturakDatabase()
        ' The SAT status service (asked whether the payment is cancellable) is the stand-in's, as Facturak.exe.config has it.
        CType(GetType(LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL).Assembly.GetType("LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings").GetProperty("Default").GetValue(Nothing),
            Configuration.ApplicationSettingsBase)("ConsultaCFDI_ConsultaCFDIService") = "http://127.0.0.1:8080/ConsultaCFDIService.svc"
        Dim serie As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo With {.Serie = "P", .Rfc = "AAA010101AAA", .OperationType = LORVAVEX.MINETRA.Satelites.Facturak.TypeCFD.Ingreso,
            .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo) From {New LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().Save(serie, True)
        serie = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().GetSeriesBySerie("P")
        Dim comprobantes As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
        Call comprobantes.Save(New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo With {.FolioSeries = "P", .FolioNumber = "1", .InvoiceDate = Date.Today, .SerieId = serie.Id,
            .Version = "4.0", .EmisorRFC = "AAA010101AAA", .ReceptorRfc = "XAXX010101000", .Total = 116D, .UUID = "6F1B2C3D-0000-4000-8000-0000000000D1", .IsCancelled = True})
        Dim payment = comprobantes.GetComprobanteByUUID("6F1B2C3D-0000-4000-8000-0000000000D1")
        ' Resolves the physical header table of the payments book, so that a payment record can be
        ' inserted with plain SQL.
        Dim table = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Server & db}.GetHeaderTableName("RecepcionPagosPago")
        ' Payment record NUM_DOC 1 links to the saved CFDI by its id and book. The values go in as
        ' parameters, not as text in the SQL.
        Using cn As New SqlClient.SqlConnection(Server & db), cmd As New SqlClient.SqlCommand("INSERT INTO " & table & " (NUM_DOC, ComprobanteId, ComprobanteBookId) VALUES (1, @id, @book)", cn)
            cmd.Parameters.AddWithValue("@id", payment.Id) : cmd.Parameters.AddWithValue("@book", payment.ComprobanteBookId)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Dim boxes As New List(Of String)
        ' Besides closing message boxes, it acts as the user in the cancellation dialog: it sets
        ' reason 02 on the reason editor's Tag and presses Aceptar.
        Dim answer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                         Next
                                         ' Only dialogs still without a DialogResult are answered,
                                         ' so a dialog that has already been accepted is not
                                         ' pressed again.
                                         For Each f In Application.OpenForms.OfType(Of Forms.xFEC830010)().Where(Function(x) x.Visible AndAlso x.DialogResult = DialogResult.None).ToList()
                                             Control(Of ButtonEdit)(f, "MotivoCancelacionButtonEdit").Tag = "02"
                                             Control(Of BarButtonItem)(f, "AceptarButtonItem").PerformClick()
                                         Next
                                     End Sub
        AddHandler Application.Idle, answer
        Try
            Call New CLS_InvoicesPagos().CancelarPago("1", False)
        Finally
            RemoveHandler Application.Idle, answer
        End Try
        ' Any message here would mean a detour or an error, so none is allowed.
        Assert.Empty(boxes)
        ' The CFDI is read again from storage, and its status must now be Cancelado.
        Assert.Equal(LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado, comprobantes.GetComprobanteByUUID(payment.UUID).EstatusCancelacion)
    End Sub

    ' xFEC540011 (issued invoices, payments through accounting process 2) under CFDI 4.0: a peso invoice whose client has
    ' its account gets past the missing-account check.
    <Fact>
    Public Sub IssuedInvoices_GsmPayment_ClientWithAccountPassesTheAccountCheck()
        Dim db = NewFacturakDatabase()
        Dim general = LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig, sinf = LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSinfConnectionString
        ' The accounting process is set to value 2 of the enum. The field is changed on the shared
        ' configuration object itself.
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig.idCxCProcesoDeContabilizacion = CType(2, LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion)
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSinfConnectionString = Server & db
        Dim serie As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = LORVAVEX.MINETRA.Satelites.Facturak.TypeCFD.Ingreso,
            .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo) From {New LORVAVEX.MINETRA.Satelites.Facturak.CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().Save(serie, True)
        serie = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().GetSeriesBySerie("A")
        Dim op As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo With {.Moneda = "MXN", .TotalImporte = 116D}
        op.Receptor.Rfc = "CUN010101AB1" : op.Receptor.NombreComercial = "Cliente Uno"
        Dim opId = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_OperacionBAL().Save(serie, op)
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().Save(New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo With {.FolioSeries = "A", .FolioNumber = "1", .InvoiceDate = Date.Today,
            .SerieId = serie.Id, .OperationBookId = serie.BookId, .OperationId = opId, .ReceptorRfc = "CUN010101AB1", .UUID = "6F1B2C3D-0000-4000-8000-0000000000C1"})
        Dim invoice = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().GetComprobanteByUUID("6F1B2C3D-0000-4000-8000-0000000000C1")
        Dim invoices As New DataTable()
        For Each name In {"num_doc", "BookId", "FolioSeries"}
            invoices.Columns.Add(name)
        Next
        ' The grid row carries the invoice's num_doc, its book and its series, which are the
        ' columns this handler reads.
        invoices.Rows.Add(invoice.Id, invoice.ComprobanteBookId, "A")
        ' The client is stored with account key 1105, which the missing-account check looks for.
        Call New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL().Insert(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = "CUN010101AB1", .RazonSocial = "Cliente Uno", .NombreComercial = "Cliente Uno", .CveCtaContable = "1105"})
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC540011()
                screen.Show()
                Control(Of DevExpress.XtraGrid.GridControl)(screen, "InvoicesGridControl").DataSource = invoices
                Dim selection = CType(GetType(xFEC540011).GetField("TempGridCheckMarksSelection", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(screen), LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection)
                selection.SelectAll()
                ' Exactly one invoice must be ticked before the process starts.
                Assert.Equal(1, selection.SelectedCount)
                boxes.Clear()
                ' Invoke with Nothing for the arguments only works for a method that takes no
                ' parameters.
                GetType(xFEC540011).GetMethod("ProcesoPagosGSMfrm_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, Nothing)
            End Using
        Finally
            RemoveHandler Application.Idle, closer
            LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig = general
            LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSinfConnectionString = sinf
        End Try
        ' At least one message must appear, so the process ran past its start.
        Assert.NotEmpty(boxes)
        ' None of the messages may be the missing-account error.
        Assert.DoesNotContain(boxes, Function(b) b.Contains("no Tiene una CveCtaContable"))
    End Sub

    ' xFEC820110 (the period's invoices for ALBEDOR), Consultar: a received invoice of today with a discount shows it in the
    ' discount column.
    <Fact>
    Public Sub AlbedorInvoices_ShowTheDiscount()
        Dim db = NewFacturakDatabase()
        Dim table = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Server & db}.GetHeaderTableName("eFact_ReceivedCFD")
        ' SubTotal 100 less a discount of 10 leaves 90; with 16% VAT that is 104.4, so the row is
        ' consistent. Both dates are today.
        Using cn As New SqlClient.SqlConnection(Server & db), cmd As New SqlClient.SqlCommand("INSERT INTO " & table & " (num_doc, InvoiceDate, FechaTimbrado, SubTotal, Descuento, Total) VALUES (1, @fecha, @fecha, 100, 10, 104.4)", cn)
            ' Today with its time at midnight, written as yyyy-MM-dd HH:mm:ss text for the
            ' parameter.
            cmd.Parameters.AddWithValue("@fecha", Today.ToString("yyyy-MM-dd HH:mm:ss"))
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Using screen As New xFEC820110()
            screen.Show()
            Control(Of SimpleButton)(screen, "bbtnConsultar").PerformClick()
            Dim view = Control(Of DevExpress.XtraGrid.Views.Grid.GridView)(screen, "GridView1")
            ' The first grid row's discount cell must hold 10.
            Assert.Equal(10D, Convert.ToDecimal(view.GetRowCellValue(0, Control(Of DevExpress.XtraGrid.Columns.GridColumn)(screen, "GridColumnDescuento"))))
        End Using
    End Sub
    ' CLS_Invoices.ValidarContraElSAT on a received CFDI 4.0, whose amount is written Total="...": the amount is read, the SAT
    ' (the stand-in) asked, and the run ends with its summary.
    <Fact>
    Public Sub ReceivedCfdi40_ValidatesAgainstTheSat()
        Dim db = NewFacturakDatabase()
        Dim settings = CType(GetType(LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL).Assembly.GetType("LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        settings("ConsultaCFDI_ConsultaCFDIService") = "http://127.0.0.1:8080/ConsultaCFDIService.svc"
        Dim table = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Server & db}.GetHeaderTableName("eFact_ReceivedCFD")
        ' A received-invoice header with num_doc 1, amounts of 100 plus 16 of VAT, and the emitter
        ' and receiver RFCs the validation sends.
        Using cn As New SqlClient.SqlConnection(Server & db), cmd As New SqlClient.SqlCommand("INSERT INTO " & table & " (num_doc, FolioApprovalNumber, InvoiceDate, fha_alta, OperationType, SerieId, OperationId, IsCancelled, SubTotal, IVA, Total, EmisorRFC, ReceptorRfc, UUID, CFDXML) VALUES (1, 0, @fecha, @fecha, 1, 0, 0, 0, 100, 16, 116, 'AAA010101AAA', 'XAXX010101000', '6F1B2C3D-0000-4000-8000-000000000069', @xml)", cn)
            cmd.Parameters.AddWithValue("@fecha", Today.ToString("yyyy-MM-dd HH:mm:ss"))
            ' Only attributes are given. The amount is read from the Total attribute as the XML is
            ' written, "116.00".
            cmd.Parameters.AddWithValue("@xml", "<cfdi:Comprobante Version=""4.0"" SubTotal=""100.00"" Moneda=""MXN"" Total=""116.00"" TipoDeComprobante=""I"" Exportacion=""01"" MetodoPago=""PUE"" LugarExpedicion=""01000""/>")
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             ' Records the private text of every visible form on
                                             ' the UI thread and closes it, so the run reaches its
                                             ' summary without waiting for a click.
                                             If f.Visible AndAlso Not f.InvokeRequired Then boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Call New CLS_Invoices().ValidarContraElSAT("1")
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        Assert.Contains(boxes, Function(b) b.StartsWith("El proceso de validación ha finalizado"))
    End Sub
    ' xFEC114010 (the migration wizard): a client assigned to one account and then to another is left under the second
    ' only, so the migration opens its account there alone.
    <Fact>
    Public Sub MigrationWizard_ReassignedClientOnlyUnderTheLastAccount()
        FacturakDatabase()
        Using screen As New xFEC114010()
            ' ExistCM records client "7" under the account it is given. Two calls with different
            ' accounts simulate the reassignment.
            Dim record = Sub(cuenta As String) GetType(xFEC114010).GetMethod("ExistCM", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, {cuenta, "7"})
            record("1050") : record("1060")
            ' CollCuentaMayor is a keyed VB Collection. Reading a key that is missing throws, so
            ' the reads below also show that both accounts keep an entry.
            Dim accounts = CType(GetType(xFEC114010).GetField("CollCuentaMayor", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(screen), Microsoft.VisualBasic.Collection)
            ' Under the first account the client's entry must now be empty.
            Assert.Equal("", CType(accounts("1050"), LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_SESS_VARS).getVar("7"))
            ' Only the last account still holds the client.
            Assert.Equal("1060", CType(accounts("1060"), LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_SESS_VARS).getVar("7"))
        End Using
    End Sub
    ' xFEC710011 (print templates): a template added in the grid is kept when Guardar is clicked.
    <Fact>
    Public Sub PrintTemplates_SaveKeepsTheAddedTemplate()
        NewFacturakDatabase()
        Using screen As New xFEC710011()
            screen.Show()
            Dim view = Control(Of DevExpress.XtraGrid.Views.Grid.GridView)(screen, "GridView1")
            ' New adds a row and focuses it, so the focused row handle below points to the new
            ' template.
            Control(Of BarButtonItem)(screen, "NewBarButtonItem").PerformClick()
            Dim row = CType(view.GetRow(view.FocusedRowHandle), DataRowView)
            ' Both values are written through the DataRowView, which goes straight into the grid's
            ' data row.
            row("TemplateName") = "Plantilla1" : row("ReportType") = "Rptx"
            Control(Of BarButtonItem)(screen, "SaveBarButtonItem").PerformClick()
        End Using
        ' The search uses Descripcion with the name typed into TemplateName, so the save must
        ' store that name as the template's description.
        Assert.NotNull(New CLS_PrintTemplateBAL().FindBy(New CLS_PrintTemplateInfo With {.Descripcion = "Plantilla1"}))
    End Sub

    ' xFEP170010 (the period's payment records rebuilt from its payment invoices) with an invoice whose XML does not parse:
    ' its earlier payment record is kept, not voided with nothing rebuilt.
    <Fact>
    Public Sub PaymentRelation_UnreadableXml_KeepsTheEarlierPayments()
        Dim db = NewFacturakDatabase()
        ' The payment CFDI is saved with today's date, so it is stored in the current month's
        ' table.
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().Save(New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo With {.FolioSeries = "P", .FolioNumber = "1", .InvoiceDate = Date.Today, .UUID = "6F1B2C3D-0000-4000-8000-0000000000E1"})
        Dim tables = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Server & db}
        ' The UPDATE has no WHERE, so it changes every row in today's month table; the new
        ' database holds only the CFDI just saved. It gets operation 5, XML cut off at "<Pagos"
        ' and the PAGOS operation type. The INSERT adds the earlier payment record for operation
        ' 5.
        Using cn As New SqlClient.SqlConnection(Server & db), cmd As New SqlClient.SqlCommand(String.Format("UPDATE {0} SET OperationID = 5, CFDXML = '<Pagos', OperationType = (SELECT NUM_DOC FROM {1} WHERE TypeDescription = 'PAGOS'); INSERT INTO {2} (NUM_DOC, OperacionID) VALUES (1, 5)",
                                                                                                   tables.GetHeaderTableName("eFact_Cfds" & Date.Today.ToString("yyyyMM")), tables.GetHeaderTableName("eFact_OperType"), tables.GetHeaderTableName("RecepcionPagosPago")), cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                             f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEP170010()
                screen.Show()
                ' Rebuilds the period's payment records, which runs into the unreadable XML.
                Control(Of SimpleButton)(screen, "GenerarRelacionPagosSimpleButton").PerformClick()
            End Using
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        Using cn As New SqlClient.SqlConnection(Server & db), cmd As New SqlClient.SqlCommand("SELECT NUM_DOC FROM " & tables.GetHeaderTableName("RecepcionPagosPago") & " WHERE OperacionID = 5", cn)
            cn.Open()
            ' Payment record 1 for operation 5 must still exist after the rebuild.
            Assert.Equal(1, Convert.ToInt32(cmd.ExecuteScalar()))
        End Using
    End Sub
End Class
