' Imports pipe-delimited .tck ticket files and XML files from configured input folders as pending
' pre-invoices, and handles the other toolbar actions of the pending pre-invoice screen: opening
' related forms, running configured subsets and splitting one pre-invoice. The .tck import parses
' each file itself, checks the parsed amounts against the file's own totals, and saves through
' CLS_OperacionBAL. It then moves the file to a "Procesados" or "Error" subfolder. The XML imports
' first strip spaces and commas from file names, then pass each file to a business-layer importer.
' Each action ends by clearing the check-mark selection and calling InitData, which reloads
' pending operations and rebinds the grid through LoadGridDataSource.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.WinForms.Common
Imports System.Data.OleDb
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Handles one file at a time, so a bad file is set aside in the Error folder and does not stop
    ''' the others. Only an exception outside the per-file read, such as a failed save or move, ends
    ''' the whole run through the outer Catch.
    ''' </summary>
    Private Sub bbtnImportMicrosPOS_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportMicrosPOS.ItemClick
        Try
            Dim dtGalbedexOnQInfo As New CLS_GalbedexOnQBAL
            ' The input directory and the series used for saving both come from the same
            ' configuration object.
            Dim InputDirectory As String = dtGalbedexOnQInfo.LoadGeneralConfiguracion.DirectorioDeEntrada
            InputDirectory = PROCNASA.Funciones.mod_path_(InputDirectory.Trim)
            Dim SerieMicros As String = ""
            SerieMicros = dtGalbedexOnQInfo.LoadGeneralConfiguracion.Serie

            ' The path is stored in the shared configuration before it is validated, so it is set
            ' even when the checks below end the import.
            gSystemConfig.InputDirectory = InputDirectory


            If String.IsNullOrEmpty(InputDirectory.Trim) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos CSV")
                Exit Sub
            End If

            If Not Directory.Exists(InputDirectory) Then
                MessageBox.Show("No existe el Directorio de Entrada para los Archivos Micros: " & InputDirectory)
                Exit Sub
            End If

            Dim files() As String
            Dim FacturasImportadas As Integer = 0

            ' Only files with the .tck extension in the top folder are listed. Subfolders,
            ' including Procesados and Error, are not searched, so files already moved there are
            ' not picked up again.
            files = System.IO.Directory.GetFiles(InputDirectory, "*.tck")
            If Not files Is Nothing Then
                If files.Length > 0 Then
                    For Each NombreArchivo As String In files
                        Dim FileInfoNavision As New System.IO.FileInfo(NombreArchivo)

                        Dim FileName As String = FileInfoNavision.FullName
                        ' The file is checked again because it may have been removed after the
                        ' folder was listed.
                        If System.IO.File.Exists(FileName) Then

                            Dim objReader As StreamReader = Nothing
                            ' The file is read with the system's default encoding, not with one
                            ' detected from the file.
                            objReader = New StreamReader(FileName, System.Text.Encoding.Default)
                            Dim Opera As New CLS_OperacionInfo
                            Dim Renglon As String
                            Dim Campos() As String
                            ' The date and the payment fields are fixed values; nothing in the
                            ' file overrides them.
                            Opera.FechaFactura = Now
                            Opera.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                            Opera.CondicionesPago = "UNA SOLA EXHIBICION"
                            Opera.MetodoPago = "EFECTIVO"
                            Opera.Moneda = "MXN"
                            Opera.Paridad = 1
                            Dim Detalle As CLS_OperacionDetalleInfo

                            ' These accumulators are rebuilt from the detail, service and discount
                            ' records and then compared with the totals in the header and tax
                            ' records to decide whether the file is accepted.
                            Dim totalSinIva As Double = 0.0
                            Dim TotalIva As Double = 0.0
                            Dim TotalServicio As Double = 0.0
                            Dim TotalImporteDescuento As Double = 0.0
                            Dim TotalValorUnitarioDescuento As Double = 0.0
                            Dim TotalIvaImporteDescuento As Double = 0.0

                            ' This flag starts true and becomes false on a read or parse error or
                            ' on either total mismatch; it alone chooses between saving the file
                            ' and moving it to Error.
                            Dim CalcularImportes As Boolean = True
                            Try
                            Do While objReader.EndOfStream = False
                                Renglon = ""
                                Renglon = objReader.ReadLine
                                Campos = Split(Renglon, "|")
                                If Not (Campos Is Nothing) Then
                                    ' Blank lines are skipped. A line with fewer fields than an
                                    ' index used below throws, which sends the file to Error.
                                    If Renglon.Trim <> String.Empty Then
                                        ' The first field selects the record type; a line whose
                                        ' type is none of these five is read and ignored.
                                        Select Case Campos(0)
                                            Case "T"
                                                'Encabezado
                                                Opera.NumeroControl = String.Format("{0}-{1}", Campos(3), Campos(1))
                                                Opera.TotalImporte = CDec(Campos(10))
                                            Case "I"
                                                ' The tax record supplies the rate and the expected
                                                ' tax total that the summed detail tax must match.
                                                Opera.TasaIva = CDec(Campos(6))
                                                Opera.TotalIva = CDec(Campos(10))
                                            Case "M"
                                                ' Each detail record becomes one line item. Its
                                                ' amount and tax are also summed as doubles for the
                                                ' checks below.
                                                Detalle = New CLS_OperacionDetalleInfo
                                                Detalle.Cantidad = CDec(Campos(6))
                                                Detalle.Identificacion = ""
                                                Detalle.ValorUnitario = CDec(Campos(7))
                                                Detalle.Descripcion = Campos(12)
                                                Detalle.Importe = CDec(Campos(8))
                                                Detalle.IvaImporte = CDec(Campos(9))
                                                Detalle.Unidades = "Servicio"
                                                Opera.Detalle.Add(Detalle)
                                                totalSinIva += Convert.ToDouble(Detalle.Importe)
                                                TotalIva += Convert.ToDouble(Detalle.IvaImporte)
                                            Case "S"
                                                ' The field text is converted to Double implicitly;
                                                ' non-numeric text throws and marks the file as an
                                                ' error.
                                                TotalServicio += Campos(10)
                                            Case "D"
                                                ' Discount amounts are summed as they appear; their
                                                ' sign is removed later with Math.Abs, so files may
                                                ' carry them as negative or positive.
                                                TotalImporteDescuento += Campos(8)
                                                TotalIvaImporteDescuento += Campos(9)
                                                TotalValorUnitarioDescuento += Campos(10)

                                        End Select
                                    End If
                                End If
                            Loop
                            Catch ex As Exception
                                ' A line that can't be read sends this file to the Error folder
                                ' and the import goes on with the next file.
                                CalcularImportes = False
                            Finally
                            ' The reader is closed in Finally so that the file can be moved
                            ' afterwards even if parsing failed.
                            objReader.Close()
                            objReader.Dispose()
                            End Try

                            'Validaciones

                            'Descartar Descuento del Iva
                            TotalIva -= Math.Abs(TotalIvaImporteDescuento)
                            ' Example: details of 100 and 50 with tax of 16 and 8, and one
                            ' discount of -10 with tax -1.6, give totalSinIva 140 and TotalIva
                            ' 22.4.
                            totalSinIva -= Math.Abs(TotalImporteDescuento)

                            ' Continuing the example, the tax record must carry exactly 22.40. The
                            ' comparison is exact after rounding to two decimals, so any
                            ' difference of one cent rejects the file.
                            If CType(Opera.TotalIva, Double) <> Math.Round(TotalIva, 2) Then
                                CalcularImportes = False
                            End If
                            ' Continuing the example with a service total of 5, the header total
                            ' must be 140 + 22.4 + 5 = 167.40. Each part is rounded to two
                            ' decimals before the sum is rounded again.
                            If CType(Opera.TotalImporte, Double) <> Math.Round(Math.Round(totalSinIva, 2) + Math.Round(TotalIva, 2) + Math.Round(TotalServicio, 2), 2) Then
                                CalcularImportes = False
                            End If

                            If CalcularImportes Then
                                ' The saved subtotal is the accumulated amount after discounts,
                                ' not a value read from the file.
                                Opera.Subtotal = totalSinIva
                                Opera.DescuentoImporte = CDec(Math.Abs(TotalValorUnitarioDescuento))
                                Opera.TotalIva = Opera.TotalIva
                                Opera.ISHImporte = 0
                                ' The service total is kept apart in ExtraNumerico1 and is left
                                ' out of the saved total below. In the example the saved
                                ' TotalImporte becomes 140 + 0 + 22.4 = 162.4, even though the
                                ' header carried 167.4.
                                Opera.ExtraNumerico1 = TotalServicio
                                Opera.TotalImporte = Opera.Subtotal + Opera.ISHImporte + Opera.TotalIva

                                Dim oSerie As New CLS_SerieInfo
                                ' The series is looked up by the configured series code, and the
                                ' branch is always the one with id 1.
                                oSerie = New CLS_SerieBAL().GetSeriesBySerie(SerieMicros)
                                Dim oSucursal As New CLS_SurcursalInfo
                                oSucursal = New CLS_SucursalBAL().GetSucursal(1)
                                Opera.BookId = oSerie.BookId
                                Opera.Sucursal = oSucursal

                                Dim oBalOpera As New CLS_OperacionBAL
                                ' The book id taken from the series must be set on the operation
                                ' before Save is called.
                                oBalOpera.Save(oSerie, Opera)

                                FacturasImportadas += 1



                                Dim fileNameDestination As String

                                ' The folder name is joined to InputDirectory as text, so the
                                ' result is a subfolder only when InputDirectory ends with a
                                ' separator.
                                fileNameDestination = String.Format("{0}{1}\", InputDirectory, "Procesados")
                                If Not Directory.Exists(fileNameDestination) Then
                                    Directory.CreateDirectory(fileNameDestination)
                                End If

                                fileNameDestination = Path.Combine(fileNameDestination, FileInfoNavision.Name)
                                ' File.Move fails if the target exists, so an earlier file with
                                ' the same name is deleted and replaced.
                                If System.IO.File.Exists(fileNameDestination) Then
                                    System.IO.File.Delete(fileNameDestination)
                                End If

                                System.IO.File.Move(FileInfoNavision.FullName, fileNameDestination)
                            Else

                                Dim fileNameDestination As String
                                ' A rejected file is moved the same way, into an Error folder
                                ' beside Procesados, where it can be corrected and copied back for
                                ' another run.
                                fileNameDestination = String.Format("{0}{1}\", InputDirectory, "Error")
                                If Not Directory.Exists(fileNameDestination) Then
                                    Directory.CreateDirectory(fileNameDestination)
                                End If

                                fileNameDestination = Path.Combine(fileNameDestination, FileInfoNavision.Name)
                                If System.IO.File.Exists(fileNameDestination) Then
                                    System.IO.File.Delete(fileNameDestination)
                                End If

                                System.IO.File.Move(FileInfoNavision.FullName, fileNameDestination)

                            End If
                        End If
                    Next
                End If
            End If

            ' The count includes only saved files; files moved to Error are not counted.
            MessageBox.Show("Total de Facturas Importadas: " & FacturasImportadas)

            'Refrescar el grid
            TempGridCheckMarksSelection.ClearSelection()
            InitData()

        Catch ex As Exception
            MessageBox.Show($"bbtnExcel_ItemClick: {ex.Message}")
        End Try

    End Sub
    Private Sub bbtnImportNavision_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportNavision.ItemClick
        Try
            If GeneralConfig IsNot Nothing Then
                ' Only the FacturacionQNew import process together with an OnQs4 interface takes
                ' the ImportXMLOnQ route. Every other configuration, including a missing
                ' GeneralConfig, uses the XML import below.
                If GeneralConfig.ImportProcessPrefacturas = EntityObjects.Interfaces.EnumImportProcessPrefacturas.FacturacionQNew Then

                    Dim dtGalbedexOnQInfo As New CLS_GalbedexOnQBAL
                    ' This form-level configuration must be loaded here, because ImportXMLOnQ
                    ' reads its input directory and passes it to each import.
                    RenvovikOnQConfigInfo = dtGalbedexOnQInfo.LoadGeneralConfiguracion
                    If RenvovikOnQConfigInfo.TipoInterfaz = EnumTipoInterFaz.OnQs4 Then
                        ImportXMLOnQ()
                        Exit Sub
                    End If
                End If
            End If
            Dim FacturasImportadas As Integer = 0

            Dim InputDirectory As String = New CLS_XMLNavisionBAL().LoadGeneralConfiguracion.DirectorioEntrada
            ' Unlike the .tck import, the raw configured value is stored before it is trimmed and
            ' normalised.
            gSystemConfig.InputDirectory = InputDirectory
            InputDirectory = PROCNASA.Funciones.mod_path_(InputDirectory.Trim)

            If String.IsNullOrEmpty(InputDirectory.Trim) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos XML")
                Exit Sub
            End If

            If Not Directory.Exists(InputDirectory) Then
                MessageBox.Show($"No existe el Directorio de Entrada para los Archivos XML: {InputDirectory}")
                Exit Sub
            End If
            Dim files() As String

            Dim oConfigInfo = New CLS_XMLNavisionBAL().LoadGeneralConfiguracion()

            ' In the first pass only file names are cleaned; nothing is imported until the folder
            ' has been listed again.
            files = System.IO.Directory.GetFiles(InputDirectory, "*.xml")
            If Not files Is Nothing Then
                If files.Length > 0 Then
                    For Each NombreArchivo As String In files
                        Dim FileInfoNavision As New System.IO.FileInfo(NombreArchivo)
                        'CHECAR QUE NO LLEGUE CON ESPACIOS
                        Dim NuevoNombre As String = comprobarArchivo(FileInfoNavision)
                        'Mover archivo sin espacios
                        If Not System.IO.File.Exists($"{FileInfoNavision.Directory.FullName}\{NuevoNombre}") Then

                            ' Copying and then deleting renames the file. When the name has no
                            ' spaces or commas, the target is the file itself, Exists is true, and
                            ' nothing happens. When a cleaned name already belongs to another
                            ' file, the original keeps its spaces and is still picked up by the
                            ' second pass.
                            System.IO.File.Copy(FileInfoNavision.FullName, $"{FileInfoNavision.Directory.FullName}\{NuevoNombre}")
                            System.IO.File.Delete(FileInfoNavision.FullName)
                        End If
                    Next
                    ' Listing again picks up the new names created by the first pass.
                    files = System.IO.Directory.GetFiles(InputDirectory, "*.xml")
                    For Each NombreArchivo As String In files
                        Dim FileInfoNavision As New System.IO.FileInfo(NombreArchivo)

                        Dim ItemXML As New CLS_XMLNavisionBAL()

                        ' Every file in the list is counted, with no check of what the importer
                        ' did with it. An exception here ends the loop and goes to the outer
                        ' Catch, so later files are not processed.
                        ItemXML.ImportXMLMGARZA(FileInfoNavision, oConfigInfo)

                        FacturasImportadas += 1
                    Next
                End If
            End If

            ' Unlike the .tck import, no message is shown when nothing was counted.
            If FacturasImportadas > 0 Then
                MessageBox.Show("Total de Facturas Importadas: " & FacturasImportadas)
            End If

            'Refrescar el grid
            If GridView1.RowCount > 0 Then
                TempGridCheckMarksSelection.ClearSelection()
            End If
            InitData()


        Catch ex As Exception
            MessageBox.Show($"bbtnImportNavision_ItemClick: {ex.Message}")
        End Try

    End Sub

    Private Sub SalirBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SalirBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemPendientes_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemPendientes.ItemClick
        ' The pending operations form receives the same series filter that this form uses.
        Dim OperacionesForm As New xFEC510010
        ' Inside an MDI parent the screen opens non-modal as an MDI child. Without one it opens
        ' as a modal dialog.
        If Not Me.MdiParent Is Nothing Then
            OperacionesForm.MdiParent = Me.MdiParent
            OperacionesForm.ViewSeries = ViewSeries
            OperacionesForm.Show()   'Make non-modal
        Else
            OperacionesForm.ViewSeries = ViewSeries
            OperacionesForm.ShowDialog()
        End If

    End Sub

    Private Sub LoadUserPermissions()
        Try
            Dim PermisosBAL As New BusinessLayer.CLS_PermissionBAL
            ' The permissions list is read by position, so the order of its first five items must
            ' match the five buttons below. A shorter list throws and is reported by the Catch.
            FacturakPermissions = PermisosBAL.GetUserPermissionsOverFacturak


            If Not FacturakPermissions Is Nothing Then
                bbtnNuevo.Enabled = FacturakPermissions.item(0)
                bbtnEditar.Enabled = FacturakPermissions.item(1)
                PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions.item(2)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions.item(3)
                bbtnCFD.Enabled = FacturakPermissions.item(4)

            End If
        Catch ex As Exception
            MessageBox.Show($"LoadUserPermissions: {ex.Message}")
        End Try
    End Sub

    Private Sub InitData()
        Try
            Dim OperacionBal As New CLS_OperacionBAL
            ' PreFacturasPorUsuario chooses between the current user's pending operations and the
            ' general query. In the general query, Campos is the form-level member; the
            ' split-field array of the .tck import is local to that method.
            If PreFacturasPorUsuario Then
                dtOperationTable = OperacionBal.GetOperacionesPendientesTablePorUsuario
            Else
                dtOperationTable = OperacionBal.GetOperacionesPendientesTable(Campos, Nothing)
            End If
            ' The grid is rebound after dtOperationTable is replaced, because the view built in
            ' LoadGridDataSource wraps the table instance that exists at that moment.
            LoadGridDataSource()

            Dim dtBook As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct")
            ' The product catalogue is also reloaded whenever the grid is refreshed.
            dtCatalagoProductos = dtBook.HeaderTable

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub LoadGridDataSource()
        Try
            ' The grid is unbound and DoEvents is called so that the grid lets go of the old view
            ' and repaints before the new one is assigned.
            Me.GridControl1.DataSource = Nothing
            System.Windows.Forms.Application.DoEvents()
            Dim olddv As New DataView(dtOperationTable)
            ' Rows already generated (isGenerated = 1) are hidden. ViewSeries is inserted into the
            ' IN list as written, so it must already be a quoted, comma-separated list; for
            ' example 'A','B' gives " and Serie in ('A','B')". An empty ViewSeries adds no series
            ' filter.
            olddv.RowFilter = "(isGenerated<>1 or isGenerated is null) " & IIf(ViewSeries <> "", $" and Serie in ({ViewSeries})", "")
            Me.GridControl1.DataSource = olddv
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show($"LoadGridDataSource: {ex.Message}")
        End Try

    End Sub
    Private Sub CenterControls()
        ' The division uses floating point and the result is converted to Integer. Example: client
        ' height 600 and control height 100 give 300 - 50 = 250.
        XtraProgressControl1.Top = (ClientSize.Height / 2) - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = (ClientSize.Width / 2) - XtraProgressControl1.Width / 2
    End Sub

    ''' <summary>
    ''' Returns the file name without spaces and commas, keeping every other character. For example,
    ''' "Fact 12,3.xml" becomes "Fact123.xml". On an exception it shows the message and returns an
    ''' empty string.
    ''' </summary>
    Public Function comprobarArchivo(ByVal fileName As System.IO.FileInfo) As String
        comprobarArchivo = ""
        Try
            Dim NuevoNombre As String = ""
            Dim letra As String
            Dim Longitud As Integer = fileName.Name.Length()
            For i = 1 To Longitud
                ' Mid is 1-based, so the loop runs from 1 to the length of the name.
                letra = Mid(fileName.Name, i, 1)

                If letra = " " Or letra = "," Then
                    NuevoNombre = NuevoNombre & ""

                Else
                    NuevoNombre = NuevoNombre & letra
                End If
            Next
            comprobarArchivo = NuevoNombre
        Catch ex As Exception
            MessageBox.Show($"comprobarArchivo: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Needs RenvovikOnQConfigInfo to be loaded first; bbtnImportNavision_ItemClick does that
    ''' before calling it. The early exits return False, the default value of the function, and a
    ''' completed run returns True.
    ''' </summary>
    Private Function ImportXMLOnQ() As Boolean
        Dim FacturasImportadas As Integer = 0
        ' The raw configured directory is stored in the shared configuration before it is trimmed
        ' and normalised.
        Dim InputDirectory As String = RenvovikOnQConfigInfo.DirectorioDeEntrada
        gSystemConfig.InputDirectory = InputDirectory
        InputDirectory = PROCNASA.Funciones.mod_path_(InputDirectory.Trim)

        If String.IsNullOrEmpty(InputDirectory.Trim) Then
            MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos XML")
            Exit Function
        End If

        If Not Directory.Exists(InputDirectory) Then
            MessageBox.Show($"No existe el Directorio de Entrada para los Archivos XML: {InputDirectory}")
            Exit Function
        End If

        Dim files() As String
        files = System.IO.Directory.GetFiles(InputDirectory, "*.xml")
        If Not files Is Nothing Then
            If files.Length > 0 Then
                ' The same two-pass rename as the other XML import: clean the names first, then
                ' list the folder again and import.
                For Each NombreArchivo As String In files
                    Dim FileInfoNavision As New System.IO.FileInfo(NombreArchivo)
                    'CHECAR QUE NO LLEGUE CON ESPACIOS
                    Dim NuevoNombre As String = comprobarArchivo(FileInfoNavision)
                    'Mover archivo sin espacios
                    If Not System.IO.File.Exists($"{FileInfoNavision.Directory.FullName}\{NuevoNombre}") Then
                        System.IO.File.Copy(FileInfoNavision.FullName, $"{FileInfoNavision.Directory.FullName}\{NuevoNombre}")
                        System.IO.File.Delete(FileInfoNavision.FullName)
                    End If
                Next
                files = System.IO.Directory.GetFiles(InputDirectory, "*.xml")
                For Each NombreArchivo As String In files
                    Dim FileInfoNavision As New System.IO.FileInfo(NombreArchivo)
                    Dim ItemXML As New CLS_GalbedexOnQBAL()
                    ' Unlike the other XML import, a file is counted only when ImportXML returns
                    ' True.
                    If ItemXML.ImportXML(FileInfoNavision, RenvovikOnQConfigInfo) Then
                        FacturasImportadas += 1
                    End If


                Next
            End If
        End If

        If FacturasImportadas > 0 Then
            MessageBox.Show("Total de Facturas Importadas: " & FacturasImportadas)
        End If

        'Refrescar el grid
        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If
        InitData()
        Return True
    End Function

    Private Sub cargaXLS()
        Dim CarpetaEntrada As String = "C:\WSHENET\ARCHINN\"
        Dim fileName As String = "folioexpOK2.csv"
        ' The text driver treats the Dbq folder as the database and each file in it as a table, so
        ' the file name is used in the FROM clause.
        Dim Excel As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & CarpetaEntrada & ";Extended Properties=""Text;HDR=No;FMT=Delimited"""
        Dim ExcelConnection As New Odbc.OdbcConnection(Excel)
        Dim ExcelCommand As New Odbc.OdbcDataAdapter("SELECT * FROM [" & fileName & "]", ExcelConnection)

        Dim ExcelDT As New DataTable

        ExcelCommand.Fill(ExcelDT)

    End Sub
    Private Sub cargaXLS2()
        ' With the Jet text provider, Data Source is a folder and the file name acts as the table
        ' name in the query.
        Dim mDBPath As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=c:\;Extended Properties=Text;"

        Dim Con As OleDbConnection
        Con = New OleDbConnection(mDBPath)
        Con.Open()
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("SELECT * FROM test.csv", Con)
        Dim adapter As OleDbDataAdapter = New OleDbDataAdapter
        adapter.SelectCommand = cmd
        Dim ds As DataSet = New DataSet
        adapter.Fill(ds, "Test")
        Con.Close()


    End Sub
    ''' <summary>
    ''' This overload reads through the ODBC text driver. HDR=NO makes the first line a data row. On
    ''' failure it writes the message to the console and throws a new exception whose message starts
    ''' with a prefix.
    ''' </summary>
    Private Function GetCSVFileData(ByVal FileFolder As String, ByVal FileShortName As String) As DataTable
        Try
            Dim CarpetaEntrada As String = FileFolder
            Dim fileName As String = FileShortName
            Dim Excel As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & CarpetaEntrada & ";Extended Properties=""Text;HDR=NO;FMT=Delimited"""
            Dim ExcelConnection As New Odbc.OdbcConnection(Excel)
            Dim ExcelCommand As New Odbc.OdbcDataAdapter("SELECT * FROM [" & fileName & "]", ExcelConnection)

            Dim ExcelDT As New DataTable

            ExcelCommand.Fill(ExcelDT)

            Return ExcelDT
        Catch ex As Exception
            Dim ExceptionMessage As String = $"ModCommonFunctions.GEtCSVFileData: {ex.Message}"
            Console.WriteLine(ExceptionMessage)
            Throw New Exception(ExceptionMessage)
        End Try
    End Function


    ''' <summary>
    ''' This overload splits lines on commas itself, with no handling of quoted fields. On any
    ''' failure it shows a message and returns Nothing.
    ''' </summary>
    Private Function GetCSVFileData(ByVal FullCSVFileName) As DataTable

        Dim CsvFileDataTable As DataTable = Nothing

        Dim csvReader As System.IO.StreamReader = Nothing

        Try

            csvReader = System.IO.File.OpenText(FullCSVFileName)


            ' The first line is read only to count its fields and size the table.
            Dim headers As String() = csvReader.ReadLine().Split(New Char() {","c})

            Dim CsvTable As New DataTable

            Dim cont As Integer = 0
            Dim numColumns As Integer = headers.Length

            ' The loop runs from 0 to numColumns inclusive, so a header "a,b,c" creates 4 columns.
            For cont = 0 To numColumns
                Dim column As New DataColumn

                column.Caption = "Column" & cont

                CsvTable.Columns.Add(column)

            Next

            csvReader.Close()

            ' The file is opened again from the beginning, so the header line is also loaded as
            ' the first data row.
            csvReader = System.IO.File.OpenText(FullCSVFileName)

            While Not csvReader.EndOfStream

                Dim rows As String() = csvReader.ReadLine().Split(New Char() {","c})

                Dim row As DataRow = CsvTable.NewRow

                ' A line with more fields than there are columns throws here, and the method
                ' returns Nothing.
                For cont = 0 To rows.Length - 1

                    row.Item(cont) = rows(cont)


                Next

                CsvTable.Rows.Add(row)
            End While

            csvReader.Close()

            CsvFileDataTable = CsvTable

        Catch ex As Exception
            MessageBox.Show("GetCSVFileData : " & ex.Message())
        Finally
            ' Closing again in Finally covers the failure paths, where the earlier Close calls
            ' were not reached.
            If csvReader IsNot Nothing Then csvReader.Close()
        End Try
        Return CsvFileDataTable

    End Function

    Private Sub BarLargeButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnPublicoGeneral.ItemClick
        Dim oSubsetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        ' The subset is found by a fixed configuration key. If no configuration exists, nothing
        ' runs, but the grid is still refreshed.
        Dim oSubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubsetBAL.GetSubSetConfiguration("SubSet-Hilton_FGRecepcion")
        If Not IsNothing(oSubsetInfo) Then
            Dim objOpera As New WinForms.eBook.CLS_eBookElement()
            ' The subset runs by its id; the grid is refreshed afterwards so any pending
            ' operations it created appear.
            objOpera.ExecuteSubSet(oSubsetInfo.Id, 0, False)
        End If
        'Refrescar el grid
        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If
        InitData()
    End Sub

    Private Sub bbtnBoletos_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnBoletos.ItemClick
        Dim oSubsetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        ' Same pattern as the other subset buttons, with its own configuration key.
        Dim oSubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubsetBAL.GetSubSetConfiguration("SubSet-Hilton_Boletos")
        If Not IsNothing(oSubsetInfo) Then
            Dim objOpera As New WinForms.eBook.CLS_eBookElement()
            objOpera.ExecuteSubSet(oSubsetInfo.Id, 0, False)
        End If
        'Refrescar el grid
        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If
        InitData()
    End Sub


    Private Sub bbtnConsumos_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnConsumos.ItemClick
        Dim oSubsetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        ' Same pattern as the other subset buttons, with its own configuration key.
        Dim oSubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubsetBAL.GetSubSetConfiguration("SubSet-Hilton_Consumos")
        If Not IsNothing(oSubsetInfo) Then
            Dim objOpera As New WinForms.eBook.CLS_eBookElement()
            objOpera.ExecuteSubSet(oSubsetInfo.Id, 0, False)
        End If
        'Refrescar el grid
        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If
        InitData()
    End Sub

    Private Sub bbtnReFacturar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnReFacturar.ItemClick
        Dim oSubsetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        ' Same pattern as the other subset buttons, with its own configuration key.
        Dim oSubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubsetBAL.GetSubSetConfiguration("SubSet-Refacturar")
        If Not IsNothing(oSubsetInfo) Then
            Dim objOpera As New WinForms.eBook.CLS_eBookElement()
            objOpera.ExecuteSubSet(oSubsetInfo.Id, 0, False)
        End If
        'Refrescar el grid
        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If
        InitData()
    End Sub

    Private Sub BarLargeButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItem2.ItemClick

        ' Opens the form the same way as the pending operations button, passing the same series
        ' filter.
        Dim FacturarVentasForm As New xFEC540011
        If Not Me.MdiParent Is Nothing Then
            FacturarVentasForm.MdiParent = Me.MdiParent
            FacturarVentasForm.ViewSeries = ViewSeries
            FacturarVentasForm.Show()   'Make non-modal
        Else
            FacturarVentasForm.ViewSeries = ViewSeries
            FacturarVentasForm.ShowDialog()
        End If

    End Sub

    Private Sub BarLargeButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DividirBarLargeButtonItem.ItemClick
        Try
            ' Splitting needs exactly one selected pre-invoice; zero or several selected rows stop
            ' here.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No ha seleccionado ninguna Pre-factura para Dividir")
                Exit Sub
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show("Favor de seleccionar solo una Pre-factura para Dividir")
                Exit Sub
            End If

            Dim SerieOriginal As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("serie")

            For i = 1 To TempGridCheckMarksSelection.SelectedCount - 1
                If SerieOriginal <> CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("serie") Then
                    MessageBox.Show("No se permite agrupar Pre-Facturas con serie diferente")
                    Exit Sub
                End If
            Next
            ' A reference is required. References whose first five characters read "GRUPO", in any
            ' letter case, mark grouped pre-invoices, and those are refused.
            If String.IsNullOrEmpty(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("Referencia").ToString) Then
                MessageBox.Show("Para dividir una cuenta se requiere caprurar Referencia(NoControl).")
                Exit Sub
            Else

                For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    If Mid(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("Referencia").ToString, 1, 5).ToUpper = "GRUPO" Then
                        MessageBox.Show("No se permite dividir Pre-Facturas que ya esten agrupadas.")
                        Exit Sub
                    End If
                Next
            End If

            ' The document number is read as text and converted with CInt, so a non-numeric value
            ' throws and is reported by the Catch.
            Dim numPrefac As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc")
            Dim oOperacionBAL As New CLS_OperacionBAL
            Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
            Dim oSerieInfo As New CLS_SerieInfo
            Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL

            oSerieInfo = oSerieBAL.GetSeriesBySerie(SerieOriginal)

            Dim Dividir As New xFEC500215

            Dividir.OperationInfo = oOperacionBAL.GetOperacion(oSerieInfo, CInt(numPrefac))
            ' The series found above is assigned onto the loaded operation so that the split form
            ' has the full series information.
            Dividir.OperationInfo.Serie = oSerieInfo


            ' When the form is shown non-modal inside an MDI parent, the grid refresh below runs
            ' straight away, not after the split form is closed. With ShowDialog it runs after the
            ' dialog closes.
            If Not Me.MdiParent Is Nothing Then
                Dividir.MdiParent = Me.MdiParent
                Dividir.Show()   'Make non-modal
            Else
                Dividir.ShowDialog()
            End If

            'Refrescar el grid
            If GridView1.RowCount > 0 Then
                TempGridCheckMarksSelection.ClearSelection()
            End If

            InitData()


        Catch ex As Exception
            MessageBox.Show(String.Format("Dividir Factura: {0}", ex.Message))
        End Try
    End Sub
End Class
