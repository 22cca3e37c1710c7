' Imports pre-invoice rows from an Excel workbook into a grid-bound DataTable after checking each
' row's client against the client catalog. On save it re-reads every imported workbook and turns
' each group of rows sharing one first-column ID into an operation with detail lines. Load must
' run first: it resolves the product table name from the eProduct book, then creates and binds
' dtFILES, which import fills and a successful save clears. Both reading passes use the same fixed
' sheet column positions, such as 6 for the client document number and 7 for the RFC, so a layout
' change must be made in both.
Option Strict Off
Option Explicit On

Imports System
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEC780010
    ''' <summary>
    ''' Grid source built by CrateTableTmp. ImportFilePrefactura also searches it by FileExcel to
    ''' skip workbooks already loaded.
    ''' </summary>
    Private dtFILES As DataTable
    Private mOPERACIONES As List(Of CLS_OperacionInfo)
    Private dtOPERACIONES As DataTable
    ''' <summary>
    ''' Filled from the eProduct book on load and concatenated into the product lookup query in
    ''' SaveDataToPrefacturaMinetra as the table name.
    ''' </summary>
    Private Product_HeaderTableName As String = ""

#Region " LOAD "

    Private Sub xFEC750013_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim OB_Product As CLS_Book
        Dim OI_Product As CLS_BookInfo
        Try
            OB_Product = New CLS_Book
            OI_Product = New CLS_BookInfo
            OI_Product = OB_Product.GetBook("eProduct")
            If OI_Product IsNot Nothing Then
                Product_HeaderTableName = OI_Product.HeaderTableName
            End If
            ' With no product table the load stops here, so dtFILES is never created and the grid
            ' stays unbound.
            If String.IsNullOrEmpty(Product_HeaderTableName) Then
                MessageBox.Show("No existe book de productos.")
                Exit Sub
            End If
            ' Save stays off until ReadFileData gets through a workbook without a catalog
            ' mismatch.
            Me.SaveBarButtonItem.Enabled = False
            ' The table must exist before InitData binds it to the grid.
            CrateTableTmp()
            InitData()
            'Restore GridView Layout
            RestoreDevexpressLayout(Me, Me.GridView1)
        Catch ex As Exception
            MessageBox.Show("xFEC640011_Load : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Saving the layout on close pairs with the restore at the end of the load.
    ''' </summary>
    Private Sub xFEC750013_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Save GridView Layout
        SaveDevexpressLayout(Me, Me.GridView1)
    End Sub
#End Region

#Region " GRID "

    Private Sub ImportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarButtonItem.ItemClick
        Me.Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor show before the file dialog opens.
        Application.DoEvents()
        Try
            ImportFilePrefactura()

            'agrupa las prefacturas por columna folio
            Me.GridView1.OptionsView.ShowGroupPanel = True
            ' Rows of one pre-invoice share a Folio value, so grouping on it shows each
            ' pre-invoice as one group.
            Me.GridView1.Columns("Folio").GroupIndex = 1
        Catch ex As Exception
            MessageBox.Show("ImportBarButtonItem_ItemClick: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim dt As DataTable = DirectCast(Me.GridControl1.DataSource, DataTable)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Saving re-reads each imported workbook from disk, once per distinct file path
                ' in the grid. The pre-invoices are saved only after every workbook passes the
                ' checks.
                Dim Pendientes As New List(Of KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo))
                ' ToTable with distinct set to True returns one row per FileExcel value, so a
                ' workbook with 30 imported rows is read only once.
                For Each drFile As DataRow In dt.DefaultView.ToTable(True, "FileExcel").Rows
                    Dim FileExcel As String = drFile("FileExcel").ToString

                    Call SaveDataToPrefacturaMinetra(FileExcel, Pendientes)
                Next
                For Each kv As KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo) In Pendientes
                    ' Each queued pair holds the serie and the operation built for one ID group.
                    Call (New CLS_OperacionBAL).Save(kv.Key, kv.Value)
                Next

                System.Windows.Forms.MessageBox.Show("Información grabada correctamente como Pre-Facturas.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Clearing the bound table empties the grid. Because the duplicate check in
                ' ImportFilePrefactura searches this table, the same workbook can then be imported
                ' again.
                Me.dtFILES.Clear()

                Me.SaveBarButtonItem.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show("bbtnGuardar_ItemClick: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region " Catalog table prefacturas "
    ''' <summary>
    ''' Column order matters: the error message in ReadFileData reads NUM_DOC, Rfc and Name by the
    ''' indexes 0, 2 and 3.
    ''' </summary>
    Private Sub CrateTableTmp()
        Dim dt As DataTable
        Dim dc As DataColumn
        Try
            dt = New DataTable("FILEs")
            dc = New DataColumn("NUM_DOC", GetType(Integer))
            ' AutoIncrement numbers rows from 0 by default, giving each imported row a NUM_DOC
            ' that the sheet does not supply.
            dc.AutoIncrement = True
            dt.Columns.Add(dc)
            dc = New DataColumn("FileExcel", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Rfc", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Name", GetType(String))
            dt.Columns.Add(dc)
            ' SubTotal is a String column while the other amounts are Double. ReadFileData stores
            ' a Val result in it under the name Subtotal, which the column lookup matches
            ' regardless of case.
            dc = New DataColumn("SubTotal", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("IVACalculado", GetType(Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("Total", GetType(Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("Folio", GetType(Double))
            dt.Columns.Add(dc)
            dc = New DataColumn("Descripcion", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Importe", GetType(Double))
            dt.Columns.Add(dc)

            Me.dtFILES = dt
        Catch ex As Exception
            MessageBox.Show("CrateTableTmp : " & ex.Message)
        End Try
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
            Dim ofd As New OpenFileDialog
            Dim SearchString As String
            Dim dr As DataRow()

            ' Only files with the .xls extension are offered. Because Multiselect is False,
            ' FileNames holds the single chosen path.
            ofd.Filter = "*.xls|*.xls"
            ofd.Multiselect = False

            If ofd.ShowDialog() = DialogResult.OK Then
                For Each FileExcel As String In ofd.FileNames
                    ' Doubling single quotes keeps a path containing it's valid inside the Select
                    ' filter expression.
                    SearchString = String.Format("{0}='{1}'", "FileExcel", FileExcel.Replace("'", "''"))
                    ' validamos que el archivo no está agregado
                    dr = Me.dtFILES.Select(SearchString)

                    ' A path already present in dtFILES is not read again, so picking the same
                    ' workbook twice adds no duplicate rows.
                    If dr.Length = 0 Then Call ReadFileData(FileExcel)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("ImportFilePrefactura : " & ex.Message)
        End Try
    End Sub

    Private Sub ReadFileData(ByVal FileExcel As String)
        Dim ds As DataSet
        Dim dt As DataTable
        Dim drRow As DataRow = Nothing
        Dim ObjClienteDAO As New CLS_ClienteDAO
        Dim ObjClienteInfo As CLS_ClienteInfo
        ' Counter starts at 1 and rises for every sheet row, including rows skipped for a
        ' non-numeric column 6. The messages therefore report the row's position in the sheet
        ' table.
        Dim Counter As Integer = 1

        Try
            ds = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(FileExcel)
            If ds IsNot Nothing Then
                If ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                    For Each drItem As DataRow In dt.Rows
                        ' Only rows with a numeric client document number in column 6 are checked
                        ' and imported. Other rows pass through untouched.
                        If IsNumeric(drItem(6)) Then
                            ' This first lookup uses only the RFC in column 7, to fetch the trade
                            ' name shown in the grid.
                            ObjClienteInfo = ObjClienteDAO.GetClienteByRfc(drItem(7).ToString.Trim)
                            If ObjClienteInfo IsNot Nothing Then
                                drRow = Me.dtFILES.NewRow
                                drRow("FileExcel") = FileExcel
                                drRow("Rfc") = verifyCell(drItem(7))
                                drRow("Name") = ObjClienteInfo.NombreComercial
                                ' Val reads the leading number of the text and gives 0 for empty
                                ' text. An amount cell of 1500.50 becomes 1500.5, and a blank cell
                                ' becomes 0.
                                drRow("Subtotal") = Val(verifyCell(drItem(10).ToString))
                                drRow("IVACalculado") = Val(verifyCell(drItem(13).ToString))
                                drRow("Total") = Val(verifyCell(drItem(14).ToString))
                                drRow("Folio") = verifyCell(drItem(0))
                                drRow("Descripcion") = verifyCell(drItem(18).ToString)
                                drRow("Importe") = Val(verifyCell(drItem(20).ToString))
                                ' The row joins the grid before the RFC and num_doc pair is
                                ' checked below. If that check fails, this row stays in dtFILES,
                                ' along with any earlier rows from the same file.
                                Me.dtFILES.Rows.Add(drRow)

                                ' verificamos event num_doc en excel y rfc existan en catalogo 
                                'y que sean del mismo cliente
                                Dim _CLienteBAL As New CLS_ClienteBAL
                                ' This second lookup requires the RFC and the column 6 document
                                ' number to belong to the same catalog client.
                                ' SaveDataToPrefacturaMinetra uses the same pair to set the
                                ' receptor.
                                ObjClienteInfo = _CLienteBAL.GetClienteByRfcNum_Doc(drItem(7).ToString.Trim, drItem(6))

                                If ObjClienteInfo Is Nothing Then
                                    MessageBox.Show("Renglón: (" & Counter & ") Mensaje: Num_doc del Cliente(" & drItem(6) & ") y RFC del Cliente(" & drItem(7) & ") no concuerdan con la información del Catálogo de Clientes, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Me.SaveBarButtonItem.Enabled = False
                                    ' Leaving here skips the line that enables save, so the rest
                                    ' of the file is not read.
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show("Renglón: (" & Counter & ") Mensaje: RFC del Cliente(" & drItem(7) & ") no existe en el Catálogo de Clientes, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.SaveBarButtonItem.Enabled = False
                                Exit Sub
                            End If
                        End If
                        Counter += 1 ' count the rows of the excel
                    Next
                End If
            End If
            ' Reached only when every data row has passed both client checks.
            Me.SaveBarButtonItem.Enabled = True
        Catch ex As Exception
            If drRow IsNot Nothing Then
                ' drRow is the last grid row created. Adding 1 to its zero-based NUM_DOC makes the
                ' first imported row appear as 1.
                MessageBox.Show("ReadFileData: Verifique la información del archivo de excel la columna " & (Val(drRow(0).ToString) + 1) & " correspondiente al RFC (" & drRow(2).ToString & " - " & drRow(3).ToString & ") se cerrará esta ventana para evitar cargar erróneas. " & ex.Message)
            Else
                MessageBox.Show("ReadFileData: Verifique la información del archivo de excel, se cerrará esta ventana para evitar cargar erróneas. " & ex.Message)
            End If
            ' Closing the form drops everything imported so far. FormClosing still saves the grid
            ' layout.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads one workbook and appends one serie and operation pair to Pendientes for each
    ''' distinct numeric ID in column 0. Any exception is rethrown, so the caller reaches neither
    ''' its Save loop nor the clearing of the grid.
    ''' </summary>
    Private Function SaveDataToPrefacturaMinetra(ByVal FileExcel As String, ByVal Pendientes As List(Of KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo))) As Integer
        Dim ds As DataSet
        Dim dt As DataTable = Nothing
        Dim ObjOperacionInfo As CLS_OperacionInfo
        Dim ObjSerieInfo As CLS_SerieInfo
        Dim ObjOperacionDetalleInfo As CLS_OperacionDetalleInfo

        Try
            ds = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(FileExcel)

            If ds IsNot Nothing Then
                If ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                    ' Procesado marks rows already consumed by a group, and ID holds the trimmed
                    ' column 0 text used to form groups. ID is added only when the sheet has no
                    ' column of that name.
                    dt.Columns.Add("Procesado", GetType(Integer))
                    If Not dt.Columns.Contains("ID") Then dt.Columns.Add("ID", GetType(String))
                End If
            End If
            For Each dr As DataRow In dt.Rows
                dr("Procesado") = 0
                ' Trimming puts cells such as ' 105' and '105' into the same group.
                If dt.Columns.Contains("ID") Then dr("ID") = dr(0).ToString.Trim
            Next

            For Each dr As DataRow In dt.Rows
                ' Rows taken by an earlier group have Procesado set to 1, so each ID becomes an
                ' operation once, at its first unprocessed row.
                If dr("Procesado") = 0 AndAlso IsNumeric(dr("ID")) Then ' si el documento no se ha procesado

                    Dim prefactura As String = dr("ID").ToString
                    ' IsNumeric above keeps quotes out of the filter value. drw always includes
                    ' the current row, so drw(0) exists and supplies the header values.
                    Dim drw() As DataRow = dt.Select(String.Format("Procesado = 0 and ID = '{0}'", prefactura))
                    Dim ObjOperacionBAL As New CLS_OperacionBAL

                    UserNameBarStaticItem.Caption = "Procesando: IdFactura=" & prefactura.ToString
                    ' DoEvents lets the status caption repaint during a long run.
                    Application.DoEvents()

                    Try
                        ObjOperacionInfo = New CLS_OperacionInfo
                        ObjOperacionInfo.FechaFactura = Date.Now
                        ' When a header cell is blank, a default is used instead, such as 99 for
                        ' FormaPago, PPD for MetodoPago and MXN for Moneda.
                        ObjOperacionInfo.FormaPago = IIf(Not IsDBNull(drw(0)(3)), drw(0)(3).ToString, "99")
                        ObjOperacionInfo.CondicionesPago = IIf(Not IsDBNull(drw(0)(4)), drw(0)(4).ToString, "")
                        ObjOperacionInfo.MetodoPago = IIf(Not IsDBNull(drw(0)(5)), drw(0)(5).ToString, "PPD")
                        ObjOperacionInfo.UsoCFDI = "G03"
                        ObjOperacionInfo.MotivoDescuento = ""
                        ObjOperacionInfo.Moneda = IIf(Not IsDBNull(drw(0)(8)), drw(0)(8).ToString, "MXN")
                        ObjOperacionInfo.Paridad = IIf(Not IsDBNull(drw(0)(9)), drw(0)(9).ToString, "1")
                        ' TipoCambio comes from column 9, like Paridad, and scales the amounts
                        ' below. A blank cell gives 1, which leaves the amounts unchanged.
                        Dim TipoCambio As Double = IIf(Not IsDBNull(drw(0)(9)), drw(0)(9).ToString, "1")
                        ObjOperacionInfo.NumeroOrden = "0"
                        ObjOperacionInfo.NumeroRemision = "0"
                        Dim ObjClienteBAL As New CLS_ClienteBAL
                        ObjOperacionInfo.Receptor = ObjClienteBAL.GetClienteByRfcNum_Doc(drw(0)(7).ToString.Trim, drw(0)(6))
                        Dim _SucursalBAl As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
                        ' The branch office comes from column 2. If it is unknown, the run stops
                        ' with the message below.
                        ObjOperacionInfo.Sucursal = _SucursalBAl.GetSucursal(drw(0)(2))
                        If ObjOperacionInfo.Sucursal Is Nothing Then
                            MessageBox.Show("Sucursal ( " & drw(0)(2) & " ) no existe en F@cturak, se interrumpió el Proceso.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Throwing ends this workbook and, through the caller, the whole save
                            ' before any queued operation is stored.
                            Throw New Exception
                        End If
                        ' Stored amounts are converted by TipoCambio. A subtotal of 1000 with 20
                        ' in column 9 is stored as 20000.
                        ObjOperacionInfo.Subtotal = IIf(Not IsDBNull(drw(0)(10)), drw(0)(10).ToString, "0") * TipoCambio
                        ObjOperacionInfo.DescuentoImporte = IIf(Not IsDBNull(drw(0)(11)), drw(0)(11).ToString, "0") * TipoCambio
                        ObjOperacionInfo.TasaIva = IIf(Not IsDBNull(drw(0)(12)), drw(0)(12).ToString, "0")
                        ObjOperacionInfo.TotalIva = IIf(Not IsDBNull(drw(0)(13)), drw(0)(13).ToString, "0") * TipoCambio
                        ObjOperacionInfo.TotalImporte = IIf(Not IsDBNull(drw(0)(14)), drw(0)(14).ToString, "0") * TipoCambio
                        ' The ExtraNumerico fields keep the sheet amounts before conversion. With
                        ' the same figures, ExtraNumerico6 holds 1000.
                        ObjOperacionInfo.ExtraNumerico6 = IIf(Not IsDBNull(drw(0)(10)), drw(0)(10).ToString, "0")
                        ObjOperacionInfo.ExtraNumerico1 = IIf(Not IsDBNull(drw(0)(13)), drw(0)(13).ToString, "0")
                        ObjOperacionInfo.ExtraNumerico4 = IIf(Not IsDBNull(drw(0)(14)), drw(0)(14).ToString, "0")

                        ' Every row of the group, including the first, yields one detail line.
                        For Each dr1 As DataRow In drw
                            ObjOperacionDetalleInfo = New CLS_OperacionDetalleInfo
                            ObjOperacionDetalleInfo.Cantidad = IIf(Not IsDBNull(dr1(15)), dr1(15).ToString, "0")
                            ObjOperacionDetalleInfo.Unidades = IIf(Not IsDBNull(dr1(16)), dr1(16).ToString, "0")
                            ObjOperacionDetalleInfo.Identificacion = IIf(Not IsDBNull(dr1(17)), dr1(17).ToString, "0")
                            ObjOperacionDetalleInfo.Descripcion = IIf(Not IsDBNull(dr1(18)), dr1(18).ToString, "SIN DESCRIPCION")
                            ObjOperacionDetalleInfo.ValorUnitario = IIf(Not IsDBNull(dr1(19)), dr1(19).ToString, "0") * TipoCambio
                            ObjOperacionDetalleInfo.Importe = IIf(Not IsDBNull(dr1(20)), dr1(20).ToString, "0") * TipoCambio
                            ObjOperacionDetalleInfo.CuentaPredial = IIf(Not IsDBNull(dr1(21)), dr1(21).ToString, "")
                            ObjOperacionDetalleInfo.IvaPorciento = 16
                            ' Detail tax is a flat 16 percent of the converted amount. An Importe
                            ' of 500 at TipoCambio 20 becomes 10000, giving an IvaImporte of 1600.
                            ObjOperacionDetalleInfo.IvaImporte = Convert.ToDouble(ObjOperacionDetalleInfo.Importe) * 0.16
                            '----- asignas los valores a campos extranumericos---

                            ObjOperacionDetalleInfo.ExtraNumerico1 = IIf(Not IsDBNull(dr1(19)), dr1(19).ToString, "0")
                            ObjOperacionDetalleInfo.ExtraNumerico2 = IIf(Not IsDBNull(dr1(20)), dr1(20).ToString, "0")
                            ' ExtraNumerico2 and ExtraNumerico3 hold the unconverted amount and 16
                            ' percent of it: 500 and 80 in that example.
                            ObjOperacionDetalleInfo.ExtraNumerico3 = IIf(Not IsDBNull(dr1(20)), dr1(20).ToString, "0") * 0.16

                            '---- verificamos que el producto esté en el inventario y agarremos el id de ebooks para obtener la clave del sai que nos pide el pac dentro del xml---
                            Dim dt_p As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM " & Me.Product_HeaderTableName & " WHERE clave='" & ObjOperacionDetalleInfo.Identificacion.Trim.Replace("'", "''") & "' AND num_Doc>0", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                            ' Only the first match is used. Without a match, the SAT codes stay
                            ' unset on the detail.
                            If dt_p IsNot Nothing AndAlso dt_p.Rows.Count > 0 Then
                                ObjOperacionDetalleInfo.ClaveProdServ = dt_p.Rows(0)("ClaveProdServ").ToString.Trim
                                ObjOperacionDetalleInfo.ClaveUnidad = dt_p.Rows(0)("ClaveUnidad").ToString.Trim
                                ObjOperacionDetalleInfo.DescripcionLarga = dt_p.Rows(0)("DescripcionSAT").ToString.Trim
                                ObjOperacionDetalleInfo.Observaciones = dt_p.Rows(0)("UnidadSAT").ToString.Trim
                            End If

                            ' Lines with a Cantidad of 0 or less are left out of the operation,
                            ' yet their rows are still marked as processed below.
                            If ObjOperacionDetalleInfo.Cantidad > 0 Then ObjOperacionInfo.Detalle.Add(ObjOperacionDetalleInfo)
                            ' agregamos detalle
                            dr1("Procesado") = 1 ' marcamos renglon procesado
                        Next
                    Catch ex As Exception
                        Throw ex
                    End Try

                    ' The serie comes from column 1 of the first group row, or A when that cell is
                    ' blank. It is looked up only after the detail lines are built.
                    ObjSerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(IIf(Not IsDBNull(drw(0)(1)), drw(0)(1).ToString, "A"))
                    If ObjSerieInfo Is Nothing Then
                        MessageBox.Show("Serie ( " & drw(0)(1) & " ) no existe en F@cturak, se interrumpió el Proceso.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' A missing serie stops the whole run. Nothing from any workbook has
                        ' been passed to Save by this point.
                        Throw New Exception
                    End If
                    ' Each ID group is queued once built. The caller saves the queue after all
                    ' groups of all workbooks pass the checks, one call per pre-invoice.
                    Pendientes.Add(New KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo)(ObjSerieInfo, ObjOperacionInfo))
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Having no As clause, the function returns Object. It hands back the text it is given, and
    ''' Nothing when given Nothing.
    ''' </summary>
    Private Function verifyCell(ByVal field As String)
        If field IsNot String.Empty Then
            Return field
        Else
            Return String.Empty
        End If
    End Function

#End Region

End Class
