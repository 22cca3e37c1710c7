' Polls a database queue of pending input files in an endless loop and turns each fixed-width
' header file and its companion detail file into a stored, sealed CFD that is then mailed or
' printed. ProcessFacturas drives each file through the steps in a fixed order. GetInfoFromFile
' fills a CLS_FileInfo from the queue row and the two text files, SetFolioNumber attaches a series
' and folio, and SetValuesToOperation copies the result into a CLS_OperacionInfo for saving and
' sealing. Afterwards the source files are moved to an archive folder, or to an error folder when
' a step throws. Text fields are taken by 1-based character position with Mid, and most amounts
' arrive as whole hundredths that are divided by 100. The m_InterfaseDAO field is shared between
' methods: GetInfoFromFile replaces it and SetFolioNumber writes through it, so the folio step
' must come after the read step.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.IO
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.DataAccessObject
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports System.Threading
Imports System.Windows.Forms

Namespace BusinessLayer.Soldenia
''' <summary>
''' Implements IFacturakFilesInterfase for input files that come as a header file (.dig) plus a
''' detail file (.CPO) with the same base name.
''' </summary>
Public Class CLS_SoldeniaInterfaseBAL
    Implements IFacturakFilesInterfase

    ''' <summary>
    ''' Data access object for the queue of input files. ProcessFacturas creates it, GetInfoFromFile
    ''' replaces it with a fresh instance on every file, and SetFolioNumber and the error path call
    ''' Update on it, so it must be set before any of those calls.
    ''' </summary>
    Private m_InterfaseDAO As CLS_InterfaseDAO

    ''' <summary>
    ''' Holds no setup; every collaborator is created inside ProcessFacturas when processing starts.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Runs an unconditional Do loop, so a normal call never returns. It leaves only when something
    ''' outside the per-file Try throws, such as reading the queue, and then it logs the error and
    ''' shows a message box. Each pass reads the pending rows, processes them one at a time, and
    ''' waits five seconds.
    ''' </summary>
    Public Sub ProcessFacturas() Implements IFacturakFilesInterfase.ProcessFacturas
        Try
            Dim IdOperacion As Integer

            Dim dtFilesToProcess As DataTable

            Dim IFile As CLS_FileInfo = Nothing
            Dim Serie As CLS_SerieInfo
            Dim AddendaInfo As CLS_AddendaInfo

            Dim comprobanteInfo As CLS_ComprobanteInfo
            Dim Operacion As CLS_OperacionInfo

            Dim Comp As CLS_ComprobanteBAL
            Dim SoldeniaOperBAL As CLS_SoldeniaOperacionBAL

            Dim ClienteBAL As CLS_ClienteBAL
            Dim ProductBAL As CLS_ProductoBAL

            ' Writes one informational entry to the Application event log when the loop starts.
            CLS_EventLog.WriteToEventLog("1: Iniciando proceso de Facturacion", "WelvoNia", EventLogEntryType.Information, "Application")

            ' Sets the culture for this thread, so culture-aware conversions and formatting done
            ' later on it, such as CInt, CDec, IsNumeric and Format, follow es-MX rules. Val does
            ' not depend on culture and always reads '.' as the decimal point.
            Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-MX")

            SoldeniaOperBAL = New CLS_SoldeniaOperacionBAL
            ' The operation BAL gets its connection string from global configuration. The other
            ' BALs below are created with no explicit connection.
            SoldeniaOperBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

            ' These BAL instances are created once and reused for every file in every polling
            ' pass.
            Comp = New CLS_ComprobanteBAL

            m_InterfaseDAO = New CLS_InterfaseDAO
            ClienteBAL = New CLS_ClienteBAL
            ProductBAL = New CLS_ProductoBAL

            ' No exit condition: the loop repeats until an exception escapes the inner per-file
            ' handler.
            Do

                'Traer lista de archivos por procesar
                dtFilesToProcess = m_InterfaseDAO.GetFilesToProcesses()

                'Procesar uno a uno los archivos
                For Each rowFile As DataRow In dtFilesToProcess.Rows
                    ' Each file has its own Try, so a failure marks only that file as an error and
                    ' the For Each moves on to the next row.
                    Try
                        ' A new CLS_FileInfo is made for each row, so the Catch below always works
                        ' on the file that failed and never on an earlier one.
                        IFile = New CLS_FileInfo

                        Operacion = New CLS_OperacionInfo
                        comprobanteInfo = New CLS_ComprobanteInfo

                        ' Only the name comes from the queue row. GetInfoFromFile reloads the full
                        ' record by this name, so the name must match the stored row.
                        IFile.FileName = IIf(Not IsDBNull(rowFile("FileName")), rowFile("FileName"), "")

                        'Notificar proceso inicial
                        SetNewMensaje(IFile, 0, False, "Procesando archivo (0).")
                        ' Each step's progress text goes both to SetNewMensaje and to the event
                        ' log.
                        CLS_EventLog.WriteToEventLog("Procesando archivo (0).", "WelvoNia", EventLogEntryType.Information, "Application")

                        'Obtener info del archivo(s)
                        SetNewMensaje(IFile, 888, True, "Obteniendo información de archivo (1).")
                        ' The 1/0 result is not checked. When no queue row matches, FileInfo keeps
                        ' only its name and the later steps run on it as it is.
                        Call GetInfoFromFile(IFile)

                        'Obtener numero de folio(s)
                        SetNewMensaje(IFile, 888, True, "Obteniendo informacion de folios (2)")
                        ' Must follow GetInfoFromFile, because the series lookup uses the client
                        ' key, the CFD type and the folio parsed from the header.
                        SetFolioNumber(IFile)
                        ' Serie is taken from IFile only after SetFolioNumber has set it.
                        Serie = IFile.Serie

                        'Guardar la operacion en la tabla de operaciones
                        SetNewMensaje(IFile, 1, False, "Guardando información de documento (3)")
                        CLS_EventLog.WriteToEventLog("Guardando información de documento (3)", "WelvoNia", EventLogEntryType.Information, "Application")
                        ' Reads FileInfo.Serie.BookId, so it depends on the folio step having
                        ' attached a series.
                        Call SetValuesToOperation(IFile, Operacion)

                        'Guardar tambien la operacion en la tabla base de facturak
                        IdOperacion = SoldeniaOperBAL.SaveOperacion(Serie, Operacion)

                        ' The id and series are set on the operation after the save, so CFD
                        ' creation and sending work with the stored record.
                        Operacion.Id = IdOperacion
                        Operacion.Serie = Serie
                        SetNewMensaje(IFile, 1, True, "")

                        'Guardar informacion del cliente, si el proceso de guardado automatico del cliente es seleccionado
                        If gSystemConfig.AutoSaveClients Then
                            ' Runs only when AutoSaveClients is on in configuration, and adds the
                            ' receptor to the client catalog by its key.
                            ClienteBAL.SaveToFillCatalogByClave(Operacion.Receptor)
                        End If

                        'Guardar informacion de productos, si el proceso de guardado automatico de productos es seleccionado
                        If gSystemConfig.AutoSaveProducts Then
                            ' Runs only when AutoSaveProducts is on, and passes every detail line
                            ' to the product catalog, including lines marked ExcluirDelCFD.
                            ProductBAL.SaveToFillCatalog(Operacion.Detalle)
                        End If

                        'Generar el sello del comprobante y persistirlo en la BD.
                        SetNewMensaje(IFile, 2, False, "Generando sello digital CFD (4)")
                        ' The addenda lookup by receptor RFC just after this may return Nothing,
                        ' and that value is passed on as it is.
                        CLS_EventLog.WriteToEventLog("Generando sello digital CFD (4)", "WelvoNia", EventLogEntryType.Information, "Application")

                        'Obtener Addenda de la Operacion
                        AddendaInfo = GetAddendaToOperacion(Operacion)

                        ' Builds and seals the CFD from the stored operation and the addenda, and
                        ' returns the comprobante whose Id and OperationType are used below.
                        comprobanteInfo = SoldeniaOperBAL.CreateCfdWithLorvavexLibrary2(Operacion, AddendaInfo, True, True, True, True)

                        ' Marks step 2 as done once the comprobante exists.
                        SetNewMensaje(IFile, 2, True, "")

                        'Imprimir el comprobante.
                        SetNewMensaje(IFile, 3, False, "Imprimiendo comprobante (5)")
                        ' Logs the print step before the mail and printer settings are chosen.
                        CLS_EventLog.WriteToEventLog("Imprimiendo comprobante (5)", "WelvoNia", EventLogEntryType.Information, "Application")

                        Dim tipoComprobante As New CLS_TipoComprobanteBAL
                        ' The settings are chosen by the CFD type of the new comprobante. Ingreso
                        ' uses the invoice mail/print flags and two invoice printers, and Egreso
                        ' uses the note flags and the note printer.
                        Select Case tipoComprobante.GetTipoComprobante(comprobanteInfo.OperationType).TipoCfd
                            Case TypeCFD.Ingreso
                                Comp.SendByMail3(comprobanteInfo, Operacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, "", "")
                            Case TypeCFD.Egreso
                                Comp.SendByMail3(comprobanteInfo, Operacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", "", "")
                            Case Else
                                ' Any other type forces both mail and print on and uses the
                                ' invoice printer.
                                Comp.SendByMail3(comprobanteInfo, Operacion, True, True, gSystemConfig.PrinterNameFacturas, "", "", "")
                        End Select

                        ' Marks step 3 as done after SendByMail3 returns.
                        SetNewMensaje(IFile, 3, True, "")

                        'Relocar archivo
                        Call RelocateSourceFilesTo(IFile)

                        ' Set after RelocateSourceFilesTo, which has already replaced
                        ' FileEncabezado and FileDetalle with the archive paths. The record
                        ' written by Update therefore carries the new paths together with these
                        ' ids.
                        IFile.OperationID = Operacion.Id
                        IFile.ComprobanteID = comprobanteInfo.Id

                        'Actualizar informacion del registro 
                        IFile.IsProcessed = True
                        ' The success path clears the error flag, so a file that had failed on an
                        ' earlier pass is recorded as good once it goes through.
                        IFile.IsError = False

                        ' Writes the finished state of the file back to the queue table.
                        m_InterfaseDAO.Update(IFile)

                        SetNewMensaje(IFile, 888, False, "Procesado ...OK.")
                        ' The success entry is logged only after the queue record has been
                        ' updated.
                        CLS_EventLog.WriteToEventLog("Procesado ...OK.", "WelvoNia", EventLogEntryType.Information, "Application")

                    Catch exfiles As Exception
                        ' Keeps the original exception unless the branch below wraps it.
                        Dim Ex As Exception = exfiles

                        ' IsError can already be True when GetInfoFromFile loaded it from the
                        ' row's error column. In that case the files are not moved again and the
                        ' original exception text is kept. On a first failure the message is
                        ' wrapped in a CoreException and the files go to the error folder.
                        ' RelocateErrorFilesTo logs its own failures instead of throwing, so this
                        ' handler keeps running.
                        If Not IFile.IsError Then
                            'Set error file message
                            Ex = New CoreException(Ex.Message)
                            'Reloca error files
                            RelocateErrorFilesTo(IFile)
                        End If

                        ' The message is appended after a CRLF, so each failed attempt adds one
                        ' more line to ErrorMessage.
                        IFile.IsError = True
                        ' For example, two failures give ErrorMessage as the earlier text, a line
                        ' break and the new message.
                        IFile.ErrorMessage = IFile.ErrorMessage & vbCrLf & Ex.Message
                        ' Update is called again here so the error flag and message are stored
                        ' even though the success-path update never ran.
                        m_InterfaseDAO.Update(IFile)

                        'Notificar error
                        SetNewMensaje(IFile, 999, True, Ex.Message)
                    End Try
                Next

                ' Waits five seconds between passes, also when the queue was empty.
                Threading.Thread.Sleep(5000)
            Loop

        Catch ex As Exception
            ' Reached only when something outside the per-file handler throws. The loop has ended
            ' by then, and the error is logged.
            CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
            ' Shows a message box, which blocks this thread until someone closes it.
            MessageBox.Show("SoldeniaInterfaseBAL.ProcessFacturas: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Extracts the decimal from a specific Line
    ''' </summary>
    ''' <param name="LineChain"> String to get value</param>
    ''' <param name="InitialPosition">Initial position to get decimal</param>
    ''' <param name="Length">Length of the decimal included coma</param>
    ''' <param name="FieldName">DataField Name (for Logging process)</param>
    ''' <returns>Decimal value</returns>
    ''' <remarks></remarks>
    Function GetDecimalValue(ByVal LineChain As String, ByVal InitialPosition As Integer, ByVal Length As Integer, ByVal FieldName As String) As Decimal
        ' Stays 0 when the guard below fails, so a short line or non-numeric text reads as zero
        ' instead of throwing.
        Dim Result As Decimal

        Try
            ' The line must be longer than the 1-based start position and the slice must be
            ' numeric. For example, a 118-character line read at position 119 returns 0, and so
            ' does a line exactly 119 characters long.
            If LineChain IsNot Nothing AndAlso LineChain.Length > InitialPosition AndAlso IsNumeric(Mid(LineChain, InitialPosition, Length)) Then
                ' Val reads the digits. For example "0001250" gives 1250, and callers then divide
                ' by 100 to get 12.50.
                Result = CDec(Val(Mid(LineChain, InitialPosition, Length)))
            End If
        Catch Ex As Exception
            ' Any failure is rethrown with the field name, so the per-file error message says
            ' which column failed.
            Dim mensaje As String = String.Format("GetDecimalValue: En el campo [{0}]: {1}", FieldName, Ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Scans the configured input directory for header files and registers each one that has a
    ''' matching detail file as a new queue row through CLS_FileInfoBAL.Save. Problems with one file
    ''' are reported and skipped. A missing configuration or input directory throws, with the method
    ''' name added to the message.
    ''' </summary>
    Private Sub LoadFilesToFilesProcessed()
        Try
            'Evaluar si la configuracion del sistema es diferente a nulo
            If gSystemConfig IsNot Nothing Then
                'Si el directorio de entrada es diferente de nulo
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    ' Stays empty and is passed as it is to the error mover below.
                    Dim pathErrorFiles As String = ""
                    ' On Windows a pattern with a three-letter extension also matches longer
                    ' extensions that begin with it, which is why the loop checks the extension
                    ' again.
                    Dim Archivos As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")

                    If Archivos IsNot Nothing AndAlso Archivos.Length > 0 Then
                        For Each Nomarchivo As String In Archivos
                            Dim FileInfo As New FileInfo(Nomarchivo)
                            Dim FileEncabezadoReader As StreamReader = Nothing
                            Dim FileDetalleReader As StreamReader = Nothing

                            Try
                                'Evaluar si el nombre del archivo es en realidad un archivo digi
                                If String.Compare(FileInfo.Extension, ".dig", True) = 0 Then
                                    Dim FileEncabezado As String = FileInfo.FullName
                                    ' The detail file has the same path with the extension
                                    ' swapped. For example C:\in\A001.dig becomes C:\in\A001.CPO.
                                    ' Replace acts on every occurrence of the extension text in
                                    ' the full path.
                                    Dim FileDetalle As String = Replace(FileInfo.FullName, FileInfo.Extension, ".CPO")

                                    'Evaluar si el archivo tanto de encabezado como de detalle existen
                                    If System.IO.File.Exists(FileEncabezado) AndAlso System.IO.File.Exists(FileDetalle) Then
                                        Dim IFile As New CLS_FileInfo()
                                        ' The stored name has no extension. GetFileInfoByName and
                                        ' both relocation methods build paths from it.
                                        IFile.FileName = FileInfo.Name.Replace(FileInfo.Extension, "")
                                        IFile.FileEncabezado = FileEncabezado
                                        IFile.FileDetalle = FileDetalle
                                        IFile.IsProcessed = False
                                        IFile.OperationID = 0
                                        IFile.ComprobanteID = 0
                                        ' New rows start unprocessed with zero operation and
                                        ' comprobante ids, stamped with the scan time.
                                        IFile.Fecha = Date.Now

                                        Dim FileRepo As New CLS_FileInfoBAL()
                                        FileRepo.Save(IFile)
                                    End If
                                End If
                            Catch exfiles As Exception
                                If FileEncabezadoReader IsNot Nothing Then
                                    FileEncabezadoReader.Close()
                                    FileEncabezadoReader.Dispose()
                                End If

                                If FileDetalleReader IsNot Nothing Then
                                    FileDetalleReader.Close()
                                    FileDetalleReader.Dispose()
                                End If

                                Dim Numerror As String = String.Format("ErrorImportacion:{0}:{1}", FileInfo.Name, exfiles.Message)
                                Dim ExError As Exception = New CoreException(exfiles.Message, Numerror)

                                ' Moves the failing file to the error location, then sends an
                                ' error mail that names the file.
                                CoreException.CoreException_MoverArchivosImportacion_AError(FileInfo.Name, pathErrorFiles)
                                CoreException.CoreException_EnviarCorreoError(String.Format("ErrorImportacion:{0}", FileInfo.Name), "")
                                SetNewMensaje(Numerror)

                            End Try
                        Next
                    End If
                Else
                    ' Reached when the input directory is empty. The outer Catch adds the method
                    ' name and rethrows.
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                ' Reached when gSystemConfig is Nothing.
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch ex As Exception
            Dim newException As Exception
            ' Every failure is rethrown as a plain Exception whose message starts with the class
            ' and method name.
            Dim e As String = String.Format("CLS_SoldeniaInterfaseBAL.LoadFilesToFilesProcessed(): {0}", ex.Message)
            Console.WriteLine(e)
            newException = New Exception(e)

            Throw newException
        End Try
    End Sub

    ''' <summary>
    ''' Finds the queue row by file name, copies its columns into FileInfo, and then parses the
    ''' header, detail and addenda data from the files. Returns 1 when a row was found and 0
    ''' otherwise. On 0, neither file is opened.
    ''' </summary>
    Public Function GetInfoFromFile(FileInfo As CLS_FileInfo) As Integer Implements IFacturakFilesInterfase.GetInfoFromFile
        Try
            ' Replaces the shared DAO field. SetFolioNumber later calls Update on this same
            ' instance.
            m_InterfaseDAO = New CLS_InterfaseDAO()
            Dim dtFile As DataTable = m_InterfaseDAO.GetFileInfoByName(FileInfo)

            If dtFile IsNot Nothing AndAlso dtFile.Rows.Count > 0 Then
                ' Only the first matching row is used when more than one row has the same name.
                Dim rowFile As DataRow = dtFile.Rows(0)
                FileInfo.ID = CInt(rowFile("ID"))
                FileInfo.FileName = rowFile("fileName").ToString
                FileInfo.FileEncabezado = rowFile("fileNameEnc").ToString
                FileInfo.FileDetalle = rowFile("fileNameDet").ToString
                ' IIf evaluates both branches. A DBNull column becomes 0, and the result is
                ' converted late-bound to the property's type.
                FileInfo.IsProcessed = IIf(Not IsDBNull(rowFile("isProcessed")), rowFile("isProcessed"), 0)
                FileInfo.OperationID = IIf(Not IsDBNull(rowFile("ID_Operation")), rowFile("ID_Operation"), 0)
                FileInfo.ComprobanteID = IIf(Not IsDBNull(rowFile("ID_Comprobante")), rowFile("ID_Comprobante"), 0)
                FileInfo.IsError = IIf(Not IsDBNull(rowFile("error")), rowFile("error"), 0)

                FileInfo.FolioSerie = rowFile("FolioSerie").ToString
                ' Val turns an empty or non-numeric column into 0 without throwing.
                FileInfo.FolioNumber = CInt(Val(rowFile("FolioNumber").ToString))

                ' The header must be parsed first. It sets TypeOperacion, which the detail parser
                ' branches on, and Observaciones4, which SetDetailInfo tests for "&".
                GetInfoHeaderFromFile(FileInfo)
                GetInfoDetailsFromFile(FileInfo)
                ' Runs last and may overwrite Observaciones4. The detail lines have already been
                ' priced with the value from the header by then.
                GetInfoAddendaFromFile(FileInfo)

                ' Replaces the folio read from the table with the header's characters 7-12, which
                ' both header branches store in Observaciones1. For example "000123" gives 123.
                ' Text that cannot be converted throws, and the file goes down the error path.
                FileInfo.FolioNumber = CInt(FileInfo.Observaciones1)

                ' 1 tells the caller that a row was found and all three parsers ran.
                Return 1
            Else
                Return 0
            End If
        Catch Ex As Exception
            ' Every failure in the parsers reaches the per-file handler through this rethrow.
            Throw Ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the header file as a list of lines and fills the header, receptor, delivery and total
    ''' fields of FileInfo. The text at characters 264-287 of the first line decides between the
    ''' Egreso and Ingreso layouts, and the two layouts place the totals at different positions.
    ''' </summary>
    Public Sub GetInfoHeaderFromFile(FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoHeaderFromFile

        Dim FileReader As StreamReader = Nothing
        Dim StringParse() As String

        ' A "." default stands for optional lines that the file does not have.
        Dim Encabezado As String = "."
        Dim Detalle As String = "."
        Dim Pie As String = "."
        Dim DetallePie As String = "."
        Dim CCE As String = "."

        Dim SubtipoFactura As String = ""

        Try

            ' The reader is closed both after a successful parse and in Finally.
            FileReader = System.IO.File.OpenText(FileInfo.FileEncabezado)

            ' The file's creation time is the fallback when the header does not carry a valid
            ' time.
            Dim FileCreationDate As Date = File.GetCreationTime(FileInfo.FileEncabezado)
            Dim FileHora As String = Format(FileCreationDate, "HH:mm:ss")

            Dim SucursalBal As New CLS_SucursalBAL

            ' The array has one more element than the file has lines, and that last element is
            ' Nothing. A file with fewer than five lines makes the index 4 read below throw.
            StringParse = SplitFileIntoStrings(FileReader)
            Encabezado = StringParse(0)
            Dim DetailsHeader As String = StringParse(2)

            Detalle = StringParse(4)
            Pie = StringParse(5)

            ' With exactly seven lines, element 7 is the trailing Nothing, which VB compares equal
            ' to an empty string below.
            If StringParse.Length >= 8 Then
                DetallePie = StringParse(7)
            End If

            If StringParse.Length >= 9 Then
                CCE = StringParse(8)
            End If

            ' For example "14:05:33" is used when gfncIsTimeValid accepts it. Otherwise the
            ' creation time formatted as HH:mm:ss is used.
            Dim HoraFile As String = Mid(DetailsHeader, 1, 8)

            FileInfo.Hora = CStr(IIf(gfncIsTimeValid(HoraFile, True), HoraFile, FileHora))
            ' The processing date replaces any stored date, so the archive folder built by
            ' RelocateSourceFilesTo follows the month in which the file is processed.
            FileInfo.Fecha = System.DateTime.Now
            ' Characters 7-12 of the first line are the control number, and the same slice becomes
            ' Observaciones1 and then the folio.
            FileInfo.NumeroControl = Mid(Encabezado, 7, 6)
            FileInfo.CondicionesPago = Mid(Encabezado, 202, 17)
            ' Both branches below read the discount again from their own positions. This first
            ' value only decides MotivoDescuento on the next lines.
            FileInfo.Descuento = Val(Mid(Detalle, 86, 10)) / 100

            ' The payment form is fixed text and is not read from the file.
            FileInfo.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"

            ' A positive discount gives the fixed reason text, and any other value gives an empty
            ' string.
            FileInfo.MotivoDescuento = IIf(FileInfo.Descuento > 0, "PRONTO PAGO", "")
            ' The currency is always MXN.
            FileInfo.Moneda = "MXN"

            ' Route, agent key and agent name come from fixed positions 219, 225 and 227 of the
            ' first line.
            FileInfo.Ruta = Mid(Encabezado, 219, 6)

            FileInfo.AgenteClave = Mid(Encabezado, 225, 2)

            'Seccion de lectura del agente-------------------------------------------------------------------
            FileInfo.AgenteNombre = Mid(Encabezado, 227, 30)


            ' Read only when the first line goes past position 662. A blank value or "0" becomes
            ' "NA" just below.
            If Encabezado.Length > 662 Then
                FileInfo.MetodoPago = Mid(Encabezado, 662, 30)
            End If

            If FileInfo.MetodoPago.Trim() = String.Empty Or FileInfo.MetodoPago.Trim() = "0" Then
                FileInfo.MetodoPago = "NA"
            End If

            ' The length guards keep the earlier value of each field when the first line is too
            ' short for that field.
            If Encabezado.Length > 632 Then
                FileInfo.Observaciones5 = Mid(Encabezado, 632, 30).Trim()
            End If

            If Encabezado.Length > 692 Then
                FileInfo.NumCtaPago = Mid(Encabezado, 692, 4).Trim()
            End If


            'Recuperar la sucursal emisora
            Dim ExpedidoEn As CLS_SurcursalInfo = SucursalBal.GetSucursal(1)

            ' The issuing branch is whatever GetSucursal returns for id 1. Its fields are copied
            ' one by one into the existing Sucursal object, and the reference is not replaced.
            FileInfo.Sucursal.Nombre = ExpedidoEn.Nombre
            FileInfo.Sucursal.Calle = ExpedidoEn.Calle
            FileInfo.Sucursal.CodigoPostal = ExpedidoEn.CodigoPostal
            FileInfo.Sucursal.Colonia = ExpedidoEn.Colonia
            FileInfo.Sucursal.Estado = ExpedidoEn.Estado
            FileInfo.Sucursal.Localidad = ExpedidoEn.Localidad
            FileInfo.Sucursal.Municipio = ExpedidoEn.Municipio
            FileInfo.Sucursal.NoExterior = ExpedidoEn.NoExterior
            FileInfo.Sucursal.NoInterior = ExpedidoEn.NoInterior
            FileInfo.Sucursal.Pais = ExpedidoEn.Pais
            FileInfo.Sucursal.Referencia = ExpedidoEn.Referencia

            'Seccion de lectura del cliente-------------------------------------------------------------------

            FileInfo.Receptor.ClaveCliente = Mid(Encabezado, 1, 6)

            ' Characters 163-177 of the first line hold the receptor RFC. GetInfoAddendaFromFile
            ' reads the same slice to choose an addenda.
            FileInfo.Receptor.Rfc = Mid(Encabezado, 163, 15).Trim()

            ' The first 30-character part is not trimmed, so its padding stays between the two
            ' parts. For example "ACME" plus 26 spaces, followed by "SA DE CV".
            FileInfo.Receptor.RazonSocial = Mid(Encabezado, 13, 30) & Mid(Encabezado, 602, 30).Trim()
            FileInfo.Receptor.NombreComercial = Mid(Encabezado, 43, 30).Trim()

            ' The receptor address is read from fixed slices: street 73, postal code 592, colony
            ' 103, state 562 and municipality 133.
            FileInfo.Receptor.DomicilioFical.Calle = Mid(Encabezado, 73, 30).Trim()
            FileInfo.Receptor.DomicilioFical.CodigoPostal = Mid(Encabezado, 592, 10).Trim()
            FileInfo.Receptor.DomicilioFical.Colonia = Mid(Encabezado, 103, 30).Trim()
            FileInfo.Receptor.DomicilioFical.Estado = Mid(Encabezado, 562, 30).Trim()
            FileInfo.Receptor.DomicilioFical.Municipio = Mid(Encabezado, 133, 30).Trim()

            ' Parts of the address that the file does not carry get constant values.
            FileInfo.Receptor.DomicilioFical.Localidad = ""
            FileInfo.Receptor.DomicilioFical.noExterior = "0"
            FileInfo.Receptor.DomicilioFical.noInterior = "0"
            FileInfo.Receptor.DomicilioFical.Pais = "México"


            Dim clienteBal As New CLS_ClienteBAL

            ' The client is looked up by the key in characters 1-6. It decides the email address
            ' and, for Ingreso, the number of copies.
            Dim ClienteInfo As CLS_ClienteInfo = clienteBal.GetClienteByClave(FileInfo.Receptor.ClaveCliente)

            If ClienteInfo IsNot Nothing Then
                FileInfo.Receptor.Email = gSystemConfig.DefaultMail
                ' This replaces the value set on the line above. A client with an email gets
                ' "client;default", and a client without one gets an empty string.
                FileInfo.Receptor.Email = IIf(ClienteInfo.Email <> String.Empty, ClienteInfo.Email & ";" & gSystemConfig.DefaultMail, "")
                ' The supplier key is copied only when the client exists in the catalog.
                FileInfo.Receptor.ClaveProveedor = ClienteInfo.ClaveProveedor
            End If

            'Datos de EntregarA
            FileInfo.EntregarNombre = "."
            ' These "." placeholders remain for Egreso. The Ingreso branch replaces them from the
            ' first line.
            FileInfo.EntregarRazonSocial = "."
            FileInfo.EntregarColonia = "."
            FileInfo.EntregarEstado = "."

            ' The subtype text is trimmed, and it is also kept untrimmed in Observaciones2 for
            ' Egreso.
            SubtipoFactura = Trim(Mid(Encabezado, 264, 24))

            ' Only these two texts, compared case-insensitively, select Egreso. Any other text,
            ' including an empty one, gives Ingreso.
            If SubtipoFactura.ToUpper.Trim = "CUENTA DE CREDITO" Or SubtipoFactura.ToUpper.Trim = "CUENTA DE CONTADO" Then
                FileInfo.TypeOperacion = TypeCFD.Egreso
                ' Egreso always uses the configured number of note copies. The client check below
                ' sets the same value.
                FileInfo.Impresiones = gSystemConfig.NumberOfCopiesNotas

                If ClienteInfo IsNot Nothing Then
                    'Verificar si el cliente tienen multiples copias
                    FileInfo.Impresiones = gSystemConfig.NumberOfCopiesNotas
                End If

                ' Egreso amounts go through Math.Abs, so a signed field in the file is stored as
                ' positive. For example Val("-0012345") is -12345, which becomes 123.45.
                FileInfo.FalsoManejoPorciento = Math.Abs(Val(Mid(Detalle, 1, 6))) / 100D
                FileInfo.SumaHoja = Math.Abs(Val(Mid(Detalle, 7, 10))) / 100D
                FileInfo.FalsoManejo = Math.Abs(Val(Mid(Detalle, 17, 10))) / 100D
                FileInfo.CastigoPorciento = Math.Abs(Val(Mid(Detalle, 27, 6))) / 100D
                FileInfo.Castigo = Math.Abs(Val(Mid(Detalle, 33, 10))) / 100D
                FileInfo.Subtotal = Math.Abs(Val(Mid(Detalle, 43, 10))) / 100D
                FileInfo.DescuentoEspecial = Math.Abs(Val(Mid(Detalle, 53, 10))) / 100D
                FileInfo.Descuento = Math.Abs(Val(Mid(Detalle, 63, 10))) / 100D
                ' TotalIva and TotalIva15 are read from the same slice, characters 83-92.
                ' TotalIva10 is not set in this branch.
                FileInfo.TotalIva = Math.Abs(Val(Mid(Detalle, 83, 10))) / 100D
                FileInfo.TotalIva15 = Math.Abs(Val(Mid(Detalle, 83, 10))) / 100D
                FileInfo.Total = Math.Abs(Val(Mid(Detalle, 93, 10))) / 100D
                FileInfo.TotalGravable15 = Math.Abs(Val(Mid(Detalle, 115, 10))) / 100D
                FileInfo.TotalGravable00 = Math.Abs(Val(Mid(Detalle, 125, 10))) / 100D
                FileInfo.ExtraNumerico2 = Math.Abs(Val(Mid(Detalle, 135, 10))) / 100D
                FileInfo.ExtraNumerico3 = Math.Abs(Val(Mid(Detalle, 145, 10))) / 100D

                ' For Egreso, NumeroSolicitud becomes the order number in SetValuesToOperation.
                FileInfo.NumeroSolicitud = Mid(Encabezado, 258, 6)
                FileInfo.Observaciones1 = Mid(Encabezado, 7, 6)
                FileInfo.Observaciones2 = Mid(Encabezado, 264, 24)
                FileInfo.Observaciones3 = Mid(Encabezado, 288, 30)

                'Datos de EntregarA
                FileInfo.Observaciones4 = Mid(Pie, 1, 30)
                ' The delivery state and Observaciones4 both take the first 30 characters of the
                ' footer line.
                FileInfo.EntregarEstado = Mid(Pie, 1, 30)

            Else

                ' Ingreso copies come from the client when it has more than zero CopiasFactura,
                ' and from configuration otherwise.
                FileInfo.TypeOperacion = TypeCFD.Ingreso
                FileInfo.Impresiones = gSystemConfig.NumberOfCopiesFactura

                If ClienteInfo IsNot Nothing Then
                    'Verificar si el cliente tiene multiples copias
                    FileInfo.Impresiones = IIf(ClienteInfo.CopiasFactura > 0, ClienteInfo.CopiasFactura, gSystemConfig.NumberOfCopiesFactura)
                End If

                ' Ingreso amounts keep their sign. Each one is a 10-character slice of the totals
                ' line divided by 100.
                FileInfo.TotalGravable00 = Val(Mid(Detalle, 6, 10)) / 100
                FileInfo.TotalIva10 = Val(Mid(Detalle, 16, 10)) / 100
                FileInfo.TotalGravable10 = Val(Mid(Detalle, 26, 10)) / 100
                FileInfo.TotalIva15 = Val(Mid(Detalle, 36, 10)) / 100
                FileInfo.TotalGravable15 = Val(Mid(Detalle, 46, 10)) / 100
                FileInfo.Subtotal = Val(Mid(Detalle, 56, 10)) / 100
                FileInfo.TotalIva = Val(Mid(Detalle, 66, 10)) / 100
                ' Only 16 or 0 is set here. Any IVA amount above zero gives 16.
                FileInfo.IvaPorciento = IIf(FileInfo.TotalIva > 0, 16, 0)
                FileInfo.GranTotal = Val(Mid(Detalle, 76, 10)) / 100
                FileInfo.Descuento = Val(Mid(Detalle, 86, 10)) / 100
                FileInfo.Total = Val(Mid(Detalle, 96, 10)) / 100
                FileInfo.SumaOfertas = Val(Mid(Detalle, 106, 10)) / 100
                FileInfo.IEPS = Val(Mid(Detalle, 116, 10)) / 100

                ' A zero total falls back to the gross total. For example Total 0 and GranTotal
                ' 1160.00 give 1160.00.
                FileInfo.Total = IIf(FileInfo.Total = 0, FileInfo.GranTotal, FileInfo.Total)

                FileInfo.Observaciones1 = Mid(Encabezado, 7, 6)
                ' Observaciones2 keeps the whole detail footer line, or "." when there is none.
                FileInfo.Observaciones2 = IIf(DetallePie = String.Empty, ".", DetallePie)
                ' The configured client message is trimmed, and a blank one becomes ".".
                FileInfo.Observaciones3 = IIf(gSystemConfig.MessageToClient.Trim = String.Empty, ".", gSystemConfig.MessageToClient.Trim)

                ' Takes characters 71-141 of the footer line. The value equals "@" or "&" only
                ' when that marker is the line's last character at position 71, with no trailing
                ' spaces.
                FileInfo.Observaciones4 = IIf(DetallePie = String.Empty, ".", Mid(DetallePie, 71, 71))
                FileInfo.Observaciones4 = IIf(FileInfo.Observaciones4.Trim = String.Empty, ".", FileInfo.Observaciones4)


                If FileInfo.Observaciones4 = "@" Then
                    ' "@" takes the subtotal, offers, discount, IVA and total from the extra
                    ' totals line, and the rest of the parsed totals stay as they were.
                    FileInfo.Subtotal = Val(Mid(CCE, 1, 10)) / 100
                    FileInfo.SumaOfertas = Val(Mid(CCE, 11, 10)) / 100
                    FileInfo.Descuento = Val(Mid(CCE, 21, 10)) / 100
                    FileInfo.TotalIva = Val(Mid(CCE, 31, 10)) / 100
                    FileInfo.Total = Val(Mid(CCE, 61, 10)) / 100
                End If


                If FileInfo.Observaciones4 = "&" Then
                    ' "&" reads a different layout of the same line and sets Descuento to 0, so
                    ' the discount goes into DescuentoEspecial. SetDetailInfo also prices items by
                    ' their discount price when this marker is present.
                    FileInfo.SumaHoja = Val(Mid(CCE, 1, 10)) / 100
                    FileInfo.SumaOfertas = Val(Mid(CCE, 11, 10)) / 100

                    FileInfo.Descuento = 0
                    FileInfo.DescuentoEspecial = Val(Mid(CCE, 21, 10)) / 100

                    FileInfo.Subtotal = Val(Mid(CCE, 31, 10)) / 100
                    FileInfo.TotalIva = Val(Mid(CCE, 41, 10)) / 100
                    FileInfo.Total = Val(Mid(CCE, 51, 10)) / 100

                End If

                'Datos de Entregar para Facturas
                FileInfo.EntregarNombre = IIf(Trim(Mid(Encabezado, 258, 60)) <> String.Empty, Trim(Mid(Encabezado, 258, 60)), ".")
                ' Each delivery field that is blank at its position becomes ".".
                FileInfo.EntregarRazonSocial = IIf(Trim(Mid(Encabezado, 318, 30)) <> String.Empty, Trim(Mid(Encabezado, 318, 30)), ".")
                FileInfo.EntregarColonia = IIf(Trim(Mid(Encabezado, 348, 30)) <> String.Empty, Trim(Mid(Encabezado, 348, 30)), ".")
                FileInfo.EntregarEstado = IIf(Trim(Mid(Encabezado, 378, 30)) <> String.Empty, Trim(Mid(Encabezado, 378, 30)), ".")
            End If

            ' Closing twice, here and in Finally, is harmless for a StreamReader.
            FileReader.Close()
        Catch Ex As Exception
            Throw Ex
        Finally
            If FileReader IsNot Nothing Then FileReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads the detail file line by line into FileInfo.Detalle, which is cleared first. The layout
    ''' depends on TypeOperacion, so the header parse must have run before this. Marker lines switch
    ''' the mode for every line that follows, because the flags are never reset within a file.
    ''' </summary>
    Public Sub GetInfoDetailsFromFile(FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoDetailsFromFile
        Dim FileReader As StreamReader = Nothing
        Dim Linea As String
        Dim GrupoFaltante As Boolean = False
        Dim GrupoLotes As Boolean = False
        Dim ItemDetail As CLS_OperacionDetalleInfo
        Dim GrupoActual As String = ""
        Try

            ' The reader is closed in Finally even when a line fails to parse.
            FileReader = System.IO.File.OpenText(FileInfo.FileDetalle)

            'Limpiar la lista de detalles tambien
            FileInfo.Detalle.Clear()

            ' Repeat until end of file.
            While Not FileReader.EndOfStream
                ' Each line becomes at most one detail item. Marker and separator lines add
                ' nothing.
                Linea = FileReader.ReadLine()

                ' TypeOperacion set by GetInfoHeaderFromFile selects the line layout.
                If FileInfo.TypeOperacion = TypeCFD.Ingreso Then

                    'Ingreso
                    GrupoActual = Mid(Linea, 1, 7)

                    ' The group key is characters 1-7. For example, after a "5FALTAN" line every
                    ' item is stored under that group and excluded, and after "6LOTES" every line
                    ' is read as a lot. Lines starting with "=======" are skipped.
                    If GrupoActual.Trim() <> "5FALTAN" AndAlso GrupoActual.Trim() <> "6LOTES" AndAlso GrupoActual.Trim <> "=======" Then
                        ' A lot line goes to SetDetailLote once the lots marker has been seen, and
                        ' to SetDetailInfo before that.
                        If Not GrupoLotes Then
                            SetDetailInfo(FileInfo, Linea, GrupoActual, GrupoFaltante)
                        Else
                            SetDetailLote(FileInfo, Linea, GrupoActual, GrupoFaltante)
                        End If

                    Else 'De lo contrario, manejar que tipo de grupo se esta encontrando

                        ' The markers only set their flag and add no item.
                        Select Case GrupoActual.Trim()
                            Case "5FALTAN"
                                GrupoFaltante = True
                                ' Continue While goes straight to the next line, so the marker
                                ' line is not parsed as an item.
                                Continue While
                            Case "6LOTES"
                                GrupoLotes = True
                                Continue While

                            Case Else

                        End Select
                    End If

                Else
                    'Egreso
                    GrupoActual = Mid(Linea, 1, 20)

                    ' The 20-character prefix is compared without trimming. A "5RECHAZO" line
                    ' therefore counts as the marker only when the line has exactly those eight
                    ' characters.
                    If (GrupoActual <> "5RECHAZO" AndAlso Mid(GrupoActual, 1, 7) <> "=======") Then
                        ItemDetail = New CLS_OperacionDetalleInfo

                        ' The Egreso layout shares positions with SetDetailInfo for quantity,
                        ' description, amount and unit value. Identificacion is a fixed string,
                        ' and Codigo comes from characters 21-26.
                        ItemDetail.Cantidad = Val(Mid(Linea, 45, 5))
                        ItemDetail.Descripcion = Mid(Linea, 55, 30)
                        ItemDetail.Importe = Val(Mid(Linea, 102, 10)) / 100
                        ItemDetail.Identificacion = "0000000000000"
                        ItemDetail.Unidades = "Pieza"
                        ItemDetail.ValorUnitario = Val(Mid(Linea, 95, 7)) / 100

                        ' Lines after the rejection marker are grouped as "5FALTAN". Other lines
                        ' keep their 20-character prefix as the group.
                        ItemDetail.ClaveGrupo = CStr(IIf(Not GrupoFaltante, GrupoActual, "5FALTAN"))
                        ItemDetail.Codigo = Mid(Linea, 21, 6).Trim
                        ItemDetail.PrecioPublico = 0

                        ItemDetail.MargenFarmacia = Val(Mid(Linea, 34, 5)) / 100
                        ItemDetail.Ubicacion = Mid(Linea, 27, 6)
                        ItemDetail.Obsequio = Mid(Linea, 50, 5)
                        ItemDetail.IvaPorciento = Val(Mid(Linea, 85, 2))
                        ItemDetail.Laboratorio = Mid(Linea, 87, 8)

                        ' Zero-quantity lines are still stored but flagged to be left out of the
                        ' CFD.
                        ItemDetail.ExcluirDelCFD = IIf(ItemDetail.Cantidad = 0, True, False)

                        FileInfo.Detalle.Add(ItemDetail)

                    ElseIf GrupoActual = "5RECHAZO" Then 'De lo contrario, manejar que tipo de grupo se esta encontrando
                        ' The rejection marker only sets the flag, so the lines that follow are
                        ' grouped as "5FALTAN".
                        GrupoFaltante = True
                    End If
                End If
            End While

            FileReader.Close()
        Catch Ex As Exception
            Throw Ex
        Finally
            If FileReader IsNot Nothing Then FileReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Crea el detalle de un archivo Facturak, y lo devuelve
    ''' </summary>
    ''' <param name="FileInfo"></param>
    ''' <param name="Line"></param>
    ''' <param name="Grupo"></param>
    ''' <param name="IsFaltante"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetDetailInfo(FileInfo As CLS_FileInfo, Line As String, Grupo As String, IsFaltante As Boolean) As CLS_OperacionDetalleInfo
        ' Adds one item to FileInfo.Detalle as a side effect and always returns Nothing. It also
        ' updates FileInfo.IsEspecial.
        Try
            Dim ItemDetail As CLS_OperacionDetalleInfo
            Dim CBody As String = Line

            ItemDetail = New CLS_OperacionDetalleInfo

            ' Amounts are whole hundredths. For example "0012500" in characters 95-101 gives a
            ' unit value of 125.00.
            ItemDetail.Cantidad = Val(Mid(CBody, 45, 5))
            ItemDetail.Descripcion = Mid(CBody, 55, 30)
            ItemDetail.Importe = Val(Mid(CBody, 102, 10)) / 100
            ItemDetail.Identificacion = Mid(CBody, 21, 6).Trim
            ItemDetail.Unidades = "Pieza"

            ItemDetail.ValorUnitario = Val(Mid(CBody, 95, 7)) / 100
            ' The group is the untrimmed 7-character prefix unless the line follows a "5FALTAN"
            ' marker.
            ItemDetail.ClaveGrupo = CStr(IIf(Not IsFaltante, Grupo, "5FALTAN"))
            ' Codigo comes from characters 8-20 and Identificacion from 21-26.
            ItemDetail.Codigo = Mid(CBody, 8, 13).Trim

            ItemDetail.PrecioPublico = Val(Mid(CBody, 27, 7)) / 100
            ItemDetail.MargenFarmacia = Val(Mid(CBody, 34, 5)) / 100
            ItemDetail.Ubicacion = Mid(CBody, 39, 6)
            ItemDetail.Obsequio = Mid(CBody, 50, 5)
            ItemDetail.IvaPorciento = Val(Mid(CBody, 85, 2))
            ItemDetail.Laboratorio = Mid(CBody, 87, 8)
            ItemDetail.Observaciones10 = Mid(CBody, 141, 16)
            ' GetDecimalValue gives 0 when the line is too short or the slice is not numeric, so
            ' older, shorter lines still parse.
            ItemDetail.PrecioOferta = GetDecimalValue(CBody, 112, 7, "PrecioOferta") / 100
            ItemDetail.PrecioDescuento = GetDecimalValue(CBody, 119, 7, "PrecioDescuento") / 100

            ' Items in the missing-items group are kept in Detalle but excluded from the CFD, just
            ' like zero-quantity lines.
            ItemDetail.ExcluirDelCFD = IIf(ItemDetail.Cantidad = 0 Or IsFaltante, True, False)

            If FileInfo.Observaciones4 = "&" Then
                ' Under "&" the unit price becomes the discount price. The same assignment is
                ' repeated further down.
                ItemDetail.ValorUnitario = ItemDetail.PrecioDescuento
            End If

            ' The long description exists only on lines longer than 212 characters.
            If CBody.Length > 212 Then
                ItemDetail.DescripcionLarga = Mid(CBody, 212, 100)
            End If

            'Add iva Information
            ItemDetail.IvaPorciento = GetDecimalValue(CBody, 85, 2, "IvaPorcentaje")
            ' The IVA rate read with Val above is replaced by GetDecimalValue, which gives 0 for
            ' non-numeric text. For example an amount of 250.00 at 16 gives 40.00.
            ItemDetail.IvaImporte = ItemDetail.Importe * (ItemDetail.IvaPorciento / 100)

            'Add Ieps Information
            ItemDetail.IepsPorcentaje = GetDecimalValue(CBody, 138, 2, "IepsPorcentaje")
            ' The IEPS rate is in characters 138-139. For example an amount of 100.00 at 8 gives
            ' 8.00.
            ItemDetail.IepsImporte = ItemDetail.Importe * (ItemDetail.IepsPorcentaje / 100)

            If FileInfo.Observaciones4 = "&" Then
                ItemDetail.ValorUnitario = GetDecimalValue(CBody, 119, 7, "PrecioDescuento") / 100
                ' Under "&" the margin takes the characters 95-101 that otherwise hold the unit
                ' value.
                ItemDetail.MargenFarmacia = GetDecimalValue(CBody, 95, 7, "PrecioFarmacia") / 100
            End If

            ' Quantity times unit value, taken after the "&" change. For example 3 at 12.50 gives
            ' 37.50.
            ItemDetail.ExtraNumerico1 = ItemDetail.ValorUnitario * ItemDetail.Cantidad

            ' Amount plus IVA plus IEPS, minus the item's DescuentoImporte, which this method
            ' never sets. For example 250.00 + 40.00 + 0 gives 290.00 when that discount is 0.
            ItemDetail.ExtraNumerico2 = ((ItemDetail.Importe + ItemDetail.IvaImporte + ItemDetail.IepsImporte) - ItemDetail.DescuentoImporte)

            FileInfo.Detalle.Add(ItemDetail)

            ' The flag is OR-ed across items, so one description that contains "*G2*" or "*G3*"
            ' marks the whole file.
            FileInfo.IsEspecial = FileInfo.IsEspecial Or IIf(InStr(ItemDetail.Descripcion.Trim, "*G2*") <> 0, True, False)
            FileInfo.IsEspecial = FileInfo.IsEspecial Or IIf(InStr(ItemDetail.Descripcion.Trim, "*G3*") <> 0, True, False)

        Catch ex As Exception
            Throw ex
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Adds a lot line as an item with no amounts under group "6LOTES", always excluded from the
    ''' CFD, and always returns Nothing.
    ''' </summary>
    Private Function SetDetailLote(FileInfo As CLS_FileInfo, Line As String, Grupo As String, IsFaltante As Boolean) As CLS_OperacionDetalleInfo
        Try
            Dim ItemDetail As CLS_OperacionDetalleInfo
            Dim CBody As String = Line

            ItemDetail = New CLS_OperacionDetalleInfo

            ItemDetail.Cantidad = Val(Mid(CBody, 45, 5))
            ' Description and code both come from characters 8-22, and only the code is trimmed.
            ItemDetail.Descripcion = Mid(CBody, 8, 15)
            ItemDetail.Importe = 0
            ' Identificacion comes from characters 55-70 and is trimmed.
            ItemDetail.Identificacion = Mid(CBody, 55, 16).Trim
            ItemDetail.Unidades = "NO APLICA"
            ItemDetail.ValorUnitario = 0
            ItemDetail.ClaveGrupo = "6LOTES"
            ItemDetail.Codigo = Mid(CBody, 8, 15).Trim

            ItemDetail.PrecioPublico = 0
            ItemDetail.MargenFarmacia = 0
            ItemDetail.Ubicacion = ""
            ItemDetail.Obsequio = ""
            ItemDetail.IvaPorciento = 0
            ' This replaces the empty Ubicacion set just above. The same characters 75-84 also
            ' become Observaciones.
            ItemDetail.Ubicacion = Mid(CBody, 75, 10)
            ItemDetail.Observaciones = Mid(CBody, 75, 10)
            ItemDetail.PrecioOferta = 0
            ItemDetail.PrecioDescuento = 0

            ' Lot items never reach the CFD concepts, and they are only stored with the operation.
            ItemDetail.ExcluirDelCFD = True
            FileInfo.Detalle.Add(ItemDetail)

        Catch ex As Exception
            Throw ex
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Opens the header file again and reads the RFC slice at characters 163-177 of the first line.
    ''' For either of two fixed RFC values that have an addenda configured with TipoComprobante 1,
    ''' it copies extra header lines into FileInfo. It returns True unless something throws.
    ''' </summary>
    Private Function GetInfoAddendaFromFile(FileInfo As CLS_FileInfo) As Boolean

        Dim FileReader As StreamReader = Nothing
        Try
            FileReader = System.IO.File.OpenText(FileInfo.FileEncabezado)

            Dim StringParse() As String
            Dim Encabezado As String = "."
            Dim RfcEmisor As String
            Dim AddendaBAL As CLS_AddendaBAL

            ' The array has one trailing Nothing, so index n needs Length >= n + 2. For example
            ' index 11 needs at least 12 lines, checked as Length >= 13.
            StringParse = SplitFileIntoStrings(FileReader)
            Encabezado = StringParse(0)


            ' The variable name aside, this is the same slice that the header parse stores as the
            ' receptor RFC.
            RfcEmisor = Mid(Encabezado, 163, 15).Trim

            AddendaBAL = New CLS_AddendaBAL

            Select Case RfcEmisor

                Case "SIH9511279T7"

                    ' Only Ingreso files get these fields, and only when the addenda lookup
                    ' returns something.
                    If AddendaBAL.GetAddenda(New CLS_AddendaInfo With {.Rfc = "SIH9511279T7", .TipoComprobante = 1}) IsNot Nothing Then
                        If FileInfo.TypeOperacion = TypeCFD.Ingreso Then
                            'Fecha Inicio y final
                            If StringParse.Length >= 13 Then
                                FileInfo.NumeroRemision = StringParse(11).Trim
                            End If

                            If StringParse.Length >= 10 Then
                                ' Replaces the "@"/"&" marker from the header. The detail lines
                                ' were priced with the old value before this ran.
                                FileInfo.Observaciones4 = StringParse(8).Trim
                            End If

                            If StringParse.Length >= 12 Then
                                FileInfo.Observaciones6 = StringParse(10).Trim
                            End If

                            If StringParse.Length >= 13 Then
                                ' Convert.ToInt32 throws on text that is not an integer, and the
                                ' file then takes the error path.
                                FileInfo.ExtraNumerico1 = Convert.ToInt32(StringParse(11))
                            End If

                            If StringParse.Length >= 14 Then
                                FileInfo.Observaciones7 = StringParse(12).Trim
                            End If

                            If StringParse.Length >= 15 Then
                                FileInfo.Observaciones9 = StringParse(13).Trim
                            End If

                            If StringParse.Length >= 16 Then
                                FileInfo.Observaciones8 = StringParse(14).Trim
                            End If

                            ' Reorders six characters: "abcdef" becomes "20ef-cd-ab". Substring
                            ' throws when the value is shorter than six characters, and that
                            ' includes the "." default.
                            FileInfo.Observaciones4 = String.Format("20{0}-{1}-{2}", FileInfo.Observaciones4.Substring(4, 2), FileInfo.Observaciones4.Substring(2, 2), FileInfo.Observaciones4.Substring(0, 2))
                            FileInfo.Observaciones6 = String.Format("20{0}-{1}-{2}", FileInfo.Observaciones6.Substring(4, 2), FileInfo.Observaciones6.Substring(2, 2), FileInfo.Observaciones6.Substring(0, 2))
                        End If
                    End If

                Case "FBE9110215Z3"
                    If AddendaBAL.GetAddenda(New CLS_AddendaInfo With {.Rfc = "FBE9110215Z3", .TipoComprobante = 1}) IsNot Nothing AndAlso StringParse.Length >= 13 Then
                        FileInfo.NumeroRemision = StringParse(11).Trim
                    End If

            End Select

            ' True is returned whether or not one of the RFC cases matched.
            Return True
        Catch Ex As Exception
            Throw Ex
        Finally
            If FileReader IsNot Nothing Then FileReader.Close()
        End Try
    End Function

    ''' <summary>
    ''' Moves both files into an "error" folder under the input directory, creating the folder if
    ''' needed, and points FileInfo at the new paths. Failures are written to the event log and
    ''' never rethrown, so the calling error handler can still save the file's state.
    ''' </summary>
    Public Sub RelocateErrorFilesTo(FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateErrorFilesTo
        Try
            Dim FileErrores As String
            Dim File As String
            Dim FileDet As String
            Dim FileBK As String

            Dim PathOrigen As String = gSystemConfig.InputDirectory
            ' Plain concatenation, so InputDirectory must end with a separator. For example
            ' "C:\in\" gives "C:\in\error\".
            PathOrigen = PathOrigen & "error\"

            If Not Directory.Exists(PathOrigen) Then
                Directory.CreateDirectory(PathOrigen)
            End If

            FileErrores = FileInfo.FileEncabezado
            File = PathOrigen & FileInfo.FileName & ".dig"
            FileBK = PathOrigen & FileInfo.FileName & ".bk1"

            'Mover archivos
            If System.IO.File.Exists(FileErrores) Then
                ' A free target is filled with File.Move. Otherwise File.Replace overwrites it and
                ' keeps the old target as a backup with "_" added to its name, ignoring metadata
                ' errors.
                If Not System.IO.File.Exists(File) Then
                    System.IO.File.Move(FileErrores, File)
                Else
                    ' Skips Replace when the source already is the target, for example when a file
                    ' that was moved there earlier is processed again.
                    If FileErrores.Trim <> File.Trim Then
                        System.IO.File.Replace(FileErrores, File, File & "_", True)
                    End If
                End If
            End If

            FileErrores = FileInfo.FileDetalle
            FileDet = PathOrigen & FileInfo.FileName & ".cpo"
            ' The detail file's backup uses the ".bk2" extension.
            FileBK = PathOrigen & FileInfo.FileName & ".bk2"

            'Mover archivos
            If System.IO.File.Exists(FileErrores) Then
                If Not System.IO.File.Exists(FileDet) Then
                    System.IO.File.Move(FileErrores, FileDet)
                Else
                    If FileErrores.Trim <> FileDet.Trim Then
                        ' The detail file uses the ".bk2" backup and the default handling of
                        ' metadata errors.
                        System.IO.File.Replace(FileErrores, FileDet, FileBK)
                    End If
                End If
            End If

            ' The paths are updated even when a source file did not exist and nothing was moved.
            FileInfo.FileEncabezado = File
            FileInfo.FileDetalle = FileDet

        Catch ex As Exception
            Dim newException As Exception
            newException = New CoreException("[" & FileInfo.FileName & "]" & ex.Message, "RelocateErrorFilesTo")
            ' The error is only logged, so the caller goes on to set the error state and call
            ' Update.
            CLS_EventLog.WriteToEventLog(newException.Message, "WelvoNia", EventLogEntryType.Error, "Application")
        End Try

    End Sub

    ''' <summary>
    ''' Moves both files into an archive folder per processing month and series, and points FileInfo
    ''' at the new paths. Unlike the error variant, a failure is wrapped and rethrown, so the
    ''' per-file handler then tries to move the files to the error folder.
    ''' </summary>
    Public Sub RelocateSourceFilesTo(FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateSourceFilesTo
        Try
            Dim FileErrores As String
            Dim File As String
            Dim FileDet As String
            Dim FileBK As String

            Dim PathOrigen As String = gSystemConfig.InputDirectory

            ' Builds InputDirectory & "_" & a four-digit year and a two-digit month & "\_" & the
            ' series & "\". For example month 3 with series "A" ends in "03\_A\". Fecha is the
            ' processing time set by the header parse.
            PathOrigen = PathOrigen & "_" & Format(Year(FileInfo.Fecha), "00##") & Format(Month(FileInfo.Fecha), "0#") & "\" & "_" & FileInfo.FolioSerie & "\"

            If Not Directory.Exists(PathOrigen) Then
                Directory.CreateDirectory(PathOrigen)
            End If

            FileErrores = FileInfo.FileEncabezado
            File = PathOrigen & FileInfo.FileName & ".dig"
            FileBK = PathOrigen & FileInfo.FileName & ".bk1"

            'Mover archivos
            If System.IO.File.Exists(FileErrores) Then
                If Not System.IO.File.Exists(File) Then
                    System.IO.File.Move(FileErrores, File)
                Else
                    If FileErrores.Trim <> File.Trim Then
                        ' An existing target is replaced and the old one is kept as ".bk1".
                        ' Nothing happens when source and target are the same path.
                        System.IO.File.Replace(FileErrores, File, FileBK)
                    End If
                End If
            End If

            FileErrores = FileInfo.FileDetalle
            FileDet = PathOrigen & FileInfo.FileName & ".cpo"
            FileBK = PathOrigen & FileInfo.FileName & ".bk2"

            'Mover archivos
            If System.IO.File.Exists(FileErrores) Then
                If Not System.IO.File.Exists(FileDet) Then
                    System.IO.File.Move(FileErrores, FileDet)
                Else
                    If FileErrores.Trim <> FileDet.Trim Then

                        ' The detail file follows the same rule with a ".bk2" backup.
                        System.IO.File.Replace(FileErrores, FileDet, FileBK)
                    End If
                End If
            End If

            ' The queue record saved after this step stores these archive paths.
            FileInfo.FileEncabezado = File
            FileInfo.FileDetalle = FileDet


        Catch ex As Exception
            Dim newException As Exception
            newException = New CoreException("[" & FileInfo.FileName & "]" & ex.Message, "RelocateErrorFilesTo")
            ' The wrapped exception carries the file name in brackets in front of the original
            ' message.
            Throw newException
        End Try
    End Sub

    Public Sub GetInfoCCEFromFile(FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoCCEFromFile
    End Sub

    ''' <summary>
    ''' Reads every remaining line of the reader into a new array that is one element longer than
    ''' the number of lines. For example a nine-line file gives ten elements, indexes 0-8 hold the
    ''' lines and index 9 is Nothing. The buffer holds 31 lines, and a longer file throws an index
    ''' error.
    ''' </summary>
    Private Function SplitFileIntoStrings(mFile As StreamReader) As String()
        Dim i = 0
        Dim CurLine As String = ""
        Dim TempArray(30) As String 'Give this as many empty elements as you think you'll need
        ' A reader of Nothing gives a one-element array whose only element is Nothing.
        If mFile IsNot Nothing Then
            'Loop through each line in the file and place in the temp array
            CurLine = mFile.ReadLine()
            Do While CurLine IsNot Nothing
                TempArray(i) = CurLine
                CurLine = mFile.ReadLine()
                i += 1
            Loop
        End If
        'Based on the number of lines in the file( +1 ), create a final array
        'called "file" to hold each line of the temp array
        Dim file(i) As String
        ' Copies only the lines that were read. The extra last slot stays Nothing, and callers'
        ' length checks account for it.
        For j As Integer = 0 To i - 1
            file(j) = TempArray(j)
        Next
        Return file
    End Function

    ''' <summary>
    ''' Finds the series for the client key, CFD type and folio. When the header folio is 0, the
    ''' series' next folio is taken and the queue record is updated with it. The series counter
    ''' moves on only if that Update reports changed rows, so two files cannot take the same number
    ''' through this path when Update fails.
    ''' </summary>
    Private Sub SetFolioNumber(FileInfo As CLS_FileInfo)
        Try

            Dim SerieBal As New CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo = SerieBal.GetSerieByCodeClient(FileInfo.Receptor.ClaveCliente, FileInfo.TypeOperacion, FileInfo.FolioNumber)

            ' For example, with a header folio of 0 and NextFolio 501, the file gets 501 and
            ' SetNextFolio is called for the series.
            If FileInfo.FolioNumber = 0 AndAlso SerieInfo IsNot Nothing Then

                FileInfo.FolioSerie = SerieInfo.Serie
                FileInfo.FolioNumber = CInt(SerieInfo.NextFolio)
                FileInfo.Serie = SerieInfo

                If m_InterfaseDAO.Update(FileInfo) > 0 Then
                    SerieBal.SetNextFolio(SerieInfo)
                End If
            End If

            ' Runs for every file, so a file with its own header folio keeps that number and gets
            ' the series attached.
            FileInfo.FolioSerie = SerieInfo.Serie
            FileInfo.FolioNumber = FileInfo.FolioNumber
            FileInfo.Serie = SerieInfo

        Catch Ex As Exception
            Throw Ex
        End Try

    End Sub

    ''' <summary>
    ''' Copies the parsed FileInfo into the operation that is saved and sealed. Receptor, ExpedidoEn
    ''' and Detalle are assigned by reference and are not copied. It needs FileInfo.Serie, so it
    ''' must run after SetFolioNumber.
    ''' </summary>
    Private Sub SetValuesToOperation(FileInfo As CLS_FileInfo, OperationInfo As CLS_OperacionInfo)
        OperationInfo.FechaFactura = FileInfo.Fecha
        OperationInfo.InvoiceDate = FileInfo.Fecha

        OperationInfo.CondicionesPago = FileInfo.CondicionesPago
        OperationInfo.DescuentoImporte = FileInfo.Descuento
        OperationInfo.DescuentoPorciento = FileInfo.DescuentoPorciento
        OperationInfo.DescuentoEspecialImporte = FileInfo.DescuentoEspecial

        OperationInfo.FormaPago = FileInfo.FormaPago
        OperationInfo.MetodoPago = FileInfo.MetodoPago
        OperationInfo.MotivoDescuento = FileInfo.MotivoDescuento

        OperationInfo.NumeroControl = FileInfo.NumeroControl

        ' Ingreso orders use Observaciones1 (characters 7-12 of the first line), and Egreso uses
        ' NumeroSolicitud (characters 258-263).
        OperationInfo.NumeroOrden = IIf(FileInfo.TypeOperacion = TypeCFD.Ingreso, FileInfo.Observaciones1, FileInfo.NumeroSolicitud)
        OperationInfo.NumeroRemision = FileInfo.NumeroRemision
        OperationInfo.Ruta = FileInfo.Ruta
        OperationInfo.Moneda = FileInfo.Moneda
        OperationInfo.Paridad = FileInfo.Paridad
        OperationInfo.AgenteClave = FileInfo.AgenteClave
        OperationInfo.AgenteNombre = FileInfo.AgenteNombre


        OperationInfo.Observaciones1 = FileInfo.Observaciones1
        OperationInfo.Observaciones2 = FileInfo.Observaciones2
        OperationInfo.Observaciones3 = FileInfo.Observaciones3
        OperationInfo.Observaciones4 = FileInfo.Observaciones4
        OperationInfo.Observaciones5 = FileInfo.Observaciones5
        OperationInfo.Observaciones6 = FileInfo.Observaciones6
        OperationInfo.Observaciones7 = FileInfo.Observaciones7
        OperationInfo.Observaciones8 = FileInfo.Observaciones8
        OperationInfo.Observaciones9 = FileInfo.Observaciones9
        OperationInfo.Observaciones10 = FileInfo.Observaciones10

        OperationInfo.ExtraNumerico1 = FileInfo.ExtraNumerico1
        OperationInfo.ExtraNumerico2 = FileInfo.ExtraNumerico2
        OperationInfo.ExtraNumerico3 = FileInfo.ExtraNumerico3
        OperationInfo.ExtraNumerico4 = FileInfo.ExtraNumerico4
        OperationInfo.ExtraNumerico5 = FileInfo.ExtraNumerico5
        OperationInfo.ExtraNumerico6 = FileInfo.ExtraNumerico6
        OperationInfo.ExtraNumerico7 = FileInfo.ExtraNumerico7
        OperationInfo.ExtraNumerico8 = FileInfo.ExtraNumerico8
        OperationInfo.ExtraNumerico9 = FileInfo.ExtraNumerico9
        OperationInfo.ExtraNumerico10 = FileInfo.ExtraNumerico10

        OperationInfo.NumCtaPago = FileInfo.NumCtaPago

        OperationInfo.SumaOfertas = FileInfo.SumaOfertas
        OperationInfo.SumaHoja = FileInfo.SumaHoja
        OperationInfo.IsEspecial = FileInfo.IsEspecial


        'Asignar a la operaciones valores direccion de expedido en
        OperationInfo.ExpedidoEn = FileInfo.Sucursal

        ' The same receptor object is later passed to the client catalog save when automatic
        ' saving is on.
        OperationInfo.Receptor = FileInfo.Receptor

        ' The delivery values may be the "." placeholders set by the header parse.
        OperationInfo.EntregarA.NombreComercial = FileInfo.EntregarNombre
        OperationInfo.EntregarA.RazonSocial = FileInfo.EntregarRazonSocial

        OperationInfo.EntregarA.DomicilioFical.Colonia = FileInfo.EntregarColonia
        OperationInfo.EntregarA.DomicilioFical.Estado = FileInfo.EntregarEstado


        ' Impresiones carries the number of copies chosen from the client or from configuration.
        OperationInfo.Impresiones = FileInfo.Impresiones

        'Set OperationInfoDetalle
        OperationInfo.Detalle = FileInfo.Detalle

        Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL()
        ' The CFD type that the header parse decided is looked up in the comprobante-type BAL.
        Dim TipoComprobante As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(FileInfo.TypeOperacion)

        OperationInfo.TipoComprobante = TipoComprobante

        ' The Ingreso branch copies the parsed IVA total, the rate and IEPS. The other branch sums
        ' TotalIva10 and TotalIva15 instead.
        If FileInfo.TypeOperacion = TypeCFD.Ingreso Then
            OperationInfo.Subtotal = FileInfo.Subtotal
            OperationInfo.TotalImporte = FileInfo.Total

            OperationInfo.TotalGravado0 = FileInfo.TotalGravable00
            OperationInfo.TotalGravado10 = FileInfo.TotalGravable10
            OperationInfo.TotalGravado15 = FileInfo.TotalGravable15

            OperationInfo.TasaIva = FileInfo.IvaPorciento
            OperationInfo.TotalIva10 = FileInfo.TotalIva10
            OperationInfo.TotalIva15 = FileInfo.TotalIva15
            OperationInfo.TotalIva = FileInfo.TotalIva
            OperationInfo.IepsImporte = FileInfo.IEPS

            OperationInfo.DescuentoPorciento = FileInfo.DescuentoPorciento
            OperationInfo.DescuentoImporte = FileInfo.Descuento
            OperationInfo.DescuentoEspecialPorciento = FileInfo.DescuentoEspecialPorciento
            OperationInfo.CastigoImporte = FileInfo.Castigo
            OperationInfo.CastigoPorciento = FileInfo.CastigoPorciento
            OperationInfo.FalsoManejoImporte = FileInfo.FalsoManejo
            OperationInfo.FalsoManejoPorciento = FileInfo.FalsoManejoPorciento

            ' Two tax entries, rate 11 with TotalIva10 and rate 16 with TotalIva15, are appended
            ' even when their amounts are 0.
            Dim Impuesto As New CLS_ImpuestoInfo
            Impuesto.Tasa = 11
            Impuesto.Importe = FileInfo.TotalIva10

            OperationInfo.Impuestos.Add(Impuesto)

            Impuesto = New CLS_ImpuestoInfo
            Impuesto.Tasa = 16
            Impuesto.Importe = FileInfo.TotalIva15

            OperationInfo.Impuestos.Add(Impuesto)

            ' The last detail item with a positive IEPS rate wins. For example items at 8 and then
            ' 6 give 6.
            For Each detalle As CLS_OperacionDetalleInfo In OperationInfo.Detalle
                If detalle.IepsPorcentaje > 0 Then
                    OperationInfo.IepsPorciento = detalle.IepsPorcentaje
                End If

            Next

        Else
            OperationInfo.Subtotal = FileInfo.Subtotal
            OperationInfo.TotalImporte = FileInfo.Total

            OperationInfo.TotalGravado0 = FileInfo.TotalGravable00
            OperationInfo.TotalGravado10 = FileInfo.TotalGravable10
            OperationInfo.TotalGravado15 = FileInfo.TotalGravable15

            OperationInfo.TotalIva10 = FileInfo.TotalIva10
            OperationInfo.TotalIva15 = FileInfo.TotalIva15
            ' For Egreso the header sets only TotalIva15, so this total is that value plus
            ' whatever TotalIva10 holds.
            OperationInfo.TotalIva = FileInfo.TotalIva10 + FileInfo.TotalIva15

            OperationInfo.DescuentoPorciento = FileInfo.DescuentoPorciento
            OperationInfo.DescuentoImporte = FileInfo.Descuento
            OperationInfo.DescuentoEspecialPorciento = FileInfo.DescuentoEspecialPorciento
            OperationInfo.CastigoImporte = FileInfo.Castigo
            OperationInfo.CastigoPorciento = FileInfo.CastigoPorciento
            OperationInfo.FalsoManejoImporte = FileInfo.FalsoManejo
            OperationInfo.FalsoManejoPorciento = FileInfo.FalsoManejoPorciento

            ' Egreso gets the same pair of tax entries as Ingreso.
            Dim Impuesto As New CLS_ImpuestoInfo
            Impuesto.Tasa = 11
            Impuesto.Importe = FileInfo.TotalIva10

            OperationInfo.Impuestos.Add(Impuesto)

            Impuesto = New CLS_ImpuestoInfo
            Impuesto.Tasa = 16
            Impuesto.Importe = FileInfo.TotalIva15

            OperationInfo.Impuestos.Add(Impuesto)

        End If

        ' Throws if SetFolioNumber left Serie as Nothing.
        OperationInfo.BookId = FileInfo.Serie.BookId

        'Actualizar el FolioSerie y FolioNumber
        OperationInfo.FolioSerie = FileInfo.FolioSerie
        ' Saves the folio decided by SetFolioNumber.
        OperationInfo.FolioNumber = FileInfo.FolioNumber
    End Sub

    ''' <summary>
    ''' Rebuilds the operation's taxable totals, taxes, discount and total from its detail items.
    ''' Items are grouped by IVA rate 0, 10, 11, 15 or 16, and any other rate counts as 0.
    ''' </summary>
    Private Sub CalculaTotalOperacion(OperacionInfo As CLS_OperacionInfo)

        Dim DetallesOp As CLS_OperacionDetalleInfo
        Dim Impuesto As CLS_ImpuestoInfo
        Dim TotalConcepto As Decimal = 0
        Dim TotalGravable0 As Decimal = 0
        Dim TotalGravable11 As Decimal = 0
        Dim totalGravable10 As Decimal = 0
        Dim totalGravable16 As Decimal = 0
        Dim totalGravable15 As Decimal = 0

        Dim totalIva11 As Decimal = 0

        Dim totalIva10 As Decimal = 0

        Dim totalIva15 As Decimal = 0

        Dim totalIva16 As Decimal = 0

        Dim TotalSumaOfertas As Decimal = 0
        Dim iepsPorciento As Decimal
        Dim iepsImporte As Decimal
        Dim PorcIva As Double

        For Each DetallesOp In OperacionInfo.Detalle
            PorcIva = DetallesOp.IvaPorciento

            Select Case PorcIva
                Case 0
                    ' A rate outside the listed cases is added to the zero-rate base as well.
                    TotalGravable0 = TotalGravable0 + DetallesOp.Importe

                Case 10
                    totalGravable10 = totalGravable10 + DetallesOp.Importe

                Case 11
                    TotalGravable11 = TotalGravable11 + DetallesOp.Importe


                Case 15
                    totalGravable15 = totalGravable15 + DetallesOp.Importe

                Case 16
                    totalGravable16 = totalGravable16 + DetallesOp.Importe


                Case Else
                    TotalGravable0 = TotalGravable0 + DetallesOp.Importe

            End Select

            ' TotalConcepto adds up every item's amount but is not used afterwards.
            TotalConcepto = TotalConcepto + DetallesOp.Importe

            ' The last item with a positive IEPS rate decides the rate, and the IEPS amounts of
            ' all items are added up.
            iepsPorciento = IIf(DetallesOp.IepsPorcentaje > 0, DetallesOp.IepsPorcentaje, iepsPorciento)
            iepsImporte = iepsImporte + DetallesOp.IepsImporte
        Next

        With OperacionInfo
            ' IVA per rate is the base times the rate. For example 1000.00 at 16 gives 160.00.
            totalIva10 = totalGravable10 * 0.1
            totalIva11 = TotalGravable11 * 0.11
            totalIva15 = totalGravable15 * 0.15
            totalIva16 = totalGravable16 * 0.16

            .TotalGravado0 = TotalGravable0

            ' The 10 and 11 bases are merged into TotalGravado10, and the 15 and 16 bases into
            ' TotalGravado15.
            .TotalGravado10 = totalGravable10 + TotalGravable11
            .TotalGravado15 = totalGravable15 + totalGravable16

            .IepsPorciento = iepsPorciento
            .IepsImporte = iepsImporte

            ' IVA is recalculated from the items only when there are no offers or the marker is
            ' "@". Otherwise the parsed IVA totals stay and the offers count as a discount.
            If .SumaOfertas = 0 Or .Observaciones4.Trim = "@" Then
                .TotalIva10 = totalIva10 + totalIva11
                .TotalIva15 = totalIva15 + totalIva16
                TotalSumaOfertas = 0
            Else
                TotalSumaOfertas = .SumaOfertas
            End If

            'Modificamos para que acepte cuando la Zona contenga espacios en blanco
            If gSystemConfig.SucursalPrefix.Trim <> "PSU" Then

                ' For any prefix other than "PSU", each nonzero IVA bucket and a positive IEPS get
                ' their own tax entry.
                If .TotalIva10 <> 0 Then
                    Impuesto = New CLS_ImpuestoInfo

                    Impuesto.Impuesto = "IVA"
                    Impuesto.Tasa = 11
                    Impuesto.Importe = .TotalIva10

                    .Impuestos.Add(Impuesto)
                End If

                If .TotalIva15 <> 0 Then
                    Impuesto = New CLS_ImpuestoInfo

                    Impuesto.Impuesto = "IVA"
                    Impuesto.Tasa = 16
                    Impuesto.Importe = .TotalIva15

                    .Impuestos.Add(Impuesto)
                End If

                If iepsImporte > 0 Then
                    Impuesto = New CLS_ImpuestoInfo

                    Impuesto.Impuesto = "IEPS"
                    Impuesto.Tasa = .IepsPorciento
                    Impuesto.Importe = .IepsImporte

                    .Impuestos.Add(Impuesto)
                End If
            Else

                ' With the "PSU" prefix, all IVA is reported as one 16% entry equal to the parsed
                ' TotalIva.
                .TotalIva10 = 0
                .TotalIva15 = .TotalIva
                Impuesto = New CLS_ImpuestoInfo

                Impuesto.Impuesto = "IVA"
                Impuesto.Tasa = 16
                Impuesto.Importe = .TotalIva

                .Impuestos.Add(Impuesto)
            End If

            ' The subtotal is the sum of the three taxable bases.
            .Subtotal = .TotalGravado0 + .TotalGravado10 + .TotalGravado15
            ' Every discount kind is added up as an absolute value. For example 10, -5, 0 offers,
            ' 2 and 0 give 17.
            .DescuentoImporte = Math.Abs(.DescuentoImporte) + Math.Abs(.DescuentoEspecialImporte) + Math.Abs(TotalSumaOfertas) + Math.Abs(.FalsoManejoImporte) + Math.Abs(.CastigoImporte)

            ' The rate is 16 when there is any 16-group IVA, otherwise 11 when there is 10-group
            ' IVA, otherwise 0.
            .TasaIva = IIf(.TotalIva15 <> 0, 16, IIf(.TotalIva10 <> 0, 11, 0))
            ' Total IVA is recalculated here and then used, together with the subtotal, discount
            ' and IEPS, to compute TotalImporte.
            .TotalIva = .TotalIva10 + .TotalIva15

            'Existe un total con impreso en QRCode, entonces hay que estar sumando o restando en ultima instancia, al Total Importe, los valores necesarios para llegar a dicho total ajustado
            .TotalImporte = (.Subtotal - Math.Abs(.DescuentoImporte)) + .TotalIva + .IepsImporte

            .SumaOfertas = .SumaOfertas
        End With

    End Sub

    ''' <summary>
    ''' Returns the first addenda whose RFC matches the receptor's, or Nothing when FindBy returns
    ''' no list or an empty one.
    ''' </summary>
    Protected Function GetAddendaToOperacion(OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
        Dim AddendaInfo As New CLS_AddendaInfo

        Dim AddendasList As List(Of CLS_AddendaInfo)

        AddendaInfo.Rfc = OperacionInfo.Receptor.Rfc

        Dim AddendaBal As New CLS_AddendaBAL

        AddendasList = AddendaBal.FindBy(AddendaInfo)

        ' With several matches, the first element of the list returned by FindBy is used.
        If AddendasList IsNot Nothing AndAlso AddendasList.Count >= 1 Then
            Return AddendasList(0)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Sums the IVA and taxable amounts of the detail items for rates 16, 11 and 0, and fills each
    ''' FileInfo total that is still 0. It then sets IvaPorciento to the highest rate found.
    ''' </summary>
    Private Sub CalculoImportesToFactura(ByRef FileInfo As CLS_FileInfo)
        Dim mTotalIva As Decimal = 0
        Dim mTotalIva10 As Decimal = 0
        Dim mTotalIva15 As Decimal = 0
        Dim mTotalGravable00 As Decimal = 0
        Dim mTotalGravable10 As Decimal = 0
        Dim mTotalGravable15 As Decimal = 0
        Dim mIsIvaDiferen15 As Boolean = False
        Dim mIsIvaDiferen10 As Boolean = False

        For Each ItemDetalle As CLS_OperacionDetalleInfo In FileInfo.Detalle

            If ItemDetalle.IvaPorciento = 16 Then
                'Iva 16%
                mIsIvaDiferen15 = True

                ' The 16% items add to the "15" totals.
                mTotalIva15 = mTotalIva15 + ItemDetalle.IvaImporte

                mTotalGravable15 = mTotalGravable15 + ItemDetalle.Importe
            End If

            If ItemDetalle.IvaPorciento = 11 Then
                'Iva 11%
                mIsIvaDiferen10 = True

                ' The 11% items add to the "10" totals.
                mTotalIva10 = mTotalIva10 + ItemDetalle.IvaImporte

                mTotalGravable10 = mTotalGravable10 + ItemDetalle.Importe
            End If

            If ItemDetalle.IvaPorciento = 0 Then
                'Iva 0%
                mTotalIva15 = mTotalIva15 + ItemDetalle.IvaImporte

                mTotalGravable00 = mTotalGravable00 + ItemDetalle.Importe
            End If

            ' Every item's IVA amount goes into the overall total, whatever its rate.
            mTotalIva = mTotalIva + ItemDetalle.IvaImporte


        Next

        ' IsDBNull is True only for DBNull, so for these numeric totals only the zero test
        ' decides. A total parsed from the file as nonzero is never replaced.
        If IsDBNull(FileInfo.TotalIva) Or FileInfo.TotalIva = 0 Then
            FileInfo.TotalIva = mTotalIva
        End If

        If IsDBNull(FileInfo.TotalIva10) Or FileInfo.TotalIva10 = 0 Then
            FileInfo.TotalIva10 = mTotalIva10
        End If

        If IsDBNull(FileInfo.TotalIva15) Or FileInfo.TotalIva15 = 0 Then
            FileInfo.TotalIva15 = mTotalIva15
        End If

        If IsDBNull(FileInfo.TotalGravable00) Or FileInfo.TotalGravable00 = 0 Then
            FileInfo.TotalGravable00 = mTotalGravable00
        End If

        If IsDBNull(FileInfo.TotalGravable10) Or FileInfo.TotalGravable10 = 0 Then
            FileInfo.TotalGravable10 = mTotalGravable10
        End If

        If IsDBNull(FileInfo.TotalGravable15) Or FileInfo.TotalGravable15 = 0 Then
            FileInfo.TotalGravable15 = mTotalGravable15
        End If


        ' Any 16% item gives 16. Otherwise any 11% item gives 11, and otherwise the rate is 0.
        If mIsIvaDiferen15 Then
            'Iva 16%
            FileInfo.IvaPorciento = 16
        Else
            If mIsIvaDiferen10 Then
                'Iva 11%
                FileInfo.IvaPorciento = 11
            Else
                'Iva 0%
                FileInfo.IvaPorciento = 0
            End If
        End If

    End Sub

End Class
End Namespace
