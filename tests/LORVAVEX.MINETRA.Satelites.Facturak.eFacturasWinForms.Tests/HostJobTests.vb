' Runs the satellite's menu options the way an outside host does, through
' CLS_Execute.ExecuteOption with a login, password and option string plus a folder holding the
' configuration file, and also drives some screens directly. Each test builds its own database
' through NewFolder and WriteFolder. It then watches Application.Idle, which modal screens keep
' raising, so a handler can record each open form, click its controls through reflection and close
' it. RunOption and Member wrap that loop and that lookup. The process-wide GLOBAL.CONFIG is set
' only while data is seeded or read with business objects created without a connection string. It
' is cleared before a host run.
Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

' The outside host's job through CLS_Execute (003): "login password option" and the configuration folder, against the
' SQL Server stand-in (127.0.0.1,1433).
Public Class HostJobTests
    ' Facturak's books as its setup makes them (option DC, run once: FacturakSetup), each test on a copy of its own holding
    ' a stored CFDI 4.0 configuration; with books = 1 also one series.
    Private Shared Function NewFolder(Optional books As Integer = 0) As String
        ' Any positive count gets the books from NewFacturakDatabase, and zero gets a plain
        ' project database. For example, books = 2 gives the books but no series, and the AE tests
        ' then create series A themselves.
        Dim name = If(books > 0, NewFacturakDatabase(), NewProjectDatabase("efw_host"))
        ' Only exactly 1 adds series A: active, an Ingreso series, with folios 1 to 1000 and the
        ' next folio at 1.
        If books = 1 Then
            Call New CLS_SerieBAL With {.ConnectionString = Server & name}.Save(New CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Ingreso,
                .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
                .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}, True)
        End If
        ' The folder takes the database's name, so a test rebuilds the connection string as Server
        ' & Path.GetFileName(folder).
        Return WriteFolder(name)
    End Function

    Private Shared Function WriteFolder(name As String) As String
        ' The folder sits under the temp directory. CreateDirectory does nothing if it already
        ' exists, and WriteAllText replaces any older file.
        Dim folder = Path.Combine(Path.GetTempPath(), name)
        Directory.CreateDirectory(folder)
        ' All three database entries name this test's one database.
        File.WriteAllText(Path.Combine(folder, "Lorvavex.sys"), String.Format("<Lorvavex><Config><Server>127.0.0.1,1433</Server><Username>sa</Username><Password>sa</Password><DbSystem>{0}</DbSystem><DbPass>{0}</DbPass><DbEstuder>{0}</DbEstuder><ProjectCode>1</ProjectCode></Config></Lorvavex>", name))
        ' Cleared here so the login starts with no CONFIG left over from the seeding above or from
        ' an earlier test.
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        Return folder
    End Function

    ' A wrong password gets the login's refusal, and no screen opens.
    <Fact>
    Public Sub WrongPassword_IsRefused()
        Dim folder = NewFolder()
        ' The command is the login, the password and the option code, separated by spaces. The
        ' result is cast to the host's response type.
        Dim r = CType(New CLS_Execute().ExecuteOption("", "ana mala AD", folder), CLS_ServerZeroClient.Response)
        Assert.False(r.OK)
        Assert.Contains("El usuario especificado no existe", r.Description)
    End Sub

    ' An option opens its screen (AD certificates xFEC230011, CCB issued invoices xFEC540011) for the user who logged in,
    ' with no message over it; the response is OK once it closes.
    <Theory>
    <InlineData("AD", "xFEC230011")>
    <InlineData("CCB", "xFEC540011")>
    Public Sub Option_OpensItsScreen(code As String, screen As String)
        Dim folder = NewFolder(1)
        Dim shown As New List(Of String)
        ' The screen opens modally: every form this thread shows is closed at the next idle and recorded.
        Dim closer As EventHandler = Sub(s, e)
                                         ' ToList takes a snapshot of OpenForms, because closing a
                                         ' form removes it from the live collection during the
                                         ' loop. InvokeRequired skips forms owned by another
                                         ' thread.
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If f.Visible AndAlso Not f.InvokeRequired Then
                                                 shown.Add(f.GetType().Name)
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
        ' ExecuteOption shows its screen modally, and that modal loop raises Idle, so the handler
        ' runs while the call is still blocked.
        AddHandler Application.Idle, closer
        Try
            Dim r = CType(New CLS_Execute().ExecuteOption("", "ana secreta " & code, folder), CLS_ServerZeroClient.Response)
            Assert.True(r.OK, r.Description)
        Finally
            ' Idle is a static event. Removing the handler in Finally keeps it from closing forms
            ' in later tests, even when the call throws.
            RemoveHandler Application.Idle, closer
        End Try
        ' A one-element list, so any extra form, such as a message box, fails the comparison.
        Assert.Equal({screen}, shown)
        ' The user who logged in is still held in the process-wide gUsuario after the call
        ' returns.
        Assert.Equal("ana", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login)
    End Sub

    ' xFEC540011 opened by option CCB: the month's search lists an issued invoice; with it ticked, the HEB button
    ' ("Mandar a HEB") runs the BRIDATO handler, which reads the invoice's operation and asks which of its client's two
    ' addendas to use (the picker xFEC620010); the screen closes with an OK response.
    <Fact>
    Public Sub OptionCCB_HebButtonRunsItsHandler()
        Dim folder = NewFolder(1)
        Dim cs = Server & Path.GetFileName(folder)
        ' CONFIG points at this database only while the series, the invoice and the addendas are
        ' seeded with business objects made without a connection string.
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        ' GetSerie(1) fetches the series that NewFolder(1) saved. Its Id and BookId tie the
        ' invoice to that series.
        Dim serie = New CLS_SerieBAL().GetSerie(1)
        Dim op As New CLS_OperacionInfo With {.Moneda = "MXN", .TotalImporte = 116D}
        op.Receptor.Rfc = "XAXX010101000"
        ' Save returns the new operation's id, which the invoice record then references.
        Dim opId = New CLS_OperacionBAL With {.ConnectionString = cs}.Save(serie, op)
        ' The invoice is dated today, so the current month's search finds it. Folio A-1 lies
        ' inside the series' range of 1 to 1000.
        Call New CLS_ComprobanteBAL().Save(New CLS_ComprobanteInfo With {.FolioSeries = "A", .FolioNumber = "1", .InvoiceDate = Date.Today,
            .SerieId = serie.Id, .OperationBookId = serie.BookId, .OperationId = opId, .ReceptorRfc = "XAXX010101000"})
        For Each name In {"HEB", "Soriana"}
            ' TipoComprobante is the Ingreso enum's number written as text. Both addendas belong
            ' to the invoice receiver's RFC, so the handler has two to offer.
            Call New CLS_AddendaBAL().Save(New CLS_AddendaInfo With {.Rfc = "XAXX010101000", .TipoComprobante = CStr(CInt(TypeCFD.Ingreso)), .Addenda = name})
        Next
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        Dim shown As New List(Of String)
        Dim clicked As Boolean = False
        ' The form's controls are reached as non-public instance properties.
        Dim member = Function(f As Form, name As String) f.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
        Dim clicker As EventHandler = Sub(s, e)
                                          For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                              ' Once it has been clicked, the list screen is
                                              ' skipped. The HEB click opens the picker modally
                                              ' and re-enters this handler from the nested loop,
                                              ' and that pass must record and close only the
                                              ' picker.
                                              If Not f.Visible OrElse f.InvokeRequired OrElse (clicked AndAlso TypeOf f Is xFEC540011) Then Continue For
                                              shown.Add(f.GetType().Name)
                                              If TypeOf f Is xFEC540011 Then
                                                  ' Set before the clicks so that the re-entrant pass
                                                  ' already sees it.
                                                  clicked = True
                                                  ' The index is zero-based, so month 3 gives index 2.
                                                  CType(member(f, "MonthComboBoxEdit"), DevExpress.XtraEditors.ComboBoxEdit).SelectedIndex = Date.Today.Month - 1
                                                  CType(member(f, "SearchSimpleButton"), DevExpress.XtraEditors.SimpleButton).PerformClick()
                                                  ' The tick selection is a private field, not a
                                                  ' property, hence GetField. Row 0 is the one invoice
                                                  ' the search finds.
                                                  CType(GetType(xFEC540011).GetField("TempGridCheckMarksSelection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection).SelectRow(0, True)
                                                  CType(member(f, "BarButtonItemHEB"), DevExpress.XtraBars.BarButtonItem).PerformClick()
                                              End If
                                              ' Closing the list screen ends its modal loop, and
                                              ' then ExecuteOption returns.
                                              f.Close()
                                          Next
                                      End Sub
        AddHandler Application.Idle, clicker
        Try
            Dim r = CType(New CLS_Execute().ExecuteOption("", "ana secreta CCB", folder), CLS_ServerZeroClient.Response)
            Assert.True(r.OK, r.Description)
        Finally
            RemoveHandler Application.Idle, clicker
        End Try
        Assert.True(clicked)
        ' The list screen comes first, then the picker that its button opened while still inside
        ' the handler.
        Assert.Equal({"xFEC540011", "xFEC620010"}, shown)
    End Sub

    ' Runs an option as the host does; at each idle every form shown is handed once to act (which may click its buttons), then
    ' closed. Returns the names of the forms shown.
    Private Shared Function RunOption(folder As String, code As String, act As Action(Of Form)) As List(Of String)
        Dim shown As New List(Of String)
        ' Forms already open before the run are seeded into the set so they are never acted on.
        ' Because seen.Add returns False for a known form, one that stays visible over several
        ' idles is handled only once.
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim idle As EventHandler = Sub(s, e)
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If Not f.Visible OrElse f.InvokeRequired OrElse Not seen.Add(f) Then Continue For
                                           ' A plain Form, such as a help list, is labelled by its
                                           ' Text, e.g. AYUDA-Clientes. A MessageBoxForm gets ':'
                                           ' and its private msgbox_text, e.g. MessageBoxForm:La
                                           ' serie ha sido generada. Any other form is labelled by
                                           ' its type name.
                                           shown.Add(If(f.GetType() Is GetType(Form), f.Text, f.GetType().Name) & If(f.GetType().Name = "MessageBoxForm", ":" & Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)), ""))
                                           Try
                                               ' An exception from act is recorded as '!' plus its
                                               ' text, so it shows up in the list the test
                                               ' compares.
                                               act(f)
                                           Catch ex As Exception
                                               shown.Add("!" & ex.ToString())
                                           End Try
                                           ' act may already have closed or disposed the form, for
                                           ' example a help list given DialogResult OK. Only a
                                           ' form that is still visible is closed here.
                                           If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                       Next
                                   End Sub
        AddHandler Application.Idle, idle
        Try
            ' The response must be OK, and its Description becomes the assertion message.
            Dim r = CType(New CLS_Execute().ExecuteOption("", "ana secreta " & code, folder), CLS_ServerZeroClient.Response)
            Assert.True(r.OK, r.Description)
        Finally
            RemoveHandler Application.Idle, idle
        End Try
        ' Labels are in the order the forms first appeared, so nested dialogs follow the screen
        ' that opened them.
        Return shown
    End Function

    ''' <summary>
    ''' Walks from the object's own type up through its base types, trying a property and then a
    ''' field at each level. DeclaredOnly with NonPublic is needed because a base type's private
    ''' members are not returned when searching a derived type. The loop ends only by returning, so
    ''' the name must exist somewhere in the chain.
    ''' </summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Dim t = o.GetType()
        Do
            Dim p = t.GetProperty(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(o)
            Dim fl = t.GetField(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            If fl IsNot Nothing Then Return fl.GetValue(o)
            t = t.BaseType
        Loop
    End Function

    ' The book editor's header field takes what the user types.
    Private Shared Sub TypeInto(f As Form, field As String, value As String)
        ' The header control is looked up by the book's field name on the editor's document UI.
        Dim c = CType(f, LORVAVEX.MINETRA.WinForms.eBook.xEBC110014).objDocumentUI.GetHeaderControl(field)
        ' A CTRL_NUMERO wraps its text box in txtField. Every other header field is cast to
        ' TextEdit, and CType throws if it is something else.
        Dim edit = If(TypeOf c Is LORVAVEX.MINETRA.WinForms.eBook.CTRL_NUMERO, CType(c, LORVAVEX.MINETRA.WinForms.eBook.CTRL_NUMERO).txtField, CType(c, DevExpress.XtraEditors.TextEdit))
        edit.Text = value
    End Sub

    ' AA: the company typed in the book editor (xEBC110014) is saved (Guardar).
    Private Shared Sub TypeCompany(folder As String)
        ' AA opens only the editor. Since the assertion expects one form, saving must raise no
        ' message box.
        Dim shown = RunOption(folder, "AA", Sub(f)
                                    TypeInto(f, "rfc", "AAA010101AAA")
                                    TypeInto(f, "razonSocial", "Mi Empresa")
                                    CType(Member(f, "SaveButton"), ToolStripButton).PerformClick()
                                End Sub)
        Assert.Equal({"xEBC110014"}, shown)
    End Sub

    ' The book editor (xEBC110014) keeps what is typed and picked. AA: the company typed is read back by AA and CLS_CompaniaBAL.
    ' BB: two products typed as new documents. AE: series A saved, which binds its lines' ObjetoImpuesto and IvaPorcientoDET
    ' to the product's ObjetoImp and Impuesto. CA (serie A, Continuar): the customer picked through RFC's help and two lines
    ' picked from the products (double click on the product key) become the pre-invoice's header and detail rows, with the
    ' product's fields and the amounts and total its template computes.
    <Fact>
    Public Sub BookEditor_SavesWhatIsTypedAndPicked()
        ' A count of 2 gives the books with no series, and series A is added later through AE.
        Dim folder = NewFolder(2)
        TypeCompany(folder)
        Dim reread As String = Nothing
        ' A second AA run loads the saved company back into the editor's header field.
        RunOption(folder, "AA", Sub(f) reread = CType(f, LORVAVEX.MINETRA.WinForms.eBook.xEBC110014).objDocumentUI.GetHeaderControl("razonSocial").Text)
        Assert.Equal("Mi Empresa", reread)
        ' The RFC is also read back through the business layer, apart from the editor.
        Assert.Equal("AAA010101AAA", New DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo().Rfc)

        ' The customer goes straight in through the data layer. Its RFC is the value want starts
        ' with, so the client help can pick it out.
        Call New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL().Insert(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = "CUN010101AB1", .RazonSocial = "Cliente Uno", .CodigoPostal = "01000"})
        RunOption(folder, "BB", Sub(f)
                                    ' Each entry is key|description|unit price. For example,
                                    ' 'P2|Tuerca|2.5' gives Clave P2, Descripcion Tuerca and
                                    ' ValorUnitario 2.5, and both products get ObjetoImp 02 and
                                    ' Impuesto 16.
                                    For Each p In {"P1|Tornillo|10", "P2|Tuerca|2.5"}
                                        ' New starts a fresh document before each product's fields
                                        ' are typed.
                                        CType(Member(f, "NewButton"), ToolStripButton).PerformClick()
                                        TypeInto(f, "Clave", p.Split("|"c)(0)) : TypeInto(f, "Descripcion", p.Split("|"c)(1)) : TypeInto(f, "ValorUnitario", p.Split("|"c)(2)) : TypeInto(f, "ObjetoImp", "02") : TypeInto(f, "Impuesto", "16")
                                    Next
                                    CType(Member(f, "SaveButton"), ToolStripButton).PerformClick()
                                End Sub)
        ' The same steps as OptionAE_SavesSeriesAWithItsBook: the series list's Agregar opens the
        ' series form, where A is typed and saved.
        RunOption(folder, "AE", Sub(f)
                                    If TypeOf f Is xFEC240012 Then
                                        CType(Member(f, "AgregarBarButtonItem"), DevExpress.XtraBars.BarButtonItem).PerformClick()
                                    ElseIf TypeOf f Is xFEC240112 Then
                                        CType(Member(f, "SerieTextEdit"), DevExpress.XtraEditors.TextEdit).Text = "A"
                                        CType(Member(f, "GuardarBarButtonItem"), DevExpress.XtraBars.BarButtonItem).PerformClick()
                                    End If
                                End Sub)
        ' Shared with the help-list branch. It starts as the customer's RFC and is switched to
        ' each product key just before that product's help opens.
        Dim want = "CUN010101AB1"
        Dim shown = RunOption(folder, "CA", Sub(f)
                                                If TypeOf f Is FC210010 Then
                                                    ' OnActivated is protected, so it is invoked through
                                                    ' reflection to run the screen's activation handling
                                                    ' before Continuar is clicked.
                                                    GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                                                    CType(Member(f, "btnContinue"), DevExpress.XtraEditors.SimpleButton).PerformClick()
                                                ElseIf TypeOf f Is LORVAVEX.MINETRA.WinForms.eBook.xEBC110014 Then
                                                    ' The RFC help button is found by name through a
                                                    ' recursive search of the control tree.
                                                    CType(f.Controls.Find("Help_RFC", True).Single(), Button).PerformClick()
                                                    Dim grid = CType(Member(f, "DetailGrid"), DataGridView)
                                                    For Each p In {"P1", "P2"}
                                                        want = p
                                                        ' Finds the column bound to ClaveProducto by its
                                                        ' data property rather than by its position.
                                                        Dim col = grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "ClaveProducto").Index
                                                        ' A double click in that column on the grid's last
                                                        ' row opens the product help. OnCellDoubleClick is
                                                        ' protected, hence reflection.
                                                        grid.GetType().GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(col, grid.Rows.Count - 1)})
                                                        ' Quantity 2 goes to row 0 for P1 and row 1 for P2,
                                                        ' the index in the key list.
                                                        grid.Rows(Array.IndexOf({"P1", "P2"}, p)).Cells("Cantidad").Value = 2
                                                    Next
                                                    CType(Member(f, "SaveButton"), ToolStripButton).PerformClick()
                                                ElseIf f.GetType() Is GetType(Form) Then
                                                    ' The help lists the setup's default client and products too: the one typed is picked.
                                                    Dim grid = f.Controls.OfType(Of DataGridView).Single()
                                                    ' The help's first column holds the key. The row
                                                    ' whose key equals want becomes current, and
                                                    ' DialogResult OK then closes the help with that row
                                                    ' chosen.
                                                    grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) Equals(r.Cells(0).Value, want)).Cells(0)
                                                    f.DialogResult = DialogResult.OK
                                                End If
                                            End Sub)
        ' One client help, then one product help per product, in the order they were opened.
        Assert.Equal({"FC210010", "xEBC110014", "AYUDA-Clientes", "AYUDA-eFact_Productos", "AYUDA-eFact_Productos"}, shown)
        Dim cs = Server & Path.GetFileName(folder)
        ' Reads the pre-invoice book's header rows with a positive NUM_DOC. Only the one saved by
        ' CA may be there.
        Dim header = New CLS_BookDataset("eFact_SA09", "NUM_DOC > 0", Nothing, cs).HeaderTable
        Assert.Equal(1, header.Rows.Count)
        Assert.Equal({"CUN010101AB1", "Cliente Uno"}, {header.Rows(0)("RFC"), header.Rows(0)("RazonSocial")})
        Dim doc As New CLS_Book_Document(New CLS_Book(cs).GetBook("eFact_SA09"), cs)
        ' Loads the document's detail rows by the header's document number.
        doc.SetNumDocto(CInt(header.Rows(0)("NUM_DOC")))
        ' The template's formula Importe = B*C on each line, and the header's total of that totalizable field.
        Assert.Equal({"P1|Tornillo|10|02|16|2|20", "P2|Tuerca|2.5|02|16|2|5"}, doc.dtDet.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("ClaveProducto"), r("Descripcion"), r("ValorUnitario"), r("ObjetoImpuesto"), r("IvaPorcientoDET"), r("Cantidad"), r("Importe"))))
        ' The line amounts are 2 × 10 = 20 and 2 × 2.5 = 5, so the header total is 25.
        Assert.Equal(25.0, header.Rows(0)("TOT_Importe"))
        ' Every detail row carries the header's NUM_DOC, which links the lines to this document.
        Assert.All(doc.dtDet.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(header.Rows(0)("NUM_DOC"), r("NUM_DOC")))
        ' The issue action (CCAB) reads it as the operation to issue, dated when it was made.
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        ' The header's NUM_DOC is passed as the number of the operation within series A.
        Dim op = New CLS_OperacionBAL With {.ConnectionString = cs}.GetOperacion(New CLS_SerieBAL().GetSeriesBySerie("A"), CInt(header.Rows(0)("NUM_DOC")))
        Assert.Equal(Date.Today, op.FechaFactura.Date)
        Assert.Equal(2, op.Detalle.Count)
    End Sub

    ' AE on a CFDI 4.0 configuration, once the company is saved through AA: Alta de Serie (xFEC240112), series A typed and
    ' saved (Guardar), is stored with its book eFact_SA09.
    <Fact>
    Public Sub OptionAE_SavesSeriesAWithItsBook()
        ' The books come without a series, so A is new. AA first stores the company, whose RFC the
        ' series must then carry.
        Dim folder = NewFolder(2)
        TypeCompany(folder)
        Dim shown = RunOption(folder, "AE", Sub(f)
                                                If TypeOf f Is xFEC240012 Then
                                                    ' The series list opens first, and Agregar opens the
                                                    ' new-series form that the next branch handles.
                                                    CType(Member(f, "AgregarBarButtonItem"), DevExpress.XtraBars.BarButtonItem).PerformClick()
                                                ElseIf TypeOf f Is xFEC240112 Then
                                                    CType(Member(f, "SerieTextEdit"), DevExpress.XtraEditors.TextEdit).Text = "A"
                                                    CType(Member(f, "GuardarBarButtonItem"), DevExpress.XtraBars.BarButtonItem).PerformClick()
                                                End If
                                            End Sub)
        ' The success box is matched by its recorded label and text among the forms shown.
        Assert.Contains("MessageBoxForm:La serie ha sido generada.", shown)
        Dim cs = Server & Path.GetFileName(folder)
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        Dim serie = New CLS_SerieBAL().GetSeriesBySerie("A")
        Assert.NotNull(serie)
        ' The series points at the eFact_SA09 book through that book's id.
        Assert.Equal(New CLS_Book(cs).GetId("eFact_SA09"), serie.BookId)
        Assert.Equal("AAA010101AAA", serie.Rfc)
    End Sub

    ' xFEC500110 (pre-invoices to issue, as CCAB opens it): its issue action on a pre-invoice whose CFDI can't be made
    ' (no seal certificate is configured) shows that error and no success box after it.
    <Fact>
    Public Sub IssueAction_ErrorShowsNoSuccess()
        ' Series A comes from NewFolder(1).
        Dim folder = NewFolder(1)
        Dim cs = Server & Path.GetFileName(folder)
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        Dim setup As New AssemblyStructures.CLS_eFacturacion() ' the setup's first step: what project creation puts in the database (eConfigGral)
        Call New DefaultBooks.Client().Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo With {.Rfc = "XAXX010101000", .RazonSocial = "Cliente", .RegimenFiscalReceptor = "616"})
        ' The company's RFC and name go straight into its book row.
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("eFact_CompanyInfo", New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("rfc", "AAA010101AAA"), New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("razonSocial", "Empresa")}, Nothing, cs)
        ' One PPD pre-invoice with a single line, 1 × 100 = 100, and subtotal and total both 100.
        Dim op As New CLS_OperacionInfo With {.Moneda = "MXN", .MetodoPago = "PPD", .SubTotal = 100D, .TotalImporte = 100D}
        op.Receptor.Rfc = "XAXX010101000"
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Producto", .Cantidad = 1D, .Unidades = "Pieza", .ValorUnitario = 100D, .Importe = 100D})
        Call New CLS_OperacionBAL With {.ConnectionString = cs}.Save(New CLS_SerieBAL().GetSeriesBySerie("A"), op)
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             ' Every form except the screen under test is recorded
                                             ' and closed, so boxes raised during the click end
                                             ' their own modal loops.
                                             If f.Visible AndAlso Not f.InvokeRequired AndAlso Not TypeOf f Is xFEC500110 Then
                                                 ' Text is the box caption. The null-conditional
                                                 ' gives Nothing for a form without msgbox_text, and
                                                 ' Convert.ToString turns that into an empty string
                                                 ' after the colon.
                                                 boxes.Add(f.Text & ":" & Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            ' Shown directly, without the host. Using disposes the screen once the click returns.
            Using screen As New xFEC500110
                screen.Show()
                ' Lets the screen process its pending messages before row 0 is ticked.
                Application.DoEvents()
                CType(Member(screen, "TempGridCheckMarksSelection"), LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection).SelectRow(0, True)
                ' The click issues the ticked rows, and each box it raises is handled by the idle
                ' handler inside that box's modal loop.
                CType(Member(screen, "bbtnCFD"), DevExpress.XtraBars.BarButtonItem).PerformClick()
            End Using
        Finally
            RemoveHandler Application.Idle, closer
            ' Cleared even on failure, so later tests never see this database through CONFIG.
            LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        End Try
        ' A single entry: the error box's caption and text, and no success box after it.
        Assert.Equal({"Error:CreateCfdWithLORVAVEXLibrary2: No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados."}, boxes)
    End Sub

    ' xFEC500110's issue action on two ticked pre-invoices whose CFDI can't be made: each one is tried and shows its error.
    <Fact>
    Public Sub IssueAction_TriesEveryTickedPreInvoice()
        Dim folder = NewFolder(1)
        Dim cs = Server & Path.GetFileName(folder)
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        Dim setup As New AssemblyStructures.CLS_eFacturacion()
        Call New DefaultBooks.Client().Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo With {.Rfc = "XAXX010101000", .RazonSocial = "Cliente", .RegimenFiscalReceptor = "616"})
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("eFact_CompanyInfo", New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("rfc", "AAA010101AAA"), New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("razonSocial", "Empresa")}, Nothing, cs)
        ' Two identical pre-invoices, so the screen lists two rows to tick.
        For i = 1 To 2
            Dim op As New CLS_OperacionInfo With {.Moneda = "MXN", .MetodoPago = "PPD", .SubTotal = 100D, .TotalImporte = 100D}
            op.Receptor.Rfc = "XAXX010101000"
            op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Producto", .Cantidad = 1D, .Unidades = "Pieza", .ValorUnitario = 100D, .Importe = 100D})
            Call New CLS_OperacionBAL With {.ConnectionString = cs}.Save(New CLS_SerieBAL().GetSeriesBySerie("A"), op)
        Next
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If f.Visible AndAlso Not f.InvokeRequired AndAlso Not TypeOf f Is xFEC500110 Then
                                                 ' Only captions are compared here.
                                                 boxes.Add(f.Text)
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC500110
                screen.Show()
                Application.DoEvents()
                Dim ticks = CType(Member(screen, "TempGridCheckMarksSelection"), LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection)
                ticks.SelectRow(0, True)
                ticks.SelectRow(1, True)
                CType(Member(screen, "bbtnCFD"), DevExpress.XtraBars.BarButtonItem).PerformClick()
            End Using
        Finally
            RemoveHandler Application.Idle, closer
            LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        End Try
        ' One error box per ticked row, so the second row is still tried after the first fails.
        Assert.Equal({"Error", "Error"}, boxes)
    End Sub

    ' AAK (general configuration, xFEC670011, loaded when it is first activated): Guardar stores what is ticked and typed, the
    ' flags and the CFDI's decimals.
    <Fact>
    Public Sub OptionAAK_SaveStoresFlagsAndNumbers()
        Dim folder = NewFolder(1)
        ' The default payment account the screen requires, in the accounting module's chart of accounts.
        Dim cs = Server & Path.GetFileName(folder)
        ' A minimal chart-of-accounts template with three fields.
        Dim chart As New CLS_Template With {.Description = "eCuentaContable"}
        For Each name In {"CveCtaContable", "Descripcion", "Nivel"}
            chart.Fields.Add(New CLS_Template_Fields With {.FieldName = name})
        Next
        ' Makes sure the eCuentaContable book exists with this structure before a row is inserted
        ' into it.
        Call New CLS_Book(cs).VerifyBookStruct(New CLS_BookStructure("Sinf", New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {.Name = "eCuentaContable"}, "Cuentas", chart))
        ' Account 1020001 at level 8. The same key is entered into the screen's payment-account
        ' field.
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("eCuentaContable", New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", "1020001"), New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Nivel", "8")}, Nothing, cs)
        RunOption(folder, "AAK", Sub(f)
                                     ' RunOption hands every shown form here. Only the
                                     ' configuration screen is worked, and any other form is just
                                     ' closed afterwards.
                                     If Not TypeOf f Is xFEC670011 Then Return
                                     ' Activation is raised first, so the screen loads before the
                                     ' fields are set rather than after.
                                     GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                                     ' Picks index 0 of the version list, whose value the checks
                                     ' below do not cover.
                                     CType(Member(f, "CFDVersionComboBoxEdit"), DevExpress.XtraEditors.ComboBoxEdit).SelectedIndex = 0
                                     CType(Member(f, "chkEnviarAlGenerar"), DevExpress.XtraEditors.CheckEdit).Checked = True
                                     CType(Member(f, "SpinEditNoDecimalesCFD"), DevExpress.XtraEditors.SpinEdit).Value = 4D
                                     ' EditValue is set directly to the account inserted above,
                                     ' without opening the button's lookup.
                                     CType(Member(f, "CuentaPagoButtonEdit"), DevExpress.XtraEditors.ButtonEdit).EditValue = "1020001"
                                     CType(Member(f, "SaveBarLargeButtonItem"), DevExpress.XtraBars.BarButtonItem).PerformClick()
                                 End Sub)
        ' Stored, then the PAC service (the stand-in) told of it.
        Dim stored = New CLS_GeneralConfigBAL With {.ConnectionString = cs}.LoadGeneralConfiguracion()
        ' Read back through the general configuration business object: the flag must be set and
        ' the decimals must be 4.
        Assert.True(stored.SeEnviaAlGenerar)
        Assert.Equal(4, stored.NoDecimalesCFD)
    End Sub

    ' xFEC500214 (a parking invoice from tickets): two tickets, "101,102", for 232 with IVA 16 are saved as one pre-invoice of
    ' two lines of 100, subtotal 200 and total 232, then opened for review (xFEC500211).
    <Fact>
    Public Sub ParkingTickets_SaveTheWholeAmount()
        Dim folder = NewFolder(1)
        Dim cs = Server & Path.GetFileName(folder)
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        ' Branch 1, which the screen bills from.
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_SucursalBAL.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Nombre", "Matriz")}, Nothing, cs)
        ' The idle handler fills this with the review screen's operation, which carries the saved
        ' id.
        Dim reviewed As CLS_OperacionInfo = Nothing
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             ' The ticket screen stays open, while the review
                                             ' screen and any box are closed.
                                             If f.Visible AndAlso Not f.InvokeRequired AndAlso Not TypeOf f Is xFEC500214 Then
                                                 ' The operation is taken from the review screen
                                                 ' before that screen is closed.
                                                 If TypeOf f Is xFEC500211 Then reviewed = CType(f, xFEC500211).OperationInfo
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            ' Ticket series A and IVA 16 reach the screen through its configuration object, set
            ' when the screen is created.
            Using screen As New xFEC500214 With {.RenvovikOnQConfigInfo = New EntityObjects.Interfaces.CLS_GalbedexOnQInfo With {.SerieBoletos = "A", .IVA = 16}}
                screen.Show()
                ' Comma-separated ticket numbers: two tickets, hence two lines.
                CType(Member(screen, "TextEditDescripcion"), DevExpress.XtraEditors.TextEdit).Text = "101,102"
                ' 232 is the tax-included amount: 232 / 1.16 = 200 subtotal, 100 per ticket line,
                ' and 32 of IVA.
                CType(Member(screen, "SpinEditValorUnitario"), DevExpress.XtraEditors.SpinEdit).Value = 232D
                CType(Member(screen, "SimpleButtonGuardar"), DevExpress.XtraEditors.SimpleButton).PerformClick()
            End Using
            Assert.NotNull(reviewed)
            ' Reloaded from the database, so the checks see what was stored rather than the
            ' screen's object.
            Dim op = New CLS_OperacionBAL With {.ConnectionString = cs}.GetOperacion(New CLS_SerieBAL().GetSeriesBySerie("A"), reviewed.Id)
            Assert.Equal(2, op.Detalle.Count)
            ' Compared after rounding to 2 decimals: subtotal 200 and total 232.
            Assert.Equal({200D, 232D}, {Math.Round(op.Subtotal, 2), Math.Round(op.TotalImporte, 2)})
        Finally
            RemoveHandler Application.Idle, closer
            LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        End Try
    End Sub

    ' xFEC500215 (splitting a lodging pre-invoice in two), Guardar: each part is a new pre-invoice whose line carries the
    ' original's lodging tax (ISH), and the original is deleted.
    <Fact>
    Public Sub SplitPreInvoice_EachPartIsNewAndKeepsTheLodgingTax()
        Dim folder = NewFolder(1)
        Dim cs = Server & Path.GetFileName(folder)
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_SucursalBAL.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Nombre", "Matriz")}, Nothing, cs)
        ' The lodging product HAB, named by the operation's Observaciones9 and by its line's
        ' Codigo.
        Call New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = cs}.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = "HAB", .ClaveProdServ = "90111800", .ClaveUnidad = "E48"})
        Dim serie = New CLS_SerieBAL().GetSeriesBySerie("A")
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        ' The original has subtotal 200, IVA at 16% (32), total 232, and an ISH amount of 6.
        Dim op As New CLS_OperacionInfo With {.Moneda = "MXN", .NumeroControl = "A100", .Observaciones9 = "HAB", .TasaIva = 16, .ISHImporte = 6D, .SubTotal = 200D, .TotalImporte = 232D}
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "HAB", .Descripcion = "Hospedaje", .Cantidad = 1D, .ValorUnitario = 200D, .Importe = 200D})
        ' Save fills op.Id, which is then used to reload the original and to find the parts.
        bal.Save(serie, op)
        Dim original = bal.GetOperacion(serie, op.Id)
        ' The reloaded operation gets its series object attached before it is handed to the
        ' screen.
        original.Serie = serie
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             ' Any other form, such as a box raised by saving, is
                                             ' closed without being recorded.
                                             If f.Visible AndAlso Not f.InvokeRequired AndAlso Not TypeOf f Is xFEC500215 Then f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Using screen As New xFEC500215 With {.OperationInfo = original}
                screen.Show()
                CType(Member(screen, "GuardarBarButtonItem"), DevExpress.XtraBars.BarButtonItem).PerformClick()
            End Using
            ' The original no longer loads.
            Assert.Null(bal.GetOperacion(serie, op.Id))
            ' The parts are looked for at the two ids after the original's, e.g. 5 gives 6 and 7.
            For Each part In {op.Id + 1, op.Id + 2}
                ' Each part's single line carries the whole ISH of 6 in ExtraNumerico3, not half
                ' of it.
                Assert.Equal(6D, bal.GetOperacion(serie, part).Detalle.Single().ExtraNumerico3)
            Next
        Finally
            RemoveHandler Application.Idle, closer
            LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        End Try
    End Sub
End Class
