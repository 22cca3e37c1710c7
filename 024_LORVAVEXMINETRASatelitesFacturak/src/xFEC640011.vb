' Imports rows from a chosen .xls file into an in-memory table shown in the grid, then on save
' re-reads each listed file and stores every spreadsheet row as an operation. On load the table is
' built first and then bound to the grid, and the grid layout is restored; the layout is saved
' again on close. Import copies five fixed columns per spreadsheet row and skips a path already
' present. Save runs once per distinct path, mapping each spreadsheet row by fixed column
' positions into a CLS_OperacionInfo and saving it under serie 1.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports MinetraCore
Imports MinetraLogic
Public Class xFEC640011
    ''' <summary>
    ''' Grid data source, one row per imported spreadsheet row, each tagged with its file path so
    ''' repeat imports can be detected and saves grouped by file.
    ''' </summary>
    Private dtFILES As DataTable
    Private mOPERACIONES As List(Of CLS_OperacionInfo)
    Private dtOPERACIONES As DataTable

    Private Sub xFEC640011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The table must exist before InitData binds it; otherwise the grid gets Nothing and
            ' later Select calls on dtFILES fail.
            Me.CrateTableTmp()
            Me.InitData()

            Call MOD_General.RestoreDevexpressLayout(Me, Me.GridView1)
        Catch ex As Exception
            MessageBox.Show($"xFEC640011_Load : {ex.Message}")
        End Try
    End Sub

    Private Sub xFEC640011_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Call MOD_General.SaveDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub bbtnImportar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportar.ItemClick
        Me.ImportFilePrefactura()
    End Sub

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
        Try
            Dim dtItems As DataTable = CType(Me.GridControl1.DataSource, DataTable)
            If dtItems IsNot Nothing AndAlso dtItems.Rows.Count > 0 Then
                ' Each file named in the grid is re-read and saved once.
                For Each FileRow As DataRow In dtItems.DefaultView.ToTable(True, "FileExcel").Rows
                    ' Values saved come from re-reading the file, not from the grid rows. An
                    ' exception stops the loop, leaving earlier files saved and skipping the
                    ' success message.
                    Me.SaveDataToPrefacturaMinetra(FileRow("FileExcel").ToString)
                Next
                MessageBox.Show("Informacion se guardo de forma correcta.", "Presione el botón para continuar", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MessageBox.Show("bbtnGuardar_ItemClick : " & ex.Message)
        End Try
    End Sub

    Private Sub bbtnSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub InitData()
        Try
            Me.GridControl1.DataSource = Me.dtFILES
        Catch ex As Exception
            MessageBox.Show("InitData : " & ex.Message)
        End Try
    End Sub

    Private Sub ImportFilePrefactura()
        Try
            Dim ofd As New OpenFileDialog()
            ' With Multiselect off, FileNames holds at most one path, so the loop below runs once.
            ofd.Filter = "*.xls|*.xls"
            ofd.Multiselect = False
            If ofd.ShowDialog = DialogResult.OK Then
                Dim filter As String
                Dim rows As DataRow()
                For Each FileExcel In ofd.FileNames
                    ' Doubling single quotes keeps a path containing a quote from breaking the
                    ' Select expression.
                    filter = String.Format("{0}='{1}'", "FileExcel", FileExcel.Replace("'", "''"))
                    rows = Me.dtFILES.Select(filter)
                    ' A path already in the table is ignored without notice, so importing the same
                    ' file twice adds no duplicate rows.
                    If rows IsNot Nothing AndAlso rows.Length = 0 Then
                        Me.ReadFileData(FileExcel)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("ImportFilePrefactura : " & ex.Message)
        End Try
    End Sub

    Private Sub ReadFileData(FileExcel As String)
        Try
            ' Only the first table of the returned DataSet is read.
            Dim dsExcel As DataSet = CLS_Excel.GetExcelData(FileExcel)
            If dsExcel IsNot Nothing AndAlso dsExcel.Tables.Count > 0 Then
                Dim dtSource As DataTable = dsExcel.Tables(0)
                Dim RowSource As DataRow
                Dim NewRow As DataRow

                For Each RowSource In dtSource.Rows
                    NewRow = Me.dtFILES.NewRow
                    NewRow("FileExcel") = FileExcel
                    ' Column 48 gives Rfc, 34 Name, 32 Iva, 23 Total and 21 Folio;
                    ' GetOperacionInfoFromRow reads the same positions, so the grid previews what
                    ' will be saved.
                    NewRow("Rfc") = RowSource(48)
                    NewRow("Name") = RowSource(34)
                    NewRow("Iva") = RowSource(32)
                    NewRow("Total") = RowSource(23)
                    NewRow("Folio") = RowSource(21)
                    Me.dtFILES.Rows.Add(NewRow)
                Next
            End If
        Catch ex As Exception
            ' On failure, every row tagged with this path is removed. Because a path already
            ' present is never re-read, these are only the rows added by this attempt, so no
            ' partial file stays in the grid.
            For Each Added As DataRow In Me.dtFILES.Select(String.Format("{0}='{1}'", "FileExcel", FileExcel.Replace("'", "''")))
                Me.dtFILES.Rows.Remove(Added)
            Next
            MessageBox.Show("ReadFileData : " & ex.Message)
        End Try
    End Sub

    Private Sub CrateTableTmp()
        Try
            Dim tbl As New DataTable("FILEs")
            ' AutoIncrement numbers rows 0, 1, 2… in insertion order; numbers freed by removed
            ' rows are not reused.
            Dim NUM_DOC As New DataColumn("NUM_DOC", GetType(Integer)) With {.AutoIncrement = True}
            tbl.Columns.Add(NUM_DOC)
            Dim FileExcel As New DataColumn("FileExcel", GetType(String))
            tbl.Columns.Add(FileExcel)
            Dim col As New DataColumn("Rfc", GetType(String))
            tbl.Columns.Add(col)
            col = New DataColumn("Name", GetType(String))
            tbl.Columns.Add(col)
            ' Iva and Total are numeric too, so non-numeric text in columns 32 or 23 also triggers
            ' the rollback in ReadFileData.
            col = New DataColumn("Iva", GetType(Double))
            tbl.Columns.Add(col)
            col = New DataColumn("Total", GetType(Double))
            tbl.Columns.Add(col)
            ' Folio is numeric. A non-numeric value in column 21 throws when it is assigned, and
            ' rows already added from that file are then removed.
            col = New DataColumn("Folio", GetType(Double))
            tbl.Columns.Add(col)
            Me.dtFILES = tbl
        Catch ex As Exception
            MessageBox.Show("CrateTableTmp : " & ex.Message)
        End Try
    End Sub

    Private Function SaveDataToPrefacturaMinetra(FileExcel As String) As Integer
        Dim NoBonificaciones As Integer
        Try
            Dim dsExcel As DataSet = CLS_Excel.GetExcelData(FileExcel)
            If dsExcel IsNot Nothing AndAlso dsExcel.Tables.Count > 0 Then
                Dim dtSource As DataTable = dsExcel.Tables(0)
                Dim RowSource As DataRow
                Dim OperacionInfo As CLS_OperacionInfo
                Dim SerieInfo As CLS_SerieInfo
                For Each RowSource In dtSource.Rows
                    'Obtener Datos
                    OperacionInfo = Me.GetOperacionInfoFromRow(RowSource)
                    'Guardar Datos
                    SerieInfo = (New Facturak.BusinessLayer.CLS_SerieBAL).GetSerie(1)
                    Call (New CLS_OperacionBAL).Save(SerieInfo, OperacionInfo)
                Next
            End If
        Catch ex As Exception
            ' The exception goes up to bbtnGuardar_ItemClick, which shows its message.
            Throw
        End Try

        Return NoBonificaciones
    End Function

    Private Function GetOperacionInfoFromRow(Row As DataRow) As CLS_OperacionInfo
        Try
            Dim ItemInfo As CLS_OperacionInfo = New CLS_OperacionInfo
            ' The invoice date is the moment of saving, not a value taken from the file.
            ItemInfo.FechaFactura = Date.Now
            ItemInfo.CondicionesPago = "UN SOLO PAGO"
            ItemInfo.FormaPago = "PAGO EN UNA SOLA EXHIBICION"
            ' An empty column 60 becomes "NO IDENTIFICADO"; an empty column 61 stays empty.
            ItemInfo.MetodoPago = CStr(IIf(Row(60).ToString <> String.Empty, Row(60).ToString, "NO IDENTIFICADO"))
            ItemInfo.NumCtaPago = CStr(IIf(Row(61).ToString <> String.Empty, Row(61).ToString, ""))
            ItemInfo.MotivoDescuento = ""
            ItemInfo.Moneda = "MXN"
            ItemInfo.Paridad = Decimal.One
            ItemInfo.NumeroOrden = Row(36).ToString.Trim
            ' Column 21 is the one the grid shows as Folio.
            ItemInfo.NumeroControl = Row(21).ToString.Trim
            ItemInfo.NumeroRemision = "0"

            ItemInfo.Receptor.RazonSocial = Row(34).ToString.Trim
            ItemInfo.Receptor.NombreComercial = Row(34).ToString.Trim
            ItemInfo.Receptor.Rfc = Row(48).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.Calle = Row(20).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.noExterior = Row(55).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.noInterior = Row(56).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.Referencia = "."
            ItemInfo.Receptor.DomicilioFical.Colonia = Row(10).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.Localidad = Row(57).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.Municipio = Row(11).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.Estado = Row(58).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.Pais = Row(59).ToString.Trim
            ItemInfo.Receptor.DomicilioFical.CodigoPostal = Row(2).ToString.Trim

            ItemInfo.Receptor.Telefono = Row(52).ToString.Trim
            ItemInfo.Receptor.Email = Row(22).ToString.Trim
            Dim DetailInfo As CLS_OperacionDetalleInfo
            Dim BAL As New Facturak.BusinessLayer.CLS_SucursalBAL
            ItemInfo.Sucursal = BAL.GetSucursal(1)
            ' CDec on an empty or non-numeric cell throws and aborts the save of the whole file.
            ' Subtotal, IVA and total are copied as given, not recomputed from the detail lines,
            ' and the rate is fixed at 16.
            ItemInfo.Subtotal = CDec(Row(51).ToString.Trim)
            ItemInfo.DescuentoImporte = Decimal.Zero
            ItemInfo.TasaIva = 16
            ItemInfo.TotalIva = CDec(Row(32).ToString.Trim)
            ItemInfo.TotalImporte = CDec(Row(23).ToString.Trim)
            ItemInfo.Observaciones1 = Row(35).ToString.Trim
            ' Column 52 fills both Telefono and Observaciones2.
            ItemInfo.Observaciones2 = Row(52).ToString.Trim
            ItemInfo.Observaciones3 = Row(40).ToString.Trim
            ItemInfo.Observaciones4 = Row(1).ToString.Trim
            ItemInfo.Observaciones5 = Row(37).ToString
            ' Up to seven detail lines per row: for index i, quantity is column 3+i, unit price
            ' 41+i, description 12+i and amount 25+i. For i = 2 that is columns 5, 43, 14 and 27.
            For i = 0 To 6
                DetailInfo = New CLS_OperacionDetalleInfo
                ' A null cell counts as 0, but non-numeric text throws.
                DetailInfo.Cantidad = CDec(IIf(IsDBNull(Row(3 + i)), 0, Row(3 + i)))
                DetailInfo.Unidades = "SERVICIO"
                ' Identificacion is the line index as text, "0" through "6".
                DetailInfo.Identificacion = i.ToString
                DetailInfo.ValorUnitario = CDec(IIf(IsDBNull(Row(41 + i)), 0, Row(41 + i)))
                DetailInfo.Descripcion = Row(12 + i).ToString.Trim
                DetailInfo.Importe = CDec(IIf(IsDBNull(Row(25 + i)), 0, Row(25 + i)))
                ' Lines whose quantity is zero or negative are dropped, so an operation can end up
                ' with no detail lines at all.
                If DetailInfo.Cantidad > 0 Then
                    ItemInfo.Detalle.Add(DetailInfo)
                End If
            Next

            Return ItemInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
