' Polls a data source for pending invoice import jobs and turns each one into a saved operation
' and a CFD, processing them one at a time. Each job names a header file and a detail file of
' pipe-separated text. ProcessFacturas drives each job through GetInfoFromFile (which parses the
' header, then the details), SetFolioNumber, SetValuesToOperation and saving. An editable job then
' only prints a pre-invoice. Any other job gets its CFD generated, or cancelled when its status is
' "C", and is then mailed or printed, after which its files move to a dated folder, or to an error
' folder on failure. The shared m_InterfaseDAO must be assigned before SetFolioNumber runs, and
' header parsing must come before detail parsing.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.CoreObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos


Namespace BusinessLayer.Interfase
Public Class CLS_InterfaseBAL
    Implements IFacturakFilesInterfase

    ''' <summary>
    ''' Shared DAO instance that is reassigned both at the start of ProcessFacturas and on every
    ''' GetInfoFromFile call. SetFolioNumber and the status updates in ProcessFacturas use whichever
    ''' instance was assigned last, so SetFolioNumber only works after one of those two methods has
    ''' run.
    ''' </summary>
    Private m_InterfaseDAO As CLS_InterfaseDAO

    ''' <summary>
    ''' Never returns normally. The outer While (True) loop ends only when an exception escapes the
    ''' per-row handling. Failures inside one row are caught so that the remaining rows, and later
    ''' polling passes, still run.
    ''' </summary>
    Public Sub ProcessFacturas() Implements IFacturakFilesInterfase.ProcessFacturas
        Dim filesTable As DataTable
        Dim resultInsert As Integer
        Dim idOperacion As Integer
        Dim oOperacionBAL As CLS_OperacionBAL
        Dim oComprobanteBAL As CLS_ComprobanteBAL
        Dim oFileRow As DataRow
        Dim filex As CLS_FileInfo = Nothing
        Dim serieInfo As CLS_SerieInfo
        Dim infoOperacion As CLS_OperacionInfo
        Dim comprobanteInfo As CLS_ComprobanteInfo

        Try
            ' Sets the thread culture, so conversions that follow the current culture (CInt and
            ' Convert.ToDecimal on strings, Format) use es-MX rules. Val, which the parsers use
            ' for most amounts, ignores culture and always reads a period as the decimal point.
            Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
            oOperacionBAL = New CLS_OperacionBAL
            oComprobanteBAL = New CLS_ComprobanteBAL
            m_InterfaseDAO = New CLS_InterfaseDAO
            ' Each pass reloads the pending rows from the DAO, so a row whose update failed is
            ' picked up again on a later pass.
            While (True)

                'Aqui se retorna archivos en estatus procesados = 0 (archivos que aun no se procesan)....
                filesTable = m_InterfaseDAO.GetFilesToProcesses
                ' Rows are processed one after another. Each row has its own try block, so an
                ' exception moves straight to the status update and then to the next row.
                For Each oFileRow In filesTable.Rows
                    Try
                        ' Fresh objects per row keep one file's parsed values, flags and detail
                        ' lines from leaking into the next file.
                        filex = New CLS_FileInfo
                        infoOperacion = New CLS_OperacionInfo
                        comprobanteInfo = New CLS_ComprobanteInfo

                        ' Only the file name is taken from the pending row. GetInfoFromFile uses
                        ' it to reload the full record. A DBNull name becomes an empty string,
                        ' which then finds no record.
                        filex.FileName = IIf(Not IsDBNull(oFileRow("FileName")), oFileRow("FileName"), "")
                        SetNewMensaje(filex, 0, False, "Procesando archivo (0).")

                        SetNewMensaje(filex, 888, True, "Obteniendo información de archivo (1).")

                        ' Returns 1 when a record matched the name and both files were parsed, and
                        ' 0 when no record matched. On 0, filex keeps only its name and default
                        ' values, and the next steps run on those defaults.
                        resultInsert = GetInfoFromFile(filex)
                        SetNewMensaje(filex, 888, True, "Obteniendo informacion de folios (2)")
                        ' Must follow GetInfoFromFile because it reads FolioSerie and FolioNumber
                        ' from the parsed data. It fills filex.Serie, which the next line and
                        ' SetValuesToOperation (through BookId) depend on. It throws when the
                        ' series is unknown.
                        SetFolioNumber(filex)      'Validar que la serie y el folio existan en el sistema y coincidan con la info leida del archivo
                        serieInfo = filex.Serie

                        '******************************************************************************************************************************
                        '* Las operaciones y los comprobantes solo se deben de insertar una vez
                        '******************************************************************************************************************************
                        SetNewMensaje(filex, 1, False, "Guardando información de documento (3)")
                        ' Copies the parsed header, details, series and taxes into the new
                        ' operation object before it is saved.
                        SetValuesToOperation(filex, infoOperacion)

                        ' The id returned by Save is written back onto the operation together with
                        ' the series, so the prefactura print and CFD generation below see the
                        ' stored operation.
                        idOperacion = oOperacionBAL.Save(serieInfo, infoOperacion)
                        infoOperacion.Id = idOperacion
                        infoOperacion.Serie = filex.Serie
                        SetNewMensaje(filex, 1, True, "Información almacenada correctamente(3)")

                        'Si el archivo que se esta importando es editable, la factura solo se graba en el sistema, 
                        'no se timbra ni se imprime, tampoco se envía por mail.
                        If filex.EsEditable = True Then
                            ' Editable files are marked processed and persisted here, because
                            ' Continue For skips both the shared update after the try block and
                            ' the relocation of the source files, which stay where they are.
                            filex.IsError = False
                            filex.IsProcessed = True
                            m_InterfaseDAO.Update(filex)
                            SetNewMensaje(filex, 1, True, "Imprimiendo una prefactura...(4)")
                            oOperacionBAL.PrintPrefactura(infoOperacion)
                            SetNewMensaje(filex, 888, False, "Procesado ...OK.")
                            Continue For
                        End If

                        ' A status of "C" from the header does not create a new CFD. Instead it
                        ' loads the comprobante stored for this series and the operation id that
                        ' was just saved, and cancels it. In both branches comprobanteInfo ends up
                        ' supplying the id and folio recorded below.
                        SetNewMensaje(filex, 2, False, "Generando sello digital CFD (4)")
                        If filex.Estatus <> "C" Then
                            comprobanteInfo = oOperacionBAL.CreateCfdWithLorvavexLibrary2(infoOperacion)
                        Else
                            comprobanteInfo = oComprobanteBAL.GetComprobante(serieInfo.Serie, idOperacion)
                            oComprobanteBAL.CancelaComprobante(comprobanteInfo, Nothing, Nothing, False)
                        End If

                        ' These ids and the folio are recorded on filex so that the status update
                        ' after the try block stores them.
                        filex.OperationID = infoOperacion.Id
                        filex.ComprobanteID = comprobanteInfo.Id
                        filex.FolioNumber = comprobanteInfo.FolioNumber
                        filex.IsGenerated = True

                        SetNewMensaje(filex, 2, True, "Sello generado correctamente(4)")

                        '******************************************************************************************************************************
                        '* Aquí se imprime (reporte) y se envia la foctura por mail
                        '******************************************************************************************************************************
                        SetNewMensaje(filex, 3, False, "Imprimiendo comprobante (5)")
                        ' The document type found from the comprobante's OperationType chooses the
                        ' configuration passed to SendByMail3. Ingreso uses the invoice mail and
                        ' print flags with the main and auxiliary invoice printers. Egreso uses
                        ' the note flags and note printer. Any other type forces both flags to
                        ' True and uses the invoice printer.
                        Dim oTipoComBal As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                        Dim tipoDocumento As CLS_TipoComprobanteInfo = oTipoComBal.GetTipoComprobante(comprobanteInfo.OperationType)

                        Select Case tipoDocumento.TipoCfd
                            Case TypeCFD.Ingreso
                                oComprobanteBAL.SendByMail3(comprobanteInfo, infoOperacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura,
                                                            gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, "", "")
                            Case TypeCFD.Egreso
                                oComprobanteBAL.SendByMail3(comprobanteInfo, infoOperacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota,
                                                            gSystemConfig.PrinterNameNotas, "", "", "")
                            Case Else
                                oComprobanteBAL.SendByMail3(comprobanteInfo, infoOperacion, True, True, gSystemConfig.PrinterNameFacturas, "", "", "")
                        End Select

                        SetNewMensaje(filex, 3, True, "Impresión/Envio de forma correcta(5)")
                        ' The source files are moved before IsProcessed is set. If the move
                        ' throws, the catch block runs with IsProcessed still unset, and the files
                        ' are then moved to the error folder.
                        RelocateSourceFilesTo(filex)
                        filex.IsProcessed = True
                        filex.IsError = False

                        SetNewMensaje(filex, 888, False, "Procesado ...OK.")
                    Catch ex As Exception
                        ' If IsError was already True, for example because the reloaded record had
                        ' its error column set, the files are not moved again and the original
                        ' exception message is kept. Otherwise the message is wrapped in a
                        ' CoreException and the header, detail and CCE files go to the error
                        ' folder.
                        If Not filex.IsError Then
                            ex = New CoreException(ex.Message)
                            RelocateErrorFilesTo(filex)
                        End If
                        ' IsError is set after the relocation check so that the check above sees
                        ' the flag's earlier value.
                        filex.IsError = True

                        SetNewMensaje(filex, 999, True, ex.Message)
                        'grabar en bd....
                    End Try

                    ' Runs after both success and failure to persist the flags, ids and folio.
                    ' Exceptions from Update are swallowed so that one bad write cannot stop the
                    ' loop.
                    Try
                        m_InterfaseDAO.Update(filex)
                    Catch ex2 As Exception

                    End Try
                Next

                'Esperar 5 seg. antes de volver a procesar....
                Threading.Thread.Sleep(5000)
            End While
        Catch ex As Exception
            ' Reached only by errors outside the per-row handling, such as GetFilesToProcesses
            ' failing. Throw without an argument keeps the original stack trace.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the job record by FileName and uses only the first matching row. It copies the file
    ''' paths, flags, ids, series prefix and folio from that row, then parses the header and detail
    ''' files. Returns 1 when a record was found and 0 when none was. DBNull flags and ids fall back
    ''' to 0 or False.
    ''' </summary>
    Public Function GetInfoFromFile(ByVal FileInfo As CLS_FileInfo) As Integer Implements IFacturakFilesInterfase.GetInfoFromFile
        Dim dtFileName As DataTable
        Try
            ' Replaces the shared DAO, so the instance ProcessFacturas created is no longer the
            ' one used afterwards.
            m_InterfaseDAO = New CLS_InterfaseDAO
            dtFileName = m_InterfaseDAO.GetFileInfoByName(FileInfo)
            If (dtFileName IsNot Nothing AndAlso dtFileName.Rows.Count > 0) Then
                FileInfo.ID = CInt(dtFileName.Rows(0)("ID"))
                FileInfo.FileName = dtFileName.Rows(0)("fileName").ToString
                FileInfo.FileEncabezado = dtFileName.Rows(0)("fileNameEnc").ToString
                FileInfo.FileDetalle = dtFileName.Rows(0)("fileNameDet").ToString
                FileInfo.IsProcessed = CBool(IIf(Not IsDBNull(dtFileName.Rows(0)("isProcessed")), dtFileName.Rows(0)("isProcessed"), 0))
                FileInfo.OperationID = CInt(IIf(Not IsDBNull(dtFileName.Rows(0)("ID_Operation")), dtFileName.Rows(0)("ID_Operation"), 0))
                FileInfo.ComprobanteID = CInt(IIf(Not IsDBNull(dtFileName.Rows(0)("ID_Comprobante")), dtFileName.Rows(0)("ID_Comprobante"), 0))
                FileInfo.IsError = CBool(IIf(Not IsDBNull(dtFileName.Rows(0)("error")), dtFileName.Rows(0)("error"), 0))
                ' Values from the record take precedence over the header file. The header parser
                ' fills FolioSerie only when this is blank, and FolioNumber only when the value
                ' below is 0.
                FileInfo.FolioSerie = dtFileName.Rows(0)("FolioSerie").ToString      'Obtine el prefix de la serie
                ' Val reads leading digits and stops at the first character it cannot read. "12A"
                ' gives 12, while an empty value or "A12" gives 0, which lets the header file
                ' supply the folio.
                FileInfo.FolioNumber = CInt(Val((dtFileName.Rows(0)("FolioNumber")).ToString))

                ' The header must be parsed first, because the detail parser reads Moneda and
                ' Paridad from it to convert line amounts.
                GetInfoHeaderFromFile(FileInfo)
                GetInfoDetailsFromFile(FileInfo)

                Return 1        'Regresa 1 como indicador de que se obtuvo toda la informacion del encabezado y detalle
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole header file as a single string and splits it on "|", so field positions run
    ''' across line breaks and index 0 holds any text before the first pipe. Requires at least 46
    ''' fields and throws otherwise. It fills FileInfo's folio, payment, currency, branch, receiver,
    ''' delivery, amounts, status, remarks, extra numbers, document type and copy count.
    ''' </summary>
    Public Sub GetInfoHeaderFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoHeaderFromFile
        Dim objFile As IO.StreamReader = Nothing
        Try
            Dim frmtyp As String
            Dim strSucursal As String
            Dim FechCreacion As DateTime = System.IO.File.GetCreationTime(FileInfo.FileEncabezado)
            Dim HoraCreacion As String = Format(FechCreacion, "HH:mm:ss")
            Dim mensaje As String
            Dim fields() As String

            ' Encoding.Default is the system's default code page, so accented characters in the
            ' file must be saved in that encoding.
            objFile = New IO.StreamReader(FileInfo.FileEncabezado, System.Text.Encoding.Default)
            fields = SplitDataIntoStrings(objFile)

            ' For a file with 40 fields, the thrown message reads "Encabezado contiene 40 col, se
            ' requiere 46 col.", and ProcessFacturas records it as the row's error.
            If fields.Length < 46 Then
                mensaje = String.Format("Encabezado contiene {0} col, se requiere {1} col.", fields.Length, 46)
                Throw New Exception(mensaje)
            End If
            ' Fields 46 to 52 (remarks 4 and 5, extra numbers) may be missing; they are read as empty.
            If fields.Length < 53 Then fields = fields.Concat(Enumerable.Repeat(String.Empty, 53 - fields.Length)).ToArray()

            Dim oSucursalBL As CLS_SucursalBAL = New CLS_SucursalBAL

            If fields IsNot Nothing AndAlso fields.Length > 0 Then

                Console.WriteLine("=======We tube aki====")

                With FileInfo
                    ' Field 1 is the key that GetTipoComprobanteByClave uses to find the document
                    ' type, even though it is stored in strSucursal. The branch lookup uses field
                    ' 4 instead.
                    strSucursal = fields(1).Trim
                    ' The folio from the record wins whenever it is nonzero. With a stored 0 and
                    ' field 2 set to "154", the folio becomes 154.
                    .FolioNumber = IIf(.FolioNumber = 0, CInt(Val(fields(2))), .FolioNumber)

                    ' The series is resolved in order: the stored record first, then field 3, then
                    ' the configured SucursalPrefix when both are blank.
                    .FolioSerie = IIf(.FolioSerie.Trim = String.Empty, fields(3).Trim, .FolioSerie)
                    .FolioSerie = IIf(.FolioSerie.Trim = String.Empty, gSystemConfig.SucursalPrefix, .FolioSerie)

                    ' A field 4 of "0" or blank becomes branch "1". Any other value is passed to
                    ' CInt at the GetSucursal call, which throws if it is not numeric; "3" loads
                    ' branch 3.
                    frmtyp = IIf(fields(4).Trim = "0" Or fields(4).Trim = "", "1", fields(4).Trim)
                    ' The date is the processing time and is not read from the file.
                    ' RelocateSourceFilesTo uses this date to build the year-and-month folder.
                    .Fecha = Date.Now
                    .FormaPago = fields(6).Trim
                    .CondicionesPago = fields(7).Trim
                    .MetodoPago = fields(8).Trim
                    .MotivoDescuento = fields(9).Trim
                    .Moneda = fields(10).Trim
                    ' Field 11 is the exchange rate. "17.25" gives 17.25, while an empty or
                    ' unreadable value gives 0, which the next line turns into 1 so that
                    ' multiplying by it leaves amounts unchanged.
                    .Paridad = Convert.ToDecimal(Val(fields(11).Trim))
                    .Paridad = IIf(.Paridad = 0, 1, .Paridad)
                    .NumeroControl = fields(12).Trim
                    .NumeroOrden = fields(13).Trim
                    .NumeroRemision = fields(14).Trim
                    ' The branch's address is copied member by member into FileInfo.Sucursal,
                    ' which must already be an object when parsing starts.
                    Dim oSurcursalInfo As CLS_SurcursalInfo = oSucursalBL.GetSucursal(CInt(frmtyp))
                    .Sucursal.Nombre = oSurcursalInfo.Nombre
                    .Sucursal.Calle = oSurcursalInfo.Calle
                    .Sucursal.CodigoPostal = oSurcursalInfo.CodigoPostal
                    .Sucursal.Colonia = oSurcursalInfo.Colonia
                    .Sucursal.Estado = oSurcursalInfo.Estado
                    .Sucursal.Localidad = oSurcursalInfo.Localidad
                    .Sucursal.Municipio = oSurcursalInfo.Municipio
                    .Sucursal.NoExterior = oSurcursalInfo.NoExterior
                    .Sucursal.NoInterior = oSurcursalInfo.NoInterior
                    .Sucursal.Pais = oSurcursalInfo.Pais
                    .Sucursal.Referencia = oSurcursalInfo.Referencia

                    ' Fields 15 to 29 hold the receiver: key, RFC, trade name, legal name, fiscal
                    ' address and email.
                    .Receptor.ClaveCliente = fields(15).Trim
                    .Receptor.Rfc = fields(16).Trim
                    .Receptor.NombreComercial = fields(17).Trim
                    .Receptor.RazonSocial = fields(18).Trim
                    .Receptor.DomicilioFical.Calle = fields(19).Trim
                    .Receptor.DomicilioFical.noExterior = fields(20).Trim
                    .Receptor.DomicilioFical.noInterior = fields(21).Trim
                    .Receptor.DomicilioFical.Referencia = fields(22).Trim
                    .Receptor.DomicilioFical.Colonia = fields(23).Trim
                    .Receptor.DomicilioFical.Localidad = fields(24).Trim
                    .Receptor.DomicilioFical.Municipio = fields(25).Trim
                    .Receptor.DomicilioFical.Estado = fields(26).Trim
                    .Receptor.DomicilioFical.Pais = fields(27).Trim
                    .Receptor.DomicilioFical.CodigoPostal = fields(28).Trim
                    .Receptor.Email = fields(29).Trim

                    ' Only four delivery fields (names, neighbourhood and state) are read. The
                    ' other delivery address members keep their defaults.
                    .EntregarA.NombreComercial = fields(30).Trim
                    .EntregarA.RazonSocial = fields(31).Trim
                    .EntregarA.DomicilioFical.Colonia = fields(32).Trim
                    .EntregarA.DomicilioFical.Estado = fields(33).Trim

                    ' Amounts use Val, so a thousands separator cuts the value short: "1,234.50"
                    ' reads as 1, and "1234.50" reads as 1234.5.
                    .Subtotal = Convert.ToDecimal(Val(fields(34)))
                    .DescuentoPorciento = Convert.ToDecimal(Val(fields(35)))
                    .Descuento = Convert.ToDecimal(Val(fields(36)))
                    .IvaRetenido = Convert.ToDecimal(Val(fields(37)))
                    .IsrRetenido = Convert.ToDecimal(Val(fields(38)))
                    .IvaPorciento = Convert.ToDecimal(Val(fields(39)))
                    .TotalIva = Convert.ToDecimal(Val(fields(40)))
                    .Total = Convert.ToDecimal(Val(fields(41)))

                    'Como el archivo que se importa en pesos, si la moneda es diferente de pesos, multiplicar por la paridad...
                    If (String.Compare(.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(.Moneda.Trim(), "MXN", True) <> 0) Then
                        ' The comparison ignores case, so "pesos" and "mxn" also count as pesos.
                        ' With Moneda "USD", Paridad 17.5 and Subtotal 100, Subtotal becomes 1750.
                        ' The two percentage fields are not multiplied.
                        .Subtotal *= .Paridad
                        .Descuento *= .Paridad
                        .IvaRetenido *= .Paridad
                        .IsrRetenido *= .Paridad
                        .TotalIva *= .Paridad
                        .Total *= .Paridad
                    End If

                    ' A value of "C" in field 42 makes ProcessFacturas cancel the existing
                    ' comprobante instead of creating one.
                    .Estatus = fields(42).Trim
                    .Observaciones1 = fields(43).Trim
                    .Observaciones2 = fields(44).Trim
                    .Observaciones3 = fields(45).Trim
                    ' Fields 46 to 52 can be padding. Empty text stays empty, and Val("") gives 0
                    ' for the extra numbers.
                    .Observaciones4 = fields(46).Trim
                    .Observaciones5 = fields(47).Trim
                    .ExtraNumerico1 = Val(fields(48))
                    .ExtraNumerico2 = Val(fields(49))
                    .ExtraNumerico3 = Val(fields(50))
                    .ExtraNumerico4 = Val(fields(51))
                    .ExtraNumerico5 = Val(fields(52))

                    Dim oTipoComprobanteBal As CLS_TipoComprobanteBAL
                    Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo

                    oTipoComprobanteBal = New CLS_TipoComprobanteBAL
                    ' The document type found from field 1 decides the copy count below and,
                    ' through the operation, how the CFD is handled later.
                    oTipoComprobanteInfo = oTipoComprobanteBal.GetTipoComprobanteByClave(strSucursal)
                    .TipoComprobante = oTipoComprobanteInfo

                    ' Copies are set only for Egreso and Ingreso. Any other type keeps whatever
                    ' Impresiones value FileInfo already had.
                    Select Case .TipoComprobante.TipoCfd
                        Case TypeCFD.Egreso
                            .Impresiones = gSystemConfig.NumberOfCopiesNotas
                        Case TypeCFD.Ingreso
                            .Impresiones = gSystemConfig.NumberOfCopiesFactura
                    End Select

                    'Verificar si viene el campo EsEditable en el archivo y si viene = 1,
                    'La factura solo se graba en el sistema, no se timbra ni se imprime, tampoco se envía por mail.
                    If fields.Length > 53 AndAlso IsNumeric(fields(53).ToString.Trim) AndAlso CInt(fields(53).ToString.Trim) = 1 Then
                        ' Field 53 exists only when the file had 54 or more fields, because the
                        ' padding stops at 53. Only a numeric value equal to 1 sets the flag.
                        ' Nothing here resets EsEditable to False.
                        .EsEditable = True
                    End If
                End With
            End If

            ' The Finally block closes the reader as well, which covers the path where an
            ' exception is thrown.
            objFile.Close()
        Catch ex As Exception
            Throw ex
        Finally
            If objFile IsNot Nothing Then objFile.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Reads the detail file line by line and builds one detail entry per line. Blank lines and
    ''' lines not starting with "|" are skipped without error. Detalle is cleared first, so parsing
    ''' the same file again does not duplicate lines. Field 0 is the empty text before the leading
    ''' pipe, and field 1 is not read.
    ''' </summary>
    Public Sub GetInfoDetailsFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoDetailsFromFile
        Dim objFile As IO.StreamReader = Nothing
        Dim rowData As String
        Dim fields() As String
        Dim IsError As Boolean = False

        Try
            objFile = New IO.StreamReader(FileInfo.FileDetalle, System.Text.Encoding.Default)
            FileInfo.Detalle.Clear()

            While Not objFile.EndOfStream()
                rowData = objFile.ReadLine
                fields = rowData.Split("|"c)
                ' AndAlso checks the trimmed line for content before Substring runs, so an empty
                ' line never reaches Substring(0, 1). A line with leading spaces before its first
                ' pipe is skipped.
                If fields IsNot Nothing AndAlso rowData.Trim <> String.Empty AndAlso rowData.Substring(0, 1) = "|" Then
                    ' At least 14 fields (13 pipes when the line starts with one) are needed so
                    ' that fields(13) exists.
                    If fields.Length > 13 Then
                        Dim OperationDetail As New CLS_OperacionDetalleInfo
                        With OperationDetail
                            .Cantidad = Val(fields(2))
                            .Unidades = fields(3).Trim
                            .Identificacion = fields(4).Trim
                            .Codigo = fields(5).Trim
                            .Descripcion = fields(6).Trim
                            .ValorUnitario = Val(fields(7))

                            .DescuentoPorciento = Val(fields(8))
                            .DescuentoImporte = Val(fields(9))
                            .IvaPorciento = Val(fields(10))
                            .IvaImporte = Val(fields(11))
                            .Importe = Val(fields(12))

                            .Observaciones = fields(13).Trim

                            'Como el archivo que se importa en pesos, si la moneda es diferente de pesos, multiplicar por la paridad...
                            If (String.Compare(FileInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(FileInfo.Moneda.Trim(), "MXN", True) <> 0) Then
                                ' Uses the Moneda and Paridad already set by the header. With
                                ' Paridad 20, a unit value of 5 becomes 100. Quantity and both
                                ' percentages stay as read.
                                .ValorUnitario *= FileInfo.Paridad
                                .DescuentoImporte *= FileInfo.Paridad
                                .IvaImporte *= FileInfo.Paridad
                                .Importe *= FileInfo.Paridad
                            End If

                        End With
                        FileInfo.Detalle.Add(OperationDetail)
                    Else
                        ' One short line aborts the whole file. Lines added before it stay in
                        ' Detalle, but ProcessFacturas treats the file as failed.
                        Throw New Exception("Registros de detalle no tienen la cantidad de pipes [|] suficientes")
                    End If
                End If
            End While


            objFile.Close()
        Catch ex As Exception
            Throw ex
        Finally
            If objFile IsNot Nothing Then objFile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole FileCCE file as one pipe-separated record. Fields 1 to 28 hold the header,
    ''' issuer, receiver and recipient data. The goods data starts at field 31 in blocks of 12
    ''' fields. CCE is cleared first, so at most one entry is added.
    ''' </summary>
    Public Sub GetInfoCCEFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoCCEFromFile
        Dim objFile As IO.StreamReader = Nothing
        Dim rowData As String
        Dim fields() As String
        Dim IsError As Boolean = False

        Try
            objFile = New IO.StreamReader(FileInfo.FileCCE, System.Text.Encoding.Default)
            FileInfo.CCE.Clear()

            rowData = objFile.ReadToEnd
            fields = rowData.Split("|"c)

            If fields IsNot Nothing AndAlso rowData.Trim <> String.Empty AndAlso rowData.Substring(0, 1) = "|" Then
                Dim oComercioExterior As New CLS_ComercioExteriorInfo
                With oComercioExterior
                    .Version = fields(1).Trim
                    .TipoOperacion = fields(2).Trim
                    .ClaveDePedimento = fields(3).Trim
                    ' The numeric fields are set only when they are not blank. Convert.ToInt32
                    ' throws on non-numeric text, and that error goes to the caller.
                    If Not String.IsNullOrEmpty(fields(4).Trim) Then .CertificadoOrigen = Convert.ToInt32(fields(4).Trim)
                    .NumCertificadoOrigen = fields(5).Trim
                    .NumeroExportadorConfiable = fields(6).Trim
                    .Incoterm = fields(7).Trim
                    If Not String.IsNullOrEmpty(fields(8).Trim) Then .Subdivision = Convert.ToInt32(fields(8).Trim)
                    .Observaciones = fields(9).Trim
                    ' Unlike Val, Convert.ToDecimal parses with the current thread culture and
                    ' throws on invalid text. A blank value gives 0.
                    .TipoCambioUSD = If(Not String.IsNullOrEmpty(fields(10).Trim), Convert.ToDecimal(fields(10).Trim), 0D)
                    .TotalUSD = If(Not String.IsNullOrEmpty(fields(11).Trim), Convert.ToDecimal(fields(11).Trim), 0D)

                    .Emisor = New CLS_Emisor
                    .Emisor.Curp = fields(12).Trim

                    .Receptor = New CLS_Receptor
                    .Receptor.Curp = fields(13).Trim
                    .Receptor.NumRegIdTrib = fields(14).Trim

                    .Destinatario = New CLS_Destinatario
                    .Destinatario.NumRegIdTrib = fields(15).Trim
                    .Destinatario.Rfc = fields(16).Trim
                    .Destinatario.Curp = fields(17).Trim
                    .Destinatario.Nombre = fields(18).Trim
                    .Destinatario.Domicilio = New CLS_Domicilio
                    .Destinatario.Domicilio.Calle = fields(19).Trim
                    .Destinatario.Domicilio.NumeroExterior = fields(20).Trim
                    .Destinatario.Domicilio.NumeroInterior = fields(21).Trim
                    .Destinatario.Domicilio.Colonia = fields(22).Trim
                    .Destinatario.Domicilio.Localidad = fields(23).Trim
                    .Destinatario.Domicilio.Referencia = fields(24).Trim
                    .Destinatario.Domicilio.Municipio = fields(25).Trim
                    .Destinatario.Domicilio.Estado = fields(26).Trim
                    .Destinatario.Domicilio.Pais = fields(27).Trim
                    .Destinatario.Domicilio.CodigoPostal = fields(28).Trim

                    .Mercancias = New List(Of CLS_Mercancia)

                    ' Each block uses ten fields, cont to cont+9, and skips the next two. With 53
                    ' fields, blocks start at 31 and 43; cont then becomes 55 and the loop stops
                    ' because 53 < 56. The body runs at least once, so a file that is too short
                    ' simply adds no goods.
                    Dim cont As Integer = 31
                    Do
                        If fields.Count >= (cont + 10) Then          'Validar que los datos del bloque existan
                            Dim oMercancia As New CLS_Mercancia
                            oMercancia.NoIdentificacion = fields(cont).trim
                            oMercancia.FraccionArancelaria = fields(cont + 1).trim
                            ' A blank value stores 0. Otherwise the trimmed text is converted to
                            ' the property's type when it is assigned.
                            oMercancia.CantidadAduana = IIf(Not String.IsNullOrEmpty(fields(cont + 2).Trim), fields(cont + 2).trim, 0)
                            oMercancia.UnidadAduana = fields(cont + 3).trim
                            oMercancia.ValorUnitarioAduana = IIf(Not String.IsNullOrEmpty(fields(cont + 4).Trim), fields(cont + 4).trim, 0)
                            oMercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(fields(cont + 5).Trim), fields(cont + 5).trim, 0)

                            oMercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
                            ' Each good gets exactly one specific description, built from the four
                            ' fields after its customs values.
                            Dim oDescripcionEspecifica As New CLS_DescripcionEspecifica
                            oDescripcionEspecifica.Marca = fields(cont + 6).trim
                            oDescripcionEspecifica.Modelo = fields(cont + 7).trim
                            oDescripcionEspecifica.SubModelo = fields(cont + 8).trim
                            oDescripcionEspecifica.NumeroSerie = fields(cont + 9).trim
                            oMercancia.DescripcionesEspecificas.Add(oDescripcionEspecifica)
                            .Mercancias.Add(oMercancia)

                        End If
                        cont += 12
                    Loop Until fields.Count < (cont + 1)

                End With
                ' Added only when the file has content and starts with a pipe. Otherwise CCE stays
                ' empty after the Clear above.
                FileInfo.CCE.Add(oComercioExterior)
            End If

            objFile.Close()
        Catch ex As Exception
            Throw ex
        Finally
            If objFile IsNot Nothing Then objFile.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Moves the header, detail and CCE files into the "error" subfolder of InputDirectory as .dig,
    ''' .cpo and .com, named after FileName. When a target already exists, File.Replace overwrites
    ''' it and keeps the old target as .bk1, .bk2 or .bk3. FileInfo's paths are updated only after
    ''' all three moves succeed.
    ''' </summary>
    Public Sub RelocateErrorFilesTo(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateErrorFilesTo
        Try
            Dim sourceFileName As String
            Dim targetEncFileName As String
            Dim targetDetFileName As String
            Dim targetCceFileName As String
            Dim targetDir As String = gSystemConfig.InputDirectory

            ' Plain string concatenation, so InputDirectory must end with a separator. An input
            ' directory of "in\" gives "in\error\".
            targetDir += "error\"

            If Not IO.Directory.Exists(targetDir) Then
                IO.Directory.CreateDirectory(targetDir)
            End If


            '****************************************************************************************
            '* Encabezado ==============================================================================


            sourceFileName = FileInfo.FileEncabezado
            targetEncFileName = targetDir + FileInfo.FileName + ".dig"
            Dim backupFileName As String = targetDir + FileInfo.FileName + ".bk1"

            If IO.File.Exists(sourceFileName) Then
                If Not IO.File.Exists(targetEncFileName) Then
                    IO.File.Move(sourceFileName, targetEncFileName)
                Else
                    ' Skips the replace when the source already is the target, which happens when
                    ' a file that is already in the error folder fails again.
                    If sourceFileName.Trim <> targetEncFileName.Trim Then
                        IO.File.Replace(sourceFileName, targetEncFileName, backupFileName)
                    End If
                End If
            End If

            '* Detalle ==============================================================================
            sourceFileName = FileInfo.FileDetalle
            targetDetFileName = targetDir + FileInfo.FileName + ".cpo"
            backupFileName = targetDir + FileInfo.FileName + ".bk2"

            If IO.File.Exists(sourceFileName) Then
                If Not IO.File.Exists(targetDetFileName) Then
                    IO.File.Move(sourceFileName, targetDetFileName)
                Else
                    If sourceFileName.Trim <> targetDetFileName.Trim Then
                        IO.File.Replace(sourceFileName, targetDetFileName, backupFileName)
                    End If
                End If
            End If

            '****************************************************************************************
            '* CCE =======================================================================================


            sourceFileName = FileInfo.FileCCE
            targetCceFileName = targetDir + FileInfo.FileName + ".com"
            backupFileName = targetDir + FileInfo.FileName + ".bk3"

            If IO.File.Exists(sourceFileName) Then
                If Not IO.File.Exists(targetCceFileName) Then
                    IO.File.Move(sourceFileName, targetCceFileName)
                Else
                    If sourceFileName.Trim <> targetCceFileName.Trim Then
                        IO.File.Replace(sourceFileName, targetCceFileName, backupFileName)
                    End If
                End If
            End If

            FileInfo.FileEncabezado = targetEncFileName
            FileInfo.FileDetalle = targetDetFileName
            FileInfo.FileCCE = targetCceFileName
        Catch ex As Exception
            ' Every error is caught, written to the event log and not rethrown, so a failed move
            ' never interrupts the caller's catch block. If the failure happens part way
            ' through, the file paths on FileInfo keep their old values.
            ex = New CoreException("[" & FileInfo.FileName & "]" & ex.Message, "RelocateErrorFilesTo")
            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the same three files into InputDirectory, then "_" with the year and month of
    ''' FileInfo.Fecha, then a subfolder named after FolioSerie. Exceptions are not caught here, so
    ''' a failed move reaches ProcessFacturas, which then sends the files to the error folder.
    ''' FileInfo's paths change only after all three moves succeed.
    ''' </summary>
    Public Sub RelocateSourceFilesTo(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateSourceFilesTo
        Dim sourceFileName As String
        Dim targetEncFileName As String
        Dim targetDetFileName As String
        Dim targetCceFileName As String
        Dim targetDir As String = gSystemConfig.InputDirectory

        ' "00##" pads the year to four digits and "0#" pads month 3 to "03", so a file from month
        ' 3 lands in "_" plus the four-digit year plus "03", inside a subfolder named after the
        ' series.
        targetDir += "_" + Format(Year(FileInfo.Fecha), "00##") + Format(Month(FileInfo.Fecha), "0#") + "\" + FileInfo.FolioSerie + "\"

        If Not IO.Directory.Exists(targetDir) Then
            IO.Directory.CreateDirectory(targetDir)
        End If


        '****************************************************************************************
        '* Encabezado ==============================================================================


        sourceFileName = FileInfo.FileEncabezado
        targetEncFileName = targetDir + FileInfo.FileName + ".dig"
        Dim backupFileName As String = targetDir + FileInfo.FileName + ".bk1"

        If IO.File.Exists(sourceFileName) Then
            If Not IO.File.Exists(targetEncFileName) Then
                IO.File.Move(sourceFileName, targetEncFileName)
            Else
                If sourceFileName.Trim <> targetEncFileName.Trim Then
                    ' Unlike the detail and CCE files, the header replace keeps the old target
                    ' with a trailing "_" after ".dig" and passes True to ignore metadata merge
                    ' errors.
                    IO.File.Replace(sourceFileName, targetEncFileName, targetEncFileName + "_", True)
                End If
            End If
        End If

        '* Detalle ==============================================================================
        sourceFileName = FileInfo.FileDetalle
        targetDetFileName = targetDir + FileInfo.FileName + ".cpo"
        backupFileName = targetDir + FileInfo.FileName + ".bk2"

        If IO.File.Exists(sourceFileName) Then
            If Not IO.File.Exists(targetDetFileName) Then
                IO.File.Move(sourceFileName, targetDetFileName)
            Else
                If sourceFileName.Trim <> targetDetFileName.Trim Then
                    IO.File.Replace(sourceFileName, targetDetFileName, backupFileName)
                End If
            End If
        End If

        '****************************************************************************************
        '* CCE =======================================================================================

        sourceFileName = FileInfo.FileCCE
        targetCceFileName = targetDir + FileInfo.FileName + ".com"
        backupFileName = targetDir + FileInfo.FileName + ".bk3"

        If IO.File.Exists(sourceFileName) Then
            If Not IO.File.Exists(targetCceFileName) Then
                IO.File.Move(sourceFileName, targetCceFileName)
            Else
                If sourceFileName.Trim <> targetCceFileName.Trim Then
                    IO.File.Replace(sourceFileName, targetCceFileName, backupFileName)
                End If
            End If
        End If

        FileInfo.FileEncabezado = targetEncFileName
        FileInfo.FileDetalle = targetDetFileName
        FileInfo.FileCCE = targetCceFileName
    End Sub

    ''' <summary>
    ''' Reads the whole stream rather than a single line, so line breaks stay inside fields, for
    ''' example at the end of the last field. Returns Nothing when no reader is given.
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As IO.StreamReader) As String()
        Dim result As String() = Nothing
        If mFile IsNot Nothing Then
            Dim line As String
            line = mFile.ReadToEnd
            If line IsNot Nothing Then result = line.Split("|"c)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Looks up the series by its trimmed FolioSerie, throws when none is found, and otherwise
    ''' replaces FolioSerie with the series' stored value and sets FileInfo.Serie. When the folio is
    ''' 0 it also saves FileInfo through m_InterfaseDAO right away, so that instance must already be
    ''' assigned.
    ''' </summary>
    Private Sub SetFolioNumber(ByVal FileInfo As CLS_FileInfo)
        Dim oSeriesBal As CLS_SerieBAL
        Dim oSerieInfo As CLS_SerieInfo
        Dim resultUpdate As Integer

        Try
            oSeriesBal = New CLS_SerieBAL
            oSerieInfo = oSeriesBal.GetSeriesBySerie(FileInfo.FolioSerie.Trim)

            If (oSerieInfo IsNot Nothing) Then
                If FileInfo.FolioNumber = 0 Then
                    If (oSerieInfo IsNot Nothing) Then
                        FileInfo.FolioSerie = oSerieInfo.Serie
                        FileInfo.Serie = oSerieInfo
                        resultUpdate = m_InterfaseDAO.Update(FileInfo)

                        If (resultUpdate > 0) Then
                        End If
                    End If
                Else
                    FileInfo.FolioSerie = oSerieInfo.Serie
                    FileInfo.Serie = oSerieInfo
                End If
            Else
                Throw New Exception(String.Format("No fue posible encontrar la serie [{0}]", FileInfo.FolioSerie))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies FileInfo into the operation, optionally recalculates the VAT rate, adds one tax
    ''' entry, takes BookId from the resolved series and sets the receiver email. It must run after
    ''' SetFolioNumber, because FileInfo.Serie is read for BookId and would otherwise be Nothing.
    ''' </summary>
    Private Sub SetValuesToOperation(ByVal FileInfo As CLS_FileInfo, ByVal OperationInfo As CLS_OperacionInfo)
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

        ' Only when the configured license code parses to 161, TasaIva is recalculated from the
        ' detail lines, replacing the header rate copied above. A non-numeric license code makes
        ' CInt throw.
        If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.LicenseCode) AndAlso CInt(PROCNASA.GLOBAL.CONFIG.LicenseCode.Trim()) = 161 Then
            CalculateIvaImporteYTasa(OperationInfo)
        End If


        OperationInfo.TipoComprobante = FileInfo.TipoComprobante

        ' The tax entry always takes the header's rate and total VAT, even when TasaIva was
        ' recalculated above.
        Dim oImpuestoInfo As New CLS_ImpuestoInfo
        oImpuestoInfo.Tasa = FileInfo.IvaPorciento
        oImpuestoInfo.Importe = FileInfo.TotalIva
        OperationInfo.Impuestos.Add(oImpuestoInfo)

        OperationInfo.BookId = FileInfo.Serie.BookId

        ' An empty receiver email becomes the configured default address. Otherwise the default is
        ' added after the file's address with a semicolon between them.
        If (String.IsNullOrEmpty(OperationInfo.Receptor.Email)) Then
            OperationInfo.Receptor.Email = gSystemConfig.DefaultMail
        Else
            OperationInfo.Receptor.Email = String.Format("{0};{1}", OperationInfo.Receptor.Email, gSystemConfig.DefaultMail)
        End If
    End Sub

    ''' <summary>
    ''' Scans the detail lines in order and stops at the first line whose VAT percentage is 11 or
    ''' 16, taking that as the rate. Lines with any other rate set it to 0 and the scan continues.
    ''' Lines at 0, 16 and 11 give 16, while an empty list or no match gives 0. Only TasaIva is
    ''' changed.
    ''' </summary>
    Private Sub CalculateIvaImporteYTasa(ByVal OperacionInfo As CLS_OperacionInfo)
        Dim tasaIva As Double
        Try
            For Each item As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                Select Case item.IvaPorciento
                    Case CDec(11.00)
                        tasaIva = 11.00
                        Exit For
                    Case CDec(16.00)
                        tasaIva = 16.00
                        Exit For
                    Case Else
                        tasaIva = 0.00
                End Select
            Next

            OperacionInfo.TasaIva = tasaIva

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
End Namespace
