' Runs a two-page wizard that turns checked clients into pre-invoice operations by way of an Excel
' sheet the user edits by hand. The form load fills the series, branch and currency lookups and
' the client grid. Leaving page one forward checks those choices and writes one row per checked
' client to FtoImportacion.xls in the current directory. It then opens that file, waits for the
' edit, and reads the sheet back into a summary preview. Committing page two reads the same file
' again and saves its rows one by one through CLS_OperacionBAL. Exceldt keeps the last sheet read,
' so going back and forward again carries a client's earlier values into the new sheet.
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA.BusinessLayer

Public Class xFEC810010
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Created in the Load handler after LoadData has bound the client grid; the page-one checks
    ''' and the sheet export both read the checked client rows through it.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Summary table shown on page two, rebuilt on each pass by CrateTableTmp and filled by
    ''' ReadFileData; page two's commit takes the file name from its first row.
    ''' </summary>
    Private dtTemporal As System.Data.DataTable
    ''' <summary>
    ''' The sheet as last read back by ReadFileData, or Nothing before the first round-trip.
    ''' ConvertInformation2ExcelDocument looks rows up in it by IdCliente to pre-fill a client that
    ''' was already in an earlier sheet.
    ''' </summary>
    Private Exceldt As DataTable

    Private Sub xFEC810010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' LoadData runs first so that the grid already has its client table when the
            ' check-mark selection is attached to its view.
            LoadData()
            TempGridCheckMarksSelection = New GridCheckMarksSelection(ClientesGridView)

            FormNameBarStaticItem.Caption = Me.Name
        Catch ex As Exception
            ' A failure here is only reported; the form still opens with whatever lookups loaded
            ' before the error.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub Paso1WizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso1WizardPage.PageValidating
        Try

            ' Only forward moves are checked, so going back to page one never triggers the export.
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then

                ' Each failed check throws with its own message; the catch below shows it and sets
                ' e.Valid to False, which keeps the wizard on this page.
                If SerieLookUpEdit.EditValue Is Nothing Or SerieLookUpEdit.Text = String.Empty Then
                    Throw New Exception("Seleccione una serie...")
                ElseIf SucursalLookUpEdit.Text = String.Empty OrElse SucursalLookUpEdit.EditValue Is Nothing Then
                    Throw New Exception("Seleccione una sucursal...")
                ElseIf TipoCambioLookUpEdit.EditValue Is Nothing OrElse TipoCambioLookUpEdit.Text = String.Empty Then
                    Throw New Exception("Seleccione un tipo de cambio...")
                ElseIf TempGridCheckMarksSelection.SelectedCount <= 0 Then
                    Throw New Exception("Debe seleccionar por lo menos un cliente para continuar...")
                Else
                    ' The export, the editing session and the read-back all run inside this
                    ' handler, so the page advances only once the editing session has ended.
                    e.Valid = ConvertInformation2ExcelDocument()
                End If


            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Oblogatorio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Valid = False
        End Try
    End Sub

    Private Sub Paso2WizardPage_PageCommit(sender As Object, e As EventArgs) Handles Paso2WizardPage.PageCommit
        Try
            Dim Dt As System.Data.DataTable
            ' ReadFileData binds a DataTable here; if page one never got that far the source is
            ' Nothing, and nothing is saved or reported.
            Dt = PreviewGridControl.DataSource
            If Dt IsNot Nothing Then
                If Dt.Rows.Count > 0 Then
                    Dim FileExcel As String
                    ' Every preview row carries the same FileExcel value, the base name without
                    ' ".xls", so the first row is enough to find the sheet.
                    FileExcel = Dt.Rows(0).Item("FileExcel").ToString
                    ' Exceptions from the save arrive wrapped with the failing method's name and
                    ' end in the catch below, so the success message appears only when no row's
                    ' save threw.
                    SaveDataToPrefacturaMinetra(FileExcel)

                    MessageBox.Show("Informacion se guardo de forma correcta.", "Presione el botón para continuar", MessageBoxButtons.OK)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("bbtnGuardar_ItemClick : " & ex.Message)
        End Try
    End Sub

