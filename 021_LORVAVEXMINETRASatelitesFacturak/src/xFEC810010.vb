' Builds a spreadsheet of pre-invoice rows for the clients checked in a grid and opens it for
' editing in an external process. After editing, it reads the sheet back into a preview grid and,
' on commit, saves each sheet row as an operation through the business layer. Load fills the
' series, branch, client and currency catalogs and attaches the check-mark helper to the client
' grid. Step one's forward validation writes the sheet and waits for the editing to end, then
' CrateTableTmp and ReadFileData rebuild the preview and keep the sheet rows in Exceldt. Step
' two's commit re-reads the same file by name and saves its rows. Exceldt outlives each pass, so
' going back to step one and forward again brings earlier edits back for clients that are still
' checked.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasLib
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL


Public Class xFEC810010

    ''' <summary>
    ''' Bound to ClientesGridView in Load, after LoadData has set the grid's data source. Its
    ''' SelectedCount and GetSelectedRow decide both the validation and which rows the sheet gets.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Preview table, replaced on every CrateTableTmp call and filled and bound by ReadFileData.
    ''' </summary>
    Dim dtTemporal As DataTable
    ''' <summary>
    ''' First sheet of the last file read back, Nothing until the first read.
    ''' ConvertInformation2ExcelDocument looks rows up here by IdCliente to carry values over.
    ''' </summary>
    Dim Exceldt As DataTable



    ''' <summary>
    ''' Any exception from a catalog load skips the remaining loads, the creation of the selection
    ''' helper and the caption, and is only shown as a message.
    ''' </summary>
    Private Sub xFEC810010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadData()
            TempGridCheckMarksSelection = New GridCheckMarksSelection(ClientesGridView)
            FormNameBarStaticItem.Caption = Me.Name
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    ''' <summary>
    ''' Checks run only when moving forward, so going back is never blocked. Each failed check
    ''' throws, so the user sees one message at a time and the catch sets Valid to False.
    ''' </summary>
    Private Sub Paso1WizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso1WizardPage.PageValidating
        Try
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                If SerieLookUpEdit.EditValue Is Nothing Or SerieLookUpEdit.Text = String.Empty Then
                    Throw New Exception("Seleccione una serie...")
                End If

                If SucursalLookUpEdit.Text = String.Empty OrElse SucursalLookUpEdit.EditValue Is Nothing Then
                    Throw New Exception("Seleccione una sucursal...")
                End If

                If TipoCambioLookUpEdit.EditValue Is Nothing OrElse TipoCambioLookUpEdit.Text = String.Empty Then
                    Throw New Exception("Seleccione un tipo de cambio...")
                End If

                ' At least one client must be checked, because each checked client becomes one
                ' sheet row.
                If TempGridCheckMarksSelection.SelectedCount <= 0 Then
                    Throw New Exception("Debe seleccionar por lo menos un cliente para continuar...")
                End If

                ' The page advances only once the editing session has ended. Read-back errors
                ' are thrown on from CrateTableTmp and ReadFileData, so they keep the wizard on
                ' this page.
                e.Valid = ConvertInformation2ExcelDocument()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Oblogatorio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Valid = False
        End Try
    End Sub

    ''' <summary>
    ''' The grid's data source is dtTemporal from ReadFileData. When it is Nothing or has no rows,
    ''' nothing is saved and no message appears.
    ''' </summary>
    Private Sub Paso2WizardPage_PageCommit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Paso2WizardPage.PageCommit
        Try
            Dim dt As DataTable = PreviewGridControl.DataSource
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Every preview row holds the same base file name without extension.
                ' SaveDataToPrefacturaMinetra adds ".xls" itself.
                Dim ExcelFileName As String = dt.Rows(0).Item("FileExcel").ToString()
                ' Saves the rows of the sheet re-read from disk, not the grid rows. Errors are
                ' thrown on, so the success message below is skipped after a failure.
                SaveDataToPrefacturaMinetra(ExcelFileName)
                MessageBox.Show("Informacion se guardo de forma correcta.", "Presione el botón para continuar", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            ' The message keeps the chain of prefixes added by the inner methods, e.g.
            ' "SaveDataToPrefacturaMinetra : ..." followed by the underlying error.
            MessageBox.Show("bbtnGuardar_ItemClick : " & ex.Message)
        End Try
    End Sub


#Region "Converting Information 2 Excel Document"

    ''' <summary>
    ''' Returns False on any error, after showing it. This also covers read-back errors that
    ''' CrateTableTmp wraps and throws on.
    ''' </summary>
    Private Function ConvertInformation2ExcelDocument() As Boolean
        Dim dt As DataTable = New DataTable
        Try
            dt = GetPrincipalDatatable()
            ' Rows are built in selection order. The auto-increment Id therefore numbers them 1,
            ' 2, 3..., and ReadFileData later shows that number as Folio.
            For ListIdx = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                ' The checked row comes from the client help table, whose columns "id" and "RFC"
                ' seed the new row.
                Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(ListIdx), DataRowView).Item("id")
                Dim RFC As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(ListIdx), DataRowView).Item("RFC")
                ' NewRow already assigns the next Id and applies the column defaults for Serie,
                ' Sucursal, Moneda and TipoDeCambio.
                Dim newRow As DataRow = dt.NewRow()
                newRow("IdCliente") = id
                newRow("ReceptorRFC") = RFC

                If Not Exceldt Is Nothing AndAlso Exceldt.Rows.Count > 0 Then
                    ' The filter is built from an integer, so it needs no quoting. When several
                    ' sheet rows share the client, only the first is used.
                    Dim selrow As DataRow() = Exceldt.Select(String.Format("IdCliente = {0}", id))
                    If Not selrow Is Nothing AndAlso selrow.Length > 0 Then
                        newRow = VerifyDtInformation(newRow, selrow(0))
                    End If
                End If

                dt.Rows.Add(newRow)
            Next

            Dim ExcelFile As String = "FtoImportacion"
            Dim FileToSave As String = String.Format("{0}\{1}", Environment.CurrentDirectory, ExcelFile)

            ' Writes the sheet into the current directory. The process below starts the bare file
            ' name, so it resolves against that same directory.
            CLS_Excel.Save2ExcelFile(dt, Environment.CurrentDirectory, ExcelFile)

            Using new_prog As System.Diagnostics.Process = New System.Diagnostics.Process()

                ' The document file itself is started, not a named program.
                new_prog.StartInfo.FileName = ExcelFile + ".xls"
                new_prog.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                ' Blocks the UI thread until the process that opened the file exits. When no new
                ' process was started (the file went to one already running), the user confirms
                ' instead that the editing is done. The sheet is read back only after that.
                If new_prog.Start() Then
                    new_prog.WaitForExit()
                Else
                    MessageBox.Show("Presione Aceptar cuando haya guardado y cerrado el archivo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using
            ' Reads the edited file back, replacing the preview and Exceldt.
            CrateTableTmp(ExcelFile)
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Column order is a contract: VerifyDtInformation copies by position 0 to 21 (Id, Serie,
    ''' Sucursal, FormadePago, CondicionesDePago, MetodoDePago, NumCtaPago, IdCliente, ReceptorRFC,
    ''' Moneda, TipoDeCambio, Subtotal, Descuento, Iva, IvaCalvulado, TotalAPagar, Cantidad, Unidad,
    ''' NoIndentificacion, Descripcion, ValorUnitario, Importe). ReadFileData and
    ''' GetOperacionInfoFromRow read the columns back by these names.
    ''' </summary>
    Private Function GetPrincipalDatatable() As DataTable

        Dim dt As DataTable = New DataTable("ImportacionDePrefacturas")
        Dim IdColumn As DataColumn

        IdColumn = New DataColumn("Id", GetType(Int32))

        ' Seed 1 and step 1 make the first client row 1 and the third row 3 in each new table.
        IdColumn.AutoIncrement = True
        IdColumn.AutoIncrementSeed = 1
        IdColumn.AutoIncrementStep = 1

        dt.Columns.Add(IdColumn)

        Dim Serie As String = CType(SerieLookUpEdit.EditValue, String)
        Dim dcSerie = New DataColumn("Serie", GetType(String))
        ' Default values stamp the current step-one choices into every new row, unless
        ' VerifyDtInformation overwrites them.
        dcSerie.DefaultValue = Serie
        dt.Columns.Add(dcSerie)

        Dim dcSucursal As DataColumn = New DataColumn("Sucursal", GetType(Int32))
        ' The branch lookup's value member is "Id", so this is the branch Id, which
        ' GetOperacionInfoFromRow passes to GetSucursal.
        dcSucursal.DefaultValue = SucursalLookUpEdit.EditValue
        dt.Columns.Add(dcSucursal)

        'Operacion
        Dim FormadePago As DataColumn = New DataColumn("FormadePago", GetType(String))
        dt.Columns.Add(FormadePago)
        Dim CondicionesDePago As DataColumn = New DataColumn("CondicionesDePago", GetType(String))
        dt.Columns.Add(CondicionesDePago)
        Dim MetodoDePago As DataColumn = New DataColumn("MetodoDePago", GetType(String))
        dt.Columns.Add(MetodoDePago)
        Dim NumCtaPago As DataColumn = New DataColumn("NumCtaPago", GetType(Int32))
        dt.Columns.Add(NumCtaPago)

        'Receptor
        Dim IdCliente As DataColumn = New DataColumn("IdCliente", GetType(Int32))
        dt.Columns.Add(IdCliente)
        Dim ReceptorRFC As DataColumn = New DataColumn("ReceptorRFC", GetType(String))
        dt.Columns.Add(ReceptorRFC)

        Dim eMoneda As DataColumn
        ' Moneda receives the currency's display text and TipoDeCambio its value member, from the
        ' third column of the currency table.
        Dim MdeCambio As String = TipoCambioLookUpEdit.Text
        eMoneda = New DataColumn("Moneda", GetType(String))
        eMoneda.DefaultValue = MdeCambio
        dt.Columns.Add(eMoneda)

        Dim DeCambio As DataColumn

        Dim CurrencyValue As Object = TipoCambioLookUpEdit.EditValue
        DeCambio = New DataColumn("TipoDeCambio", GetType(Object))
        DeCambio.DefaultValue = CurrencyValue
        dt.Columns.Add(DeCambio)


        ' Typed Object so that whatever the editor enters in the amount cells is written and read
        ' back without conversion.
        Dim Subtotal As DataColumn = New DataColumn("Subtotal", GetType(Object))
        dt.Columns.Add(Subtotal)
        Dim Descuento As DataColumn = New DataColumn("Descuento", GetType(Object))
        dt.Columns.Add(Descuento)
        Dim Iva As DataColumn = New DataColumn("Iva", GetType(Object))
        dt.Columns.Add(Iva)
        Dim IvaCalvulado As DataColumn = New DataColumn("IvaCalvulado", GetType(Object))
        dt.Columns.Add(IvaCalvulado)
        Dim TotalAPagar As DataColumn = New DataColumn("TotalAPagar", GetType(Object))
        dt.Columns.Add(TotalAPagar)

        'Detalle
        Dim Cantidad As DataColumn = New DataColumn("Cantidad", GetType(Int32))
        dt.Columns.Add(Cantidad)
        Dim Unidad As DataColumn = New DataColumn("Unidad", GetType(String))
        dt.Columns.Add(Unidad)
        Dim NoIndentificacion As DataColumn = New DataColumn("NoIndentificacion", GetType(Int32))
        dt.Columns.Add(NoIndentificacion)
        Dim Descripcion As DataColumn = New DataColumn("Descripcion", GetType(String))
        dt.Columns.Add(Descripcion)
        Dim ValorUnitario As DataColumn = New DataColumn("ValorUnitario", GetType(Object))
        dt.Columns.Add(ValorUnitario)
        Dim Importe As DataColumn = New DataColumn("Importe", GetType(Object))
        dt.Columns.Add(Importe)

        Return dt
    End Function

    ''' <summary>
    ''' Copies ordinals 1 through 21 by position, so ordinal 0 keeps the row's new auto-increment
    ''' Id. This assumes the sheet read back keeps the column order of GetPrincipalDatatable.
    ''' Inserting or moving a column there shifts which values are carried over, and it also carries
    ''' over the earlier Serie, Sucursal and currency values.
    ''' </summary>
    Private Function VerifyDtInformation(ByVal newRow As DataRow, ByVal FullRow As DataRow) As DataRow
        newRow(1) = FullRow(1)
        newRow(2) = FullRow(2)
        newRow(3) = FullRow(3)
        newRow(4) = FullRow(4)
        newRow(5) = FullRow(5)
        newRow(6) = FullRow(6)
        newRow(7) = FullRow(7)
        newRow(8) = FullRow(8)
        newRow(9) = FullRow(9)
        newRow(10) = FullRow(10)
        newRow(11) = FullRow(11)
        newRow(12) = FullRow(12)
        newRow(13) = FullRow(13)
        newRow(14) = FullRow(14)
        newRow(15) = FullRow(15)
        newRow(16) = FullRow(16)
        newRow(17) = FullRow(17)
        newRow(18) = FullRow(18)
        newRow(19) = FullRow(19)
        newRow(20) = FullRow(20)
        newRow(21) = FullRow(21)
        Return newRow
    End Function

#End Region

#Region "Load Excel file and show"

    ''' <summary>
    ''' A fresh table on each call keeps a repeated pass from appending to the old preview. NUM_DOC
    ''' auto-increments from the default seed 0.
    ''' </summary>
    Private Sub CrateTableTmp(ByVal ExcelFileName As String)
        Try
            Dim dt As DataTable
            Dim dc As DataColumn

            dt = New DataTable("FILES")

            dc = New DataColumn("NUM_DOC", GetType(Int32))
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

            ' Holds the sheet row's Id, so Folio matches the 1-based row numbering from
            ' GetPrincipalDatatable.
            dc = New DataColumn("Folio", GetType(Double))
            dt.Columns.Add(dc)

            dtTemporal = dt

            ReadFileData(ExcelFileName)

        Catch ex As Exception
            ' Keeps the original exception as the inner one and prefixes the method name to the
            ' message.
            Throw New Exception("CrateTableTmp : " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first sheet of the file and makes it the new Exceldt. Each sheet row gets one
    ''' preview row, and each preview row needs a separate client lookup by IdCliente for the name.
    ''' </summary>
    Private Sub ReadFileData(ByVal FileExcel As String)
        Dim ds As DataSet
        Dim dt As DataTable
        Dim newRow As DataRow
        Dim Cust As CLS_ClientInfo
        Try
            ds = CLS_Excel.GetExcelData(FileExcel + ".xls")

            ' When the file yields no tables, Exceldt stays as it was and the grid keeps its
            ' previous data source.
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                Exceldt = dt
                For Each dr As DataRow In dt.Rows
                    newRow = dtTemporal.NewRow()
                    newRow.Item("FileExcel") = FileExcel
                    newRow("Rfc") = dr("ReceptorRFC")
                    ' A blank or non-numeric IdCliente cell makes this conversion throw. The error
                    ' is wrapped, and the wizard stays on step one.
                    Dim ClientId As Integer = CType(dr("IdCliente"), Integer)
                    Cust = New Client().GetClient(ClientId)
                    newRow("Name") = Cust.NombreComercial
                    newRow("Iva") = dr("Iva")
                    newRow("Total") = dr("TotalAPagar")
                    newRow("Folio") = dr("Id")
                    dtTemporal.Rows.Add(newRow)
                Next
                ' Bound only after all rows are added, so the grid shows the complete sheet at
                ' once.
                PreviewGridControl.DataSource = dtTemporal
            End If
        Catch ex As Exception
            Throw New Exception("ReadFileData : " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the file instead of using Exceldt, so the saved rows are whatever the file holds at
    ''' commit time. Each row is saved with the series looked up from its own Serie cell, and the
    ''' first failing row stops the loop.
    ''' </summary>
    Private Function SaveDataToPrefacturaMinetra(ByVal FileExcel As String) As Int32
        Dim ds As DataSet
        Dim dt As DataTable
        Try
            ds = CLS_Excel.GetExcelData(FileExcel + ".xls")

            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                For Each dr As DataRow In dt.Rows
                    Dim operacion As CLS_OperacionInfo = GetOperacionInfoFromRow(dr)
                    Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(dr("Serie"))
                    Dim OperacionBal As CLS_OperacionBAL = New CLS_OperacionBAL()
                    OperacionBal.Save(serieInfo, operacion)
                Next
            End If
        Catch ex As Exception
            Throw New Exception("SaveDataToPrefacturaMinetra : " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one sheet row onto an operation dated now. Receptor data comes from the stored client
    ''' record for IdCliente, not from the sheet's ReceptorRFC cell.
    ''' </summary>
    Private Function GetOperacionInfoFromRow(ByVal Row As DataRow) As CLS_OperacionInfo
        Try
            Dim newOperation As CLS_OperacionInfo = New Global.LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo()
            newOperation.FechaFactura = System.DateTime.Now

            'Operación
            newOperation.CondicionesPago = Row.Item("CondicionesDePago") ' Texto(40)
            newOperation.FormaPago = Row.Item("FormadePago") ' Texto(40)
            ' A blank cell becomes "NO IDENTIFICADO". For example, an empty MetodoDePago is saved
            ' with that text, while a filled one is kept as typed.
            newOperation.MetodoPago = IIf((Row.Item("MetodoDePago").ToString() <> String.Empty), Row.Item("MetodoDePago").ToString(), "NO IDENTIFICADO") ' Texto(40)
            ' Blank stays blank, and any other value is stored as its text.
            newOperation.NumCtaPago = IIf((Row.Item("NumCtaPago").ToString() <> String.Empty), Row.Item("NumCtaPago").ToString(), "") ' Texto(40)
            newOperation.MotivoDescuento = "" ' Texto(40)
            newOperation.Moneda = Row.Item("Moneda")  ' Texto(20)
            newOperation.Paridad = Row.Item("TipoDeCambio") ' Texto(20)

            newOperation.NumeroOrden = "" '   Texto(40)
            newOperation.NumeroControl = "" '  Texto(40)
            newOperation.NumeroRemision = "" '   Texto(40)


            'Receptor
            Dim cClient As Client = New Client()
            Dim ClientInfo As CLS_ClientInfo = New CLS_ClientInfo()

            ' The lookup uses the sheet's IdCliente. Editing IdCliente in the sheet therefore
            ' changes the whole receptor block below.
            ClientInfo = cClient.GetClient(Row("IdCliente"))

            newOperation.Receptor.RazonSocial = ClientInfo.RazonSocial '   Texto(200)
            newOperation.Receptor.NombreComercial = ClientInfo.NombreComercial  'Texto(60)
            newOperation.Receptor.Rfc = ClientInfo.RFC  ' Texto(Max13) 
            newOperation.Receptor.DomicilioFical.Calle = ClientInfo.Calle  'Texto(MAX55)
            newOperation.Receptor.DomicilioFical.noExterior = ClientInfo.NoExterior  '  Texto(20)
            newOperation.Receptor.DomicilioFical.noInterior = ClientInfo.NoInterior  '  Texto(20)
            newOperation.Receptor.DomicilioFical.Referencia = ClientInfo.Referencia  '         Texto(40)
            newOperation.Receptor.DomicilioFical.Colonia = ClientInfo.Colonia  '  Texto(40)
            newOperation.Receptor.DomicilioFical.Localidad = ClientInfo.Localidad   ' Texto((40)
            newOperation.Receptor.DomicilioFical.Municipio = ClientInfo.Municipio 'Texto(40)
            newOperation.Receptor.DomicilioFical.Estado = ClientInfo.Estado '          Texto(40)
            newOperation.Receptor.DomicilioFical.Pais = ClientInfo.Pais  '  Texto((40)
            newOperation.Receptor.DomicilioFical.CodigoPostal = ClientInfo.CodigoPostal  '         Texto(10)
            newOperation.Receptor.Email = ClientInfo.Email


            Dim Surcursal As CLS_SucursalBAL = New CLS_SucursalBAL()
            ' The Sucursal cell holds the branch Id written by GetPrincipalDatatable or edited in
            ' the sheet.
            newOperation.Sucursal = Surcursal.GetSucursal(Row.Item("Sucursal"))


            Dim CloumnName As String = Exceldt.Columns(0).ColumnName

            newOperation.Subtotal = Row("Subtotal")
            newOperation.DescuentoImporte = Row("Descuento")
            newOperation.TasaIva = Row("Iva")
            newOperation.TotalIva = Row("IvaCalvulado")
            newOperation.TotalImporte = Row("TotalAPagar")


            Dim OpeartionDetail As CLS_OperacionDetalleInfo = New CLS_OperacionDetalleInfo()
            OpeartionDetail.Cantidad = Row("Cantidad")
            OpeartionDetail.Unidades = Row("Unidad")
            OpeartionDetail.Identificacion = Row("NoIndentificacion")
            OpeartionDetail.ValorUnitario = Row("ValorUnitario")
            OpeartionDetail.Descripcion = Row("Descripcion")
            OpeartionDetail.Importe = Row("Importe")

            ' A row with Cantidad 0 produces an operation with no detail lines. A row with
            ' Cantidad 2 produces one detail line.
            If OpeartionDetail.Cantidad > 0 Then
                newOperation.Detalle.Add(OpeartionDetail)
            End If

            Return newOperation
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "Load Catalogs"

    ''' <summary>
    ''' Catalogs load in this order, and an exception stops the rest; Load catches it.
    ''' </summary>
    Private Sub LoadData()
        LoadSeries()
        LoadSucursales()
        LoadClientes()
        LoadMoneda()
    End Sub

    Private Sub LoadSeries()
        Dim serieBAL As CLS_SerieBAL = New CLS_SerieBAL()
        ' Only the series lookup gets its connection string set here.
        serieBAL.ConnectionString = CONFIG.SystemConnectionString

        Dim series As New List(Of CLS_SerieInfo)
        series = serieBAL.GetSeries()
        SerieLookUpEdit.Properties.DataSource = series

        SerieLookUpEdit.Properties.DisplayMember = "Serie"
        ' The series text is both the shown and the stored value, so GetPrincipalDatatable reads
        ' EditValue back as a String.
        SerieLookUpEdit.Properties.ValueMember = "Serie"

        SerieLookUpEdit.Properties.BestFit()
    End Sub

    Private Sub LoadClientes()
        Dim ClientBal As Client = New Client()
        Dim dt As DataTable = New DataTable

        dt = ClientBal.GetSimpleHelpTable()
        ' Every client row starts with 0 in the added "Cheked" column.
        Dim dcCheked = New DataColumn("Cheked", GetType(Int32))
        dcCheked.DefaultValue = 0
        dt.Columns.Add(dcCheked)

        ClientesGridControl.DataSource = dt
        ClientesGridView.BestFitColumns()
    End Sub

    Private Sub LoadSucursales()
        Dim sucursalBAL As CLS_SucursalBAL = New CLS_SucursalBAL()
        Dim Sucursales As New List(Of CLS_SurcursalInfo)
        Sucursales = sucursalBAL.GetSucursales()
        SucursalLookUpEdit.Properties.DataSource = Sucursales

        SucursalLookUpEdit.Properties.DisplayMember = "Nombre"
        ' EditValue is the branch Id, not its name.
        SucursalLookUpEdit.Properties.ValueMember = "Id"

        SucursalLookUpEdit.Properties.BestFit()
    End Sub

    Private Sub LoadMoneda()
        Dim dt As DataTable = CLS_Currency.GetSimpleHelpTable()
        TipoCambioLookUpEdit.Properties.DataSource = dt
        ' The currency table must have at least three columns: the second is shown, and the third
        ' is the value written to TipoDeCambio.
        TipoCambioLookUpEdit.Properties.DisplayMember = dt.Columns(1).ColumnName
        TipoCambioLookUpEdit.Properties.ValueMember = dt.Columns(2).ColumnName
        TipoCambioLookUpEdit.Properties.BestFit()
    End Sub


#End Region

End Class
