' Imports Excel workbooks of invoice lines as pre-invoices in F@cturak through a form with a grid.
' Import reads one .xls file, checks each line's RFC and client num_doc against the client
' catalog, and appends the lines to the in-memory table dtFILES that backs GridControl1; a failed
' check removes that file's lines again. Save reads each listed file again and groups its lines by
' the folio in the first cell into one operation with detail lines. Only after every file has
' built its operations does it call Save on each one and set IsPaid to 0 on the new document.
' CrateTableTmp must run before InitData and before any import, since both use dtFILES.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Acceso
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Exceptions.BusinessLayer
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA.DataAccess



Public Class xFEC750013


    ''' <summary>
    ''' Holds one row per accepted Excel line across all imported files. GridControl1 shows this
    ''' same instance, so adding, removing or clearing rows here changes the grid directly.
    ''' </summary>
    Dim dtFILES As DataTable
    Dim mOPERACIONES As List(Of CLS_OperacionInfo)
    Dim dtOPERACIONES As DataTable

    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()


        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' The order matters: the table is built first, then bound to the grid, then the layout is
    ''' restored. Save stays disabled until a file has been read with every check passing.
    ''' </summary>
    Private Sub xFEC750013_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SaveBarButtonItem.Enabled = False
            CrateTableTmp()
            InitData()
            RestoreDevexpressLayout(Me, GridView1)
        Catch ex As Exception
            MessageBox.Show("xFEC640011_Load : " & ex.Message)
        End Try
    End Sub
    Private Sub xFEC750013_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including the Me.Close in ReadFileData's error path.
        SaveDevexpressLayout(Me, GridView1)
    End Sub

    Private Sub ImportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarButtonItem.ItemClick
        Cursor = Cursors.WaitCursor
        ' Lets the wait cursor paint before the file dialog opens.
        Application.DoEvents()

        Try

            ImportFilePrefactura()
            ' Runs even when the dialog was cancelled or the file was rejected. Grouping by Folio
            ' shows the lines of one folio together.
            GridView1.OptionsView.ShowGroupPanel = True
            GridView1.Columns("Folio").GroupIndex = 1
        Catch ex As Exception
            MessageBox.Show("ImportBarButtonItem_ItemClick: " + ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Cursor = Cursors.WaitCursor
        Try
            Dim _dtFILES As DataTable
            ' This is the same dtFILES instance that InitData bound, so its rows are the lines
            ' accepted by every import in this window.
            _dtFILES = GridControl1.DataSource

            If _dtFILES IsNot Nothing AndAlso _dtFILES.Rows.Count > 0 Then
                Dim FileXls As String

                ' Saving reads again each Excel file named in the grid rows. Values edited in
                ' the grid's editable columns are not what gets saved. The folios are saved only
                ' after every folio of every file passes the checks.
                Dim Pendientes As New List(Of KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo))
                ' ToTable(True, ...) yields distinct file names. For example, three rows from
                ' a.xls and two from b.xls give two calls.
                For Each fileRow As DataRow In _dtFILES.DefaultView.ToTable(True, "FileExcel").Rows
                    FileXls = fileRow("FileExcel").ToString
                    SaveDataToPrefacturaMinetra(FileXls, Pendientes)
                Next
                ' If a Save or the UPDATE throws partway, the folios before it stay saved and the
                ' rest are not. The grid then keeps its rows and Save stays enabled.
                For Each kv As KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo) In Pendientes
                    Dim num_doc As Integer = New CLS_OperacionBAL().Save(kv.Key, kv.Value)
                    Dim ebk_book_1 As CLS_Book = New CLS_Book
                    ' The new document's header table is taken from the book of the folio's
                    ' series.
                    Dim table_pay As String = ebk_book_1.GetBook(kv.Key.BookId).HeaderTableName
                    ' The num_doc returned by Save selects the row, and the table name and values
                    ' are formatted straight into the SQL text.
                    SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET IsPaid ={1} WHERE (num_doc = {2});", table_pay, "0", num_doc), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Next

                MessageBox.Show("Información grabada correctamente como Pre-Facturas.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Empties the bound table and so the grid, but keeps its columns, so another
                ' import can follow.
                dtFILES.Clear()
                SaveBarButtonItem.Enabled = False

            End If

        Catch ex As Exception
            MessageBox.Show("bbtnGuardar_ItemClick: " + ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub
    Private Sub InitData()
        Try

            GridControl1.DataSource = dtFILES

        Catch ex As Exception
            MessageBox.Show("InitData : " & ex.Message)
        End Try
    End Sub

    '###################################################################################################
    ' Función: Importación de Archivos de Excel's para la Importación de Facturas a F@cturak-Minetra
    '###################################################################################################
    Private Sub ImportFilePrefactura()
        Try
            Dim [OF] As New OpenFileDialog
            Dim FileName As String
            Dim Criteria As String
            ' With Multiselect off, FileNames holds a single path and the loop runs once.
            [OF].Filter = "*.xls|*.xls"

            Const CParametro As String = "FileExcel"

            [OF].Multiselect = False

            If [OF].ShowDialog = Windows.Forms.DialogResult.OK Then

                For Each FileName In [OF].FileNames

                    ' Doubling single quotes keeps a path with an apostrophe valid inside the
                    ' quoted DataTable.Select literal. A file already in the grid is skipped
                    ' without a message.
                    Criteria = String.Format("{0}='{1}'", CParametro, FileName.Replace("'", "''"))
                    If dtFILES.Select(Criteria).Length = 0 Then
                        Call ReadFileData(FileName)
                    End If

                Next

            End If

        Catch ex As Exception

            System.Windows.Forms.MessageBox.Show("ImportFilePrefactura : " & ex.Message)

        End Try
    End Sub
    '########################################################################################################
    ' Función: Lectura de Archivos de Excel para la Importación de Facturas a F@cturak-Minetra
    '########################################################################################################
    Private Sub ReadFileData(FileExcel As String)
        Dim ds As DataSet
        Dim dt As DataTable
        Dim row As DataRow = Nothing
        Dim dr As DataRow
        Dim GBL_cls_Cliente As New CLS_ClienteDAO
        Dim NoRow As Integer = 1

        Try


            ' Only the first table of the returned DataSet is read.
            ds = CLS_Excel.GetExcelData(FileExcel)

            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then

                dt = ds.Tables(0)

                'verificar columna vacia si verifyCell(dr[col]) - de lo contrario maneja un error DBNULL
                For Each dr In dt.Rows

                    ' Only rows whose seventh cell (index 6, the client num_doc) is numeric count
                    ' as invoice lines. Title or blank rows are skipped but still counted in
                    ' NoRow.
                    If IsNumeric(dr.Item(6)) Then

                        Dim oCliente As CLS_ClienteInfo
                        ' This first lookup uses the RFC alone and supplies the trade name shown
                        ' in the grid.
                        oCliente = GBL_cls_Cliente.GetClienteByRfc(dr.Item(7).ToString.Trim)

                        If oCliente IsNot Nothing Then

                            ' The row is added to the grid before the num_doc check. If that check
                            ' fails, the rows read so far from this file are removed again, so the
                            ' file can be imported once it is corrected.
                            row = dtFILES.NewRow()
                            row("FileExcel") = FileExcel
                            row("Rfc") = verifyCell(dr(7).ToString)
                            row("Name") = oCliente.NombreComercial
                            ' Val reads only the leading number and gives 0 for empty text. For
                            ' example, "1,250.00" gives 1 because Val stops at the comma.
                            row("Subtotal") = Val(verifyCell(dr(10).ToString))
                            row("IVACalculado") = Val(verifyCell(dr(13).ToString))
                            row("Total") = Val(verifyCell(dr(14).ToString))
                            ' Folio is a Double column, so a non-numeric folio makes this
                            ' assignment throw. The Catch then closes the form.
                            row("Folio") = verifyCell(dr(0).ToString)
                            row("Descripcion") = verifyCell(dr(18).ToString)
                            row("Importe") = Val(verifyCell(dr(20).ToString))
                            dtFILES.Rows.Add(row)

                            Dim bal_cliente As New CLS_ClienteBAL
                            ' Validar si el Num_doc y el RFC corresponden al cliente
                            oCliente = bal_cliente.GetClienteByRfcNum_Doc(dr(7), dr(6))
                            ' The second lookup needs both RFC (cell 7) and num_doc (cell 6) to
                            ' match one catalog client.
                            If oCliente Is Nothing Then
                                MessageBox.Show("Renglón: (" & NoRow & ") Mensaje: " & _
                                    "Num_doc del Cliente(" & dr(6) & ") y RFC del Cliente(" & dr(7) & ") " & _
                                    "no concuerdan con la información del Catálogo de Clientes, favor de verificar.", "", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)

                                For Each fileRow As DataRow In dtFILES.Select(String.Format("FileExcel='{0}'", FileExcel.Replace("'", "''")))
                                    dtFILES.Rows.Remove(fileRow)
                                Next
                                SaveBarButtonItem.Enabled = False
                                ' Leaving here skips enabling Save. Rows from files accepted
                                ' earlier stay in the grid.
                                Exit Sub
                            End If
                        Else
                            MessageBox.Show("Renglón: (" & NoRow & ") Mensaje: RFC del Cliente(" & dr(7) & ")" & " no existe en el Catálogo de Clientes, favor de verificar.",
                                            "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            For Each fileRow As DataRow In dtFILES.Select(String.Format("FileExcel='{0}'", FileExcel.Replace("'", "''")))
                                dtFILES.Rows.Remove(fileRow)
                            Next
                            SaveBarButtonItem.Enabled = False
                            Exit Sub
                        End If

                    End If
                    ' Incremented for every row, numeric or not, so the row number in messages
                    ' counts all rows of the first table from 1.
                    NoRow += 1
                Next
            End If
            ' Also reached when no row was numeric, in which case the file adds nothing to the
            ' grid.
            SaveBarButtonItem.Enabled = True

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ReadFileData: " +
                                                 "Verifique la información del archivo de excel el renglón " & CStr(NoRow) &
                                                 " correspondiente al RFC (" & If(dr IsNot Nothing, dr(7).ToString, "") & ")" &
                                                 " se cerrará esta ventana para evitar cargar erróneas. " & ex.Message
                                                 )
            ' Closing the form discards everything imported in this window, including files
            ' accepted earlier.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    '''Esta Función realiza lo siguente:
    '''
    '''A) Creación de la Estructura de la Tabla Temporal para la Importación de Facturas 
    '''   a F@cturak-Minetra
    '''</summary>
    Private Sub CrateTableTmp()
        Try
            Dim GBLtb_dataTable As New DataTable("FILEs")

            ' Auto-increment numbers each grid row from 0 upward within this session. It is not
            ' filled from the Excel num_doc.
            Dim GBLdc_DataColumn As New DataColumn("NUM_DOC", GetType(Integer))

            GBLdc_DataColumn.AutoIncrement = True

            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            GBLdc_DataColumn = New DataColumn("FileExcel", GetType(String))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            GBLdc_DataColumn = New DataColumn("Rfc", GetType(String))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            GBLdc_DataColumn = New DataColumn("Name", GetType(String))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            ' Typed String, so the number from Val is stored as text. The lookup "Subtotal" in
            ' ReadFileData finds this column because DataRow name lookup ignores case when there
            ' is no exact match.
            GBLdc_DataColumn = New DataColumn("SubTotal", GetType(String))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            GBLdc_DataColumn = New DataColumn("IVACalculado", GetType(Double))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            GBLdc_DataColumn = New DataColumn("Total", GetType(Double))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            ' Being Double, Folio groups and sorts numerically in the grid.
            GBLdc_DataColumn = New DataColumn("Folio", GetType(Double))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            GBLdc_DataColumn = New DataColumn("Descripcion", GetType(String))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            GBLdc_DataColumn = New DataColumn("Importe", GetType(Double))
            GBLtb_dataTable.Columns.Add(GBLdc_DataColumn)

            dtFILES = GBLtb_dataTable

        Catch ex As Exception
            MessageBox.Show("CrateTableTmp : " & ex.Message)
        End Try
    End Sub

    Private Function SaveDataToPrefacturaMinetra(FileExcel As String, Pendientes As List(Of KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo))) As Integer

        Try

            ' The file is read again from disk, so its current contents are what get saved, not
            ' the grid rows.
            Dim ds As DataSet = CLS_Excel.GetExcelData(FileExcel)
            Dim dtDataTable As DataTable = Nothing

            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then

                dtDataTable = ds.Tables(0)
                ' Procesado marks lines already taken into a folio, so each line joins only one
                ' operation.
                dtDataTable.Columns.Add("Procesado", GetType(Integer))

                If Not dtDataTable.Columns.Contains("ID") Then
                    dtDataTable.Columns.Add("ID", GetType(String))
                End If

            End If


            For Each rowData As DataRow In dtDataTable.Rows
                rowData("Procesado") = 0
                If dtDataTable.Columns.Contains("ID") Then
                    ' Every row gets its ID from the trimmed first cell, which overwrites any ID
                    ' column the sheet already had.
                    rowData("ID") = rowData(0).ToString.Trim
                End If
            Next

            For Each rowData As DataRow In dtDataTable.Rows

                ' As at import, only rows whose num_doc cell is numeric start a folio. Only the
                ' first line of each folio is tested.
                If rowData("Procesado") = 0 AndAlso IsNumeric(rowData("column6")) Then
                    ' The ID text is used as it is, so it matches the ID of every line of the
                    ' same folio.
                    Dim id As String = rowData("ID").ToString
                    ' For example, lines with first cells 101, 101 and 102: the first pass takes
                    ' both 101 lines and marks them processed. The loop then skips the second 101
                    ' line, and 102 gets its own operation.
                    Dim rowArray As DataRow() = dtDataTable.Select(String.Format("Procesado = 0 and ID = '{0}'", id))

                    Dim bol_operacion As New CLS_OperacionBAL
                    Dim doc_operacion As CLS_OperacionInfo
                    Dim doc_operacion_detalle As CLS_OperacionDetalleInfo

                    Try
                        doc_operacion = New CLS_OperacionInfo
                        doc_operacion.FechaFactura = DateTime.Now

                        ' Header values come from the folio's first line. A DBNull cell falls back
                        ' to the default text.
                        doc_operacion.FormaPago = IIf(Not IsDBNull(rowArray(0)(3)), rowArray(0)(3).ToString, "EN UNA SOLA EXHIBICION")
                        doc_operacion.CondicionesPago = IIf(Not IsDBNull(rowArray(0)(4)), rowArray(0)(4).ToString, "CONTADO")
                        doc_operacion.MetodoPago = IIf(Not IsDBNull(rowArray(0)(5)), rowArray(0)(5).ToString, "TRANSFERENCIA ELECTRONICA")
                        ' Este valor se queda en blanco, el usuario coloca la serie desde la venta de Minetra

                        doc_operacion.MotivoDescuento = ""
                        doc_operacion.Moneda = IIf(Not IsDBNull(rowArray(0)(8)), rowArray(0)(8).ToString, "MXN")
                        doc_operacion.Paridad = IIf(Not IsDBNull(rowArray(0)(9)), rowArray(0)(9).ToString, "0")
                        doc_operacion.NumeroOrden = "0"
                        doc_operacion.NumeroRemision = "0"

                        Dim bll_cliente As New CLS_ClienteBAL
                        ' Uses the same RFC plus num_doc lookup that the import check passed.
                        doc_operacion.Receptor = bll_cliente.GetClienteByRfcNum_Doc(rowArray(0)(7), rowArray(0)(6))
                        Dim ObjCliente As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
                        ' The branch is looked up by the third cell of the folio's first line.
                        doc_operacion.Sucursal = ObjCliente.GetSucursal(rowArray(0)(2))
                        If doc_operacion.Sucursal Is Nothing Then
                            MessageBox.Show("Sucursal ( " & rowArray(0)(2) & " ) no existe en F@cturak, se interrumpió el Proceso.", "",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' The message is shown first, then the exception stops the loop.
                            ' No folio has gone through Save yet.
                            Throw New Exception
                        End If

                        doc_operacion.Subtotal = IIf(Not IsDBNull(rowArray(0)(10)), rowArray(0)(10).ToString, "0")
                        doc_operacion.DescuentoImporte = IIf(Not IsDBNull(rowArray(0)(11)), rowArray(0)(11).ToString, "0")
                        doc_operacion.TasaIva = IIf(Not IsDBNull(rowArray(0)(12)), rowArray(0)(12).ToString, "0")
                        doc_operacion.TotalIva = IIf(Not IsDBNull(rowArray(0)(13)), rowArray(0)(13).ToString, "0")

                        doc_operacion.TotalImporte = IIf(Not IsDBNull(rowArray(0)(14)), rowArray(0)(14).ToString, "0")
                        ' Every line of the folio is marked processed, whether or not it becomes a
                        ' detail line.
                        For Each rowDetName As DataRow In rowArray
                            doc_operacion_detalle = New CLS_OperacionDetalleInfo
                            doc_operacion_detalle.Cantidad = IIf(Not IsDBNull(rowDetName(15)), rowDetName(15).ToString, "0")
                            doc_operacion_detalle.Unidades = IIf(Not IsDBNull(rowDetName(16)), rowDetName(16).ToString, "0")
                            doc_operacion_detalle.Identificacion = IIf(Not IsDBNull(rowDetName(17)), rowDetName(17).ToString, "0")
                            doc_operacion_detalle.Descripcion = IIf(Not IsDBNull(rowDetName(18)), rowDetName(18).ToString, "SIN DESCRIPCION")
                            doc_operacion_detalle.ValorUnitario = IIf(Not IsDBNull(rowDetName(19)), rowDetName(19).ToString, "0")
                            doc_operacion_detalle.Importe = IIf(Not IsDBNull(rowDetName(20)), rowDetName(20).ToString, "0")

                            ' Lines with a quantity of 0 or less are left out of the detail.
                            If doc_operacion_detalle.Cantidad > 0 Then doc_operacion.Detalle.Add(doc_operacion_detalle)
                            rowDetName("Procesado") = 1
                        Next

                        ' These optional columns are read from the first line only when the sheet
                        ' has them.
                        If dtDataTable.Columns.Contains("Column21") Then
                            doc_operacion.Pago = rowArray(0)("Column21").ToString.Trim
                        End If

                        If dtDataTable.Columns.Contains("Column22") Then
                            doc_operacion.NumeroControl = rowArray(0)("Column22").ToString.Trim
                        End If

                        If dtDataTable.Columns.Contains("Column23") Then
                            doc_operacion.Observaciones5 = rowArray(0)("Column23").ToString.Trim
                        End If

                        If dtDataTable.Columns.Contains("Column24") Then
                            doc_operacion.Observaciones10 = rowArray(0)("Column24").ToString.Trim
                            ' ExtraNumerico10 gets the num_doc cell only when Column24 exists.
                            doc_operacion.ExtraNumerico10 = rowArray(0)("Column6").ToString.Trim
                        End If

                    Catch ex As Exception
                        Throw ex
                    End Try

                    Dim bll_serie As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                    ' The series is looked up by the second cell, using "A" when that cell is
                    ' DBNull.
                    Dim serieInfo_1 As CLS_SerieInfo = bll_serie.GetSeriesBySerie(IIf(Not IsDBNull(rowArray(0)(1)), rowArray(0)(1).ToString, "A"))
                    If serieInfo_1 Is Nothing Then
                        MessageBox.Show("Serie ( " & rowArray(0)(1) & " ) no existe en F@cturak, se interrumpió el Proceso.", "",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Throw New Exception
                    End If

                    ' The caller saves the folio once every folio of every file has passed.
                    Pendientes.Add(New KeyValuePair(Of CLS_SerieInfo, CLS_OperacionInfo)(serieInfo_1, doc_operacion))

                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    '''Esta Función devuelve el valor de la celda de la Hoja de Excel para tomar en cuenta
    '''el valor de una celda vacia. 
    '''
    '''</summary>
    Private Function verifyCell(ByVal field As String)
        ' IsNot compares references, and either branch returns text equal to field. Callers pass
        ' ToString output, so an empty cell arrives as an empty string. With no As clause the
        ' result is typed Object, which Val and the DataRow setter accept.
        If field IsNot String.Empty Then
            Return field
        Else
            Return String.Empty
        End If
    End Function

End Class
