' Loads pre-invoice rows from an .xls workbook into a grid, checks each row's customer against the
' customer catalogue, and on Save turns each group of rows sharing a first-column value into one
' saved operation. Load builds the in-memory table dtFILES and binds it to GridView1. Import reads
' a chosen file through ReadFileData, which appends rows to dtFILES and enables Save only when
' every row with a numeric customer number passes both catalogue checks. Save re-reads every
' distinct file named in dtFILES from disk rather than using the grid values, so each workbook
' must still be at its path. The Save button's enabled state gates the two steps: a failed check
' or a finished save turns it off.
Imports Core = System.Data
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess

Public Class xFEC640013
    
    ''' <summary>
    ''' Grid rows, one per accepted sheet row, each tagged with the path of its file; Import appends
    ''' to it, and RemoveFileRows and a finished Save remove rows from it.
    ''' </summary>
    Private dtFILES As DataTable
    Private mOPERACIONES As List(Of CLS_OperacionInfo)
    Private dtOPERACIONES As DataTable
#Region " Accion del Formulario "

    ''' <summary>
    ''' CrateTableTmp must run before InitData, because InitData binds dtFILES to the grid; the
    ''' saved grid layout is restored only after that binding.
    ''' </summary>
    Private Sub xFEC640013_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try
            '*************************************************+
            '* Inicializamos los objetos del formulario
            ' ************************************************

            '*************************************************+
            '* Iniciamos los objetos generales para
            '* Nuevo, Eliminar,Salvar, Imprimir , Ayuda
            ' ************************************************
            Me.SaveBarButtonItem.Enabled = False

            Call CrateTableTmp()
            '*************************************************+
            '* Inicializacion de los Datos en el Grid principal
            ' ************************************************

            Call InitData()
            MOD_General.RestoreDevexpressLayout(Me, Me.GridView1)

        Catch ex As Exception
            MessageBox.Show("xFEC640011_Load : " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the grid layout on close so the next Load can restore it.
    ''' </summary>
    Private Sub xFEC640013_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        MOD_General.SaveDevexpressLayout(Me, Me.GridView1)
    End Sub

#End Region

#Region " Acciones del Usuario "

#Region " Bar Button "

    Private Sub ImportBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarButtonItem.ItemClick
        Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor be processed before the file dialog and the workbook read
        ' hold the thread.
        Application.DoEvents()
        Try
            Call ImportFilePrefactura()
            ' Grouping by Folio after each import shows together the rows that Save combines into
            ' one operation.
            GridView1.OptionsView.ShowGroupPanel = True
            GridView1.Columns("Folio").GroupIndex = 1

        Catch ex As Exception
            MessageBox.Show("ImportBarButtonItem_ItemClick: " & ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Cursor = Cursors.WaitCursor
        Try
            ' The grid source is dtFILES, set in InitData.
            Dim dt As DataTable = Me.GridControl1.DataSource
            If Not (dt Is Nothing) Then
                If dt.Rows.Count > 0 Then
                    ' Each file named in the grid is saved once.
                    For Each FileRow As DataRow In dt.DefaultView.ToTable(True, "FileExcel").Rows
                        ' Files are saved one after another; if one throws, the files before it
                        ' stay saved, and dtFILES and the Save button are left as they were.
                        Call SaveDataToPrefacturaMinetra(FileRow.Item("FileExcel").ToString)
                    Next
                    MessageBox.Show("Información grabada correctamente como Pre-Facturas.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Clearing the table empties the grid, and disabling Save keeps the same files
                    ' from being saved twice.
                    Me.dtFILES.Clear()
                    Me.SaveBarButtonItem.Enabled = False
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("bbtnGuardar_ItemClick: " & ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " Botones "


#End Region

#End Region

#Region " Acciones de Datos "

    ''' <summary>
    ''' Binds the grid once to dtFILES; later row changes to dtFILES show in the grid without
    ''' rebinding.
    ''' </summary>
    Private Sub InitData()
        Try
            '*************************************************+
            '* Inicialiamos los datos del Grid Principal
            ' ************************************************
            Me.GridControl1.DataSource = Me.dtFILES

        Catch ex As Exception
            MessageBox.Show("InitData : " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for one .xls file and reads it unless it is already in the grid.
    ''' </summary>
    Private Sub ImportFilePrefactura()
        Try
            Dim ofd As New OpenFileDialog
            ofd.Filter = "*.xls|*.xls"
            ofd.Multiselect = False
            If ofd.ShowDialog = DialogResult.OK Then
                Dim filtro As String
                For Each FileExcel As String In ofd.FileNames
                    ' Single quotes are doubled so a path such as C:\Ventas'01.xls stays a valid
                    ' Select expression: FileExcel='C:\Ventas''01.xls'.
                    filtro = String.Format("{0}='{1}'", "FileExcel", FileExcel.Replace("'", "''"))
                    ' A file already present in dtFILES is not read again, so importing it twice
                    ' adds no rows.
                    If Me.dtFILES.Select(filtro).Length = 0 Then
                        Call ReadFileData(FileExcel)
                    End If
                Next

            End If
        Catch ex As Exception
            MessageBox.Show("ImportFilePrefactura : " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Copies one workbook's first sheet into dtFILES, stopping at the first row that fails a
    ''' catalogue check.
    ''' </summary>
    Private Sub ReadFileData(FileExcel As String)
        Dim dr As Core.DataRow = Nothing
        Dim semaforoCliente As CLS_ClienteDAO = New CLS_ClienteDAO()
        ' indice_renglon counts every sheet row from 1, skipped rows included; if row 0 has no
        ' numeric customer number and row 1 fails, the message names row 2.
        Dim indice_renglon As Integer = 1
        Try
            ' Column positions are fixed by the sheet layout: 0 folio, 6 customer number, 7 RFC,
            ' 10 subtotal, 13 IVA, 14 total, 18 description, 20 line amount.
            ' SaveDataToPrefacturaMinetra reads the same positions, so both must change together.
            Dim ds As Core.DataSet = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(FileExcel)
            Dim dt As Core.DataTable

            If Not ds Is Nothing Then
                If ds.Tables.Count > 0 Then

                    dt = ds.Tables(0)
                    For Each row As DataRow In dt.Rows
                        ' Only rows with a numeric value at position 6 are checked and loaded; all
                        ' other rows are passed over without a message.
                        If IsNumeric(row(6)) Then
                            ' First check: the RFC alone must exist in the catalogue; the entry's
                            ' trade name fills the Name column.
                            Dim info As CLS_ClienteInfo = semaforoCliente.GetClienteByRfc(row(7).ToString().Trim())
                            If Not info Is Nothing Then
                                ' The row is added to the grid before the customer number check.
                                ' On a mismatch the file's rows are removed and Save stays disabled.
                                dr = dtFILES.NewRow()
                                dr.Item("FileExcel") = FileExcel
                                dr.Item("Rfc") = verifyCell(row(7))
                                dr.Item("Name") = info.NombreComercial
                                ' Val reads the leading number of the text, so "1234.5" gives
                                ' 1234.5, while "1,234.50" gives 1 because Val stops at the comma.
                                dr.Item("Subtotal") = Val(verifyCell(row(10)))
                                dr.Item("IVACalculado") = Val(verifyCell(row(13)))
                                dr.Item("Total") = Val(verifyCell(row(14)))
                                dr.Item("Folio") = verifyCell(row(0))
                                dr.Item("Descripcion") = verifyCell(row(18).ToString())
                                dr.Item("Importe") = Val(verifyCell(row(20).ToString()))
                                dtFILES.Rows.Add(dr)

                                ' Second check: the RFC and customer number together must match a
                                ' catalogue entry, the same pair Save later uses to find the
                                ' receiver.
                                info = New CLS_ClienteBAL().GetClienteByRfcNum_Doc(row(7), row(6))
                                If info Is Nothing Then
                                    MessageBox.Show("Renglón: (" & indice_renglon & ") Mensaje: Num_doc del Cliente(" & row(6) & ") y RFC del Cliente(" & row(7) & ") no concuerdan con la información del Catálogo de Clientes, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' Removing the file's rows undoes the partial load, including
                                    ' rows accepted before this one.
                                    Call RemoveFileRows(FileExcel)
                                    Me.SaveBarButtonItem.Enabled = False
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show("Renglón: (" & indice_renglon & ") Mensaje: RFC del Cliente(" & row(7) & ") no existe en el Catálogo de Clientes, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Call RemoveFileRows(FileExcel)
                                Me.SaveBarButtonItem.Enabled = False
                                Exit Sub
                            End If
                        End If
                        indice_renglon = indice_renglon + 1
                    Next

                End If
            End If
            ' Reached after the whole sheet passes, and also when the workbook yields no table.
            Me.SaveBarButtonItem.Enabled = True
        Catch ex As Exception
            MessageBox.Show("ReadFileData: Verifique la información del archivo de excel el renglón " & indice_renglon & " se cerrará esta ventana para evitar cargar erróneas. " + ex.Message)
            ' Any exception closes the whole form, so rows loaded from earlier files are lost
            ' along with this file's partial rows.
            Close()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the empty dtFILES schema; column names must match those written in ReadFileData and
    ''' the FileExcel name read by Save and RemoveFileRows.
    ''' </summary>
    Private Sub CrateTableTmp()
        Try
            Dim dt As Core.DataTable = New DataTable("FILEs")
            Dim column As DataColumn
            ' NUM_DOC numbers rows as they are added, starting at 0 with step 1 by the DataColumn
            ' defaults; it is not read from the sheet.
            column = New DataColumn("NUM_DOC", GetType(Integer))
            column.AutoIncrement = True
            dt.Columns.Add(column)
            column = New DataColumn("FileExcel", GetType(String))
            dt.Columns.Add(column)
            column = New DataColumn("Rfc", GetType(String))
            dt.Columns.Add(column)
            column = New DataColumn("Name", GetType(String))
            dt.Columns.Add(column)
            column = New DataColumn("SubTotal", GetType(String))
            dt.Columns.Add(column)
            column = New DataColumn("IVACalculado", GetType(Double))
            dt.Columns.Add(column)
            column = New DataColumn("Total", GetType(Double))
            dt.Columns.Add(column)
            ' Folio is text, as SaveDataToPrefacturaMinetra reads it, so a folio that is not a
            ' number is shown as written.
            column = New DataColumn("Folio", GetType(String))
            dt.Columns.Add(column)
            column = New DataColumn("Descripcion", GetType(String))
            dt.Columns.Add(column)
            column = New DataColumn("Importe", GetType(Double))
            dt.Columns.Add(column)

            Me.dtFILES = dt

        Catch ex As Exception
            MessageBox.Show("CrateTableTmp : " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads one workbook and saves one operation per distinct trimmed value at position 0, with
    ''' lines taken from every row that shares it.
    ''' </summary>
    Private Function SaveDataToPrefacturaMinetra(FileExcel As String) As Integer
        Try
            Dim ds As Core.DataSet = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(FileExcel)
            Dim dt As Core.DataTable = Nothing
            If Not ds Is Nothing Then
                If ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                    ' Procesado marks rows already put into an operation; ID holds the trimmed
                    ' position-0 value used to group rows.
                    dt.Columns.Add("Procesado", GetType(Integer))
                    If Not (dt.Columns.Contains("ID")) Then
                        dt.Columns.Add("ID", GetType(String))
                    End If
                End If
            End If
            For Each row As DataRow In dt.Rows
                row.Item("Procesado") = 0
                If dt.Columns.Contains("ID") Then
                    row.Item("ID") = row.Item(0).ToString().Trim()
                End If

            Next


            Dim listOp As CLS_OperacionInfo
            For Each rowTmp As DataRow In dt.Rows

                If rowTmp.Item("Procesado") = 0 Then
                    ' Rows whose column named column6 is not numeric start no operation.
                    If IsNumeric(rowTmp("column6")) Then
                        Dim NUm_doc As String = rowTmp.Item("ID").ToString()
                        ' Rows with IDs 100, 100, 101 give one operation of two rows for 100; the
                        ' second 100 row is then skipped as processed, and 101 gives its own
                        ' operation.
                        Dim SelectDR() As DataRow = dt.Select(String.Format("Procesado = 0 and ID = '{0}'", NUm_doc))
                        Dim oOperacionBAL As New CLS_OperacionBAL

                        Try

                            listOp = New CLS_OperacionInfo
                            ' Header
                            listOp.FechaFactura = DateTime.Now
                            ' Header fields come only from the first row of the group; other rows'
                            ' values in positions 3 to 14 are ignored, and blank cells take the
                            ' defaults given here.
                            listOp.FormaPago = IIf(Not IsDBNull(SelectDR(0).Item(3)), SelectDR(0).Item(3).ToString, "EN UNA SOLA EXHIBICION")
                            listOp.CondicionesPago = IIf(Not IsDBNull(SelectDR(0).Item(4)), SelectDR(0).Item(4).ToString, "CONTADO")
                            listOp.MetodoPago = IIf(Not IsDBNull(SelectDR(0).Item(5)), SelectDR(0).Item(5).ToString, "TRANSFERENCIA ELECTRONICA")
                            listOp.MotivoDescuento = ""
                            listOp.Moneda = IIf(Not IsDBNull(SelectDR(0).Item(8)), SelectDR(0).Item(8).ToString, "MXN")
                            listOp.Paridad = IIf(Not IsDBNull(SelectDR(0).Item(9)), SelectDR(0).Item(9).ToString, "0")
                            listOp.NumeroOrden = "0"
                            listOp.NumeroRemision = "0"
                            Dim oClienteDal As CLS_ClienteBAL = New CLS_ClienteBAL
                            ' The receiver is found by the same RFC and customer-number pair that
                            ' ReadFileData checked.
                            listOp.Receptor = oClienteDal.GetClienteByRfcNum_Doc(SelectDR(0).Item(7), SelectDR(0).Item(6))
                            Dim oSucursalDal As BusinessLayer.CLS_SucursalBAL = New BusinessLayer.CLS_SucursalBAL
                            listOp.Sucursal = oSucursalDal.GetSucursal(SelectDR(0).Item(2))

                            ' A missing branch stops the whole save after its message; operations
                            ' saved earlier, from this file or earlier files, stay saved.
                            If listOp.Sucursal Is Nothing Then
                                MessageBox.Show("Sucursal ( " & SelectDR(0).Item(2) & " ) no existe en F@cturak, se interrumpió el Proceso.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Throw New Exception()
                            End If

                            ' Detalle 
                            listOp.Subtotal = IIf(Not IsDBNull(SelectDR(0).Item(10)), SelectDR(0).Item(10).ToString, "0")
                            listOp.DescuentoImporte = IIf(Not IsDBNull(SelectDR(0).Item(11)), SelectDR(0).Item(11).ToString, "0")
                            listOp.TasaIva = IIf(Not IsDBNull(SelectDR(0).Item(12)), SelectDR(0).Item(12).ToString, "0")
                            listOp.TotalIva = IIf(Not IsDBNull(SelectDR(0).Item(13)), SelectDR(0).Item(13).ToString, "0")
                            listOp.TotalImporte = IIf(Not IsDBNull(SelectDR(0).Item(14)), SelectDR(0).Item(14).ToString, "0")

                            Dim DetOperacionInfo As CLS_OperacionDetalleInfo

                            For Each row As DataRow In SelectDR
                                DetOperacionInfo = New CLS_OperacionDetalleInfo
                                DetOperacionInfo.Cantidad = IIf(Not IsDBNull(row.Item(15)), row.Item(15).ToString, "0")
                                DetOperacionInfo.Unidades = IIf(Not IsDBNull(row.Item(16)), row.Item(16).ToString, "0")
                                DetOperacionInfo.Identificacion = IIf(Not IsDBNull(row.Item(17)), row.Item(17).ToString, "0")
                                DetOperacionInfo.Descripcion = IIf(Not IsDBNull(row.Item(18)), row.Item(18).ToString, "SIN DESCRIPCION")
                                DetOperacionInfo.ValorUnitario = IIf(Not IsDBNull(row.Item(19)), row.Item(19).ToString, "0")
                                DetOperacionInfo.Importe = IIf(Not IsDBNull(row.Item(20)), row.Item(20).ToString, "0")

                                ' A line whose quantity is not above zero is left off the
                                ' operation, but its row is still marked processed.
                                If DetOperacionInfo.Cantidad > 0 Then
                                    listOp.Detalle.Add(DetOperacionInfo)
                                End If
                                ' Marking every row of the group keeps the outer loop from
                                ' starting another operation for the same ID.
                                row("Procesado") = 1 'Procesado
                            Next
                        Catch ex As Exception
                            Throw ex
                        End Try
                        'Buscar numero de seria a partir del que se envia en el archivo de excel
                        Dim InfoSerie As CLS_SerieInfo = New BusinessLayer.CLS_SerieBAL().GetSeriesBySerie(IIf(Not IsDBNull(SelectDR(0).Item(1)), SelectDR(0).Item(1).ToString, "A"))

                        ' The series comes from position 1, defaulting to A; an unknown series
                        ' stops the save before this group is stored.
                        If InfoSerie Is Nothing Then
                            MessageBox.Show("Serie ( " & SelectDR(0).Item(1) & " ) no existe en F@cturak, se interrumpió el Proceso.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Throw New Exception()
                        End If
                        ' Save returns the number of the new operation, used next as num_doc.
                        Dim op As Integer = New CLS_OperacionBAL().Save(InfoSerie, listOp)

                        ' The header table to update is the one named by the book that the series
                        ' belongs to.
                        Dim NameTableGenerateFACTURA As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(InfoSerie.BookId).HeaderTableName

                        ' The new document's header row gets IsPaid set to 0.
                        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET IsPaid ={1} WHERE (num_doc = {2});", NameTableGenerateFACTURA, "0", op), LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)

                    End If
                End If
            Next
        Catch ex As Exception
            ' Errors go up to SaveBarButtonItem_ItemClick, which shows them.
            Throw ex
        End Try
    End Function

    Private Sub RemoveFileRows(FileExcel As String)
        ' Select returns an array of the matching rows, so they can be removed from dtFILES while
        ' looping; quotes are doubled as in ImportFilePrefactura.
        For Each r As DataRow In Me.dtFILES.Select(String.Format("{0}='{1}'", "FileExcel", FileExcel.Replace("'", "''")))
            Me.dtFILES.Rows.Remove(r)
        Next
    End Sub

    ''' <summary>
    ''' Hands the cell text back as given; callers pass it to Val or store it in dtFILES.
    ''' </summary>
    Private Function verifyCell([field] As String)

        If [field] IsNot String.Empty Then

            Return [field]

        End If
        Return String.Empty

    End Function

#End Region

End Class
