' Lets a user preview invoice rows taken from .xls workbooks and then save them. Load builds the
' in-memory table dtFILES, binds it to the grid and restores the grid layout; closing the form
' saves the layout. Importing reads the first sheet of a chosen workbook into dtFILES and skips a
' path that is already present. Saving takes each distinct path shown in the grid and reads that
' workbook again. It turns every sheet row into an operation with detail lines and saves it
' through the business layer, using the series and branch fetched by id 1.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraEditors.Controls

Public Class xFEC650011
    ''' <summary>
    ''' dtFILES holds one row per sheet row of every imported workbook, tagged with its path. It is
    ''' both the grid's data source and the record of which paths were already imported.
    ''' </summary>
    Private dtFILES As DataTable
    Private mOPERACIONES As List(Of CLS_OperacionInfo)
    Private dtOPERACIONES As DataTable
    Private Sub xFEC650011_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' CrateTableTmp must run first, because InitData binds dtFILES, which is Nothing until
            ' the table is built.
            CrateTableTmp()
            InitData()
            RestoreDevexpressLayout(Me, GridView1)
        Catch ex As Exception
            MessageBox.Show("xFEC650011_Load : " & ex.Message)
        End Try
    End Sub

    Private Sub xFEC650011_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveDevexpressLayout(Me, GridView1)
    End Sub

    Private Sub bbtnImportar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportar.ItemClick
        ImportFilePrefactura()
    End Sub

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
        Try
            ' The grid's source is dtFILES. Its rows only supply file paths here, since each
            ' workbook is read again when it is saved.
            Dim dtTmp As DataTable = CType(GridControl1.DataSource, DataTable)
            Dim FileExcel As String
            If (dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0) Then
                ' Every row of one file carries the same path, so each distinct path names a
                ' workbook to save.
                For Each fileRow As DataRow In dtTmp.DefaultView.ToTable(True, "FileExcel").Rows
                    FileExcel = fileRow.Item("FileExcel").ToString
                    ' An exception from one file ends the loop and skips the success message. Rows
                    ' already saved for earlier files, or earlier rows of the failing file, stay
                    ' saved, because each row is saved by its own call.
                    SaveDataToPrefacturaMinetra(FileExcel)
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
            GridControl1.DataSource = dtFILES
        Catch ex As Exception
            MessageBox.Show("InitData : " & ex.Message)
        End Try
    End Sub

    Private Sub ImportFilePrefactura()
        Try
            Dim FileDialog As New OpenFileDialog
            Dim filter As String
            Dim rows() As DataRow
            FileDialog.Filter = "*.xls|*.xls"
            FileDialog.Multiselect = False

            ' With Multiselect off, FileNames holds the single chosen path.
            If FileDialog.ShowDialog = DialogResult.OK Then
                For Each FileExcel In FileDialog.FileNames
                    ' Single quotes are doubled for the DataTable expression, so a path such as
                    ' C:\O'Brien.xls is matched as 'C:\O''Brien.xls'.
                    filter = String.Format("{0}='{1}'", "FileExcel", FileExcel.Replace("'", "''"))
                    rows = dtFILES.Select(filter)

                    ' A path already in dtFILES is not read again, so importing the same workbook
                    ' twice adds no duplicate rows.
                    If (rows IsNot Nothing AndAlso rows.Length = 0) Then
                        ReadFileData(FileExcel)
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("ImportFilePrefactura : " & ex.Message)
        End Try
    End Sub

    Private Sub ReadFileData(FileExcel As String)
        Try
            Dim dts As DataSet
            Dim dt As DataTable
            Dim dr As DataRow

            ' Only the first table of the returned set is used. A null result or an empty set adds
            ' no rows, so the file can be picked again.
            dts = CLS_Excel.GetExcelData(FileExcel)

            If (dts IsNot Nothing AndAlso dts.Tables.Count > 0) Then
                dt = dts.Tables(0)

                For Each row As DataRow In dt.Rows
                    dr = dtFILES.NewRow
                    dr.Item("FileExcel") = FileExcel
                    ' Preview columns are read by position: 39 for Rfc, 37 for the name, 28 for
                    ' IVA, 21 for the total and 19 for the folio. GetOperacionInfoFromRow reads
                    ' the same positions for the values it saves.
                    dr.Item("Rfc") = row.Item(39)
                    dr.Item("Name") = row.Item(37)
                    dr.Item("Iva") = row.Item(28)
                    dr.Item("Total") = row.Item(21)
                    dr.Item("Folio") = row.Item(19)

                    dtFILES.Rows.Add(dr)
                Next
            End If

        Catch ex As Exception
            ' Removing the partial rows keeps the path out of dtFILES, so the duplicate check in
            ' ImportFilePrefactura still lets the user retry that workbook.
            For Each added As DataRow In dtFILES.Select(String.Format("{0}='{1}'", "FileExcel", FileExcel.Replace("'", "''")))
                dtFILES.Rows.Remove(added)
            Next
            MessageBox.Show("ReadFileData : " & ex.Message)
        End Try
    End Sub
    Private Sub CrateTableTmp()
        Try
            Dim dt As New DataTable("FILEs")
            Dim dc As DataColumn


            dc = New DataColumn("NUM_DOC", GetType(Integer))
            ' With the default seed and step, the first row gets 0 and each later row gets one
            ' more, counted across all imported files.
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

            ' Folio is typed Double, so a non-numeric value in column 19 fails when the row is
            ' filled. Rows added for that file before the failure are then removed.
            dc = New DataColumn("Folio", GetType(Double))
            dt.Columns.Add(dc)

            dtFILES = dt

        Catch ex As Exception
            MessageBox.Show("CrateTableTmp : " & ex.Message)
        End Try
    End Sub
    Private Function SaveDataToPrefacturaMinetra(FileExcel As String) As Integer
        Try
            Dim dts As DataSet
            Dim dt As DataTable
            Dim operacion As CLS_OperacionInfo
            Dim serie As CLS_SerieInfo

            ' The workbook is re-read from disk, so it must still exist at its imported path when
            ' saving.
            dts = CLS_Excel.GetExcelData(FileExcel)

            If (dts IsNot Nothing AndAlso dts.Tables.Count > 0) Then
                dt = dts.Tables(0)

                For Each row As DataRow In dt.Rows
                    operacion = GetOperacionInfoFromRow(row)

                    ' A series is fetched by id 1 for every row, and a new CLS_OperacionBAL saves
                    ' each row separately.
                    serie = New CLS_SerieBAL().GetSerie(1)

                    Call New CLS_OperacionBAL().Save(serie, operacion)
                Next
            End If

        Catch ex As Exception
            ' Rethrowing passes the failure to bbtnGuardar_ItemClick, which reports it.
            Throw
        End Try
    End Function
    Private Function GetOperacionInfoFromRow(Row As DataRow) As CLS_OperacionInfo
        Try
            Dim operacion As New CLS_OperacionInfo
            Dim detalle As CLS_OperacionDetalleInfo
            Dim sucursales As New CLS_SucursalBAL

            ' The invoice date is the time the row is converted, not a value from the sheet.
            operacion.FechaFactura = Date.Now
            operacion.FormaPago = Row.Item(20).ToString.Trim
            operacion.CondicionesPago = "CONTADO"
            operacion.MetodoPago = Row.Item(35).ToString.Trim
            operacion.MotivoDescuento = ""
            operacion.Moneda = "MXN"
            operacion.Paridad = 1
            operacion.NumeroOrden = "0"
            ' The folio in column 19 becomes the control number as text, unlike the Double preview
            ' column.
            operacion.NumeroControl = Row.Item(19).ToString.Trim
            operacion.NumeroRemision = "0"

            'Receptor
            operacion.Receptor.RazonSocial = Row.Item(37).ToString.Trim()
            operacion.Receptor.NombreComercial = Row.Item(37).ToString.Trim
            operacion.Receptor.Rfc = Row.Item(39).ToString.Trim
            operacion.Receptor.DomicilioFical.Calle = Row.Item(17).ToString.Trim
            operacion.Receptor.DomicilioFical.noExterior = "0"
            operacion.Receptor.DomicilioFical.noInterior = "0"
            operacion.Receptor.DomicilioFical.Referencia = "."
            operacion.Receptor.DomicilioFical.Colonia = Row.Item(8).ToString.Trim
            operacion.Receptor.DomicilioFical.Localidad = "."
            operacion.Receptor.DomicilioFical.Municipio = Row.Item(7).ToString.Trim
            operacion.Receptor.DomicilioFical.Estado = Row.Item(18).ToString.Trim
            operacion.Receptor.DomicilioFical.Pais = "MEXICO"
            operacion.Receptor.DomicilioFical.CodigoPostal = "0"
            operacion.Receptor.Telefono = "."
            operacion.Receptor.Email = Row.Item(9).ToString.Trim

            'Campos
            operacion.Sucursal = sucursales.GetSucursal(1)
            ' Subtotal, IVA and total are converted from trimmed text, so a blank or non-numeric
            ' cell throws and stops saving that workbook. TasaIva is fixed at 16, while TotalIva
            ' is taken from the sheet rather than computed.
            operacion.Subtotal = CType(Row.Item(41).ToString.Trim, Decimal)
            operacion.DescuentoImporte = 0
            operacion.TasaIva = 16
            operacion.TotalIva = CType(Row.Item(28).ToString.Trim, Decimal)
            operacion.TotalImporte = CType(Row.Item(21).ToString.Trim, Decimal)
            operacion.NumCtaPago = Row.Item(10).ToString.Trim
            operacion.Observaciones1 = "."
            operacion.Observaciones2 = "."
            operacion.Observaciones3 = Row.Item(38).ToString.Trim
            operacion.Observaciones4 = Row.Item(40).ToString.Trim

            'Detalle
            For i = 0 To 4
                detalle = New CLS_OperacionDetalleInfo
                detalle.Cantidad = CType(IIf(IsDBNull(Row.Item(2 + i)), 0, Row.Item(2 + i)), Decimal)
                detalle.Unidades = CType(IIf(IsDBNull(Row.Item(29 + i)), "NO APICA", Row.Item(29 + i).ToString), String)
                detalle.Identificacion = i.ToString
                detalle.ValorUnitario = CType(IIf(IsDBNull(Row.Item(23 + i)), 0, Row.Item(23 + i)), Decimal)
                detalle.Descripcion = Row.Item(11 + i).ToString.Trim
                detalle.Importe = CType(IIf(IsDBNull(Row.Item(42 + i)), 0, Row.Item(42 + i)), Decimal)

                ' A slot whose unit value is 0, including an empty cell, is dropped, so an
                ' operation can carry anywhere from zero to five detail lines.
                If (detalle.ValorUnitario <> 0) Then
                    operacion.Detalle.Add(detalle)
                End If
            Next

            'Return
            Return operacion
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
