' Imports pipe-delimited .tck files and XML files from configured input folders as pending
' operations, and refreshes the form's pending-operations grid afterward. The .tck handler parses
' each file's records into a CLS_OperacionInfo and checks its totals against the sums of its
' lines. It then saves it through CLS_OperacionBAL and moves the file to a Procesados or Error
' subfolder. The XML handler either hands off to ImportXMLOnQ when configuration selects it or
' passes each file to CLS_XMLNavisionBAL, and both XML paths first strip spaces and commas from
' file names with comprobarArchivo and rescan the folder. Each import run that completes, and each
' subset button, ends with InitData, which reloads dtOperationTable and rebinds the grid through
' LoadGridDataSource using the form-level fields PreFacturasPorUsuario, Campos and ViewSeries.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Presentation
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Entityobjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Xtras.Interfaces
Imports DevExpress.XtraCharts
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports DevExpress.XtraReports.UI
Imports System.IO
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Class Member Declarations "

#End Region

    ''' <summary>
    ''' Processes every .tck file in the configured input folder one at a time. Each file becomes
    ''' one operation, and a file that fails parsing or the total checks is moved to Error instead
    ''' of being saved. An exception outside the per-file read, for example from the series lookup
    ''' or Save, is caught by the outer handler. That ends the whole batch, leaves the current file
    ''' in the input folder and skips the count message and the grid refresh.
    ''' </summary>
    Private Sub bbtnImportMicrosPOS_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportMicrosPOS.ItemClick
        Try
            Dim DefaultsBAL As New CLS_GalbedexOnQBAL
            Dim InputPath As String = DefaultsBAL.LoadGeneralConfiguracion.DirectorioDeEntrada

            InputPath = Funciones.mod_path_(InputPath.Trim)
            Dim serieManual As String = ""
            serieManual = DefaultsBAL.LoadGeneralConfiguracion().Serie
            ' The shared input directory is set after the path has been normalized, while the XML
            ' handler stores the raw configured value before normalizing.
            MOD_General.gSystemConfig.InputDirectory = InputPath
            If String.IsNullOrEmpty(InputPath.Trim) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos CSV")
                Exit Sub
            ElseIf Not Directory.Exists(InputPath) Then
                MessageBox.Show("No existe el Directorio de Entrada para los Archivos Micros: " & InputPath)
                Exit Sub
            End If

            Dim TotalImportados As Integer = 0
            Dim Archivos() As String
            Dim ArchivoMicrosPOS As String
            Dim InputFileFullName As String

            ' GetFiles searches only the top level of the folder, so the Procesados and Error
            ' subfolders are never rescanned. A three-character extension pattern like this one
            ' also matches longer extensions that start with tck.
            Archivos = Directory.GetFiles(InputPath, "*.tck")
            If Not Archivos Is Nothing AndAlso Archivos.Length > 0 Then
                For Each ArchivoMicrosPOS In Archivos
                    Dim MicrosPOSFileInfo As New FileInfo(ArchivoMicrosPOS)
                    InputFileFullName = MicrosPOSFileInfo.FullName

                    ' The file can disappear between listing and opening, so a missing file is
                    ' silently skipped and is neither counted nor moved.
                    If File.Exists(InputFileFullName) Then
                        Dim sr As StreamReader = Nothing
                        ' Reads with the system default encoding, so non-ASCII descriptions depend
                        ' on the code page the file was written in.
                        sr = New StreamReader(InputFileFullName, System.Text.Encoding.Default)
                        Dim Operacion As New CLS_OperacionInfo

                        ' The invoice date is the moment of import, not a value from the file, and
                        ' payment terms, currency and a parity of 1 are fixed for every imported
                        ' file.
                        Operacion.FechaFactura = Now
                        Operacion.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                        Operacion.CondicionesPago = "UNA SOLA EXHIBICION"
                        Operacion.MetodoPago = "EFECTIVO"
                        Operacion.Moneda = "MXN"
                        Operacion.Paridad = 1
                        Dim DetalleOperacion As CLS_OperacionDetalleInfo
                        Dim Sumatorias As Double = 0
                        Dim SumatoriasIVA As Double = 0
                        Dim SumatoriasSBE As Double = 0

                        Dim SumatoriasIVADescuento As Double = 0
                        Dim SumatoriasDescuento As Double = 0
                        Dim SumatoriasSubTotalDescuento As Double = 0
                        ' Only a line that can't be read and the two total checks below can
                        ' clear this flag.
                        Dim OperacionExitosa As Boolean = True
                        ' The inner Try confines a read or parse failure to this file, turning it
                        ' into a failed operation. The Finally closes the reader before the file
                        ' is moved, because an open reader would keep the file locked and make
                        ' File.Move fail.
                        Try
                        While Not sr.EndOfStream
                            Dim strArchivoInicial As String = ""
                            strArchivoInicial = sr.ReadLine
                            Dim strLineaSeparada = Split(strArchivoInicial, "|")
                            If Not strLineaSeparada Is Nothing AndAlso strArchivoInicial.Trim <> String.Empty Then
                                ' The first pipe field selects the record type (T, I, M, S or D),
                                ' and any other type is ignored. A line with fewer fields than the
                                ' indexes read below throws. That file then goes to the Error
                                ' folder and the batch goes on with the next file.
                                Select Case strLineaSeparada(0)
                                    ' For a header like T|1234|x|07|..., NumeroControl becomes
                                    ' "07-1234", built from the fourth field then the second. The
                                    ' header's field 10 is the total that the later check compares
                                    ' against.
                                    Case "T"
                                        '+++++++++++++++++++++++++++ Encabezado +++++++++++++++++++++++++++++
                                        Operacion.NumeroControl = String.Format("{0}-{1}", strLineaSeparada(3), strLineaSeparada(1))
                                        Operacion.TotalImporte = strLineaSeparada(10)
                                    Case "I"
                                        '++++++++++++++++++++++++++++ IVA +++++++++++++++++++++++++++++
                                        Operacion.TasaIva = strLineaSeparada(6)
                                        Operacion.TotalIva = strLineaSeparada(10)
                                    Case "M"
                                        '+++++++++++++++++++++++++++ Detalles +++++++++++++++++++++++++++++
                                        DetalleOperacion = New CLS_OperacionDetalleInfo
                                        DetalleOperacion.Cantidad = strLineaSeparada(6)
                                        DetalleOperacion.Identificacion = ""
                                        DetalleOperacion.ValorUnitario = strLineaSeparada(7)
                                        DetalleOperacion.Descripcion = strLineaSeparada(12)
                                        DetalleOperacion.Importe = strLineaSeparada(8)
                                        DetalleOperacion.IvaImporte = strLineaSeparada(9)
                                        DetalleOperacion.Unidades = "Servicio"
                                        Operacion.Detalle.Add(DetalleOperacion)

                                        ' String fields become numbers through Visual Basic
                                        ' conversion, which follows the current culture's decimal
                                        ' separator. A non-numeric field throws and sends the
                                        ' file to the Error folder.
                                        Sumatorias += CDbl(DetalleOperacion.Importe)
                                        SumatoriasIVA += CDbl(DetalleOperacion.IvaImporte)
                                    Case "S"
                                        '+++++++++++++++++++++++++++++ SBE ++++++++++++++++++++++++++++++
                                        SumatoriasSBE += strLineaSeparada(10)
                                    Case "D"
                                        ' D records accumulate three discount columns: field 8 is
                                        ' later taken off the subtotal, field 9 off the IVA sum,
                                        ' and field 10 becomes DescuentoImporte.
                                        SumatoriasSubTotalDescuento += strLineaSeparada(8)
                                        SumatoriasDescuento += strLineaSeparada(9)
                                        SumatoriasIVADescuento += strLineaSeparada(10)
                                End Select

                            End If

                        End While
                        Catch ex As Exception
                            OperacionExitosa = False
                        Finally
                        sr.Close()
                        sr.Dispose()
                        End Try
                        'Validamos sumatorias
                        SumatoriasIVA -= Math.Abs(SumatoriasDescuento)
                        Sumatorias -= Math.Abs(SumatoriasSubTotalDescuento)
                        If Operacion.TotalIva <> Math.Round(SumatoriasIVA, 2) Then
                            OperacionExitosa = False
                        End If
                        ' Continuing the example, the T total must equal 140 + 22.4 + 5 = 167.4.
                        ' Each part is rounded to two decimals before adding, so small
                        ' floating-point residues in the sums don't fail the check.
                        If Operacion.TotalImporte <> Math.Round(Math.Round(Sumatorias, 2) + Math.Round(SumatoriasIVA, 2) + Math.Round(SumatoriasSBE, 2), 2) Then
                            OperacionExitosa = False
                        End If
                        If OperacionExitosa Then
                            ' The saved subtotal is the discounted sum of M amounts, and the SBE
                            ' total is kept only in ExtraNumerico1.
                            Operacion.Subtotal = Sumatorias
                            ' DescuentoImporte takes the absolute value, so discounts written with
                            ' either sign in the file are stored as positive.
                            Operacion.DescuentoImporte = Math.Abs(SumatoriasIVADescuento)
                            Operacion.TotalIva = Operacion.TotalIva
                            Operacion.ISHImporte = 0
                            Operacion.ExtraNumerico1 = SumatoriasSBE
                            ' The stored total is recomputed without SBE, so in the example it
                            ' becomes 140 + 0 + 22.4 = 162.4 rather than the file's 167.4.
                            Operacion.TotalImporte = Operacion.Subtotal + Operacion.ISHImporte + Operacion.TotalIva


                            'Loading serie
                            Dim serie As New CLS_SerieInfo
                            Dim serieBAL As New BusinessLayer.CLS_SerieBAL
                            ' The series comes from the configured Serie read at the start and
                            ' supplies the BookId for the operation.
                            serie = serieBAL.GetSeriesBySerie(serieManual)

                            'Loading sucursal
                            Dim sucursal As New CLS_SurcursalInfo
                            Dim sucursalBAL As New BusinessLayer.CLS_SucursalBAL
                            ' Branch id 1 is used for every imported operation.
                            sucursal = sucursalBAL.GetSucursal(1)

                            Operacion.BookId = serie.BookId
                            Operacion.Sucursal = sucursal

                            'Saving
                            Dim bal As New CLS_OperacionBAL
                            bal.Save(serie, Operacion)

                            'Moviendo el archivo
                            TotalImportados += 1
                            ' Successful files go to a Procesados subfolder of the input path,
                            ' created on first use. An earlier file with the same name there is
                            ' deleted first because the two-argument File.Move does not overwrite.
                            Dim ProcessedPath As String = InputPath & "Procesados" & "\"
                            If Not Directory.Exists(ProcessedPath) Then Directory.CreateDirectory(ProcessedPath)
                            Dim ProcessedFilePath As String = Path.Combine(ProcessedPath, MicrosPOSFileInfo.Name())
                            If File.Exists(ProcessedFilePath) Then File.Delete(ProcessedFilePath)
                            File.Move(MicrosPOSFileInfo.FullName, ProcessedFilePath)
                        Else
                            ' Moviendo el archivo a CARPETA DE ERRORES
                            Dim ProcessedPath As String = InputPath & "Error" & "\"
                            If Not Directory.Exists(ProcessedPath) Then Directory.CreateDirectory(ProcessedPath)
                            Dim ProcessedFilePath As String = Path.Combine(ProcessedPath, MicrosPOSFileInfo.Name())
                            If File.Exists(ProcessedFilePath) Then File.Delete(ProcessedFilePath)
                            File.Move(MicrosPOSFileInfo.FullName, ProcessedFilePath)

                        End If
                    End If
                Next
            End If

            ' The count is shown even when it is zero, and the grid is reloaded so that newly
            ' saved operations appear.
            MessageBox.Show("Total de Facturas Importadas: " & TotalImportados)
            Me.TempGridCheckMarksSelection.ClearSelection()
            Call InitData()
        Catch Ex As Exception
            MessageBox.Show(String.Format("bbtnExcel_ItemClick: {0}", Ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Chooses between two XML importers. When this path is taken, each *.xml file in the
    ''' configured folder is first renamed without spaces or commas and then handed to
    ''' CLS_XMLNavisionBAL.ImportXMLMGARZA together with the loaded configuration.
    ''' </summary>
    Private Sub bbtnImportNavision_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnImportNavision.ItemClick
        Try
            Dim RenvovikOnQDefaultBAL As CLS_GalbedexOnQBAL

            If Not GeneralConfig Is Nothing Then
                ' Only when both settings match does the OnQ importer run. Otherwise, including
                ' when GeneralConfig is Nothing, the Navision path below is used. ImportXMLOnQ
                ' reads the RenvovikOnQConfigInfo field loaded here.
                If GeneralConfig.ImportProcessPrefacturas = 2 Then
                    RenvovikOnQDefaultBAL = New CLS_GalbedexOnQBAL
                    RenvovikOnQConfigInfo = RenvovikOnQDefaultBAL.LoadGeneralConfiguracion
                    If RenvovikOnQConfigInfo.TipoInterfaz = 4 Then
                        ImportXMLOnQ()
                        Exit Sub
                    End If
                End If
            End If

            Dim Cont As Integer = 0
            Dim DefaultsBAL As New CLS_XMLNavisionBAL
            ' The configuration is loaded again below to pass to each import, so both reads come
            ' from the same source.
            Dim InputPath As String = DefaultsBAL.LoadGeneralConfiguracion().DirectorioEntrada

            MOD_General.gSystemConfig.InputDirectory = InputPath

            InputPath = Funciones.mod_path_(InputPath.Trim)

            If String.IsNullOrEmpty(InputPath.Trim) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos XML")
                Exit Sub
            ElseIf Not Directory.Exists(InputPath) Then
                MessageBox.Show("No existe el Directorio de Entrada para los Archivos XML: " & InputPath)
                Exit Sub
            End If

            Dim Values As New CLS_XMLNavisionBAL
            Dim XMLNavisionConfig As CLS_XMLNavisionInfo = Values.LoadGeneralConfiguracion

            Dim Files() As String = Directory.GetFiles(InputPath, "*.xml")
            If Not Files Is Nothing AndAlso Files.Length > 0 Then

                Dim fileXMLNavision As String
                Dim File As FileInfo
                Dim FileName As String
                ' First pass: each file is copied to its cleaned name and the original deleted.
                ' When the name has nothing to strip, the target path is the file itself, so it
                ' already exists and nothing happens. A file whose cleaned name collides with
                ' another existing file keeps its original name and is still imported in the
                ' second pass.
                For Each fileXMLNavision In Files
                    File = New FileInfo(fileXMLNavision)
                    FileName = comprobarArchivo(File)

                    If Not System.IO.File.Exists(String.Format("{0}\{1}", File.Directory.FullName, FileName)) Then
                        System.IO.File.Copy(File.FullName, String.Format("{0}\{1}", File.Directory.FullName, FileName))
                        System.IO.File.Delete(File.FullName)
                    End If

                Next

                ' The folder is listed again so the second pass sees the renamed files instead of
                ' the now-deleted originals.
                Files = Directory.GetFiles(InputPath, "*.xml")
                For Each fileXMLNavision In Files
                    Dim infoxml = New FileInfo(fileXMLNavision)
                    Dim XMLnavisionBAL As New CLS_XMLNavisionBAL
                    ' Every file passed to the importer is counted whatever the result, unlike
                    ' ImportXMLOnQ, which counts only imports that return True. An exception from
                    ' one file stops the loop, and the outer handler shows it without refreshing
                    ' the grid.
                    XMLnavisionBAL.ImportXMLMGARZA(infoxml, XMLNavisionConfig)
                    Cont += 1
                Next
            End If

            If Cont > 0 Then MessageBox.Show("Total de Facturas Importadas: " & Cont)

            ' Clean up Check Marks Selection
            If Me.GridView1.RowCount > 0 Then Me.TempGridCheckMarksSelection.ClearSelection()

            ' Refreshing data grid
            Call InitData()
        Catch Ex As Exception
            MessageBox.Show(String.Format("bbtnImportNavision_ItemClick: {0}", Ex.Message))
        End Try
    End Sub

    Private Sub SalirBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SalirBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the pending-items form with the same series filter, as a non-modal MDI child when this
    ''' form has an MDI parent and as a modal dialog otherwise.
    ''' </summary>
    Private Sub BarLargeButtonItemPendientes_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemPendientes.ItemClick
        Dim Form As New xFEC510010
        If Me.MdiParent IsNot Nothing Then
            Form.MdiParent = Me.MdiParent
            Form.ViewSeries = Me.ViewSeries
            Form.Show()
        Else
            Form.ViewSeries = Me.ViewSeries
            Form.ShowDialog()
        End If
    End Sub