#Region "Funciones y procedimientos internos"

    ''' <summary>
    ''' Returns True only when the sheet was written, opened and read back without an exception;
    ''' page one's e.Valid takes this value.
    ''' </summary>
    Private Function ConvertInformation2ExcelDocument() As Boolean
        Dim returnValue As Boolean
        Dim dt As New DataTable

        Try

            ' Column defaults come from the page-one lookups, so these must be set before this
            ' call, which the checks in PageValidating ensure.
            dt = GetPrincipalDatatable()
            Dim SelectedRow As DataRow

            For fila As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                ' The client grid's source is the help table from LoadClientes, which must have
                ' "id" and "RFC" columns.
                Dim Id As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(fila), System.Data.DataRowView)("id"))
                Dim rfc As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(fila), System.Data.DataRowView)("RFC"))

                ' NewRow already fills the Serie, Sucursal, Moneda and TipoDeCambio defaults and
                ' the next autoincrement Id, so two checked clients get Ids 1 and 2.
                SelectedRow = dt.NewRow()
                SelectedRow.Item("IdCliente") = Id
                SelectedRow.Item("ReceptorRFC") = rfc


                If Exceldt IsNot Nothing Then
                    If Exceldt.Rows.Count > 0 Then
                        Dim r() As DataRow
                        ' The filter is built from the integer, e.g. "IdCliente = 15"; if the
                        ' earlier sheet holds that client more than once, only the first match is
                        ' used.
                        r = Exceldt.Select(String.Format("IdCliente = {0}", Id))
                        If r IsNot Nothing Then
                            If r.Length > 0 Then
                                ' The earlier row overwrites columns 1 to 21, including Serie,
                                ' Sucursal, Moneda and TipoDeCambio. For a client seen before, the
                                ' sheet therefore keeps those earlier values instead of the
                                ' current page-one choices.
                                SelectedRow = VerifyDtInformation(SelectedRow, r(0))
                            End If

                        End If
                    End If

                End If

                dt.Rows.Add(SelectedRow)


            Next


            Dim FileName As String
            FileName = "FtoImportacion"
            Dim File As String
            File = String.Format("{0}\{1}", Environment.CurrentDirectory, FileName)
            ' The sheet is written under the base name in the current directory. The relative
            ' names used to open it and to read it back later reach the same file only while
            ' Environment.CurrentDirectory stays unchanged.
            CLS_Excel.Save2ExcelFile(dt, Environment.CurrentDirectory, FileName)

            Using ls_proceso As New Diagnostics.Process

                With ls_proceso
                    .StartInfo.FileName = FileName & ".xls"
                    .StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    ' Blocks the UI thread until the process that opened the file exits. When no new
                    ' process was started (the file went to one already running), the user confirms
                    ' instead that the editing is done. The sheet is read only after that.
                    If .Start() Then
                        .WaitForExit()
                    Else
                        MessageBox.Show("Presione Aceptar cuando haya guardado y cerrado el archivo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End With
            End Using

            ' Passed without the extension: ReadFileData appends ".xls", and this base name is
            ' what the preview rows store.
            CrateTableTmp(FileName)
            returnValue = True


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            returnValue = False
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Builds the empty 22-column layout shared by the exported sheet and the read-back. Column
    ''' positions matter to VerifyDtInformation, which copies by index 1 to 21. Names matter to
    ''' ReadFileData and GetOperacionInfoFromRow, which read by name.
    ''' </summary>
    Private Function GetPrincipalDatatable() As DataTable
        Dim dt As New DataTable("ImportacionDePrefacturas")

        ' Starts at 1 and steps by 1 for each new row; ReadFileData later shows this value as the
        ' Folio.
        Dim dcId As New DataColumn("Id", GetType(Integer))
        dcId.AutoIncrement = True
        dcId.AutoIncrementSeed = 1
        dcId.AutoIncrementStep = 1
        dt.Columns.Add(dcId)

        ' EditValue is the series text itself, since LoadSeries uses "Serie" as the value member;
        ' the save later looks the series up again by this text.
        Dim Serie As String = CType(SerieLookUpEdit.EditValue, String)
        Dim dcSerie As New DataColumn("Serie", GetType(String))
        dcSerie.DefaultValue = Serie
        dt.Columns.Add(dcSerie)

        Dim dcSucursal As New DataColumn("Sucursal", GetType(Integer))
        ' The branch Id chosen on page one, since LoadSucursales uses "Id" as the value member.
        dcSucursal.DefaultValue = SucursalLookUpEdit.EditValue
        dt.Columns.Add(dcSucursal)

        Dim dcFormadePago As New DataColumn("FormadePago", GetType(String))
        dt.Columns.Add(dcFormadePago)

        Dim dcCondicionesDePago As New DataColumn("CondicionesDePago", GetType(String))
        dt.Columns.Add(dcCondicionesDePago)

        Dim dcMetodoDePago As New DataColumn("MetodoDePago", GetType(String))
        dt.Columns.Add(dcMetodoDePago)

        Dim dcNumCtaPago As New DataColumn("NumCtaPago", GetType(Integer))
        dt.Columns.Add(dcNumCtaPago)

        Dim dcIdCliente As New DataColumn("IdCliente", GetType(Integer))
        dt.Columns.Add(dcIdCliente)

        Dim dcReceptorRFC As New DataColumn("ReceptorRFC", GetType(String))
        dt.Columns.Add(dcReceptorRFC)

        ' Moneda takes the display text of the currency lookup, while TipoDeCambio below takes its
        ' value column; GetOperacionInfoFromRow converts the latter to Decimal as the parity.
        Dim mon As String = TipoCambioLookUpEdit.Text
        Dim dcMoneda As New DataColumn("Moneda", GetType(String))
        dcMoneda.DefaultValue = mon
        dt.Columns.Add(dcMoneda)

        Dim td As Object = TipoCambioLookUpEdit.EditValue
        Dim dcTipoDeCambio As New DataColumn("TipoDeCambio", GetType(Object))
        dcTipoDeCambio.DefaultValue = td
        dt.Columns.Add(dcTipoDeCambio)

        ' The money columns are typed Object here; GetOperacionInfoFromRow converts each one to
        ' Decimal on save.
        Dim dcSubtotal As New DataColumn("Subtotal", GetType(Object))
        dt.Columns.Add(dcSubtotal)

        Dim dcDescuento As New DataColumn("Descuento", GetType(Object))
        dt.Columns.Add(dcDescuento)

        Dim dcIva As New DataColumn("Iva", GetType(Object))
        dt.Columns.Add(dcIva)

        Dim dcIvaCalvulado As New DataColumn("IvaCalvulado", GetType(Object))
        dt.Columns.Add(dcIvaCalvulado)

        Dim dcTotalAPagar As New DataColumn("TotalAPagar", GetType(Object))
        dt.Columns.Add(dcTotalAPagar)

        Dim dcCantidad As New DataColumn("Cantidad", GetType(Integer))
        dt.Columns.Add(dcCantidad)

        Dim dcUnidad As New DataColumn("Unidad", GetType(String))
        dt.Columns.Add(dcUnidad)

        Dim dcNoIndentificacion As New DataColumn("NoIndentificacion", GetType(Integer))
        dt.Columns.Add(dcNoIndentificacion)

        Dim dcDescripcion As New DataColumn("Descripcion", GetType(String))
        dt.Columns.Add(dcDescripcion)

        Dim dcValorUnitario As New DataColumn("ValorUnitario", GetType(Object))
        dt.Columns.Add(dcValorUnitario)

        Dim dcImporte As New DataColumn("Importe", GetType(Object))
        dt.Columns.Add(dcImporte)

        Return dt
    End Function

    ''' <summary>
    ''' Copies positions 1 through 21 from the earlier sheet, while position 0 (the Id) keeps the
    ''' value autoincrement gave the new row. This relies on both tables sharing the column order
    ''' built in GetPrincipalDatatable.
    ''' </summary>
    Private Function VerifyDtInformation(newRow As DataRow, FullRow As DataRow) As DataRow

        newRow.Item(1) = FullRow.Item(1)
        newRow.Item(2) = FullRow.Item(2)
        newRow.Item(3) = FullRow.Item(3)
        newRow.Item(4) = FullRow.Item(4)
        newRow.Item(5) = FullRow.Item(5)
        newRow.Item(6) = FullRow.Item(6)
        newRow.Item(7) = FullRow.Item(7)
        newRow.Item(8) = FullRow.Item(8)
        newRow.Item(9) = FullRow.Item(9)
        newRow.Item(10) = FullRow.Item(10)
        newRow.Item(11) = FullRow.Item(11)
        newRow.Item(12) = FullRow.Item(12)
        newRow.Item(13) = FullRow.Item(13)
        newRow.Item(14) = FullRow.Item(14)
        newRow.Item(15) = FullRow.Item(15)
        newRow.Item(16) = FullRow.Item(16)
        newRow.Item(17) = FullRow.Item(17)
        newRow.Item(18) = FullRow.Item(18)
        newRow.Item(19) = FullRow.Item(19)
        newRow.Item(20) = FullRow.Item(20)
        newRow.Item(21) = FullRow.Item(21)

        Return newRow
    End Function

    ''' <summary>
    ''' Starts a fresh preview table on every pass, replacing dtTemporal, and then fills it from the
    ''' sheet. Errors are rethrown with this method's name in front and surface in
    ''' ConvertInformation2ExcelDocument's message box.
    ''' </summary>
    Private Sub CrateTableTmp(ExcelFileName As String)
        Try

            Dim dt As New DataTable("FILES")
            Dim dc As DataColumn
            dc = New DataColumn("NUM_DOC", GetType(Integer))
            ' No seed or step is set, so NUM_DOC counts from the DataColumn default of 0.
            dc.AutoIncrement = True
            dt.Columns.Add(dc)
            dc = New DataColumn("FileExcel", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Rfc", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Name", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Iva", GetType(Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("Total", GetType(Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("Folio", GetType(Double))
            dt.Columns.Add(dc)


            dtTemporal = dt
            ReadFileData(ExcelFileName)
        Catch ex As Exception
            Throw New Exception("CrateTableTmp : " & ex.Message, ex)
        End Try
    End Sub

    Private Sub ReadFileData(FileExcel As String)
        Dim Dt As System.Data.DataTable
        Try


            Dim dsExcel As DataSet
            ' A relative path, so the file is read from the same current directory the sheet was
            ' saved to.
            dsExcel = CLS_Excel.GetExcelData(FileExcel & ".xls")
            If dsExcel IsNot Nothing Then
                If dsExcel.Tables.Count > 0 Then
                    ' Only the first table of the workbook is used; when there is none, the
                    ' preview and Exceldt stay as they were.
                    Dt = dsExcel.Tables(0)
                    ' Kept so the next forward pass can pre-fill clients from what the user typed
                    ' into this sheet.
                    Exceldt = Dt
                    For Each Row As DataRow In Dt.Rows
                        Dim NewRow As DataRow
                        NewRow = dtTemporal.NewRow()
                        NewRow.Item("FileExcel") = FileExcel
                        NewRow.Item("Rfc") = Row.Item("ReceptorRFC")
                        Dim id As Integer
                        ' If this cell comes back as DBNull, the conversion throws and the whole
                        ' read is aborted.
                        id = CType(Row.Item("IdCliente"), Integer)
                        Dim cliente As Client = New Client()
                        Dim ClienteInfo As CLS_ClientInfo
                        ' One client lookup per sheet row; its NombreComercial is used only for
                        ' the preview.
                        ClienteInfo = cliente.GetClient(id)
                        NewRow.Item("Name") = ClienteInfo.NombreComercial
                        NewRow.Item("Iva") = Row.Item("Iva")
                        NewRow.Item("Total") = Row.Item("TotalAPagar")
                        ' Folio shows the sheet's Id, which starts as the autoincrement number
                        ' unless the user changed it in the sheet.
                        NewRow.Item("Folio") = Row.Item("Id")
                        dtTemporal.Rows.Add(NewRow)
                    Next

                    PreviewGridControl.DataSource = dtTemporal
                End If
            End If
        Catch ex As Exception
            Throw New Exception("ReadFileData : " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the file from disk again rather than using the preview, because the preview keeps only
    ''' a summary and the save needs every column. Rows are saved one at a time. If one throws, Save
    ''' has already been called for the rows before it, and the rest are skipped.
    ''' </summary>
    Private Function SaveDataToPrefacturaMinetra(FileExcel As String) As Integer
        Dim Dt As System.Data.DataTable
        Try


            Dim dsExcel As DataSet
            dsExcel = CLS_Excel.GetExcelData(FileExcel & ".xls")
            If dsExcel IsNot Nothing Then
                If dsExcel.Tables.Count > 0 Then
                    Dt = dsExcel.Tables(0)
                    For Each Row As DataRow In Dt.Rows
                        Dim Operacion As CLS_OperacionInfo
                        Operacion = GetOperacionInfoFromRow(Row)

                        Dim serieBal = New CLS_SerieBAL()
                        Dim SerieInfo As CLS_SerieInfo
                        ' The series is looked up by each row's own Serie cell, so a row edited to
                        ' a different series saves under that one.
                        SerieInfo = serieBal.GetSeriesBySerie(CType(Row("Serie"), String))

                        Dim Operacion_BAL As New CLS_OperacionBAL

                        Operacion_BAL.Save(SerieInfo, Operacion)

                    Next

                End If
            End If
        Catch ex As Exception
            Throw New Exception("SaveDataToPrefacturaMinetra : " & ex.Message, ex)
        End Try
    End Function

    Private Function GetOperacionInfoFromRow(Row As DataRow) As CLS_OperacionInfo
        Try


            Dim oRow As CLS_OperacionInfo = New CLS_OperacionInfo()

            ' The invoice date is the moment of saving, not any value in the sheet.
            oRow.FechaFactura = DateTime.Now()
            ' If a cell comes back as DBNull, these CType conversions throw; only MetodoDePago and
            ' NumCtaPago below tolerate blank cells.
            oRow.CondicionesPago = CType(Row("CondicionesDePago"), String)
            oRow.FormaPago = CType(Row("FormadePago"), String)
            ' DBNull.ToString gives an empty string, so a blank cell falls back to "NO
            ' IDENTIFICADO".
            oRow.MetodoPago = IIf(Row("MetodoDePago").ToString <> String.Empty, Row("MetodoDePago").ToString, "NO IDENTIFICADO")
            oRow.NumCtaPago = IIf(Row("NumCtaPago").ToString <> String.Empty, Row("NumCtaPago").ToString, "")
            oRow.MotivoDescuento = ""
            oRow.Moneda = CType(Row("Moneda"), String)
            oRow.Paridad = CType(Row("TipoDeCambio"), Decimal)
            oRow.NumeroOrden = ""
            oRow.NumeroControl = ""
            oRow.NumeroRemision = ""

            Dim cliente As Client = New Client()
            Dim clienteInfo As CLS_ClientInfo = New CLS_ClientInfo()

            ' The receiver's names, RFC, address and email come from the client record, not from
            ' the sheet; only IdCliente is taken from the row.
            clienteInfo = cliente.GetClient(Row.Item("IdCliente"))
            oRow.Receptor.RazonSocial = clienteInfo.RazonSocial
            oRow.Receptor.NombreComercial = clienteInfo.NombreComercial
            oRow.Receptor.Rfc = clienteInfo.RFC

            oRow.Receptor.DomicilioFical.Calle = clienteInfo.Calle
            oRow.Receptor.DomicilioFical.noExterior = clienteInfo.NoExterior
            oRow.Receptor.DomicilioFical.noInterior = clienteInfo.NoInterior
            oRow.Receptor.DomicilioFical.Referencia = clienteInfo.Referencia
            oRow.Receptor.DomicilioFical.Colonia = clienteInfo.Colonia
            oRow.Receptor.DomicilioFical.Localidad = clienteInfo.Localidad
            oRow.Receptor.DomicilioFical.Municipio = clienteInfo.Municipio
            oRow.Receptor.DomicilioFical.Estado = clienteInfo.Estado
            oRow.Receptor.DomicilioFical.Pais = clienteInfo.Pais
            oRow.Receptor.DomicilioFical.CodigoPostal = clienteInfo.CodigoPostal
            oRow.Receptor.Email = clienteInfo.Email

            Dim SucursalBal = New CLS_SucursalBAL()
            ' The branch is resolved again from the row's Sucursal id, so a value edited in the
            ' sheet takes effect here.
            oRow.Sucursal = SucursalBal.GetSucursal(CType(Row("Sucursal"), Integer))

            Dim dato As String = Exceldt.Columns(0).ColumnName

            oRow.Subtotal = CType(Row("Subtotal"), Decimal)
            oRow.DescuentoImporte = CType(Row("Descuento"), Decimal)
            oRow.TasaIva = CType(Row("Iva"), Decimal)
            oRow.TotalIva = CType(Row("IvaCalvulado"), Decimal)
            oRow.TotalImporte = CType(Row("TotalAPagar"), Decimal)


            Dim oDetail As CLS_OperacionDetalleInfo


            oDetail = New CLS_OperacionDetalleInfo()
            oDetail.Cantidad = CType(Row("Cantidad"), Decimal)
            oDetail.Unidades = CType(Row("Unidad"), String)
            ' NoIndentificacion is an integer column, turned into text for the detail.
            oDetail.Identificacion = CType(Row("NoIndentificacion"), String)
            oDetail.ValorUnitario = CType(Row("ValorUnitario"), Decimal)
            oDetail.Descripcion = CType(Row("Descripcion"), String)
            oDetail.Importe = CType(Row("Importe"), Decimal)
            ' A row with Cantidad of 0 or less still produces the operation, just without a detail
            ' line; the detail conversions above run either way.
            If (oDetail.Cantidad > 0) Then
                oRow.Detalle.Add(oDetail)
            End If

            Return oRow
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Fills the three lookups and the client grid. Each loader's value member decides what
    ''' GetPrincipalDatatable later uses as column defaults.
    ''' </summary>
    Private Sub LoadData()
        LoadSeries()
        LoadSucursales()
        LoadClientes()
        LoadMoneda()
    End Sub

    Private Sub LoadSeries()
        Dim SerieBal As CLS_SerieBAL = New CLS_SerieBAL With {
            .ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        }
        Dim SerieCollection As New List(Of CLS_SerieInfo)

        SerieCollection = SerieBal.GetSeries()

        SerieLookUpEdit.Properties.DataSource = SerieCollection
        SerieLookUpEdit.Properties.DisplayMember = "Serie"
        SerieLookUpEdit.Properties.ValueMember = "Serie"

        SerieLookUpEdit.Properties.BestFit()
    End Sub

    Private Sub LoadClientes()
        Dim clientbal As New Client
        Dim dt As New DataTable
        dt = clientbal.GetSimpleHelpTable

        ' Adds an integer column defaulting to 0 to every client row before the table is bound to
        ' the grid.
        Dim dc As New DataColumn("Cheked", GetType(Integer))
        dc.DefaultValue = 0
        dt.Columns.Add(dc)
        ClientesGridControl.DataSource = dt
        ClientesGridView.BestFitColumns()
    End Sub

    Private Sub LoadSucursales()
        Dim SucursalBal As CLS_SucursalBAL = New CLS_SucursalBAL()
        Dim SucursalesCollection As New List(Of CLS_SurcursalInfo)

        SucursalesCollection = SucursalBal.GetSucursales()

        SucursalLookUpEdit.Properties.DataSource = SucursalesCollection
        SucursalLookUpEdit.Properties.DisplayMember = "Nombre"
        SucursalLookUpEdit.Properties.ValueMember = "Id"


        SucursalLookUpEdit.Properties.BestFit()
    End Sub

    Private Sub LoadMoneda()
        Dim dts As DataTable = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_Currency.GetSimpleHelpTable()

        TipoCambioLookUpEdit.Properties.DataSource = dts
        ' Columns are picked by position: the second column is shown and the third becomes
        ' EditValue. GetOperacionInfoFromRow later converts that value to Decimal as the parity,
        ' so it must hold a number.
        TipoCambioLookUpEdit.Properties.DisplayMember = dts.Columns(1).ColumnName
        TipoCambioLookUpEdit.Properties.ValueMember = dts.Columns(2).ColumnName
        TipoCambioLookUpEdit.Properties.BestFit()
    End Sub

#End Region


End Class
