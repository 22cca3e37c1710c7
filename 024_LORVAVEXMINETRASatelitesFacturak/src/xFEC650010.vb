' Lets a user load single .xls prefactura spreadsheets into a grid for review and then save each
' loaded file's rows as operations. The shared state is dtFILES: it is built on load, bound to
' GridControl1, and receives one row per spreadsheet row on each import, and a path already
' present is skipped. Saving uses the grid only to collect distinct file paths. Each file is then
' read again through CLS_Excel.GetExcelData, and every row becomes a CLS_OperacionInfo saved
' against series 1, so edits made in the grid are not what gets stored. The grid layout is
' restored on load and saved on close.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CFD
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CFD.Framework
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Facturacion
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.PresentationLayer

Public Class xFEC650010
    ''' <summary>
    ''' Grid source holding one row per imported spreadsheet row, tagged with its source path in
    ''' FileExcel. It stays Nothing until CrateTableTmp succeeds.
    ''' </summary>
    Private dtFILES As DataTable
    Private mOPERACIONES As List(Of CLS_OperacionInfo)
    Private dtOPERACIONES As DataTable

#Region " Form Events "

    Private Sub xFEC650010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' The table must exist before InitData binds it, or the grid would be bound to
            ' Nothing.
            CrateTableTmp()
            InitData()

            MOD_General.RestoreDevexpressLayout(Me, GridView1)

        Catch ex As Exception
            MessageBox.Show("xFEC650010_Load : " & ex.Message)
        End Try
    End Sub

    Private Sub xFEC650010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MOD_General.SaveDevexpressLayout(Me, GridView1)
    End Sub

    Private Sub bbtnImportar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportar.ItemClick
        ImportFilePrefactura()
    End Sub

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
        Try

            Dim dtDATA As DataTable = CType(GridControl1.DataSource, DataTable)

            ' An empty or unbound grid saves nothing and shows no message.
            If Not dtDATA Is Nothing AndAlso dtDATA.Rows.Count > 0 Then
                Dim savedFiles As New List(Of String)
                For Each gridRow As DataRow In dtDATA.Rows
                    Dim FileExcel = gridRow("FileExcel").ToString()
                    ' Each file named in the grid is re-read and saved once.
                    If Not savedFiles.Contains(FileExcel) Then
                        savedFiles.Add(FileExcel)
                        ' A nonzero result means that file failed. Later files are then not saved
                        ' and the success message is skipped.
                        If SaveDataToPrefacturaMinetra(FileExcel) <> 0 Then Exit Sub
                    End If
                Next
                MessageBox.Show("Informacion se guardo de forma correcta.", "Presione el botón para continuar", MessageBoxButtons.OK)
            End If

        Catch ex As Exception
            MessageBox.Show("bbtnGuardar_ItemClick : " & ex.Message)
        End Try
    End Sub

    Private Sub bbtnSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Using ow As New OrganizarWindowsCls()
            ow.cerrarHija(Me)
        End Using
    End Sub

#End Region