#Region "   Data Load Procedures   "

    ''' <summary>
    ''' Maps the permission array by position to five toolbar buttons: new, edit, print preview,
    ''' addenda and CFD. When the array is Nothing the buttons keep their designer state, and an
    ''' array shorter than five entries throws and is reported in a message box.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionsBal As New BusinessLayer.CLS_PermissionBAL
            FacturakPermissions = PermissionsBal.GetUserPermissionsOverFacturak
            If Not FacturakPermissions Is Nothing Then
                bbtnNuevo.Enabled = FacturakPermissions(0)
                bbtnEditar.Enabled = FacturakPermissions(1)
                PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions(2)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(3)
                bbtnCFD.Enabled = FacturakPermissions(4)
            End If
        Catch Ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", Ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the pending operations, per user when PreFacturasPorUsuario is set and otherwise
    ''' with the Campos column list, then rebinds the grid and reloads the product catalog table.
    ''' Every import and subset action calls this to show new rows.
    ''' </summary>
    Private Sub InitData()
        Try

            Dim OperationBAL As New CLS_OperacionBAL
            If PreFacturasPorUsuario Then
                dtOperationTable = OperationBAL.GetOperacionesPendientesTablePorUsuario()
            Else
                dtOperationTable = OperationBAL.GetOperacionesPendientesTable(Campos, Nothing)
            End If

            Call Me.LoadGridDataSource()


            Dim BookProducts As New CLS_BookDataset("eProduct")
            dtCatalagoProductos = BookProducts.HeaderTable

        Catch Ex As Exception
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    Private Sub LoadGridDataSource()
        Try

            ' Clearing the data source and pumping messages lets the grid drop the old view before
            ' the new one is bound.
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim dV As New DataView(dtOperationTable)
            ' Hides operations already generated, where isGenerated is 1, and keeps rows where it
            ' is null. ViewSeries is inserted as-is into an IN list, so it must already be a
            ' formatted list. For example, 'A','B' gives "... and Serie in ('A','B')", and an
            ' empty ViewSeries adds no series filter.
            dV.RowFilter = "(isGenerated<>1 or isGenerated is null) " & IIf(Me.ViewSeries <> "", $" and Serie in ({Me.ViewSeries})", "")
            GridControl1.DataSource = dV
            Application.DoEvents()

        Catch Ex As Exception
            MessageBox.Show($"LoadGridDataSource: {Ex.Message}")
        End Try
    End Sub

    Private Sub CenterControls()
        ' The division is floating-point and is converted to Integer with banker's rounding. For
        ' example, a client height of 401 and a control height of 100 give 200.5 - 50 = 150.5,
        ' which becomes 150.
        XtraProgressControl1.Top = Me.ClientSize.Height / 2 - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = Me.ClientSize.Width / 2 - XtraProgressControl1.Width / 2
    End Sub
    ''' <summary>
    ''' Returns the file's name, without its directory, with every space and comma removed, for
    ''' example "Factura 1,2.xml" becomes "Factura12.xml". If an exception occurs it shows a message
    ''' and returns an empty string.
    ''' </summary>
    Public Function comprobarArchivo(fileName As FileInfo) As String
        Dim result As String = ""

        Try
            Dim fileNameNew As String = ""
            For index = 1 To fileName.Name.Length
                If Mid(fileName.Name, index, 1) = " " Or Mid(fileName.Name, index, 1) = "," Then
                    ' Leaves the accumulated name unchanged, which drops the space or comma.
                    fileNameNew = If(fileNameNew, "")
                Else
                    fileNameNew = fileNameNew & Mid(fileName.Name, index, 1)
                End If

            Next

            result = fileNameNew

        Catch ex As Exception
            MessageBox.Show(String.Format("comprobarArchivo: {0}", ex.Message))
        End Try

        Return result
    End Function
