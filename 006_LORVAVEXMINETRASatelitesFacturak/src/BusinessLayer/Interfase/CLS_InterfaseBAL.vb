' Polls a data-access queue of pending invoice files and turns each into a stored operation, and
' then either prints a prefactura or seals or cancels a CFD and sends it. The loop runs forever,
' pausing five seconds between polls. Per row, GetInfoFromFile loads the database record and then
' parses the pipe-delimited header and detail files into a CLS_FileInfo. SetFolioNumber resolves
' the serie, and SetValuesToOperation copies everything into a CLS_OperacionInfo for saving. On
' success the source files move to a year/month/serie folder, and on failure to an error folder.
' The shared m_InterfaseDAO field must be set before SetFolioNumber runs, because SetFolioNumber
' writes back through it.
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG
Imports LORVAVEX.PROCNASA.GLOBAL.DICTIONARY
Imports LORVAVEX.CoreException
Imports System.Text
Imports System.IO

Namespace BusinessLayer.Interfase
''' <summary>
''' Implements IFacturakFilesInterfase. All parsing works on pipe-split text whose piece 0 is
''' whatever precedes the first "|", so real fields start at index 1.
''' </summary>
Public Class CLS_InterfaseBAL
    Implements IFacturakFilesInterfase

#Region "Members"

    ''' <summary>
    ''' Shared by ProcessFacturas, GetInfoFromFile and SetFolioNumber. GetInfoFromFile replaces it
    ''' with a fresh instance on every call, so ProcessFacturas keeps using that newer instance
    ''' afterwards. SetFolioNumber assumes it is already assigned.
    ''' </summary>
    Private m_InterfaseDAO As CLS_InterfaseDAO

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Creates no DAO; ProcessFacturas and GetInfoFromFile each assign m_InterfaseDAO themselves
    ''' before it is used.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Never returns normally: only an exception outside the per-row Try, such as one from
    ''' GetFilesToProcesses, leaves the While loop, through the rethrow at the end.
    ''' </summary>
    Public Sub ProcessFacturas() Implements IFacturakFilesInterfase.ProcessFacturas
        Dim mDataTable As Data.DataTable
        Dim mRow As Data.DataRow
        Dim mFileInfo As CLS_FileInfo = Nothing
        Dim mSerieInfo As CLS_SerieInfo
        Dim mOperationId As Integer
        Dim mOperationInfo As CLS_OperacionInfo
        Dim mOperationBAL As CLS_OperacionBAL
        Dim mComprobanteInfo As CLS_ComprobanteInfo
        Dim mComprobanteBAL As CLS_ComprobanteBAL
        Dim mComprobanteType As CLS_TipoComprobanteInfo
        Dim mTipoComprobanteBAL As CLS_TipoComprobanteBAL
        Dim mException As Exception

        Try
            ' Fixes the thread culture for culture-sensitive calls made later on this thread, such
            ' as Format and Convert.ToDecimal. Val ignores culture and always expects a period as
            ' the decimal separator.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

            mOperationBAL = New CLS_OperacionBAL()

            mComprobanteBAL = New CLS_ComprobanteBAL()

            m_InterfaseDAO = New CLS_InterfaseDAO()

            ' Each pass fetches the current batch, handles every row on its own, then sleeps. A
            ' row that is not marked processed in the database can therefore come back on a later
            ' pass.
            While True
                mDataTable = m_InterfaseDAO.GetFilesToProcesses()

                For Each mRow In mDataTable.Rows
                    Try
                        ' New objects per row, so no state leaks from a previous file. This also
                        ' means mFileInfo is never Nothing when the Catch reads it.
                        mFileInfo = New CLS_FileInfo
                        mOperationInfo = New CLS_OperacionInfo
                        mComprobanteInfo = New CLS_ComprobanteInfo

                        ' A DBNull file name becomes an empty string. Only the name is set here;
                        ' GetInfoFromFile fills the rest from the matching database record.
                        mFileInfo.FileName = IIf(Not IsDBNull(mRow("FileName")), mRow("FileName"), "")
                        'Procesando archivo
                        SetNewMensaje(mFileInfo, 0, False, "Procesando archivo (0).")
                        'Preparar archivos
                        SetNewMensaje(mFileInfo, 888, True, "Obteniendo información de archivo (1).")
                        ' Loads the database record, then the header file, then the detail file.
                        ' The detail parse depends on Moneda and Paridad already set by the
                        ' header.
                        GetInfoFromFile(mFileInfo)

                        SetNewMensaje(mFileInfo, 888, True, "Obteniendo informacion de folios (2)")
                        ' Must follow GetInfoFromFile, because it needs FolioSerie and FolioNumber
                        ' from the record or header. It sets FileInfo.Serie, which the next line
                        ' and SetValuesToOperation (for BookId) read.
                        SetFolioNumber(mFileInfo)

                        mSerieInfo = mFileInfo.Serie

                        SetNewMensaje(mFileInfo, 1, False, "Guardando información de documento (3)")
                        'Pasar datos para su almacenamiento
                        SetValuesToOperation(mFileInfo, mOperationInfo)
                        'Guardar nuevos Datos
                        mOperationId = mOperationBAL.Save(mSerieInfo, mOperationInfo)
                        ' The id returned by Save is stored on the operation so the prefactura,
                        ' CFD creation and cancellation steps refer to the saved record.
                        mOperationInfo.Id = mOperationId
                        mOperationInfo.Serie = mFileInfo.Serie
                        SetNewMensaje(mFileInfo, 1, True, "Información almacenada correctamente(3)")

                        ' EsEditable is set only when header piece 53 holds 1. Such files are
                        ' marked processed and persisted before printing, get only a prefactura,
                        ' and are not relocated.
                        If mFileInfo.EsEditable = True Then
                            mFileInfo.IsError = False
                            mFileInfo.IsProcessed = True
                            m_InterfaseDAO.Update(mFileInfo)
                            SetNewMensaje(mFileInfo, 1, True, "Imprimiendo una prefactura...(4)")
                            mOperationBAL.PrintPrefactura(mOperationInfo)

                            SetNewMensaje(mFileInfo, 888, False, "Procesado ...OK.")

                            ' Skips the Update after the Try, since Update already ran above. If
                            ' PrintPrefactura throws, the Catch runs instead and the later Update
                            ' still records the error.
                            Continue For
                        Else
                            'Generar sello digital
                            SetNewMensaje(mFileInfo, 2, False, "Generando sello digital CFD (4)")
                            ' Estatus comes from header piece 42. Any value other than "C" creates
                            ' a new sealed CFD; "C" fetches the comprobante already tied to this
                            ' serie and operation and cancels it.
                            If mFileInfo.Estatus <> "C" Then
                                mComprobanteInfo = mOperationBAL.CreateCfdWithLorvavexLibrary2(mOperationInfo)
                            Else
                                'Get the Comprobante's info (at this point the comprobante exist but was not filled with a SAT info
                                mComprobanteInfo = mComprobanteBAL.GetComprobante(mSerieInfo.Serie, mOperationId)
                                'Cancel the CFD and remove it from the Table
                                mComprobanteBAL.CancelaComprobante(mComprobanteInfo, Nothing, Nothing, False)
                            End If
                            ' The ids and folio come from the comprobante, so the persisted file
                            ' row points at what was actually generated or cancelled.
                            mFileInfo.OperationID = mOperationInfo.Id
                            mFileInfo.ComprobanteID = mComprobanteInfo.Id
                            mFileInfo.FolioNumber = mComprobanteInfo.FolioNumber
                            mFileInfo.IsGenerated = True
                            SetNewMensaje(mFileInfo, 2, True, "Sello generado correctamente(4)")
                            'Imprimir comprobante
                            SetNewMensaje(mFileInfo, 3, False, "Imprimiendo comprobante (5)")

                            ' The comprobante's own operation type decides how it is delivered.
                            ' The header's TipoComprobante is not consulted here.
                            mTipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                            mComprobanteType = mTipoComprobanteBAL.GetTipoComprobante(mComprobanteInfo.OperationType)
                            ' Ingreso and Egreso use their own mail, printer and printer-name
                            ' settings. The Ingreso branch is the only one that passes the
                            ' auxiliary factura printer.
                            Select Case mComprobanteType.TipoCfd
                                Case TypeCFD.Ingreso
                                    mComprobanteBAL.SendByMail3(mComprobanteInfo, mOperationInfo, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, "", "")
                                Case TypeCFD.Egreso
                                    mComprobanteBAL.SendByMail3(mComprobanteInfo, mOperationInfo, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", "", "")
                                Case Else
                                    ' Any other CFD type is always both mailed and printed to the
                                    ' factura printer, whatever the configuration flags say.
                                    mComprobanteBAL.SendByMail3(mComprobanteInfo, mOperationInfo, True, True, gSystemConfig.PrinterNameFacturas, "", "", "")
                            End Select

                            SetNewMensaje(mFileInfo, 3, True, "Impresión/Envio de forma correcta(5)")

                            ' Reached only after sending succeeds. If the move throws, the Catch
                            ' below sends the files to the error folder instead.
                            RelocateSourceFilesTo(mFileInfo)

                            mFileInfo.IsProcessed = True
                            mFileInfo.IsError = False

                            SetNewMensaje(mFileInfo, 888, False, "Procesado ...OK.")
                        End If

                    Catch ex As Exception
                        ' IsError may already be True from the database "error" column read in
                        ' GetInfoFromFile. In that case the original exception is kept and the
                        ' files are not relocated again. Otherwise the message is wrapped and the
                        ' files go to the error folder.
                        If mFileInfo.IsError = False Then
                            mException = New CoreException(ex.Message)
                            RelocateErrorFilesTo(mFileInfo)
                        Else
                            mException = ex
                        End If

                        ' Set after the relocation check, so the flag reflects this failure when
                        ' the Update below persists it. The error path passes 999 to SetNewMensaje
                        ' along with the exception's message.
                        mFileInfo.IsError = True
                        SetNewMensaje(mFileInfo, 999, True, mException.Message)
                    End Try

                    ' Persists the final state of every row that reached the end of the loop body.
                    ' A failing update is ignored so one bad row cannot stop the polling loop.
                    Try
                        m_InterfaseDAO.Update(mFileInfo)
                    Catch ex As Exception
                    End Try
                Next

                ' 5000 ms pause between polls, taken even when the batch was empty.
                Threading.Thread.Sleep(5000)
            End While

        Catch mexception_ As Exception
            ' Throw without an argument rethrows with the original stack trace intact.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns 1 when a database record matching the file was found and both text files were
    ''' parsed, and 0 when no record exists. In the 0 case no file is read and the FileInfo fields
    ''' stay as they were.
    ''' </summary>
    Public Function GetInfoFromFile(ByVal FileInfo As CLS_FileInfo) As Integer Implements IFacturakFilesInterfase.GetInfoFromFile
        Dim mDataTable As Data.DataTable

        Try
            ' Replaces the shared field, so later DAO calls in ProcessFacturas and SetFolioNumber
            ' go through this instance.
            m_InterfaseDAO = New CLS_InterfaseDAO

            mDataTable = m_InterfaseDAO.GetFileInfoByName(FileInfo)

            ' Only the first matching row is used, even if the query returns several.
            If Not mDataTable Is Nothing AndAlso mDataTable.Rows.Count > 0 Then
                FileInfo.ID = mDataTable.Rows(0)("ID")
                FileInfo.FileName = mDataTable.Rows(0)("fileName").ToString
                FileInfo.FileEncabezado = mDataTable.Rows(0)("fileNameEnc").ToString
                FileInfo.FileDetalle = mDataTable.Rows(0)("fileNameDet").ToString
                ' The null checks default IsProcessed, OperationID, ComprobanteID and IsError to 0
                ' when the column is DBNull. The other columns are converted with ToString, so a
                ' DBNull there becomes an empty string.
                FileInfo.IsProcessed = IIf(Not IsDBNull(mDataTable.Rows(0)("isProcessed")), mDataTable.Rows(0)("isProcessed"), 0)
                FileInfo.OperationID = IIf(Not IsDBNull(mDataTable.Rows(0)("ID_Operation")), mDataTable.Rows(0)("ID_Operation"), 0)
                FileInfo.ComprobanteID = IIf(Not IsDBNull(mDataTable.Rows(0)("ID_Comprobante")), mDataTable.Rows(0)("ID_Comprobante"), 0)
                FileInfo.IsError = IIf(Not IsDBNull(mDataTable.Rows(0)("error")), mDataTable.Rows(0)("error"), 0)
                FileInfo.FolioSerie = mDataTable.Rows(0)("FolioSerie").ToString
                ' Val of an empty or non-numeric string gives 0. For example "125" gives 125 and
                ' "" gives 0. A zero lets the header file supply the folio number later.
                FileInfo.FolioNumber = Val(mDataTable.Rows(0)("FolioNumber").ToString)

                ' Order matters: the detail parse converts amounts using Moneda and Paridad, which
                ' only the header sets.
                GetInfoHeaderFromFile(FileInfo)
                GetInfoDetailsFromFile(FileInfo)

                Return 1
            Else
                Return 0
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole header file as one pipe-delimited record with fixed positions. Values
    ''' already loaded from the database, namely FolioNumber and FolioSerie, take priority over the
    ''' file.
    ''' </summary>
    Public Sub GetInfoHeaderFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoHeaderFromFile
        Dim mFileIn As StreamReader = Nothing

        Try
            ' Encoding.Default is the system's ANSI code page, so the header text must be written
            ' in that encoding for accented text to survive.
            mFileIn = New System.IO.StreamReader(FileInfo.FileEncabezado, Encoding.Default)
            Dim mHour As String
            Dim mStart As DateTime

            mStart = File.GetCreationTime(FileInfo.FileEncabezado)
            mHour = Format(mStart, "HH:mm:ss")
            Dim mArrayOfString As String()

            ' An empty file splits into a single empty piece. Length 1 then fails the 46-piece
            ' check with the count in the message.
            mArrayOfString = SplitDataIntoStrings(mFileIn)

            ' Pieces 0 to 45 are required. The padding that follows guarantees indexes up to 52
            ' exist, so only pieces 53 and beyond can still be missing.
            If mArrayOfString.Length < 46 Then
                Throw New Exception(String.Format("Encabezado contiene {0} col, se requiere {1} col.", mArrayOfString.Length, 46))
            End If
            ' Pieces 46 to 52 (remarks 4 and 5, extra numbers) may be missing; they are read as empty.
            If mArrayOfString.Length < 53 Then mArrayOfString = mArrayOfString.Concat(Enumerable.Repeat(String.Empty, 53 - mArrayOfString.Length)).ToArray()


            Dim mIdSerie As String
            Dim mSerie As String

            ' Looked up below by mIdSerie to fill the "expedido en" branch data.
            Dim mSucursalBAL As New CLS_SucursalBAL()

            If Not mArrayOfString Is Nothing AndAlso mArrayOfString.Length > 0 Then
                Console.WriteLine("=======We tube aki====")

                ' Piece 5 is never read, and Fecha is always the processing moment, not a date
                ' from the file.
                With FileInfo
                    'Tipo de Comprobante
                    mSerie = mArrayOfString(1).Trim
                    'Foliador
                    .FolioNumber = IIf(.FolioNumber = 0, Val(mArrayOfString(2)), .FolioNumber)
                    'La serie del comprobante
                    .FolioSerie = IIf(.FolioSerie.Trim = String.Empty, mArrayOfString(3).Trim, .FolioSerie)
                    'Identificadores de Serie y Sucursal
                    .FolioSerie = IIf(.FolioSerie.Trim = String.Empty, gSystemConfig.SucursalPrefix, .FolioSerie)
                    ' A blank or "0" branch id falls back to branch 1. The Or evaluates both
                    ' sides, which is harmless here.
                    mIdSerie = IIf(mArrayOfString(4).Trim = "0" Or mArrayOfString(4).Trim = "", 1, mArrayOfString(4).Trim)
                    'Datos generales
                    .Fecha = Date.Now
                    .FormaPago = mArrayOfString(6).Trim
                    .CondicionesPago = mArrayOfString(7).Trim
                    .MetodoPago = mArrayOfString(8).Trim
                    .MotivoDescuento = mArrayOfString(9).Trim
                    .Moneda = mArrayOfString(10).Trim
                    ' A missing or zero exchange rate becomes 1, so the currency conversion below
                    ' never zeroes the amounts.
                    .Paridad = Val(mArrayOfString(11).Trim)
                    .Paridad = IIf(.Paridad = 0, 1, .Paridad)
                    .NumeroControl = mArrayOfString(12).Trim
                    .NumeroOrden = mArrayOfString(13).Trim
                    .NumeroRemision = mArrayOfString(14).Trim
                    'PASO # 1 Expedido en
                    Dim mSucursalInfo As CLS_SurcursalInfo = mSucursalBAL.GetSucursal(mIdSerie)
                    .Sucursal.Nombre = mSucursalInfo.Nombre
                    .Sucursal.Calle = mSucursalInfo.Calle
                    .Sucursal.CodigoPostal = mSucursalInfo.CodigoPostal
                    .Sucursal.Colonia = mSucursalInfo.Colonia
                    .Sucursal.Estado = mSucursalInfo.Estado
                    .Sucursal.Localidad = mSucursalInfo.Localidad
                    .Sucursal.Municipio = mSucursalInfo.Municipio
                    .Sucursal.NoExterior = mSucursalInfo.NoExterior
                    .Sucursal.NoInterior = mSucursalInfo.NoInterior
                    .Sucursal.Pais = mSucursalInfo.Pais
                    .Sucursal.Referencia = mSucursalInfo.Referencia
                    'PASO # 2 Entidad receptora
                    .Receptor.ClaveCliente = mArrayOfString(15).Trim
                    .Receptor.Rfc = mArrayOfString(16).Trim
                    .Receptor.NombreComercial = mArrayOfString(17).Trim
                    .Receptor.RazonSocial = mArrayOfString(18).Trim
                    .Receptor.DomicilioFical.Calle = mArrayOfString(19).Trim
                    .Receptor.DomicilioFical.noExterior = mArrayOfString(20).Trim
                    .Receptor.DomicilioFical.noInterior = mArrayOfString(21).Trim
                    .Receptor.DomicilioFical.Referencia = mArrayOfString(22).Trim
                    .Receptor.DomicilioFical.Colonia = mArrayOfString(23).Trim
                    .Receptor.DomicilioFical.Localidad = mArrayOfString(24).Trim
                    .Receptor.DomicilioFical.Municipio = mArrayOfString(25).Trim
                    .Receptor.DomicilioFical.Estado = mArrayOfString(26).Trim
                    .Receptor.DomicilioFical.Pais = mArrayOfString(27).Trim
                    .Receptor.DomicilioFical.CodigoPostal = mArrayOfString(28).Trim
                    .Receptor.Email = mArrayOfString(29).Trim
                    'PASO # 3 Entregar en
                    .EntregarA.NombreComercial = mArrayOfString(30).Trim
                    .EntregarA.RazonSocial = mArrayOfString(31).Trim
                    .EntregarA.DomicilioFical.Colonia = mArrayOfString(32).Trim
                    .EntregarA.DomicilioFical.Estado = mArrayOfString(33).Trim
                    'PASO # 4 Total neto
                    .Subtotal = Val(mArrayOfString(34))
                    .DescuentoPorciento = Convert.ToDecimal(Val(mArrayOfString(35)))
                    .Descuento = Convert.ToDecimal(Val(mArrayOfString(36)))
                    .IvaRetenido = Val(mArrayOfString(37))
                    .IsrRetenido = Val(mArrayOfString(38))
                    .IvaPorciento = Val(mArrayOfString(39))
                    .TotalIva = Val(mArrayOfString(40))
                    ' Header totals are taken as given; they are not recomputed from the detail
                    ' lines.
                    .Total = Val(mArrayOfString(41))

                    'Convertir importe en moneda diferente a pesos
                    If String.Compare(.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim, "MXN", True) <> 0 Then
                        ' Any currency other than "PESOS" or "MXN" (case-insensitive) is converted
                        ' to pesos by the exchange rate. For example Total 100 with Paridad 18.5
                        ' becomes 1850. Percentages (DescuentoPorciento, IvaPorciento) are left
                        ' unscaled.
                        .Subtotal *= .Paridad
                        .Descuento *= .Paridad
                        .IvaRetenido *= .Paridad
                        .IsrRetenido *= .Paridad
                        .TotalIva *= .Paridad
                        .Total *= .Paridad
                    End If

                    ' Read as the status flag: "C" sends ProcessFacturas down the cancellation
                    ' path.
                    .Estatus = mArrayOfString(42).Trim
                    'Campos de observaciones
                    .Observaciones1 = mArrayOfString(43).Trim
                    .Observaciones2 = mArrayOfString(44).Trim
                    .Observaciones3 = mArrayOfString(45).Trim
                    .Observaciones4 = mArrayOfString(46).Trim
                    .Observaciones5 = mArrayOfString(47).Trim
                    .ExtraNumerico1 = Val(mArrayOfString(48))
                    .ExtraNumerico2 = Val(mArrayOfString(49))
                    .ExtraNumerico3 = Val(mArrayOfString(50))
                    .ExtraNumerico4 = Val(mArrayOfString(51))
                    .ExtraNumerico5 = Val(mArrayOfString(52))

                    Dim mTipoComprobanteBAL As New CLS_TipoComprobanteBAL()
                    Dim mTipoComprobanteInfo As CLS_TipoComprobanteInfo


                    ' The piece-1 code selects the comprobante type, which decides the number of
                    ' copies just below and is later copied onto the operation.
                    mTipoComprobanteInfo = mTipoComprobanteBAL.GetTipoComprobanteByClave(mSerie)

                    .TipoComprobante = mTipoComprobanteInfo

                    ' Only Ingreso and Egreso set Impresiones. Other types keep whatever value
                    ' Impresiones already had.
                    Select Case .TipoComprobante.TipoCfd
                        Case TypeCFD.Ingreso

                            ' NumberOfCopiesFactura from gSystemConfig applies to Ingreso
                            ' documents.
                            .Impresiones = gSystemConfig.NumberOfCopiesFactura
                        Case TypeCFD.Egreso
                            .Impresiones = gSystemConfig.NumberOfCopiesNotas

                    End Select

                    ' Padding guarantees at least 53 pieces, so this only holds when the file
                    ' itself had 54 or more pieces. Any other value, or a non-numeric one, leaves
                    ' EsEditable unchanged.
                    If mArrayOfString.Length > 53 Then
                        If IsNumeric(mArrayOfString(53).ToString().Trim()) Then
                            If CInt(mArrayOfString(53).ToString().Trim()) = 1 Then
                                .EsEditable = True
                            End If
                        End If
                    End If
                End With
            End If

            mFileIn.Close()
        Catch ex As Exception
            Throw ex
        Finally
            If mFileIn IsNot Nothing Then
                mFileIn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each detail line is a separate pipe-delimited record. Detalle is rebuilt from scratch, so
    ''' calling this twice does not duplicate lines.
    ''' </summary>
    Public Sub GetInfoDetailsFromFile(ByVal FileInfo As CLS_FileInfo)
        Dim mFileIn As StreamReader = Nothing

        Try
            ' Uses the same ANSI Encoding.Default reading as the header file.
            mFileIn = New System.IO.StreamReader(FileInfo.FileDetalle, Encoding.Default)

            FileInfo.Detalle.Clear()

            ' Reads to end of stream. An empty file leaves Detalle empty without raising an error.
            While Not mFileIn.EndOfStream
                Dim mRowInFile As String
                Dim mArrayOfString As String()
                'Leer línea por línea
                mRowInFile = mFileIn.ReadLine

                ' Split never returns Nothing, so the Nothing check below always passes.
                mArrayOfString = mRowInFile.Split("|")

                If Not mArrayOfString Is Nothing Then
                    ' Blank lines and lines not starting with "|" are skipped silently. The
                    ' leading pipe makes piece 0 empty, and piece 1 is not read.
                    If Not mRowInFile.Trim = String.Empty AndAlso mRowInFile.Substring(0, 1) = "|" Then
                        ' At least 14 pieces are required (indexes 0 to 13). One short line aborts
                        ' the whole file with an exception, and lines already added stay in
                        ' Detalle.
                        If mArrayOfString.Length > 13 Then
                            Dim mOperationDetailInfo As New CLS_OperacionDetalleInfo()
                            With mOperationDetailInfo
                                ' Numeric fields use Val, so blanks become 0 and culture is
                                ' ignored.
                                .Cantidad = Val(mArrayOfString(2))
                                .Unidades = mArrayOfString(3).Trim
                                .Identificacion = mArrayOfString(4).Trim
                                .Codigo = mArrayOfString(5).Trim
                                .Descripcion = mArrayOfString(6).Trim
                                .ValorUnitario = Val(mArrayOfString(7))
                                .DescuentoPorciento = Val(mArrayOfString(8))
                                .DescuentoImporte = Val(mArrayOfString(9))
                                .IvaPorciento = Val(mArrayOfString(10))
                                .IvaImporte = Val(mArrayOfString(11))
                                .Importe = Val(mArrayOfString(12))
                                .Observaciones = mArrayOfString(13).Trim

                                'Convertir importe en moneda diferente a pesos
                                If String.Compare(FileInfo.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(FileInfo.Moneda.Trim, "MXN", True) <> 0 Then
                                    ' Uses the header's currency and rate, which is why the header
                                    ' must be parsed first. Percent fields stay unscaled, as in
                                    ' the header.
                                    .ValorUnitario *= FileInfo.Paridad
                                    .DescuentoImporte *= FileInfo.Paridad
                                    .IvaImporte *= FileInfo.Paridad
                                    .Importe *= FileInfo.Paridad
                                End If
                            End With

                            FileInfo.Detalle.Add(mOperationDetailInfo)
                        Else
                            Throw New Exception("Registros de detalle no tienen la cantidad de pipes [|] suficientes")
                        End If
                    End If
                End If
            End While

            mFileIn.Close()

        Catch ex As Exception
            Throw ex
        Finally
            If mFileIn IsNot Nothing Then
                mFileIn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parses a foreign-trade complement file as a single pipe-delimited record into at most one
    ''' CLS_ComercioExteriorInfo. Its positions differ from the header's.
    ''' </summary>
    Public Sub GetInfoCCEFromFile(ByVal FileInfo As CLS_FileInfo)
        Dim mFileIn As StreamReader = Nothing

        Try
            mFileIn = New System.IO.StreamReader(FileInfo.FileCCE, Encoding.Default)

            ' CCE is cleared first, so the list ends with one entry, or none when the file is
            ' blank or lacks the leading pipe.
            FileInfo.CCE.Clear()
            ' Line breaks are not separators here, so the whole file counts as one record, and any
            ' newline ends up inside a field.
            Dim strCCE As String = mFileIn.ReadToEnd()

            Dim mArrayOfString As String()
            mArrayOfString = strCCE.Split("|")

            If Not mArrayOfString Is Nothing Then
                ' Indexes up to 28 plus the goods blocks are read without a length check. A record
                ' with fewer pieces throws IndexOutOfRangeException.
                If Not strCCE.Trim = String.Empty AndAlso strCCE.Substring(0, 1) = "|" Then
                    Dim mCCEInfo As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo()

                    With mCCEInfo
                        .Version = mArrayOfString(1).Trim
                        .TipoOperacion = mArrayOfString(2).Trim
                        .ClaveDePedimento = mArrayOfString(3).Trim
                        ' Blank optional integers stay at their default. Non-numeric text makes
                        ' Convert.ToInt32 throw a FormatException.
                        If Not String.IsNullOrEmpty(mArrayOfString(4).Trim) Then .CertificadoOrigen = Convert.ToInt32(mArrayOfString(4).Trim)
                        .NumCertificadoOrigen = mArrayOfString(5).Trim
                        .NumeroExportadorConfiable = mArrayOfString(6).Trim
                        .Incoterm = mArrayOfString(7).Trim
                        If Not String.IsNullOrEmpty(mArrayOfString(8).Trim) Then .Subdivision = Convert.ToInt32(mArrayOfString(8).Trim)
                        .Observaciones = mArrayOfString(9).Trim
                        ' Convert.ToDecimal parses with the current thread culture, which
                        ' ProcessFacturas sets to es-MX when run on the same thread. Blank amounts
                        ' become 0.
                        .TipoCambioUSD = If(Not String.IsNullOrEmpty(mArrayOfString(10).Trim), Convert.ToDecimal(mArrayOfString(10).Trim), 0D)
                        .TotalUSD = If(Not String.IsNullOrEmpty(mArrayOfString(11).Trim), Convert.ToDecimal(mArrayOfString(11).Trim), 0D)

                        'inicializador del emisor
                        .Emisor = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Emisor()
                        ' Pieces 29 and 30 are not read; the goods blocks begin at 31.
                        .Emisor.Curp = mArrayOfString(12).Trim

                        'inicializador del receptor
                        .Receptor = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Receptor()
                        .Receptor.Curp = mArrayOfString(13).Trim
                        .Receptor.NumRegIdTrib = mArrayOfString(14).Trim

                        'inicializador del destinatario
                        .Destinatario = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Destinatario()
                        .Destinatario.NumRegIdTrib = mArrayOfString(15).Trim
                        .Destinatario.Rfc = mArrayOfString(16).Trim
                        .Destinatario.Curp = mArrayOfString(17).Trim
                        .Destinatario.Nombre = mArrayOfString(18).Trim

                        'inicializar el domicilio
                        .Destinatario.Domicilio = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Domicilio()
                        .Destinatario.Domicilio.Calle = mArrayOfString(19).Trim
                        .Destinatario.Domicilio.NumeroExterior = mArrayOfString(20).Trim
                        .Destinatario.Domicilio.NumeroInterior = mArrayOfString(21).Trim
                        .Destinatario.Domicilio.Colonia = mArrayOfString(22).Trim
                        .Destinatario.Domicilio.Localidad = mArrayOfString(23).Trim
                        .Destinatario.Domicilio.Referencia = mArrayOfString(24).Trim
                        .Destinatario.Domicilio.Municipio = mArrayOfString(25).Trim
                        .Destinatario.Domicilio.Estado = mArrayOfString(26).Trim
                        .Destinatario.Domicilio.Pais = mArrayOfString(27).Trim
                        .Destinatario.Domicilio.CodigoPostal = mArrayOfString(28).Trim

                        'inicializar el objeto de mercancias
                        .Mercancias = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia)()

                        ' Goods blocks start at index 31 and step by 12 (31, 43, 55...). A block
                        ' is read when its offsets 0 to 9 all exist.
                        Dim currentIndex As Integer = 31
                        ' For example, with 43 pieces the block at 31 needs 41, which fits, so it
                        ' is read. The next block at 43 needs 53, which does not fit, so the loop
                        ' stops. Offsets 10 and 11 of each block are never read.
                        Do While mArrayOfString.Count >= (currentIndex + 10)
                            Dim mercancia As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia()

                            mercancia.NoIdentificacion = mArrayOfString(currentIndex).Trim
                            mercancia.FraccionArancelaria = mArrayOfString(currentIndex + 1).Trim
                            ' A blank quantity or value becomes 0. A non-blank string is converted
                            ' implicitly to the property's type by IIf's Object result.
                            mercancia.CantidadAduana = IIf(Not String.IsNullOrEmpty(mArrayOfString(currentIndex + 2).Trim), mArrayOfString(currentIndex + 2).Trim, 0)
                            mercancia.UnidadAduana = mArrayOfString(currentIndex + 3).Trim
                            mercancia.ValorUnitarioAduana = IIf(Not String.IsNullOrEmpty(mArrayOfString(currentIndex + 4).Trim), mArrayOfString(currentIndex + 4).Trim, 0)
                            mercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(mArrayOfString(currentIndex + 5).Trim), mArrayOfString(currentIndex + 5).Trim, 0)

                            'Inicializamos el objeto de descripciones
                            mercancia.DescripcionesEspecificas = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DescripcionEspecifica)

                            Dim descripcion As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DescripcionEspecifica()
                            descripcion.Marca = mArrayOfString(currentIndex + 6).Trim
                            descripcion.Modelo = mArrayOfString(currentIndex + 7).Trim
                            descripcion.SubModelo = mArrayOfString(currentIndex + 8).Trim
                            descripcion.NumeroSerie = mArrayOfString(currentIndex + 9).Trim
                            mercancia.DescripcionesEspecificas.Add(descripcion)

                            .Mercancias.Add(mercancia)

                            ' Each good carries exactly one specific description, built from its
                            ' offsets 6 to 9.
                            currentIndex += 12
                        Loop
                    End With

                    ' Added only when the record passed the leading-pipe check.
                    FileInfo.CCE.Add(mCCEInfo)
                End If
            End If

            mFileIn.Close()

        Catch ex As Exception
            Throw ex
        Finally
            If mFileIn IsNot Nothing Then
                mFileIn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Moves the header, detail and complement files into InputDirectory plus "error\".
    ''' InputDirectory must already end with a path separator because the paths are concatenated.
    ''' Failures are written to the event log and swallowed, so the caller's error handling goes on.
    ''' </summary>
    Public Sub RelocateErrorFilesTo(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateErrorFilesTo
        Try
            Dim mSourceFile As String
            Dim mDestinationFile As String
            Dim mSourceFileD As String
            Dim mDestinationFileD As String
            Dim mSourceFileC As String
            Dim mDestinationFileC As String
            Dim mTempFile As String

            ' The folder name is appended directly, so the configured directory needs its trailing
            ' separator.
            Dim mDirectory As String = gSystemConfig.InputDirectory
            mDirectory &= "error\"

            If Not Directory.Exists(mDirectory) Then
                Directory.CreateDirectory(mDirectory)
            End If
            'Encabezado
            mSourceFile = FileInfo.FileEncabezado
            ' Destination names come from FileName with fixed extensions (.dig header, .cpo
            ' detail, .com complement), whatever the source files were called.
            mDestinationFile = mDirectory & FileInfo.FileName & ".dig"
            mTempFile = mDirectory & FileInfo.FileName & ".bk1"

            ' File.Exists returns False for a missing, empty or Nothing path, so an unset FileCCE
            ' simply skips its block.
            If File.Exists(mSourceFile) AndAlso Not File.Exists(mDestinationFile) Then
                File.Move(mSourceFile, mDestinationFile)
            ElseIf File.Exists(mSourceFile) Then
                If Not mSourceFile.Trim = mDestinationFile.Trim Then
                    ' When the destination already exists, File.Replace overwrites it with the
                    ' source and keeps the previous destination as a .bk backup. The equality
                    ' check skips a file already sitting in the error folder.
                    File.Replace(mSourceFile, mDestinationFile, mTempFile)
                End If
            End If
            'Detalle
            mSourceFileD = FileInfo.FileDetalle
            mDestinationFileD = mDirectory & FileInfo.FileName & ".cpo"
            mTempFile = mDirectory & FileInfo.FileName & ".bk2"

            If File.Exists(mSourceFileD) AndAlso Not File.Exists(mDestinationFileD) Then
                File.Move(mSourceFileD, mDestinationFileD)
            ElseIf File.Exists(mSourceFileD) Then
                If Not mSourceFileD.Trim = mDestinationFileD.Trim Then
                    File.Replace(mSourceFileD, mDestinationFileD, mTempFile)
                End If
            End If


            'Añadido para el comercio ex terior de facuturak
            'Comercio Exterior 
            mSourceFileC = FileInfo.FileCCE
            mDestinationFileC = mDirectory & FileInfo.FileName & ".com"
            mTempFile = mDirectory & FileInfo.FileName & ".bk3"

            If File.Exists(mSourceFileC) AndAlso Not File.Exists(mDestinationFileC) Then
                File.Move(mSourceFileC, mDestinationFileC)
            ElseIf File.Exists(mSourceFileC) Then
                If Not mSourceFileC.Trim = mDestinationFileC.Trim Then
                    File.Replace(mSourceFileC, mDestinationFileC, mTempFile)
                End If
            End If


            ' Paths are updated even when a source did not exist, so later Updates record the
            ' error-folder locations.
            FileInfo.FileEncabezado = mDestinationFile
            FileInfo.FileDetalle = mDestinationFileD
            FileInfo.FileCCE = mDestinationFileC
        Catch ex As Exception
            ' Prefixes the file name so the logged message identifies which file failed to move.
            ex = New CoreException("[" & FileInfo.FileName & "]" & ex.Message, "RelocateErrorFilesTo")
            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
        End Try
    End Sub

    ''' <summary>
    ''' Files a successfully sent document under InputDirectory, "_", year and two-digit month of
    ''' Fecha, then the serie. Unlike the error relocation it has no Catch, so a failure here sends
    ''' ProcessFacturas into its error path.
    ''' </summary>
    Public Sub RelocateSourceFilesTo(ByVal FileInfo As CLS_FileInfo)
        Dim mSourceFile As String
        Dim mDestinationFile As String
        Dim mSourceFileE As String
        Dim mDestinationFileD As String
        Dim mDestinationFileC As String
        Dim mTempFile As String
        Dim mDirectory As String = gSystemConfig.InputDirectory

        ' Month 3 formats as "03" through "0#", and a four-digit year passes through "00##"
        ' unchanged. The folder is therefore "_" followed by year and month, then the FolioSerie
        ' folder.
        mDirectory &= "_" & Format(Year(FileInfo.Fecha), "00##") & Format(Month(FileInfo.Fecha), "0#") & "\" & FileInfo.FolioSerie & "\"

        If Not Directory.Exists(mDirectory) Then
            Directory.CreateDirectory(mDirectory)
        End If

        'Encabezado
        mSourceFile = FileInfo.FileEncabezado
        ' Same fixed extensions as the error folder, so a file name maps to the same three names
        ' in either location.
        mDestinationFile = mDirectory & FileInfo.FileName & ".dig"
        mTempFile = mDirectory & FileInfo.FileName & ".bk1"

        If File.Exists(mSourceFile) AndAlso Not File.Exists(mDestinationFile) Then
            File.Move(mSourceFile, mDestinationFile)
        ElseIf File.Exists(mSourceFile) Then
            If Not mSourceFile.Trim = mDestinationFile.Trim Then
                ' The header replacement keeps its backup as the destination name plus "_" and
                ' ignores metadata-merge errors, unlike the detail and complement blocks, which
                ' use .bk files.
                File.Replace(mSourceFile, mDestinationFile, mDestinationFile & "_", True)
            End If
        End If
        'Detalle
        mSourceFileE = FileInfo.FileDetalle
        mDestinationFileD = mDirectory & FileInfo.FileName & ".cpo"
        mTempFile = mDirectory & FileInfo.FileName & ".bk2"

        If File.Exists(mSourceFileE) AndAlso Not File.Exists(mDestinationFileD) Then
            File.Move(mSourceFileE, mDestinationFileD)
        ElseIf File.Exists(mSourceFileE) Then
            If Not mSourceFileE.Trim = mDestinationFileD.Trim Then
                ' An existing detail file is overwritten, and the previous one is kept as .bk2.
                File.Replace(mSourceFileE, mDestinationFileD, mTempFile)
            End If
        End If

        mSourceFileE = FileInfo.FileCCE
        mDestinationFileC = mDirectory & FileInfo.FileName & ".com"
        mTempFile = mDirectory & FileInfo.FileName & ".bk3"

        If File.Exists(mSourceFileE) AndAlso Not File.Exists(mDestinationFileC) Then
            File.Move(mSourceFileE, mDestinationFileC)
        ElseIf File.Exists(mSourceFileE) Then
            If Not mSourceFileE.Trim = mDestinationFileC.Trim Then
                File.Replace(mSourceFileE, mDestinationFileC, mTempFile)
            End If
        End If

        ' Paths now point at the archive folder, and ProcessFacturas persists them through its
        ' final Update.
        FileInfo.FileEncabezado = mDestinationFile
        FileInfo.FileDetalle = mDestinationFileD
        FileInfo.FileCCE = mDestinationFileC

    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Returns Nothing only when no reader is given. An empty file gives a one-element array
    ''' holding an empty string, because ReadToEnd returns "" rather than Nothing.
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        Dim mReadText As String
        Dim mArrayOfString As String() = Nothing

        If Not mFile Is Nothing Then
            ' Consumes the reader to its end, so the caller cannot read from it again.
            mReadText = mFile.ReadToEnd

            If Not mReadText Is Nothing Then
                mArrayOfString = mReadText.Split("|")
            End If
        End If

        Return mArrayOfString
    End Function

    ''' <summary>
    ''' Resolves FileInfo.FolioSerie to a serie record and stores it on FileInfo.Serie. An unknown
    ''' serie throws, which fails the whole file.
    ''' </summary>
    Private Sub SetFolioNumber(ByVal FileInfo As CLS_FileInfo)
        Try
            Dim SerieBAL As New CLS_SerieBAL()
            Dim mSerieInfo As CLS_SerieInfo

            ' Matching uses the trimmed serie text. The serie's own spelling then replaces
            ' FolioSerie, normalizing it.
            mSerieInfo = SerieBAL.GetSeriesBySerie(FileInfo.FolioSerie.Trim)

            If Not mSerieInfo Is Nothing Then
                ' A zero folio means none came from the database or the header. The resolved serie
                ' is then written back at once through m_InterfaseDAO, which must already be
                ' assigned. The row count returned by Update is not acted on.
                If FileInfo.FolioNumber = 0 Then
                    If Not mSerieInfo Is Nothing Then
                        FileInfo.FolioSerie = mSerieInfo.Serie
                        FileInfo.Serie = mSerieInfo
                        If m_InterfaseDAO.Update(FileInfo) > 0 Then
                        End If
                    End If
                Else
                    ' A known folio number is kept. Only the serie is normalized, with no
                    ' immediate database write.
                    FileInfo.FolioSerie = mSerieInfo.Serie
                    FileInfo.Serie = mSerieInfo
                End If
            Else
                Throw New Exception(String.Format("No fue posible encontrar la serie [{0}]", FileInfo.FolioSerie))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    'Settear valores auxiliares
    Private Sub SetValuesToOperation(ByVal FileInfo As CLS_FileInfo, ByVal OperationInfo As CLS_OperacionInfo)
        ' Copies the parsed file onto the operation in preparation for Save. FileInfo.Serie must
        ' already be set by SetFolioNumber, because BookId is read from it below.
        OperationInfo.FolioSerie = FileInfo.FolioSerie
        OperationInfo.FolioNumber = FileInfo.FolioNumber
        OperationInfo.InvoiceDate = FileInfo.Fecha
        OperationInfo.FechaFactura = FileInfo.Fecha
        OperationInfo.FormaPago = FileInfo.FormaPago
        OperationInfo.CondicionesPago = FileInfo.CondicionesPago
        OperationInfo.MetodoPago = FileInfo.MetodoPago
        OperationInfo.MotivoDescuento = FileInfo.MotivoDescuento
        OperationInfo.Moneda = FileInfo.Moneda
        OperationInfo.Paridad = FileInfo.Paridad
        OperationInfo.NumeroOrden = FileInfo.NumeroOrden
        OperationInfo.NumeroControl = FileInfo.NumeroControl
        OperationInfo.NumeroRemision = FileInfo.NumeroRemision
        OperationInfo.ExpedidoEn = FileInfo.Sucursal
        OperationInfo.Receptor = FileInfo.Receptor
        OperationInfo.EntregarA = FileInfo.EntregarA
        OperationInfo.Impresiones = FileInfo.Impresiones
        OperationInfo.Subtotal = FileInfo.Subtotal
        OperationInfo.DescuentoPorciento = FileInfo.DescuentoPorciento
        OperationInfo.DescuentoImporte = FileInfo.Descuento
        OperationInfo.IvaRetenido = FileInfo.IvaRetenido
        OperationInfo.IsrRetenido = FileInfo.IsrRetenido
        OperationInfo.TasaIva = FileInfo.IvaPorciento
        OperationInfo.TotalIva = FileInfo.TotalIva
        OperationInfo.TotalImporte = FileInfo.Total
        OperationInfo.Observaciones1 = FileInfo.Observaciones1
        OperationInfo.Observaciones2 = FileInfo.Observaciones2
        OperationInfo.Observaciones3 = FileInfo.Observaciones3
        OperationInfo.Observaciones4 = FileInfo.Observaciones4
        OperationInfo.Observaciones5 = FileInfo.Observaciones5
        OperationInfo.ExtraNumerico1 = FileInfo.ExtraNumerico1
        OperationInfo.ExtraNumerico2 = FileInfo.ExtraNumerico2
        OperationInfo.ExtraNumerico3 = FileInfo.ExtraNumerico3
        OperationInfo.ExtraNumerico4 = FileInfo.ExtraNumerico4
        OperationInfo.ExtraNumerico5 = FileInfo.ExtraNumerico5
        OperationInfo.Detalle = FileInfo.Detalle
        ' LicenseCode must be numeric when not empty, or CInt throws and fails the file. Only code
        ' 161 recalculates TasaIva from the detail lines, overwriting the header rate just copied.
        If (Not String.IsNullOrEmpty(LicenseCode)) AndAlso CInt(LicenseCode.Trim) = 161 Then
            CalculateIvaImporteYTasa(OperationInfo)
        End If

        OperationInfo.TipoComprobante = FileInfo.TipoComprobante
        ' The single tax entry uses the header's IvaPorciento and TotalIva, even when TasaIva was
        ' recalculated above.
        Dim impuesto As New CLS_ImpuestoInfo()
        impuesto.Tasa = FileInfo.IvaPorciento
        impuesto.Importe = FileInfo.TotalIva
        OperationInfo.Impuestos.Add(impuesto)
        ' Throws a NullReferenceException if SetFolioNumber has not assigned FileInfo.Serie.
        OperationInfo.BookId = FileInfo.Serie.BookId

        ' The default address is always included. A customer address is kept with ";" and the
        ' default appended, for example "a@x;default".
        If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
            OperationInfo.Receptor.Email = gSystemConfig.DefaultMail
        Else
            OperationInfo.Receptor.Email = String.Format("{0};{1}", OperationInfo.Receptor.Email, gSystemConfig.DefaultMail)
        End If
    End Sub

    ''' <summary>
    ''' Derives the operation's IVA rate from the detail lines and recognizes only 11 and 16.
    ''' </summary>
    Private Sub CalculateIvaImporteYTasa(ByVal OperacionInfo As CLS_OperacionInfo)
        Try
            Dim mTasa As Double
            ' The first line whose rate is 11 or 16 decides. For example rates 0, 16 and 11 give
            ' 16, because the loop stops at 16.
            For Each detalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                Dim tmpTasa As Decimal = detalle.IvaPorciento
                If tmpTasa = 11 Then
                    mTasa = 11
                    Exit For
                End If
                If tmpTasa = 16 Then
                    mTasa = 16
                    Exit For
                End If
                ' Lines with any other rate reset the result to 0. With no matching line, or an
                ' empty Detalle, TasaIva ends as 0.
                mTasa = 0
            Next
            ' Overwrites whatever TasaIva SetValuesToOperation had copied from the header.
            OperacionInfo.TasaIva = mTasa
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

End Class
End Namespace