#Region " Private Method "

    Private Sub InitData()
        Try

            GridControl1.DataSource = dtFILES

        Catch ex As Exception
            MessageBox.Show("InitData : " & ex.Message)
        End Try
    End Sub

    Private Sub ImportFilePrefactura()

        Try

            Dim openFile As OpenFileDialog = New OpenFileDialog
            openFile.Filter = "*.xls|*.xls"
            ' With Multiselect off, FileNames holds at most one path, so the loop runs once.
            openFile.Multiselect = False

            If openFile.ShowDialog = DialogResult.OK Then
                For Each fileComp In openFile.FileNames

                    ' Single quotes are doubled so the path stays a valid filter literal, e.g.
                    ' a'b.xls becomes FileExcel='a''b.xls'.
                    Dim filter As String = String.Format("{0}='{1}'", "FileExcel", fileComp.Replace("'", "''"))
                    Dim rowsFilter As DataRow() = dtFILES.Select(filter)

                    ' Select returns an empty array when nothing matches, so a path already in the
                    ' grid is skipped without notice.
                    If rowsFilter IsNot Nothing AndAlso rowsFilter.Length = 0 Then
                        ReadFileData(fileComp)
                    End If

                Next
            End If

        Catch ex As Exception
            MessageBox.Show("ImportFilePrefactura : " & ex.Message)
        End Try
    End Sub

    Private Sub ReadFileData(FileExcel As String)

        Try

            ' Only the first sheet table is used. A missing result or one with no tables adds
            ' nothing and shows no message.
            Dim dsDATA As DataSet = CLS_Excel.GetExcelData(FileExcel)
            Dim dtDATA As DataTable
            Dim dtROW As DataRow

            If Not dsDATA Is Nothing AndAlso dsDATA.Tables.Count > 0 Then
                dtDATA = dsDATA.Tables(0)

                For Each row As DataRow In dtDATA.Rows
                    dtROW = dtFILES.NewRow()

                    ' Fixed column positions are used: 26 Rfc, 24 name, 16 Iva, 14 Total, 13
                    ' Folio. GetOperacionInfoFromRow reads the same positions, so the grid shows
                    ' the values that will be saved.
                    dtROW("FileExcel") = FileExcel
                    dtROW("Rfc") = row(26)
                    dtROW("Name") = row(24)
                    dtROW("Iva") = row(16)
                    dtROW("Total") = row(14)
                    dtROW("Folio") = row(13)

                    dtFILES.Rows.Add(dtROW)
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("ReadFileData : " & ex.Message)
        End Try
    End Sub

    Private Sub CrateTableTmp()

        Try

            Dim dtOBJ As New DataTable("FILEs")
            Dim dcCOL As DataColumn

            ' With the default seed 0 and step 1, rows are numbered 0, 1, 2… in the order added,
            ' continuing across every imported file.
            dcCOL = New DataColumn() With {
            .ColumnName = "NUM_DOC",
            .AutoIncrement = True,
            .DataType = GetType(System.Int32)}
            dtOBJ.Columns.Add(dcCOL)

            dcCOL = New DataColumn() With {
            .ColumnName = "FileExcel",
            .DataType = GetType(System.String)}
            dtOBJ.Columns.Add(dcCOL)

            dcCOL = New DataColumn() With {
            .ColumnName = "Rfc",
            .DataType = GetType(System.String)}
            dtOBJ.Columns.Add(dcCOL)

            dcCOL = New DataColumn() With {
            .ColumnName = "Name",
            .DataType = GetType(System.String)}
            dtOBJ.Columns.Add(dcCOL)

            dcCOL = New DataColumn() With {
            .ColumnName = "Iva",
            .DataType = GetType(System.Double)}
            dtOBJ.Columns.Add(dcCOL)

            dcCOL = New DataColumn() With {
            .ColumnName = "Total",
            .DataType = GetType(System.Double)}
            dtOBJ.Columns.Add(dcCOL)

            ' Iva and Total are Double. A non-numeric cell in columns 16 or 14 makes
            ' the row assignment throw, and ReadFileData then stops that file, keeping the rows
            ' already added.
            dcCOL = New DataColumn() With {
            .ColumnName = "Folio",
            .DataType = GetType(System.String)}
            dtOBJ.Columns.Add(dcCOL)

            ' Assigned only after every column is added. If any step throws, dtFILES stays Nothing
            ' and later Select calls fail into their own catch blocks.
            dtFILES = dtOBJ

        Catch ex As Exception
            MessageBox.Show("CrateTableTmp : " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 when it completes, because the success path has no Return and the Integer default
    ''' is 0. That includes a file that yields no table. Returns -1 after showing the error.
    ''' </summary>
    Private Function SaveDataToPrefacturaMinetra(FileExcel As String) As Integer

        Try

            Dim dsDATA As DataSet = CLS_Excel.GetExcelData(FileExcel)
            Dim dtDATA As DataTable
            Dim drROW As DataRow
            Dim objPrefac As CLS_OperacionInfo
            Dim objSerie As CLS_SerieInfo
            Dim boPrefac As CLS_OperacionBAL
            Dim boSerie As CLS_SerieBAL

            If Not dsDATA Is Nothing AndAlso dsDATA.Tables.Count > 0 Then
                dtDATA = dsDATA.Tables(0)
                For Each drROW In dtDATA.Rows
                    objPrefac = GetOperacionInfoFromRow(drROW)
                    ' A new CLS_SerieBAL is created and series 1 is fetched again for every row,
                    ' and that row's Save receives this fetched series.
                    boSerie = New CLS_SerieBAL
                    objSerie = boSerie.GetSerie(1)
                    boPrefac = New CLS_OperacionBAL
                    ' Rows already passed to Save before an exception are not undone by this
                    ' method.
                    boPrefac.Save(objSerie, objPrefac)
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("SaveDataToPrefacturaMinetra : {0}", ex.Message))
            Return -1
        End Try

    End Function

#End Region