#End Region

#Region " Import XML Files  "
    ''' <summary>
    ''' RenvovikOnQConfigInfo must be loaded before this is called. An early exit returns the default
    ''' False, and a completed run returns True.
    ''' </summary>
    Private Function ImportXMLOnQ() As Boolean
        Dim Cont As Integer = 0

        ' Relies on RenvovikOnQConfigInfo having been loaded by the caller. The folder check,
        ' renaming pass and rescan follow the same steps as the other XML handler.
        Dim InputPath As String = RenvovikOnQConfigInfo.DirectorioDeEntrada

        MOD_General.gSystemConfig.InputDirectory = InputPath

        InputPath = Funciones.mod_path_(InputPath.Trim)

        If String.IsNullOrEmpty(InputPath.Trim) Then
            MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos XML")
            Exit Function
        ElseIf Not Directory.Exists(InputPath) Then
            MessageBox.Show(String.Format("No existe el Directorio de Entrada para los Archivos XML: {0}", InputPath))
            Exit Function
        End If

        Dim Files() As String = Directory.GetFiles(InputPath, "*.xml")
        If Not Files Is Nothing AndAlso Files.Length > 0 Then

            Dim fileXMLNavision As String
            Dim File As FileInfo
            Dim FileName As String
            For Each fileXMLNavision In Files
                File = New FileInfo(fileXMLNavision)
                FileName = comprobarArchivo(File)

                If Not System.IO.File.Exists(String.Format("{0}\{1}", File.Directory.FullName, FileName)) Then
                    System.IO.File.Copy(File.FullName, String.Format("{0}\{1}", File.Directory.FullName, FileName))
                    System.IO.File.Delete(File.FullName)
                End If

            Next

            Files = Directory.GetFiles(InputPath, "*.xml")
            For Each fileXMLNavision In Files
                Dim infoxml = New FileInfo(fileXMLNavision)
                Dim XMLnavisionBAL As New CLS_GalbedexOnQBAL
                ' Only files for which ImportXML returns True are counted, so the message reports
                ' successful imports rather than files seen.
                Dim Importado As Boolean = XMLnavisionBAL.ImportXML(infoxml, RenvovikOnQConfigInfo)
                If Importado Then
                    Cont += 1
                End If
            Next
        End If

        If Cont > 0 Then MessageBox.Show("Total de Facturas Importadas: " & Cont)

        ' Clean up Check Marks Selection
        If Me.GridView1.RowCount > 0 Then Me.TempGridCheckMarksSelection.ClearSelection()

        ' Refreshing data grid
        Call InitData()

        ImportXMLOnQ = True
    End Function
