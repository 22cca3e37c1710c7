Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA

''' <summary>
''' A pre-invoice operation saved in its series' book and read back, on the books the lib's own setup makes
''' (CLS_eFacturacion.ExecuteAssemblyBookStructure, run once: FacturakSetup), against the SQL Server stand-in.
''' </summary>
Public Class OperacionTests
    Friend Shared Function NewSerie(cs As String, serie As String, Optional firstFolio As Long = 1) As CLS_SerieInfo
        Dim info As New CLS_SerieInfo With {.Serie = serie, .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Ingreso, .FirstFolio = firstFolio,
            .LastFolio = 1000, .NextFolio = firstFolio, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = firstFolio, .LastFolio = 1000, .ApprovalYear = 2026}}}
        Call New CLS_SerieBAL With {.ConnectionString = cs}.Save(info, True)
        Return info
    End Function

    ''' <summary>A pre-invoice with one line saved in series A's book, then read back with its client, totals and line.</summary>
    <Fact>
    Public Sub SavesAPreInvoiceInItsSeriesBookAndReadsItBack()
        Dim cs As String = Server & FacturakDatabase()
        Assert.True(New CLS_Book(cs).ChkifBookExists("eFact_Doc"))
        Dim serie As CLS_SerieInfo = NewSerie(cs, "A")
        Assert.True(serie.BookId > 0)

        Dim op As New CLS_OperacionInfo With {.FormaPago = "01", .MetodoPago = "PUE", .Moneda = "MXN", .UsoCFDI = "G03",
            .Subtotal = 1000D, .TotalIva = 160D, .TotalImporte = 1160D, .Version = "4.0"}
        With op.Receptor
            .Rfc = "XAXX010101000"
            .RazonSocial = "PUBLICO EN GENERAL"
            .NombreComercial = "PUBLICO EN GENERAL"
            .ClaveCliente = "C001"
        End With
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Servicio", .Cantidad = 2D, .Unidades = "Servicio",
            .ValorUnitario = 500D, .Importe = 1000D, .IvaPorciento = 16D, .IvaImporte = 160D, .ClaveProdServ = "81111500", .ClaveUnidad = "E48", .ObjetoImp = "02"})

        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim id As Integer = bal.Save(serie, op)
        Assert.True(id > 0)

        Dim back As CLS_OperacionInfo = bal.GetOperacion(serie, id)
        Assert.Equal(id, back.Id)
        Assert.Equal("XAXX010101000", back.Receptor.Rfc)
        Assert.Equal("PUE", back.MetodoPago)
        Assert.Equal(1160D, back.TotalImporte)
        Assert.Equal(160D, back.TotalIva)
        Assert.Equal(1, back.Detalle.Count)
        Assert.Equal("Servicio", back.Detalle(0).Descripcion)
        Assert.Equal(2D, back.Detalle(0).Cantidad)
        Assert.Equal(1000D, back.Detalle(0).Importe)

        ' The setup (DC) run again on the project now used: it ends without error and the series' book keeps its document.
        Call New AssemblyStructures.CLS_eFacturacion().ExecuteAssemblyBookStructure()
        Assert.Equal(1, bal.GetOperacion(serie, id).Detalle.Count)
    End Sub

    ''' <summary>The setup (DC) of a new project started from a folder without OpenSSL (C:\OpenSSL\bin\openssl.exe) and without its
    ''' installers: it ends without error and its books are kept.</summary>
    <Fact>
    Public Sub SetupWithoutOpenSSLKeepsItsBooks()
        Dim name As String = NewProjectDatabase("Facturak")
        Use(name)
        Dim before As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "facturak-" & Guid.NewGuid().ToString("N"))).FullName
        Try
            Call New AssemblyStructures.CLS_eFacturacion().ExecuteAssemblyBookStructure()
        Finally
            Environment.CurrentDirectory = before
        End Try

        Assert.True(New CLS_Book(Server & name).ChkifBookExists("eFact_Doc"))
    End Sub

    ''' <summary>A saved pre-invoice edited and saved again: the same document, its header changed and its lines replaced.</summary>
    <Fact>
    Public Sub SavingAgainUpdatesTheSamePreInvoice()
        Dim cs As String = Server & FacturakDatabase()
        Dim serie As CLS_SerieInfo = NewSerie(cs, "C")
        Dim op As New CLS_OperacionInfo With {.FormaPago = "01", .MetodoPago = "PUE", .Moneda = "MXN", .Subtotal = 100D, .TotalIva = 16D, .TotalImporte = 116D}
        op.Receptor.Rfc = "XAXX010101000"
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Uno", .Cantidad = 1D, .ValorUnitario = 100D, .Importe = 100D})
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim id As Integer = bal.Save(serie, op)

        Dim edit As CLS_OperacionInfo = bal.GetOperacion(serie, id)
        edit.MetodoPago = "PPD"
        edit.TotalImporte = 232D
        edit.Detalle(0).Descripcion = "Dos"
        edit.Detalle(0).Cantidad = 2D
        bal.Save(serie, edit)

        Dim back As CLS_OperacionInfo = bal.GetOperacion(serie, id)
        Assert.Equal("PPD", back.MetodoPago)
        Assert.Equal(232D, back.TotalImporte)
        Assert.Equal(1, back.Detalle.Count)
        Assert.Equal("Dos", back.Detalle(0).Descripcion)
        Assert.Equal(2D, back.Detalle(0).Cantidad)
    End Sub

    ''' <summary>A saved pre-invoice saved again keeps its remission number apart from its control number.</summary>
    <Fact>
    Public Sub SavingAgainKeepsTheRemissionNumber()
        Dim cs As String = Server & FacturakDatabase()
        Dim serie As CLS_SerieInfo = NewSerie(cs, "R")
        Dim op As New CLS_OperacionInfo With {.FormaPago = "01", .MetodoPago = "PUE", .Moneda = "MXN", .NumeroControl = "CTL-1", .NumeroRemision = "REM-7",
            .Subtotal = 100D, .TotalIva = 16D, .TotalImporte = 116D}
        op.Receptor.Rfc = "XAXX010101000"
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Uno", .Cantidad = 1D, .ValorUnitario = 100D, .Importe = 100D})
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim id As Integer = bal.Save(serie, op)

        bal.Save(serie, bal.GetOperacion(serie, id))

        Dim back As CLS_OperacionInfo = bal.GetOperacion(serie, id)
        Assert.Equal("CTL-1", back.NumeroControl)
        Assert.Equal("REM-7", CStr(back.NumeroRemision))
    End Sub

    ''' <summary>A pre-invoice saved with its 14th and 15th remarks reads each back in its own field.</summary>
    <Fact>
    Public Sub RemarksFourteenAndFifteenAreReadBackEachInItsField()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim serie As CLS_SerieInfo = NewSerie(cs, "O")
        Dim op As New CLS_OperacionInfo With {.FormaPago = "01", .MetodoPago = "PUE", .Moneda = "MXN", .Subtotal = 100D, .TotalIva = 16D, .TotalImporte = 116D,
            .Observaciones14 = "Catorce", .Observaciones15 = "Quince"}
        op.Receptor.Rfc = "XAXX010101000"
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Uno", .Cantidad = 1D, .ValorUnitario = 100D, .Importe = 100D})
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}

        Dim back As CLS_OperacionInfo = bal.GetOperacion(serie, bal.Save(serie, op))
        Assert.Equal("Catorce", back.Observaciones14)
        Assert.Equal("Quince", back.Observaciones15)
    End Sub

    ''' <summary>A pre-invoice's status written with the caller's transaction: the transaction sees it, and its rollback undoes it.</summary>
    <Fact>
    Public Sub StatusWrittenInATransaction_IsUndoneByItsRollback()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim serie As CLS_SerieInfo = NewSerie(cs, "T")
        Dim op As New CLS_OperacionInfo With {.FormaPago = "01", .MetodoPago = "PUE", .Moneda = "MXN", .Subtotal = 100D, .TotalIva = 16D, .TotalImporte = 116D}
        op.Receptor.Rfc = "XAXX010101000"
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Uno", .Cantidad = 1D, .ValorUnitario = 100D, .Importe = 100D})
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim id As Integer = bal.Save(serie, op)
        Dim header = New CLS_Book(cs).GetBook(serie.BookId).HeaderTableName

        Dim edit As CLS_OperacionInfo = bal.GetOperacion(serie, id)
        edit.InvoiceDate = New Date(2026, 1, 15)
        edit.UUID = "6F9619FF-8B86-D011-B42D-00C04FC964FF"
        edit.IsGenerated = True
        Using t As New DataAccess.CLS_SqlCommandWithTransaction(cs)
            Assert.Equal(1, New CLS_OperacionDAO With {.ConnectionString = cs}.UpdateStatusGenerado(edit, t))
            Assert.Equal(edit.UUID, CStr(t.ExecuteScalar("SELECT UUID FROM " & header & " WHERE NUM_DOC = " & id)))
            t.RollBackTransaction()
        End Using

        Dim back As CLS_OperacionInfo = bal.GetOperacion(serie, id)
        Assert.Equal("", back.UUID)
        Assert.False(back.IsGenerated)
    End Sub

    ''' <summary>The branches are read from the database the object is given, also when the framework's configuration points at another.</summary>
    <Fact>
    Public Sub BranchesAreReadFromTheGivenDatabase()
        Dim cs As String = Server & NewFacturakDatabase()
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_SucursalBAL.BookName, New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("Nombre", "Matriz", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, cs)
        Dim bal As New CLS_SucursalBAL With {.ConnectionString = cs}
        NewFacturakDatabase()
        Assert.Equal({"Matriz"}, bal.GetSucursales().Select(Function(b) b.Nombre))
    End Sub

    ''' <summary>A user's branch filter saved again with other branches: the user keeps one filter, of the same id.</summary>
    <Fact>
    Public Sub UsersBranchFilterSavedAgainReplacesTheFirst()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim dao As New CLS_SucursalDAO With {.ConnectionString = cs}
        Dim first As Integer = dao.GetFilterByUser("ana", New List(Of String) From {"Centro", "Norte"})

        Assert.Equal(first, dao.GetFilterByUser("ana", New List(Of String) From {"Sur"}))
        Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from dbTEMPLATE_FILTERS where DESCRIPCION like 'Solo Sucursales%'", cs)))
    End Sub

    ''' <summary>CheckFields of the operations book gives back the book's template, not 0.</summary>
    <Fact>
    Public Sub CheckFieldsReturnsTheOperationsTemplate()
        Dim cs As String = Server & NewFacturakDatabase()
        Assert.True(New CLS_OperacionBAL With {.ConnectionString = cs}.CheckFields() > 0)
    End Sub

    ''' <summary>The import's fill of the clients' catalogue by key (CLS_SoldeniaInterfaseBAL's call), run twice for one client:
    ''' the second run finds the client the first saved and gives its id.</summary>
    <Fact>
    Public Sub SaveToFillCatalogByClave_OfAKeyAlreadySaved_GivesTheSavedClientsId()
        NewFacturakDatabase()
        Dim client As New CLS_ClienteInfo With {.Rfc = "XEXX010101000", .RazonSocial = "CLIENTE UNO", .ClaveCliente = "C001"}
        Dim id = New CLS_ClienteBAL().SaveToFillCatalogByClave(client)
        Assert.True(id > 0)
        Assert.Equal(id, New CLS_ClienteBAL().SaveToFillCatalogByClave(client))
    End Sub

    ''' <summary>The operation type of a CFD type looked up inside the caller's transaction: the same one the lookup without it finds.</summary>
    <Fact>
    Public Sub TipoOperacionByTypeCFD_InATransaction_FindsTheType()
        Dim cs As String = Server & FacturakDatabase()
        Dim dao As New DataLayer.CLS_TipoOperacionDAO With {.ConnectionString = cs}
        Dim expected As CLS_TipoOperacionInfo = dao.GetTipoOperacionByTypeCFD(TypeCFD.Ingreso)
        Using t As New DataAccess.CLS_SqlCommandWithTransaction(cs)
            Assert.Equal(expected.Id, dao.GetTipoOperacionByTypeCFD(TypeCFD.Ingreso, t).Id)
        End Using
    End Sub

    ''' <summary>A document type looked up inside the caller's transaction: the same one the lookup without it finds.</summary>
    <Fact>
    Public Sub TipoComprobante_InATransaction_FindsTheType()
        Dim cs As String = Server & FacturakDatabase()
        Dim bal As New CLS_TipoComprobanteBAL With {.ConnectionString = cs}
        Dim expected As CLS_TipoComprobanteInfo = bal.GetTiposComprobante()(0)
        Using t As New DataAccess.CLS_SqlCommandWithTransaction(cs)
            Assert.Equal(expected.Descripcion, bal.GetTipoComprobante(expected.Id, t).Descripcion)
        End Using
    End Sub

    ''' <summary>A catalogue saved again (CLS_CFDIMaster.SaveCatalogo) with a row that cannot be copied into its book (a column
    ''' the book lacks) fails and leaves the book the rows it held.</summary>
    <Fact>
    Public Sub SaveCatalogo_OfARowThatCannotBeCopied_KeepsTheBooksRows()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim header As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName("MotivoCancelacion")
        Dim count = Function() CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from " & header, cs))
        Dim master As New Business.CLS_CFDIMaster()
        Dim tb As New DataTable()
        tb.Columns.Add("Clave") : tb.Columns.Add("Descripcion")
        tb.Rows.Add("01", "Comprobante emitido con errores con relación")
        master.SaveCatalogo("MotivoCancelacion", tb)
        tb.Columns.Add("SinColumna")

        Assert.ThrowsAny(Of Exception)(Function() master.SaveCatalogo("MotivoCancelacion", tb))

        Assert.Equal(1, count())
    End Sub

    ''' <summary>The same for the CFDI 4.0 catalogue save (CLS_CFDIMaster40.SaveCatalogo) called with no shared transaction, as the
    ''' catalogue downloads call it: the book keeps the rows it held.</summary>
    <Fact>
    Public Sub SaveCatalogo40_OfARowThatCannotBeCopied_KeepsTheBooksRows()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim header As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName("MotivoCancelacion")
        Dim master As New Business.CLS_CFDIMaster40()
        Dim tb As New DataTable()
        tb.Columns.Add("Clave") : tb.Columns.Add("Descripcion")
        tb.Rows.Add("01", "Comprobante emitido con errores con relación")
        master.SaveCatalogo("MotivoCancelacion", tb)
        tb.Columns.Add("SinColumna")

        Assert.ThrowsAny(Of Exception)(Function() master.SaveCatalogo("MotivoCancelacion", tb))

        Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from " & header, cs)))
    End Sub

    ''' <summary>The retentions' nationality catalogue in a book whose header table has a name of its own, as the framework names
    ''' them: its default rows are made and read back.</summary>
    <Fact>
    Public Sub NationalityCatalogue_InABookWithItsOwnTable_IsMadeAndRead()
        Dim name As String = NewProjectDatabase("Nacion")
        Use(name)
        Dim struct As CLS_BookStructure = New CLS_TipoNacionalidad_BAL().GetBookStructure("Facturak")
        struct.Book.HeaderTableName = ""
        Call New CLS_Book(Server & name).VerifyBookStruct(struct)
        Dim dal As New DataLayer.CLS_TipoNacionalidad_DAL

        dal.verifyDefaultRegisters()

        Assert.Equal({"Nacional", "Extranjero"}, dal.getTiposNacionalidad().Select(Function(n) n.Nacionalidad).ToArray())
    End Sub

    ''' <summary>xFEC640013's import as the program runs it (the workbook read, then Guardar): a folio of two lines in the workbook
    ''' is saved as one pre-invoice holding both lines.</summary>
    <Fact>
    Public Sub WorkbookFolioOfTwoLinesIsSavedWithBothLines()
        Dim cs As String = Server & NewFacturakDatabase()
        Dim serie As CLS_SerieInfo = NewSerie(cs, "W")
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_SucursalBAL.BookName, New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("Nombre", "Matriz", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, cs)
        Dim branch = New CLS_SucursalBAL With {.ConnectionString = cs}.GetSucursales().Single().Id
        Dim client = New CLS_ClienteBAL().SaveToFillCatalogByClave(New CLS_ClienteInfo With {.Rfc = "XEXX010101000", .RazonSocial = "CLIENTE UNO", .NombreComercial = "CLIENTE UNO", .ClaveCliente = "C001"})
        ' The sheet's columns: folio, series, branch, payment form, terms, method, customer number, RFC, currency, rate,
        ' subtotal, discount, VAT rate, VAT, total, then the line's quantity, unit, code, description, unit value, amount.
        Dim sheet As New DataTable("Hoja1")
        For c = 0 To 20
            sheet.Columns.Add("column" & c)
        Next
        sheet.Rows.Add("7", "W", branch, "01", "CONTADO", "PUE", client, "XEXX010101000", "MXN", "1", "300", "0", "16", "48", "348", "1", "PZA", "P1", "Uno", "100", "100")
        sheet.Rows.Add("7", "W", branch, "01", "CONTADO", "PUE", client, "XEXX010101000", "MXN", "1", "300", "0", "16", "48", "348", "2", "PZA", "P2", "Dos", "100", "200")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(sheet, file)

        Dim boxes = ComprobanteEmitidoTests.OnScreen(New xFEC640013, Sub(f)
                                                                        f.GetType().GetMethod("ReadFileData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {file})
                                                                        ComprobanteEmitidoTests.Member(Of DevExpress.XtraBars.BarButtonItem)(f, "SaveBarButtonItem").PerformClick()
                                                                    End Sub)

        Assert.Equal({"Presione el botón para continuar|Información grabada correctamente como Pre-Facturas."}, boxes)
        Dim header = New CLS_Book(cs).GetBook(serie.BookId).HeaderTableName
        Dim id = CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT MAX(num_doc) FROM " & header, cs))
        Dim back As CLS_OperacionInfo = New CLS_OperacionBAL With {.ConnectionString = cs}.GetOperacion(serie, id)
        Assert.Equal({"Uno", "Dos"}, back.Detalle.Select(Function(d) d.Descripcion))
        Assert.Equal({100D, 200D}, back.Detalle.Select(Function(d) d.Importe))
    End Sub

    ''' <summary>xFEC780010's import as the program runs it (the workbook read as Importar reads the picked file) on a pre-invoice
    ''' workbook whose line has a blank description: the line is read into the grid with an empty description, no error box, and Save is offered.</summary>
    <Fact>
    Public Sub PreInvoiceWorkbook_LineWithBlankDescription_IsRead()
        NewFacturakDatabase()
        Dim id = New CLS_ClienteBAL().SaveToFillCatalogByClave(New CLS_ClienteInfo With {.Rfc = "XEXX010101000", .RazonSocial = "CLIENTE UNO", .ClaveCliente = "C001"})
        ' Folio, serie, sucursal, forma, condiciones, método, num_doc, RFC, moneda, paridad, subtotal, descuento, tasa, IVA, total,
        ' cantidad, unidades, clave, descripción (blank), valor unitario, importe, cuenta predial.
        Dim line = {"1", "A", "1", "01", "", "PUE", CStr(id), "XEXX010101000", "MXN", "1", "100", "0", "16", "16", "116", "1", "Pieza", "P1", "", "100", "100", ""}
        Dim workbook = IO.Path.Combine(IO.Path.GetTempPath(), "prefacturas_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".xls")
        Dim sheet As New DataTable("Hoja1")
        For c = 0 To line.Length - 1
            sheet.Columns.Add("Columna" & c)
        Next
        sheet.Rows.Add(line.Select(Function(v) If(v = "", CObj(DBNull.Value), v)).ToArray())
        LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(sheet, workbook)

        Dim rows As DataRowCollection = Nothing
        Dim saveEnabled As Boolean
        Dim boxes = ComprobanteEmitidoTests.OnScreen(New xFEC780010, Sub(f)
                                                                        f.GetType().GetMethod("ReadFileData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {workbook})
                                                                        rows = ComprobanteEmitidoTests.Member(Of DataTable)(f, "dtFILES").Rows
                                                                        saveEnabled = ComprobanteEmitidoTests.Member(Of DevExpress.XtraBars.BarButtonItem)(f, "SaveBarButtonItem").Enabled
                                                                    End Sub)

        Assert.Empty(boxes)
        Assert.Equal(1, rows.Count)
        Assert.Equal("", rows(0)("Descripcion"))
        Assert.Equal("XEXX010101000", rows(0)("Rfc"))
        Assert.True(saveEnabled)
    End Sub

    ''' <summary>The expenses import (PerformOpenLantaRelImportForm): series G chosen, an expenses file imported, and the book
    ''' editor opens the pre-invoice it created.</summary>
    <Fact>
    Public Sub ExpensesImport_OpensTheCreatedPreInvoice()
        Dim cs As String = Server & NewFacturakDatabase()
        NewSerie(cs, "G")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(file, "Hotel".PadRight(49) & "100.00")
        Dim created = -1, opened = -1
        Dim drive As EventHandler = Sub(s, e)
                                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If Not f.Visible OrElse f.DialogResult <> DialogResult.None Then Continue For
                                            Select Case f.GetType().Name
                                                Case "FC210010"
                                                    Dim series = ComprobanteEmitidoTests.Member(Of ComboBox)(f, "cboSerie")
                                                    ' Under Xvfb no window manager activates the dialog, which loads its lists when activated.
                                                    If series.DataSource Is Nothing Then GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                                                    ComprobanteEmitidoTests.Member(Of ComboBox)(f, "cboOperationType").SelectedValue = CInt(CType(series.DataSource, DataTable).Select("Series = 'G'")(0)("operationtype"))
                                                    series.SelectedIndex = series.FindStringExact("G")
                                                    ComprobanteEmitidoTests.Member(Of DevExpress.XtraEditors.SimpleButton)(f, "btnContinue").PerformClick()
                                                Case "xFEC130110"
                                                    ComprobanteEmitidoTests.Member(Of DevExpress.XtraEditors.ButtonEdit)(f, "ExpensesFileButtonEdit").Text = file
                                                    ComprobanteEmitidoTests.Member(Of DevExpress.XtraEditors.SpinEdit)(f, "UtilityFactorSpinEdit").EditValue = 0.1D
                                                    ComprobanteEmitidoTests.Member(Of DevExpress.XtraEditors.SimpleButton)(f, "ImportSimpleButton").PerformClick()
                                                    created = ComprobanteEmitidoTests.Member(Of Integer)(f, "OperationId")
                                                Case "xEBC110014"
                                                    opened = ComprobanteEmitidoTests.Member(Of Integer)(f, "DocumentNumber")
                                                    f.Close()
                                                Case Else
                                                    f.Close()
                                            End Select
                                        Next
                                    End Sub
        AddHandler Application.Idle, drive
        Try
            Type.GetType("LORVAVEX.MINETRA.Satelites.Facturak.MOD_General, Facturak").GetMethod("PerformOpenLantaRelImportForm").Invoke(Nothing, {Nothing})
        Finally
            RemoveHandler Application.Idle, drive
        End Try

        Assert.True(created > 0)
        Assert.Equal(created, opened)
    End Sub
End Class