#Region "Private functions"
    Private Function GetOperacionInfoFromRow(Row As DataRow) As CLS_OperacionInfo
        Try
            Dim objPrefac As CLS_OperacionInfo
            Dim objDetPref As CLS_OperacionDetalleInfo

            objPrefac = New CLS_OperacionInfo
            ' Date, payment terms, currency MXN with parity 1 and order/remission numbers are
            ' fixed. Only the receptor, amounts, notes and detail lines come from the sheet.
            objPrefac.FechaFactura = Date.Now
            objPrefac.CondicionesPago = "PAGO EN UNA SOLA EXHIBICION"
            objPrefac.FormaPago = "EFECTIVO"
            objPrefac.MetodoPago = "UN SOLO PAGO"
            objPrefac.MotivoDescuento = ""
            objPrefac.Moneda = "MXN"
            objPrefac.Paridad = 1
            objPrefac.NumeroOrden = "0"
            objPrefac.NumeroControl = Row(13).ToString().Trim() 'Folio OA/ #Poliza
            objPrefac.NumeroRemision = "0"
            objPrefac.Receptor.RazonSocial = Row(24).ToString().Trim()
            objPrefac.Receptor.NombreComercial = Row(24).ToString().Trim()
            objPrefac.Receptor.Rfc = Row(26).ToString().Trim()
            ' The address uses columns 11 street, 3 colonia, 2 municipio, 12 estado and 4 email.
            ' Fields with no sheet column get placeholders such as "0" or ".".
            objPrefac.Receptor.DomicilioFical.Calle = Row(11).ToString().Trim()
            objPrefac.Receptor.DomicilioFical.noExterior = "0"
            objPrefac.Receptor.DomicilioFical.noInterior = "0"
            objPrefac.Receptor.DomicilioFical.Referencia = "."
            objPrefac.Receptor.DomicilioFical.Colonia = Row(3).ToString().Trim()
            objPrefac.Receptor.DomicilioFical.Localidad = "."
            objPrefac.Receptor.DomicilioFical.Municipio = Row(2).ToString().Trim()
            objPrefac.Receptor.DomicilioFical.Estado = Row(12).ToString().Trim()
            objPrefac.Receptor.DomicilioFical.Pais = "MEXICO"
            objPrefac.Receptor.DomicilioFical.CodigoPostal = "0"
            objPrefac.Receptor.Telefono = "."
            objPrefac.Receptor.Email = Row(4).ToString().Trim()

            Dim boEmpresa As CLS_SucursalBAL = New CLS_SucursalBAL()
            ' Every operation is attached to branch 1, looked up once per row.
            objPrefac.Sucursal = boEmpresa.GetSucursal(1)

            ' Subtotal, TotalIva and TotalImporte are taken as trimmed text from columns 28, 16
            ' and 14, not summed from the detail lines.
            objPrefac.Subtotal = Row(28).ToString().Trim()
            objPrefac.DescuentoImporte = 0

            ' The rate is fixed at 16 whatever the sheet's Iva column holds.
            objPrefac.TasaIva = 16

            objPrefac.TotalIva = Row(16).ToString().Trim()
            objPrefac.TotalImporte = Row(14).ToString().Trim()

            objPrefac.Observaciones1 = "."
            objPrefac.Observaciones2 = "."
            objPrefac.Observaciones3 = Row(25).ToString().Trim()

            objPrefac.Observaciones4 = Row(27).ToString().Trim()

            ' Up to five detail lines, each pairing a price column with a description column. For
            ' example, index 2 reads its price from column 19 and its description from column 7,
            ' with Identificacion "2".
            For index = 0 To 4

                objDetPref = New CLS_OperacionDetalleInfo
                objDetPref.Cantidad = 1
                objDetPref.Identificacion = index.ToString()
                ' An empty (DBNull) price cell becomes 0. Since Cantidad is 1, Importe always
                ' equals ValorUnitario.
                objDetPref.ValorUnitario = IIf(IsDBNull(Row(17 + index)), 0, Row(17 + index))
                objDetPref.Descripcion = Row(5 + index).ToString().Trim()
                objDetPref.Importe = IIf(IsDBNull(Row(17 + index)), 0, Row(17 + index))

                ' Lines with a zero or empty price are dropped, so a row whose five price cells
                ' are all blank yields an operation with no detail lines.
                If objDetPref.ValorUnitario <> 0 Then objPrefac.Detalle.Add(objDetPref)

            Next

            Return objPrefac
        Catch ex As Exception
            ' Rethrowing lets SaveDataToPrefacturaMinetra stop the save at the first bad row.
            Throw ex
        End Try
    End Function

#End Region

End Class