#End Region

    Private Sub cargaXLS()
        Dim Carpeta As String = "C:\WSHENET\ARCHINN\"
        Dim Archivo As String = "folioexpOK2.csv"
        Dim CadenaConexion As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & Carpeta & ";Extended Properties=""Text;HDR=No;FMT=Delimited"""
        Dim Conexion As New OdbcConnection(CadenaConexion)
        Dim Adaptador As New OdbcDataAdapter("SELECT * FROM [" & Archivo & "]", Conexion)
        Dim Tabla As New DataTable
        Adaptador.Fill(Tabla)
    End Sub

    Private Sub cargaXLS2()
        Dim CadenaConexion As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=c:\;Extended Properties=Text;"
        Dim Conexion As New OleDbConnection(CadenaConexion)
        Conexion.Open()
        Dim Comando As New OleDbCommand("SELECT * FROM test.csv", Conexion)
        Dim Adaptador As New OleDbDataAdapter
        Adaptador.SelectCommand = Comando
        Dim Datos As New DataSet
        Adaptador.Fill(Datos, "Test")
        Conexion.Close()
    End Sub

    ''' <summary>
    ''' Reads a delimited text file through the ODBC text driver, with the folder as the data source
    ''' and the file name as the table. HDR=NO makes the first row data. Any closing bracket in the
    ''' name is doubled so it can't end the bracketed table name early. Failures are rethrown as a
    ''' new Exception whose message is prefixed with the function name.
    ''' </summary>
    Private Function GetCSVFileData(ByVal FileFolder As String, ByVal FileShortName As String) As DataTable
        Try
            Dim Carpeta As String = FileFolder
            Dim Archivo As String = FileShortName
            Dim CadenaConexion As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & Carpeta & ";Extended Properties=""Text;HDR=NO;FMT=Delimited"""
            Dim Conexion As New OdbcConnection(CadenaConexion)
            Dim Adaptador As New OdbcDataAdapter("SELECT * FROM [" & Replace(Archivo, "]", "]]") & "]", Conexion)
            Dim Tabla As New DataTable
            Adaptador.Fill(Tabla)
            Return Tabla
        Catch Ex As Exception
            Dim Mensaje As String = String.Format("ModCommonFunctions.GEtCSVFileData: {0}", Ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Builds an untyped DataTable by splitting each line on commas, with no handling of quoted
    ''' fields. On any error it shows a message and returns Nothing.
    ''' </summary>
    Private Function GetCSVFileData(ByVal FullCSVFileName As Object) As DataTable
        Dim Resultado As DataTable = Nothing
        Dim Lector As StreamReader = Nothing
        Try
            Lector = File.OpenText(CStr(FullCSVFileName))
            Dim Linea As String = ""
            Linea = Lector.ReadLine()
            Dim Valores() As String = Linea.Split(","c)
            Dim Tabla As New DataTable
            Dim Indice As Integer = 0
            ' Columns are created for each index from 0 through the number of fields on the first
            ' line, so rows with up to that many fields fit.
            For Indice = 0 To Valores.Length
                Dim Columna As New DataColumn
                Columna.Caption = "Column" & Indice
                Tabla.Columns.Add(Columna)
            Next
            Lector.Close()
            ' The reader is reopened at the start, so the first line is also loaded as a data row.
            Lector = File.OpenText(CStr(FullCSVFileName))
            While Not Lector.EndOfStream
                Linea = ""
                Linea = Lector.ReadLine()
                Valores = Linea.Split(","c)
                Dim Fila As DataRow = Tabla.NewRow()
                ' A line with more fields than there are columns throws, which ends the load and
                ' returns Nothing.
                For Indice = 0 To Valores.Length - 1
                    Fila(Indice) = Valores(Indice)
                Next
                Tabla.Rows.Add(Fila)
            End While
            Resultado = Tabla
        Catch Ex As Exception
            MessageBox.Show("GetCSVFileData : " & Ex.Message)
        Finally
            If Lector IsNot Nothing Then Lector.Close()
        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' Runs the subset configured under this key if one exists. When the key is missing nothing
    ''' runs, but the grid selection is still cleared and the data reloaded.
    ''' </summary>
    Private Sub BarLargeButtonItem1_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnPublicoGeneral.ItemClick
        Dim SubSetBAL As New CLS_SubSet
        Dim SubSetInfo As CLS_SubsetInfo
        SubSetInfo = SubSetBAL.GetSubSetConfiguration("SubSet-Garberex_FGRecepcion")
        If Not IsNothing(SubSetInfo) Then
            Dim cbElement As New WinForms.eBOOK.CLS_eBookElement
            cbElement.ExecuteSubSet(SubSetInfo.Id, 0, False)
        End If

        ' Clean up Check Marks Selection
        If Me.GridView1.RowCount > 0 Then Me.TempGridCheckMarksSelection.ClearSelection()

        ' Refreshing data grid
        Call InitData()
    End Sub

    ''' <summary>
    ''' Same flow as the other subset buttons, using the Boletos subset key.
    ''' </summary>
    Private Sub bbtnBoletos_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnBoletos.ItemClick
        Dim SubSetBAL As New CLS_SubSet
        Dim SubSetInfo As CLS_SubsetInfo
        SubSetInfo = SubSetBAL.GetSubSetConfiguration("SubSet-Garberex_Boletos")
        If Not IsNothing(SubSetInfo) Then
            Dim cbElement As New WinForms.eBOOK.CLS_eBookElement
            cbElement.ExecuteSubSet(SubSetInfo.Id, 0, False)
        End If

        ' Clean up Check Marks Selection
        If Me.GridView1.RowCount > 0 Then Me.TempGridCheckMarksSelection.ClearSelection()

        ' Refreshing data grid
        Call InitData()
    End Sub

    ''' <summary>
    ''' Same flow as the other subset buttons, using the Consumos subset key.
    ''' </summary>
    Private Sub bbtnConsumos_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnConsumos.ItemClick
        Dim SubSetBAL As New CLS_SubSet
        Dim SubSetInfo As CLS_SubsetInfo
        SubSetInfo = SubSetBAL.GetSubSetConfiguration("SubSet-Garberex_Consumos")
        If Not IsNothing(SubSetInfo) Then
            Dim cbElement As New WinForms.eBOOK.CLS_eBookElement
            cbElement.ExecuteSubSet(SubSetInfo.Id, 0, False)
        End If

        ' Clean up Check Marks Selection
        If Me.GridView1.RowCount > 0 Then Me.TempGridCheckMarksSelection.ClearSelection()

        ' Refreshing data grid
        Call InitData()
    End Sub

    ''' <summary>
    ''' Same flow as the other subset buttons, using the Refacturar subset key.
    ''' </summary>
    Private Sub bbtnReFacturar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnReFacturar.ItemClick
        Dim SubSetBAL As New CLS_SubSet
        Dim SubSetInfo As CLS_SubsetInfo
        SubSetInfo = SubSetBAL.GetSubSetConfiguration("SubSet-Refacturar")
        If Not IsNothing(SubSetInfo) Then
            Dim cbElement As New WinForms.eBOOK.CLS_eBookElement
            cbElement.ExecuteSubSet(SubSetInfo.Id, 0, False)
        End If

        ' Clean up Check Marks Selection
        If Me.GridView1.RowCount > 0 Then Me.TempGridCheckMarksSelection.ClearSelection()

        ' Refreshing data grid
        Call InitData()
    End Sub

    ''' <summary>
    ''' Opens xFEC540011 with this form's series filter, as an MDI child when an MDI parent exists
    ''' and modally otherwise.
    ''' </summary>
    Private Sub BarLargeButtonItem2_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarLargeButtonItem2.ItemClick
        Dim Form As New xFEC540011
        If Me.MdiParent IsNot Nothing Then
            Form.MdiParent = Me.MdiParent
            Form.ViewSeries = Me.ViewSeries
            Form.Show()
        Else
            Form.ViewSeries = Me.ViewSeries
            Form.ShowDialog()
        End If
    End Sub

End Class
