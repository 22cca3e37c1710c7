' Imports pipe-delimited invoice layouts and turns each one into an operation that Insert
' receives. An invoice is a .dig header, a .cpo detail and an optional .com foreign-trade
' complement. Payment layouts (.pag) become payment lists for InsertPago, but only when no .dig
' file is waiting. ImportDocuments scans the input directory, parses each file by its layout
' version, moves the files into a per-month output folder and then inserts. A failure in one file
' is caught, reported through a .RES code file in Welrolor mode and moved to the error area, and
' the loop goes on. The global gSystemConfig and the optional list of configured RFCs steer every
' branch; the helpers resolve encodings, check required fields, look up series and company data,
' and keep output paths inside their month folder.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace DataLayer.Interfaces
    Partial Public Class CLS_FilesGenericDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Only forwards the connection string to the base constructor; GetNC and GetCatalogoSeries
        ''' later run their queries against ConnectionString.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Handles every waiting .dig file, in the order Directory.GetFiles returns them, or every
        ''' .pag file when there is no .dig file. ListRFcsInterface is read only in Welrolor
        ''' feedback mode: for .dig files when the series table has rows, and for every payment H
        ''' record, so Welrolor callers must pass it. Failures inside the per-file Try never reach
        ''' the caller. Configuration errors, GetFiles errors, series-table errors and errors raised
        ''' while writing an error report leave through the outer catch.
        ''' </summary>
        Public Sub ImportDocuments(Optional ByVal ListRFcsInterface As List(Of CLS_ConfiguracionInfo) = Nothing)
            Try
                ' gSystemConfig is global state shared with the rest of the program. Both it and
                ' its InputDirectory must be set before the call; otherwise the method throws at
                ' once without touching any file, and the outer catch prefixes the message.
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        'Cargando Informacion de la Compania
                        Dim oConfigInfo As New CLS_ConfiguracionInfo
                        ' The New instance above is replaced by what LoadConfiguracionInterfase
                        ' returns. Only its InterfaseType is read below: in multi-company mode the
                        ' emitter RFC comes from the file, otherwise from the company record.
                        Dim oConfigBal As New CLS_ConfiguracionBAL
                        oConfigInfo = oConfigBal.LoadConfiguracionInterfase

                        'Obteniendo Informacion de la Compania Emisora
                        Dim oCompaniaBal As New CLS_CompaniaBAL
                        ' oCompaniaInfo is read only by the 4.0 layout, where it supplies the
                        ' emitter name when header field 6 is empty.
                        Dim oCompaniaInfo As CLS_CompaniaInfo = oCompaniaBal.GetCompaniaInfo
                        Dim oConfig As New CLS_GeneralConfigBAL
                        Dim oGeneralconfigInfo As New CLS_GeneralConfigInfo

                        ' The general configuration is read only by the 4.0 layout, for
                        ' RegimenFiscal when header field 7 is empty.
                        oGeneralconfigInfo = oConfig.LoadGeneralConfiguracion()

                        ' Declared outside the file loop, so it keeps the last output folder
                        ' assigned by any earlier file of this call; the error handlers pass
                        ' whatever value it holds at that moment to the error mover.
                        Dim OutPutPath As String = ""

                        ' With a three-character extension in the pattern, GetFiles on Windows
                        ' also returns longer extensions that begin with it, such as .digx, which
                        ' is why the extension is compared again inside the loop.
                        Dim FileRead As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")

                        ' Shared by all .dig files of this call; only the Welrolor series lookup
                        ' assigns it, and the Welrolor error report reads it.
                        Dim Serie As String = ""

                        ' The payment branch is the Else of this test, so .dig and .pag files are
                        ' never handled in the same call; .pag files wait until a call finds no
                        ' .dig file at all.
                        If Not FileRead Is Nothing AndAlso FileRead.Length > 0 Then
                            Dim dtSeriesWelrolor As DataTable
                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                ' Filled only in Welrolor mode. In other modes dtSeriesWelrolor stays
                                ' Nothing and is read only inside Welrolor branches.
                                dtSeriesWelrolor = GetSeriesWelrolor()
                            End If
                            ' Each iteration starts its three readers as Nothing, so the catch can
                            ' tell which ones were opened for this file and close only those.
                            For Each FileName As String In FileRead
                                ' Name, without the folder, is what the output paths,
                                ' FacturakFileNameTXT, the error mover, the mail and the .RES file
                                ' receive; FullName is used only to open and move the input.
                                Dim oFile As New FileInfo(FileName)
                                Dim InputFileCFDIHeader As StreamReader = Nothing
                                Dim InputFileCFDIDetall As StreamReader = Nothing
                                Dim InputFileCFDIComplem As StreamReader = Nothing
                                ' Empty until the header path is known; the Welrolor error branch
                                ' reopens whatever path it holds.
                                Dim FileNameEncab As String = String.Empty
                                Try
                                    ' The case-insensitive compare drops names such as x.digx that
                                    ' the wildcard let through; such files are skipped silently,
                                    ' without the error path.
                                    If String.Compare(oFile.Extension, ".dig", True) = 0 Then
                                        ' The .dig file is the header and .cpo holds the line
                                        ' items. Replace swaps the extension text to build the
                                        ' sibling names, so A_1.dig gives A_1.cpo and A_1.com.
                                        Dim FileNameDetail As String = oFile.FullName
                                        Dim FileNameAddit As String = Replace(oFile.FullName, oFile.Extension, ".cpo")
                                        Dim FileNameComplem As String = Replace(oFile.FullName, oFile.Extension, ".com")

                                        ' Recorded before any reader is opened so that the Welrolor
                                        ' error branch can read the header again by name.
                                        FileNameEncab = FileNameDetail
                                        ' Header and .cpo must both exist; a missing .cpo throws
                                        ' "No encontré la tabla de detalle.", caught by this
                                        ' file's own catch, while a missing .com is not an error.
                                        If File.Exists(FileNameDetail) AndAlso File.Exists(FileNameAddit) Then
                                            ' Header and detail are decoded with the encoding
                                            ' chosen by the gSystemConfig.Encoding index through
                                            ' GetEncodingType.
                                            InputFileCFDIHeader = New StreamReader(FileNameDetail, GetEncodingType(gSystemConfig.Encoding))
                                            InputFileCFDIDetall = New StreamReader(FileNameAddit, GetEncodingType(gSystemConfig.Encoding))
                                            If File.Exists(FileNameComplem) Then
                                                ' The complement ignores the configured encoding and
                                                ' always uses Encoding.Default. It is opened only
                                                ' when the file exists, so its reader stays Nothing
                                                ' otherwise and every later use is guarded.
                                                InputFileCFDIComplem = New StreamReader(FileNameComplem, Encoding.Default)
                                            End If
                                            If InputFileCFDIHeader IsNot Nothing Then
                                                ' The whole header file is read at once and split on
                                                ' pipes below, not line by line, so a line break
                                                ' ends up inside whatever field it falls in.
                                                Dim datafile As String = InputFileCFDIHeader.ReadToEnd()

                                                ' contadorEncabez is counted only in Welrolor mode;
                                                ' in other modes it stays 0 and the one-record check
                                                ' never runs.
                                                Dim contadorEncabez As Integer = 0
                                                Dim header_ As String = ""
                                                'Verificando que solo exista un encabezado en el archivo
                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                    'Si es de welrolor
                                                    Dim InputFileCFDIHeaderWelrolor As New StreamReader(FileNameDetail, GetEncodingType(gSystemConfig.Encoding))
                                                    ' A second reader is needed because the first one
                                                    ' has already been drained by ReadToEnd. Each
                                                    ' nonblank line counts, and a line holding exactly
                                                    ' one space is skipped while two spaces or a tab
                                                    ' still count. A header with one record and a
                                                    ' trailing empty line counts 1; two record lines
                                                    ' count 2 and later fail with the one-record
                                                    ' message.
                                                    While Not InputFileCFDIHeaderWelrolor.EndOfStream
                                                        header_ = InputFileCFDIHeaderWelrolor.ReadLine()
                                                        If (Not String.IsNullOrEmpty(header_) And header_ <> " ") Then
                                                            contadorEncabez += 1
                                                        End If
                                                    End While
                                                    If InputFileCFDIHeaderWelrolor IsNot Nothing Then
                                                        InputFileCFDIHeaderWelrolor.Close()
                                                        InputFileCFDIHeaderWelrolor.Dispose()
                                                    End If
                                                End If

                                                ' An empty header file still yields an empty string
                                                ' rather than Nothing. Splitting it gives one field,
                                                ' so the lines(1) test below throws
                                                ' IndexOutOfRangeException and the file takes the
                                                ' error path.
                                                If datafile IsNot Nothing Then
                                                    'Se realiza el Split con el separador de campos de los transactions
                                                    Dim lines As String() = datafile.Split("|")

                                                    ' Starts with defaults; the matching version branch
                                                    ' fills it, and it is handed to Insert only after
                                                    ' the files have been moved.
                                                    Dim Operacion As New CLS_InterfaseGenericOperationInfo

                                                    'Se válida si el archivo utiliza el formato Layoput Estandar (iGeneric)
                                                    'VERSION 3.3
                                                    If lines(1) = "3.3" Then
                                                        ' In multi-company mode the emitter RFC is field 2,
                                                        ' otherwise the company record's RFC. IIf evaluates
                                                        ' both arms, so GetCompanyEmisorRfc runs even when
                                                        ' its result is discarded.
                                                        Operacion.RfcEmisor = CStr(IIf(oConfigInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(lines, 2), GetCompanyEmisorRfc()))
                                                        Operacion.Version = GetStringValue(lines, 1)
                                                        ' Document type and folio number are fields 3 and 4;
                                                        ' field 4 is also what a Welrolor error report sends
                                                        ' as the folio.
                                                        Operacion.TipoComprobante.Descripcion = GetStringValue(lines, 3)
                                                        Operacion.FolioNumber = GetDecimalValue(lines, 4)
                                                        ' In Welrolor mode field 5 is ignored and the series
                                                        ' comes from the series table; other modes take
                                                        ' field 5 as sent.
                                                        If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                            ' More than one nonblank header line throws the
                                                            ' message that the catch maps to code 025.
                                                            If contadorEncabez > 1 Then
                                                                Throw New System.Exception("Error se encontro mas de un registro en el Layout de encabezado.")
                                                            End If

                                                            ' A missing or empty series table leaves the series
                                                            ' blank, and the emitter RFC is then not checked
                                                            ' against ListRFcsInterface.
                                                            If dtSeriesWelrolor IsNot Nothing AndAlso dtSeriesWelrolor.Rows.Count > 0 Then

                                                                ' In Welrolor mode with a non-empty series table, the
                                                                ' caller must pass ListRFcsInterface. FindAll on
                                                                ' Nothing throws, and the file goes to the error
                                                                ' path. An emitter RFC that matches no configured
                                                                ' entry throws and maps to code 028.
                                                                Dim confCom As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(no) no.RfcCompany = Operacion.RfcEmisor)
                                                                If confCom Is Nothing Or confCom.Count = 0 Then
                                                                    Throw New System.Exception("Error en RFC Emisor del Layout.")
                                                                End If

                                                                ' The document kind is the file name up to the first
                                                                ' underscore: 01_ABC.dig gives "01", and a name
                                                                ' without any underscore yields the whole name,
                                                                ' extension included. Emitter RFC and kind are then
                                                                ' matched against the RFC_Emisor and TipoDocumento
                                                                ' columns of the table GetSeriesWelrolor returned.
                                                                Dim fileData As String() = oFile.Name.Split("_")
                                                                Dim kind As String = fileData(0)
                                                                Dim filter As DataRow() = dtSeriesWelrolor.Select($"RFC_Emisor='{Operacion.RfcEmisor}' and TipoDocumento='{kind}'")

                                                                ' Only the first matching row counts, so with
                                                                ' several rows for the same RFC and kind the table
                                                                ' order decides. No match leaves the series blank
                                                                ' and raises no error here.
                                                                If filter.Count > 0 Then
                                                                    Operacion.FolioSerie = filter(0)("Serie").ToString()
                                                                    Serie = filter(0)("Serie").ToString()
                                                                Else
                                                                    Operacion.FolioSerie = ""
                                                                    Serie = ""
                                                                End If
                                                            Else
                                                                Operacion.FolioSerie = ""
                                                                Serie = ""
                                                            End If
                                                        Else
                                                            ' Outside Welrolor mode the series is field 5 as
                                                            ' sent; the output folder below is also named after
                                                            ' field 5.
                                                            Operacion.FolioSerie = GetStringValue(lines, 5)
                                                        End If
                                                        ' Field 7 is not read in this layout. The branch id
                                                        ' is field 6, and payment form, terms, method,
                                                        ' discount reason and currency are fields 8 to 12.
                                                        Operacion.Sucursal.Id = GetDecimalValue(lines, 6)
                                                        Operacion.FormaPago = GetStringValue(lines, 8)
                                                        Operacion.CondicionesPago = GetStringValue(lines, 9)
                                                        Operacion.MetodoPago = GetStringValue(lines, 10)
                                                        Operacion.MotivoDescuento = GetStringValue(lines, 11)
                                                        Operacion.Moneda = GetStringValue(lines, 12)
                                                        If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                            ' Welrolor rule: MXN with an exchange rate of 0 becomes
                                                            ' 1. A foreign currency with 0 throws "Error en el
                                                            ' TipoCambio de la factura.", which the catch maps
                                                            ' to code 033.
                                                            If GetStringValue(lines, 12) = "MXN" Then
                                                                Operacion.Paridad = If(GetDecimalValue(lines, 13) = 0, 1, GetDecimalValue(lines, 13))
                                                            Else
                                                                If GetDecimalValue(lines, 13) = 0 Then
                                                                    Throw New System.Exception("Error en el TipoCambio de la factura.")
                                                                End If
                                                            End If
                                                        Else
                                                            ' Non-Welrolor rule: only the pair MXN and 0 becomes 1,
                                                            ' and everything else is taken as sent. For example,
                                                            ' "MXN|0" gives 1, "MXN|1" gives 1, "USD|0" gives 0,
                                                            ' and "USD|17.5" gives 17.5.
                                                            Operacion.Paridad = If(GetStringValue(lines, 12) = "MXN" And GetDecimalValue(lines, 13) = 0, 1, GetDecimalValue(lines, 13))
                                                        End If
                                                        Operacion.NumeroControl = GetStringValue(lines, 14)
                                                        Operacion.NumeroOrden = GetStringValue(lines, 15)
                                                        Operacion.NumeroRemision = GetStringValue(lines, 16)
                                                        Operacion.TipoRelacionCFDIRelacionado = GetStringValue(lines, 17)
                                                        Operacion.UUIDCFDIRelacionado = GetStringValue(lines, 18)
                                                        ' Receiver data runs from field 19 to 33 and the
                                                        ' delivery block from 34 to 38;
                                                        ' VerificarCamposObligatorios checks several of
                                                        ' these same positions when a Welrolor import fails.
                                                        Operacion.Receptor.ClaveCliente = GetStringValue(lines, 19)
                                                        Operacion.Receptor.Rfc = GetStringValue(lines, 20)
                                                        Operacion.Receptor.NombreComercial = GetStringValue(lines, 21)
                                                        Operacion.Receptor.RazonSocial = GetStringValue(lines, 22)
                                                        Operacion.Receptor.DomicilioFical.Calle = GetStringValue(lines, 23)
                                                        Operacion.Receptor.DomicilioFical.noExterior = GetStringValue(lines, 24)
                                                        Operacion.Receptor.DomicilioFical.noInterior = GetStringValue(lines, 25)
                                                        Operacion.Receptor.DomicilioFical.Referencia = GetStringValue(lines, 26)
                                                        Operacion.Receptor.DomicilioFical.Colonia = GetStringValue(lines, 27)
                                                        Operacion.Receptor.DomicilioFical.Localidad = GetStringValue(lines, 28)
                                                        Operacion.Receptor.DomicilioFical.Municipio = GetStringValue(lines, 29)
                                                        Operacion.Receptor.DomicilioFical.Estado = GetStringValue(lines, 30)
                                                        Operacion.Receptor.DomicilioFical.Pais = GetStringValue(lines, 31)
                                                        Operacion.Receptor.DomicilioFical.CodigoPostal = GetStringValue(lines, 32)
                                                        Operacion.Receptor.Email = GetStringValue(lines, 33)
                                                        Operacion.EntregarA.NombreComercial = GetStringValue(lines, 34)
                                                        Operacion.EntregarA.RazonSocial = GetStringValue(lines, 35)
                                                        Operacion.EntregarA.DomicilioFical.Calle = GetStringValue(lines, 36)
                                                        Operacion.EntregarA.DomicilioFical.Estado = GetStringValue(lines, 37)
                                                        Operacion.EntregarA.DomicilioFical.Pais = GetStringValue(lines, 38)
                                                        ' Foreign-receiver residence and tax id are fields
                                                        ' 39 and 40, and the CFDI use is field 41.
                                                        Operacion.ResidenciaFiscal = GetStringValue(lines, 39)
                                                        Operacion.NumRegIdTrib = GetStringValue(lines, 40)
                                                        Operacion.UsoCFDI = GetStringValue(lines, 41)
                                                        ' Amounts and taxes are taken as sent; nothing here
                                                        ' recomputes Subtotal, the tax totals or
                                                        ' TotalImporte from the detail lines.
                                                        Operacion.Subtotal = GetDecimalValue(lines, 42)
                                                        Operacion.DescuentoPorciento = GetDecimalValue(lines, 43)
                                                        Operacion.DescuentoImporte = GetDecimalValue(lines, 44)
                                                        Operacion.IepsPorciento = GetDecimalValue(lines, 45)
                                                        Operacion.IepsImporte = GetDecimalValue(lines, 46)
                                                        Operacion.ISHPorciento = GetDecimalValue(lines, 47)
                                                        Operacion.ISHImporte = GetDecimalValue(lines, 48)
                                                        Operacion.IvaRetenido = GetDecimalValue(lines, 49)
                                                        Operacion.IsrRetenido = GetDecimalValue(lines, 50)
                                                        Operacion.TasaIva = GetDecimalValue(lines, 51)
                                                        Operacion.TotalIva = GetDecimalValue(lines, 52)
                                                        Operacion.TotalImporte = GetDecimalValue(lines, 53)
                                                        Operacion.Estatus = GetStringValue(lines, 54)
                                                        Operacion.Observaciones1 = GetStringValue(lines, 55)
                                                        Operacion.Observaciones2 = GetStringValue(lines, 56)
                                                        Operacion.Observaciones3 = GetStringValue(lines, 57)
                                                        Operacion.Observaciones4 = GetStringValue(lines, 58)
                                                        Operacion.Observaciones5 = GetStringValue(lines, 59)
                                                        Operacion.Observaciones6 = GetStringValue(lines, 60)
                                                        Operacion.Observaciones7 = GetStringValue(lines, 61)
                                                        Operacion.Observaciones8 = GetStringValue(lines, 62)
                                                        Operacion.Observaciones9 = GetStringValue(lines, 63)
                                                        Operacion.Observaciones10 = GetStringValue(lines, 64)
                                                        Operacion.ExtraNumerico1 = GetDecimalValue(lines, 65)
                                                        Operacion.ExtraNumerico2 = GetDecimalValue(lines, 66)
                                                        Operacion.ExtraNumerico3 = GetDecimalValue(lines, 67)
                                                        Operacion.ExtraNumerico4 = GetDecimalValue(lines, 68)
                                                        Operacion.ExtraNumerico5 = GetDecimalValue(lines, 69)
                                                        Operacion.ExtraNumerico6 = GetDecimalValue(lines, 70)
                                                        Operacion.ExtraNumerico7 = GetDecimalValue(lines, 71)
                                                        Operacion.ExtraNumerico8 = GetDecimalValue(lines, 72)
                                                        Operacion.ExtraNumerico9 = GetDecimalValue(lines, 73)
                                                        Operacion.ExtraNumerico10 = GetDecimalValue(lines, 74)
                                                        ' Only the exact value 1 makes the document
                                                        ' editable; 0, 2 or an empty field give False.
                                                        Operacion.esEditable = CBool(IIf(GetDecimalValue(lines, 75) = 1, True, False))
                                                        Operacion.NumCtaPago = GetStringValue(lines, 76)
                                                        ' Fields 77 to 80 describe the original invoice this
                                                        ' one refers to; the date in field 80 has its own
                                                        ' rules below.
                                                        Operacion.SerieFolioFiscalOriginal = GetStringValue(lines, 77)
                                                        Operacion.FolioFiscalOriginal = GetStringValue(lines, 78)
                                                        Operacion.MontoFolioFiscalOriginal = GetDecimalValue(lines, 79)
                                                        ' An empty or "0" original date is stored as the
                                                        ' literal "01/01/01" instead of being parsed.
                                                        If GetStringValue(lines, 80) = "" OrElse GetStringValue(lines, 80) = "0" Then

                                                            Operacion.FechaFolioFiscalOriginal = "01/01/01"
                                                        Else
                                                            ' With this license serial the date is parsed with
                                                            ' CDate, which follows the current culture, and must
                                                            ' be later than 72 hours before now. A date 10 hours
                                                            ' old, or a future one, is kept as the raw text; one
                                                            ' 80 hours old throws. Any other serial parses the
                                                            ' field with CLS_DateTime.ParseExact and has no age
                                                            ' limit.
                                                            If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then

                                                                If Now.AddHours(-72) < CDate(GetStringValue(lines, 80)) Then
                                                                    Operacion.FechaFolioFiscalOriginal = GetStringValue(lines, 80)
                                                                Else
                                                                    Throw New Exception("La factura no se puede timbrar porque han pasado más de 72 horas después de su emisión.")
                                                                End If

                                                            Else
                                                                Operacion.FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(lines, 80))
                                                            End If
                                                        End If

                                                        ' FacturakFileNameTXT keeps the bare file name,
                                                        ' which stays valid after the file is moved to the
                                                        ' output folder.
                                                        Operacion.MontoCFDisRelacionados = GetStringValue(lines, 81)
                                                        Operacion.FacturakFileNameTXT = oFile.Name


                                                        'CASO ESPECIAL HOTEL
                                                        If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                            'Cambiar ISH por TUA
                                                            Operacion.ISHPorciento = Operacion.ExtraNumerico1
                                                            ' This runs after the extra numbers are parsed, so
                                                            ' under the HOTEL prefix the rate and amount from
                                                            ' fields 47 and 48 are overwritten by fields 65 and
                                                            ' 66.
                                                            Operacion.ISHImporte = Operacion.ExtraNumerico2
                                                        End If

                                                        'CASO ESPECIAL PARA UN EMISOR Y UN RECEPTOR ESPECIFICOS
                                                        'Obs 1 Numero de Reserva
                                                        'Obs 2 FhaEntrada
                                                        'Obs 3 Horas de Estancia
                                                        'Obs 4 FhaSalida
                                                        'Obs 5 Numero de Habitacion
                                                        If Operacion.RfcEmisor = "EMI0101019Z1" AndAlso Operacion.Receptor.Rfc = "REC0202029Z2" Then
                                                            ' For this one emitter and receiver pair,
                                                            ' Observaciones2 and Observaciones4 are rewritten
                                                            ' from a six-character day-month-year text into
                                                            ' "20yy-mm-dd". "AABBCC" becomes "20CC-BB-AA". A
                                                            ' value shorter than six characters makes Substring
                                                            ' throw, and the file fails.
                                                            Operacion.Observaciones2 = String.Format("20{0}-{1}-{2}", Operacion.Observaciones2.Substring(4, 2), Operacion.Observaciones2.Substring(2, 2), Operacion.Observaciones2.Substring(0, 2))
                                                            Operacion.Observaciones4 = String.Format("20{0}-{1}-{2}", Operacion.Observaciones4.Substring(4, 2), Operacion.Observaciones4.Substring(2, 2), Operacion.Observaciones4.Substring(0, 2))
                                                        End If

                                                        ' The configured message is appended after a space,
                                                        ' so when field 57 is empty the result starts with a
                                                        ' space.
                                                        If Not String.IsNullOrEmpty(gSystemConfig.MessageToClient) Then
                                                            'Agregando mensaje para el cliente
                                                            Operacion.Observaciones3 &= " " & gSystemConfig.MessageToClient
                                                        End If

                                                        ' Client id and local taxes are optional trailing
                                                        ' fields. A header with 84 pieces sets IDCliente
                                                        ' from field 83, and one with 85 or more also sets
                                                        ' ImpuestosLocales from field 84. CInt rounds halves
                                                        ' to even, so 2.5 becomes 2.
                                                        If lines.Length > 83 Then
                                                            Operacion.IDCliente = CInt(GetDecimalValue(lines, 83))
                                                            If lines.Length > 84 Then
                                                                Operacion.ImpuestosLocales = GetStringValue(lines, 84)
                                                            End If
                                                        End If

                                                        'Se comienza a leer el archivo de detalle
                                                        'Condición que valida el final del archivo .CPO
                                                        While Not InputFileCFDIDetall.EndOfStream
                                                            ' The .cpo file is read one line at a time; datafile
                                                            ' is reused only as the line buffer, because the
                                                            ' header has already been split into lines.
                                                            datafile = InputFileCFDIDetall.ReadLine()
                                                            Dim dataf As String() = Split(datafile, "|")
                                                            If dataf IsNot Nothing Then
                                                                ' A detail line counts only when it is not blank and
                                                                ' its very first character is a pipe. A line with a
                                                                ' space before the pipe, or any other text, is
                                                                ' skipped without error. Field 1 of each detail line
                                                                ' is never read.
                                                                If datafile.Trim <> String.Empty AndAlso datafile.Substring(0, 1) = "|" Then
                                                                    Dim dataDetalle As New CLS_OperacionDetalleInfo
                                                                    With dataDetalle
                                                                        .ClaveProdServ = GetStringValue(dataf, 2)
                                                                        ' Fields 2 to 4 are the product key, quantity and
                                                                        ' unit key; field 5 is the unit name.
                                                                        .Cantidad = GetDecimalValue(dataf, 3)
                                                                        .ClaveUnidad = GetStringValue(dataf, 4)
                                                                        ' A numeric unit name is replaced by "NO APLICA":
                                                                        ' "PZA" stays, "12" becomes "NO APLICA". IIf
                                                                        ' evaluates both arms, so the field is read twice.
                                                                        .Unidades = CStr(IIf(IsNumeric(GetStringValue(dataf, 5)), "NO APLICA", GetStringValue(dataf, 5)))
                                                                        .Identificacion = GetStringValue(dataf, 6)
                                                                        .Codigo = GetStringValue(dataf, 7)
                                                                        .Descripcion = GetStringValue(dataf, 8)
                                                                        .ValorUnitario = GetDecimalValue(dataf, 9)
                                                                        .DescuentoPorciento = GetDecimalValue(dataf, 10)
                                                                        .DescuentoImporte = GetDecimalValue(dataf, 11)
                                                                        .IvaPorciento = GetDecimalValue(dataf, 12)
                                                                        .IvaImporte = GetDecimalValue(dataf, 13)
                                                                        .IepsPorcentaje = GetDecimalValue(dataf, 14)
                                                                        .IepsImporte = GetDecimalValue(dataf, 15)
                                                                        .Importe = GetDecimalValue(dataf, 16)
                                                                        .IVARetPorcentaje = GetDecimalValue(dataf, 17)
                                                                        .IVARetImporte = GetDecimalValue(dataf, 18)
                                                                        .ISRRetPorcentaje = GetDecimalValue(dataf, 19)
                                                                        .ISRRetImporte = GetDecimalValue(dataf, 20)
                                                                        ' A customs field holding "0" is blanked, so "0" and
                                                                        ' an empty field end up the same; the same rule
                                                                        ' applies to the date and customs office that
                                                                        ' follow.
                                                                        .Pedimento = CStr(IIf(String.Compare(GetStringValue(dataf, 21), "0", True) = 0, "", GetStringValue(dataf, 21)))
                                                                        .FhaPedimento = CStr(IIf(String.Compare(GetStringValue(dataf, 22), "0", True) = 0, "", GetStringValue(dataf, 22)))
                                                                        .AduanaPedimento = CStr(IIf(String.Compare(GetStringValue(dataf, 23), "0", True) = 0, "", GetStringValue(dataf, 23)))
                                                                        .Observaciones = GetStringValue(dataf, 24)
                                                                        .Observaciones2 = GetStringValue(dataf, 25)
                                                                        .Observaciones3 = GetStringValue(dataf, 26)
                                                                        .Observaciones4 = GetStringValue(dataf, 27)
                                                                        .Observaciones5 = GetStringValue(dataf, 28)
                                                                        .Observaciones6 = GetStringValue(dataf, 29)
                                                                        .Observaciones7 = GetStringValue(dataf, 30)
                                                                        .Observaciones8 = GetStringValue(dataf, 31)
                                                                        .Observaciones9 = GetStringValue(dataf, 32)
                                                                        .Observaciones10 = GetStringValue(dataf, 33)
                                                                        .ExtraNumerico1 = GetDecimalValue(dataf, 34)
                                                                        .ExtraNumerico2 = GetDecimalValue(dataf, 35)
                                                                        .ExtraNumerico3 = GetDecimalValue(dataf, 36)
                                                                        .ExtraNumerico4 = GetDecimalValue(dataf, 37)
                                                                        .ExtraNumerico5 = GetDecimalValue(dataf, 38)
                                                                        .ExtraNumerico6 = GetDecimalValue(dataf, 39)
                                                                        .ExtraNumerico7 = GetDecimalValue(dataf, 40)
                                                                        .ExtraNumerico8 = GetDecimalValue(dataf, 41)
                                                                        .ExtraNumerico9 = GetDecimalValue(dataf, 42)
                                                                        .ExtraNumerico10 = GetDecimalValue(dataf, 43)
                                                                        ' Both exclusion flags are True only for exactly 1.
                                                                        .ExcluirDelCFD = CBool(IIf(GetDecimalValue(dataf, 44) = 1, True, False))
                                                                        .ExcluirDeImpresion = CBool(IIf(GetDecimalValue(dataf, 45) = 1, True, False))
                                                                        ' CuentaPredial is optional and is read only when
                                                                        ' field 46 is present, so detail lines without that
                                                                        ' column still load.
                                                                        If (dataf.Length > 46) Then
                                                                            .CuentaPredial = GetStringValue(dataf, 46)
                                                                        End If
                                                                    End With

                                                                    'Se agrega el detalle
                                                                    Operacion.Detalle.Add(dataDetalle)
                                                                End If
                                                            End If
                                                        End While

                                                    ElseIf Not String.IsNullOrEmpty(lines(1)) AndAlso lines(1) <> "4.0" Then
                                                        'Solo por compatibilidad con el layout anterior
                                                        With Operacion
                                                            ' In the older layout every field sits one place
                                                            ' lower than in 3.3. The emitter always comes from
                                                            ' the company record, the series is field 3 as sent,
                                                            ' and the exchange rate in field 11 is taken raw,
                                                            ' with no MXN or Welrolor rule.
                                                            .RfcEmisor = GetCompanyEmisorRfc()
                                                            .TipoComprobante.Descripcion = GetStringValue(lines, 1)
                                                            .FolioNumber = GetDecimalValue(lines, 2)
                                                            .FolioSerie = GetStringValue(lines, 3)
                                                            .Sucursal.Id = GetDecimalValue(lines, 4)
                                                            .FormaPago = GetStringValue(lines, 6)
                                                            .CondicionesPago = GetStringValue(lines, 7)
                                                            .MetodoPago = GetStringValue(lines, 8)
                                                            .MotivoDescuento = GetStringValue(lines, 9)
                                                            .Moneda = GetStringValue(lines, 10)
                                                            .Paridad = GetDecimalValue(lines, 11)
                                                            .NumeroControl = GetStringValue(lines, 12)
                                                            .NumeroOrden = GetStringValue(lines, 13)
                                                            .NumeroRemision = GetStringValue(lines, 14)
                                                            .Receptor.ClaveCliente = GetStringValue(lines, 15)
                                                            .Receptor.Rfc = GetStringValue(lines, 16)
                                                            .Receptor.NombreComercial = GetStringValue(lines, 17)
                                                            .Receptor.RazonSocial = GetStringValue(lines, 18)
                                                            .Receptor.DomicilioFical.Calle = GetStringValue(lines, 19)
                                                            .Receptor.DomicilioFical.noExterior = GetStringValue(lines, 20)
                                                            .Receptor.DomicilioFical.noInterior = GetStringValue(lines, 21)
                                                            .Receptor.DomicilioFical.Referencia = GetStringValue(lines, 22)
                                                            .Receptor.DomicilioFical.Colonia = GetStringValue(lines, 23)
                                                            .Receptor.DomicilioFical.Localidad = GetStringValue(lines, 24)
                                                            .Receptor.DomicilioFical.Municipio = GetStringValue(lines, 25)
                                                            .Receptor.DomicilioFical.Estado = GetStringValue(lines, 26)
                                                            .Receptor.DomicilioFical.Pais = GetStringValue(lines, 27)
                                                            .Receptor.DomicilioFical.CodigoPostal = GetStringValue(lines, 28)
                                                            .Receptor.Email = GetStringValue(lines, 29)
                                                            .EntregarA.NombreComercial = GetStringValue(lines, 30)
                                                            .EntregarA.RazonSocial = GetStringValue(lines, 31)
                                                            .EntregarA.DomicilioFical.Calle = GetStringValue(lines, 32)
                                                            .EntregarA.DomicilioFical.Estado = GetStringValue(lines, 33)
                                                            .Subtotal = GetDecimalValue(lines, 34)
                                                            .DescuentoPorciento = GetDecimalValue(lines, 35)
                                                            .DescuentoImporte = GetDecimalValue(lines, 36)
                                                            .IvaRetenido = GetDecimalValue(lines, 37)
                                                            .IsrRetenido = GetDecimalValue(lines, 38)
                                                            .TasaIva = GetDecimalValue(lines, 39)
                                                            .TotalIva = GetDecimalValue(lines, 40)
                                                            ' ISH starts at 0 because older files may end before
                                                            ' its columns; the optional fields 56 and 57
                                                            ' overwrite it only when present.
                                                            .ISHPorciento = 0
                                                            .ISHImporte = 0
                                                            .TotalImporte = GetDecimalValue(lines, 41)
                                                            .Estatus = GetStringValue(lines, 42)
                                                            .Observaciones1 = GetStringValue(lines, 43)
                                                            .Observaciones2 = GetStringValue(lines, 44)
                                                            .Observaciones3 = GetStringValue(lines, 45)
                                                            .Observaciones4 = GetStringValue(lines, 46)
                                                            .Observaciones5 = GetStringValue(lines, 47)
                                                            .ExtraNumerico1 = GetDecimalValue(lines, 48)
                                                            .ExtraNumerico2 = GetDecimalValue(lines, 49)
                                                            .ExtraNumerico3 = GetDecimalValue(lines, 50)
                                                            .ExtraNumerico4 = GetDecimalValue(lines, 51)
                                                            .ExtraNumerico5 = GetDecimalValue(lines, 52)
                                                            ' Each later column is read only when the header is
                                                            ' long enough, so a shorter header still loads with
                                                            ' defaults. With 58 pieces, esEditable, IEPS and ISH
                                                            ' are set but NumCtaPago and everything after it are
                                                            ' not.
                                                            If lines.Length > 53 Then
                                                                .esEditable = CBool(IIf(GetDecimalValue(lines, 53) = 1, True, False))
                                                            End If
                                                            If lines.Length > 54 Then
                                                                .IepsPorciento = GetDecimalValue(lines, 54)
                                                            End If
                                                            If lines.Length > 55 Then
                                                                .IepsImporte = GetDecimalValue(lines, 55)
                                                            End If
                                                            If lines.Length > 56 Then
                                                                .ISHPorciento = GetDecimalValue(lines, 56)
                                                            End If
                                                            If lines.Length > 57 Then
                                                                .ISHImporte = GetDecimalValue(lines, 57)
                                                            End If
                                                            ' FacturakFileNameTXT is set unconditionally,
                                                            ' whatever the header length.
                                                            .FacturakFileNameTXT = oFile.Name
                                                            If lines.Length > 58 Then
                                                                .NumCtaPago = GetStringValue(lines, 58)
                                                            End If
                                                            If lines.Length > 59 Then
                                                                .SerieFolioFiscalOriginal = GetStringValue(lines, 59)
                                                            End If
                                                            If lines.Length > 60 Then
                                                                .FolioFiscalOriginal = GetStringValue(lines, 60)
                                                            End If
                                                            If lines.Length > 61 Then
                                                                .MontoFolioFiscalOriginal = GetDecimalValue(lines, 61)
                                                            End If
                                                            ' The original date is parsed only when present and
                                                            ' non-empty; unlike the 3.3 and 4.0 layouts there is
                                                            ' no "01/01/01" substitute and no 72-hour check.
                                                            If lines.Length > 62 AndAlso Not String.IsNullOrEmpty(GetStringValue(lines, 62)) Then
                                                                .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(lines, 62))
                                                            End If
                                                            If lines.Length > 63 Then
                                                                .Observaciones6 = GetStringValue(lines, 63)
                                                            End If
                                                            If lines.Length > 64 Then
                                                                .Observaciones7 = GetStringValue(lines, 64)
                                                            End If
                                                            If lines.Length > 65 Then
                                                                .Observaciones8 = GetStringValue(lines, 65)
                                                            End If
                                                            If lines.Length > 66 Then
                                                                .Observaciones9 = GetStringValue(lines, 66)
                                                            End If
                                                            If lines.Length > 67 Then
                                                                .Observaciones10 = GetStringValue(lines, 67)
                                                            End If
                                                            If lines.Length > 68 Then
                                                                .ExtraNumerico6 = GetDecimalValue(lines, 68)
                                                            End If
                                                            If lines.Length > 69 Then
                                                                .ExtraNumerico7 = GetDecimalValue(lines, 69)
                                                            End If
                                                            If lines.Length > 70 Then
                                                                .ExtraNumerico8 = GetDecimalValue(lines, 70)
                                                            End If
                                                            If lines.Length > 71 Then
                                                                .ExtraNumerico9 = GetDecimalValue(lines, 71)
                                                            End If
                                                            If lines.Length > 72 Then
                                                                .ExtraNumerico10 = GetDecimalValue(lines, 72)
                                                            End If
                                                            If lines.Length > 73 Then
                                                                ' PDFFile comes from field 73, the last optional
                                                                ' column of this layout.
                                                                .PDFFile = GetDecimalValue(lines, 73)
                                                            End If

                                                            'CASO ESPECIAL HOTEL
                                                            If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                'Cambiar ISH por TUA
                                                                .ISHPorciento = .ExtraNumerico1
                                                                ' Same HOTEL swap as in 3.3; it runs after the
                                                                ' optional ISH columns, so under that prefix the
                                                                ' first two extra numbers decide the ISH values.
                                                                .ISHImporte = .ExtraNumerico2
                                                            End If
                                                        End With
                                                        'Detalle
                                                        While Not InputFileCFDIDetall.EndOfStream
                                                            ' The older detail layout has no product or unit
                                                            ' keys: quantity is field 2, the unit name field 3,
                                                            ' and every column past 13 is optional.
                                                            datafile = InputFileCFDIDetall.ReadLine()
                                                            Dim dataf As String() = Split(datafile, "|")
                                                            If dataf IsNot Nothing Then
                                                                If datafile.Trim <> String.Empty AndAlso datafile.Substring(0, 1) = "|" Then
                                                                    Dim dataDetalle As New CLS_OperacionDetalleInfo
                                                                    With dataDetalle
                                                                        .Cantidad = GetDecimalValue(dataf, 2)
                                                                        .Unidades = CStr(IIf(IsNumeric(GetStringValue(dataf, 3)), "NO APLICA", GetStringValue(dataf, 3)))
                                                                        .Identificacion = GetStringValue(dataf, 4)
                                                                        .Codigo = GetStringValue(dataf, 5)
                                                                        .Descripcion = GetStringValue(dataf, 6)
                                                                        .ValorUnitario = GetDecimalValue(dataf, 7)
                                                                        .DescuentoPorciento = GetDecimalValue(dataf, 8)
                                                                        .DescuentoImporte = GetDecimalValue(dataf, 9)
                                                                        .IvaPorciento = GetDecimalValue(dataf, 10)
                                                                        .IvaImporte = GetDecimalValue(dataf, 11)
                                                                        .Importe = GetDecimalValue(dataf, 12)
                                                                        .Observaciones = GetStringValue(dataf, 13)
                                                                        ' Customs fields here are taken as sent; unlike the
                                                                        ' other detail layouts, "0" is not blanked.
                                                                        If dataf.Length > 14 Then .Pedimento = GetStringValue(dataf, 14)
                                                                        If dataf.Length > 15 Then .FhaPedimento = GetStringValue(dataf, 15)
                                                                        If dataf.Length > 16 Then .AduanaPedimento = GetStringValue(dataf, 16)
                                                                        If dataf.Length > 17 Then .IepsPorcentaje = GetDecimalValue(dataf, 17)
                                                                        If dataf.Length > 18 Then .IepsImporte = GetDecimalValue(dataf, 18)
                                                                        If dataf.Length > 19 Then .Observaciones2 = GetStringValue(dataf, 19)
                                                                        If dataf.Length > 20 Then .Observaciones3 = GetStringValue(dataf, 20)
                                                                        If dataf.Length > 21 Then .Observaciones4 = GetStringValue(dataf, 21)
                                                                        If dataf.Length > 22 Then .Observaciones5 = GetStringValue(dataf, 22)
                                                                        If dataf.Length > 23 Then .ExtraNumerico1 = GetDecimalValue(dataf, 23)
                                                                        If dataf.Length > 24 Then .ExtraNumerico2 = GetDecimalValue(dataf, 24)
                                                                        If dataf.Length > 25 Then .ExtraNumerico3 = GetDecimalValue(dataf, 25)
                                                                        If dataf.Length > 26 Then .ExtraNumerico4 = GetDecimalValue(dataf, 26)
                                                                        If dataf.Length > 27 Then .ExtraNumerico5 = GetDecimalValue(dataf, 27)
                                                                        ' The exclusion flags receive the raw number here,
                                                                        ' without the comparison with 1 that the other
                                                                        ' layouts make.
                                                                        If dataf.Length > 28 Then .ExcluirDelCFD = GetDecimalValue(dataf, 28)
                                                                        If dataf.Length > 29 Then .ExcluirDeImpresion = GetDecimalValue(dataf, 29)
                                                                        If dataf.Length > 30 Then .Observaciones6 = GetStringValue(dataf, 30)
                                                                        If dataf.Length > 31 Then .Observaciones7 = GetStringValue(dataf, 31)
                                                                        If dataf.Length > 32 Then .Observaciones8 = GetStringValue(dataf, 32)
                                                                        If dataf.Length > 33 Then .Observaciones9 = GetStringValue(dataf, 33)
                                                                        If dataf.Length > 34 Then .Observaciones10 = GetStringValue(dataf, 34)
                                                                        If dataf.Length > 35 Then .ExtraNumerico6 = GetDecimalValue(dataf, 35)
                                                                        If dataf.Length > 36 Then .ExtraNumerico7 = GetDecimalValue(dataf, 36)
                                                                        If dataf.Length > 37 Then .ExtraNumerico8 = GetDecimalValue(dataf, 37)
                                                                        If dataf.Length > 38 Then .ExtraNumerico9 = GetDecimalValue(dataf, 38)
                                                                        If dataf.Length > 39 Then .ExtraNumerico10 = GetDecimalValue(dataf, 39)
                                                                    End With

                                                                    'Se agrega el detalle
                                                                    Operacion.Detalle.Add(dataDetalle)
                                                                End If
                                                            End If
                                                        End While
                                                    ElseIf lines(1) = "4.0" Then
                                                        'VERSION 4.0
                                                        'Aqui duplicamos la informacion ya que agregamos al layout dos campos, uno al encabezado y otro al detalle, 
                                                        'que se requieren para realizar una propuesta OfertaSAT
                                                        'Válida que el Layout este completo 4.0, 87 campos
                                                        If lines.Length < 88 Then
                                                            ' This message has no Welrolor code of its own. The
                                                            ' Welrolor error branch reports 005 when the file
                                                            ' splits into fewer than 83 pieces and otherwise
                                                            ' runs the required-field check.
                                                            Throw New System.Exception("No se tiene la cantidad de datos necesarios separados por |")
                                                        End If
                                                        With Operacion
                                                            ' In the 4.0 layout, fields 2 to 4 are periodicity,
                                                            ' months and year, 5 is the emitter RFC, and 6 and 7
                                                            ' are the emitter name and tax regime, so the rest
                                                            ' sits six places further right than in 3.3.
                                                            .Version = GetStringValue(lines, 1, True)

                                                            ' If, unlike IIf, evaluates only the chosen side, so
                                                            ' the company RFC is fetched only outside
                                                            ' multi-company mode.
                                                            .RfcEmisor = CStr(If(oConfigInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(lines, 5, True), GetCompanyEmisorRfc()))
                                                            ' When field 25 holds this literal RFC, the
                                                            ' periodicity fields are read with the extra True
                                                            ' argument. Otherwise they are read without it, and
                                                            ' an empty year becomes Nothing rather than an empty
                                                            ' string.
                                                            If GetStringValue(lines, 25) = "XAXX010101000" Then
                                                                .Periodicidad = GetStringValue(lines, 2, True)
                                                                .Meses = GetStringValue(lines, 3, True)
                                                                .Anio = GetStringValue(lines, 4, True)
                                                            Else
                                                                .Periodicidad = GetStringValue(lines, 2)
                                                                .Meses = GetStringValue(lines, 3)
                                                                .Anio = If(String.IsNullOrEmpty(GetStringValue(lines, 4)), Nothing, GetStringValue(lines, 4))
                                                            End If
                                                            ' An empty field 6 falls back to the company name
                                                            ' loaded at the start, and an empty field 7 falls
                                                            ' back to the regime from the general configuration.
                                                            .RazonSocial = If(String.IsNullOrEmpty(GetStringValue(lines, 6)), oCompaniaInfo.RazonSocial, GetStringValue(lines, 6, True))

                                                            .RegimenFiscal = If(String.IsNullOrEmpty(GetStringValue(lines, 7)), oGeneralconfigInfo.RegimenFiscal, GetStringValue(lines, 7, True))

                                                            .FacAtrAdquirente = GetStringValue(lines, 8)
                                                            .TipoComprobante.Descripcion = GetStringValue(lines, 9, True)
                                                            .FolioNumber = GetDecimalValue(lines, 10)
                                                            ' Same Welrolor series and RFC rules as in the 3.3
                                                            ' branch, applied to the emitter read above.
                                                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                If contadorEncabez > 1 Then
                                                                    Throw New System.Exception("Error se encontro mas de un registro en el Layout de encabezado.")
                                                                End If

                                                                If dtSeriesWelrolor IsNot Nothing AndAlso dtSeriesWelrolor.Rows.Count > 0 Then

                                                                    Dim confCom As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(no) no.RfcCompany = .RfcEmisor)
                                                                    If confCom Is Nothing Or confCom.Count = 0 Then
                                                                        Throw New System.Exception("Error en RFC Emisor del Layout.")
                                                                    End If

                                                                    Dim fileData As String() = oFile.Name.Split("_")
                                                                    Dim kind As String = fileData(0)
                                                                    Dim filter As DataRow() = dtSeriesWelrolor.Select($"RFC_Emisor='{.RfcEmisor}' and TipoDocumento='{kind}'")

                                                                    If filter.Count > 0 Then
                                                                        .FolioSerie = filter(0)("Serie").ToString()
                                                                        Serie = filter(0)("Serie").ToString()
                                                                    Else
                                                                        .FolioSerie = ""
                                                                        Serie = ""
                                                                    End If
                                                                Else
                                                                    .FolioSerie = ""
                                                                    Serie = ""
                                                                End If
                                                            Else
                                                                ' Outside Welrolor mode the series is field 11, the
                                                                ' same field the output folder is named after.
                                                                .FolioSerie = GetStringValue(lines, 11, True)
                                                            End If
                                                            ' Field 13 is not read; payment form, terms, method,
                                                            ' discount reason and currency are fields 14 to 18.
                                                            .Sucursal.Id = GetDecimalValue(lines, 12)
                                                            .FormaPago = GetStringValue(lines, 14)
                                                            .CondicionesPago = GetStringValue(lines, 15)
                                                            .MetodoPago = GetStringValue(lines, 16)
                                                            .MotivoDescuento = GetStringValue(lines, 17)
                                                            .Moneda = GetStringValue(lines, 18, True)
                                                            ' The exchange-rate rules of the 3.3 header apply
                                                            ' here to currency field 18 and rate field 19, with
                                                            ' the same 033 mapping for a foreign currency sent
                                                            ' with 0 in Welrolor mode.
                                                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                If GetStringValue(lines, 18) = "MXN" Then
                                                                    .Paridad = If(GetDecimalValue(lines, 19) = 0, 1, GetDecimalValue(lines, 19))
                                                                Else
                                                                    If GetDecimalValue(lines, 19) = 0 Then
                                                                        Throw New System.Exception("Error en el TipoCambio de la factura.")
                                                                    End If
                                                                End If
                                                            Else
                                                                .Paridad = If(GetStringValue(lines, 18) = "MXN" And GetDecimalValue(lines, 19) = 0, 1, GetDecimalValue(lines, 19))
                                                            End If
                                                            .NumeroControl = GetStringValue(lines, 20, True)
                                                            .NumeroOrden = GetStringValue(lines, 21)
                                                            .NumeroRemision = GetStringValue(lines, 22)
                                                            .TipoRelacionCFDIRelacionado = GetStringValue(lines, 23)
                                                            .UUIDCFDIRelacionado = GetStringValue(lines, 24)
                                                            .Receptor.ClaveCliente = GetStringValue(lines, 25)
                                                            .Receptor.Rfc = GetStringValue(lines, 26, True)
                                                            .Receptor.NombreComercial = GetStringValue(lines, 27)
                                                            .Receptor.RazonSocial = GetStringValue(lines, 28)
                                                            ' The receiver tax regime from field 29 is stored on
                                                            ' both the operation and the receiver; field 46
                                                            ' likewise fills both residence properties.
                                                            .RegimenFiscalReceptor = GetStringValue(lines, 29)
                                                            .Receptor.RegimenFiscalReceptor = GetStringValue(lines, 29)
                                                            .Receptor.DomicilioFical.Calle = GetStringValue(lines, 30)
                                                            .Receptor.DomicilioFical.noExterior = GetStringValue(lines, 31)
                                                            .Receptor.DomicilioFical.noInterior = GetStringValue(lines, 32)
                                                            .Receptor.DomicilioFical.Referencia = GetStringValue(lines, 33)
                                                            .Receptor.DomicilioFical.Colonia = GetStringValue(lines, 34)
                                                            .Receptor.DomicilioFical.Localidad = GetStringValue(lines, 35)
                                                            .Receptor.DomicilioFical.Municipio = GetStringValue(lines, 36)
                                                            .Receptor.DomicilioFical.Estado = GetStringValue(lines, 37)
                                                            .Receptor.DomicilioFical.Pais = GetStringValue(lines, 38)
                                                            .Receptor.DomicilioFical.CodigoPostal = GetStringValue(lines, 39, True)
                                                            .Receptor.Email = GetStringValue(lines, 40)
                                                            .Receptor.ResidenciaFiscal = GetStringValue(lines, 46)
                                                            .EntregarA.NombreComercial = GetStringValue(lines, 41)
                                                            .EntregarA.RazonSocial = GetStringValue(lines, 42)
                                                            .EntregarA.DomicilioFical.Calle = GetStringValue(lines, 43)
                                                            .EntregarA.DomicilioFical.Estado = GetStringValue(lines, 44)
                                                            .EntregarA.DomicilioFical.Pais = GetStringValue(lines, 45)
                                                            .ResidenciaFiscal = GetStringValue(lines, 46)
                                                            .NumRegIdTrib = GetStringValue(lines, 47)
                                                            .UsoCFDI = GetStringValue(lines, 48, True)
                                                            .Subtotal = GetDecimalValue(lines, 49, True)
                                                            .DescuentoPorciento = GetDecimalValue(lines, 50)
                                                            .DescuentoImporte = GetDecimalValue(lines, 51)
                                                            .IepsPorciento = GetDecimalValue(lines, 52)
                                                            .IepsImporte = GetDecimalValue(lines, 53)
                                                            .IvaRetenido = GetDecimalValue(lines, 54)
                                                            .IsrRetenido = GetDecimalValue(lines, 55)
                                                            .ISHPorciento = GetDecimalValue(lines, 56)
                                                            .ISHImporte = GetDecimalValue(lines, 57)
                                                            .TasaIva = GetDecimalValue(lines, 58)
                                                            .TotalIva = GetDecimalValue(lines, 59)
                                                            .TotalImporte = GetDecimalValue(lines, 60, True)
                                                            .Estatus = GetStringValue(lines, 61)
                                                            ' Cancellation reason and substitute folio, fields
                                                            ' 62 and 63, do not exist in the 3.3 layout.
                                                            .MotivoCancelacion = GetStringValue(lines, 62)
                                                            .FolioSustitucion = GetStringValue(lines, 63)
                                                            .Observaciones1 = GetStringValue(lines, 64)
                                                            .Observaciones2 = GetStringValue(lines, 65)
                                                            .Observaciones3 = GetStringValue(lines, 66)
                                                            .Observaciones4 = GetStringValue(lines, 67)
                                                            .Observaciones5 = GetStringValue(lines, 68)
                                                            .Observaciones6 = GetStringValue(lines, 69)
                                                            .Observaciones7 = GetStringValue(lines, 70)
                                                            .Observaciones8 = GetStringValue(lines, 71)
                                                            .Observaciones9 = GetStringValue(lines, 72)
                                                            .Observaciones10 = GetStringValue(lines, 73)
                                                            .ExtraNumerico1 = GetDecimalValue(lines, 74)
                                                            .ExtraNumerico2 = GetDecimalValue(lines, 75)
                                                            .ExtraNumerico3 = GetDecimalValue(lines, 76)
                                                            .ExtraNumerico4 = GetDecimalValue(lines, 77)
                                                            .ExtraNumerico5 = GetDecimalValue(lines, 78)
                                                            .ExtraNumerico6 = GetDecimalValue(lines, 79)
                                                            .ExtraNumerico7 = GetDecimalValue(lines, 80)
                                                            .ExtraNumerico8 = GetDecimalValue(lines, 81)
                                                            .ExtraNumerico9 = GetDecimalValue(lines, 82)
                                                            .ExtraNumerico10 = GetDecimalValue(lines, 83)
                                                            ' esEditable is True only for exactly 1 in field 84.
                                                            .esEditable = CBool(IIf(GetDecimalValue(lines, 84) = 1, True, False))
                                                            .NumCtaPago = GetStringValue(lines, 85)
                                                            .SerieFolioFiscalOriginal = GetStringValue(lines, 86)
                                                            .FolioFiscalOriginal = GetStringValue(lines, 87)
                                                            .MontoFolioFiscalOriginal = GetDecimalValue(lines, 88)
                                                            'Paras la factura tipo egreso (Upgrade 3.3 -> 4.0)
                                                            If GetStringValue(lines, 89) = "" OrElse GetStringValue(lines, 89) = "0" Then
                                                                ' Same original-date rules as in 3.3, applied to
                                                                ' field 89: an empty field or "0" gives "01/01/01",
                                                                ' that license serial enforces the 72-hour window,
                                                                ' and any other serial uses CLS_DateTime.ParseExact.
                                                                .FechaFolioFiscalOriginal = "01/01/01"
                                                            Else
                                                                If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then
                                                                    If Now.AddHours(-72) < CDate(GetStringValue(lines, 89)) Then
                                                                        .FechaFolioFiscalOriginal = GetStringValue(lines, 89)
                                                                    Else
                                                                        Throw New Exception("La factura no se puede timbrar porque han pasado más de 72 horas después de su emisión.")
                                                                    End If
                                                                Else
                                                                    .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(lines, 89))
                                                                End If
                                                            End If

                                                            ' Field 90 is not read; related-CFDI amounts are
                                                            ' field 91.
                                                            .MontoCFDisRelacionados = GetStringValue(lines, 91)
                                                            .FacturakFileNameTXT = oFile.Name

                                                            'CASO ESPECIAL HOTEL
                                                            If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                'Cambiar ISH por TUA
                                                                .ISHPorciento = .ExtraNumerico1
                                                                .ISHImporte = .ExtraNumerico2
                                                            End If

                                                            'CASO ESPECIAL PARA UN EMISOR Y UN RECEPTOR ESPECIFICOS
                                                            'Obs 1 Numero de Reserva
                                                            'Obs 2 FhaEntrada
                                                            'Obs 3 Horas de Estancia
                                                            'Obs 4 FhaSalida
                                                            'Obs 5 Numero de Habitacion
                                                            If .RfcEmisor = "EMI0101019Z1" AndAlso .Receptor.Rfc = "REC0202029Z2" Then
                                                                ' Same day-month-year rewrite as in 3.3 for that
                                                                ' emitter and receiver pair; values shorter than six
                                                                ' characters throw.
                                                                .Observaciones2 = String.Format("20{0}-{1}-{2}", .Observaciones2.Substring(4, 2), .Observaciones2.Substring(2, 2), .Observaciones2.Substring(0, 2))
                                                                .Observaciones4 = String.Format("20{0}-{1}-{2}", .Observaciones4.Substring(4, 2), .Observaciones4.Substring(2, 2), .Observaciones4.Substring(0, 2))
                                                            End If

                                                            If Not String.IsNullOrEmpty(gSystemConfig.MessageToClient) Then
                                                                'Agregando mensaje para el cliente
                                                                .Observaciones3 &= " " & gSystemConfig.MessageToClient
                                                            End If

                                                            ' With more than 91 pieces, the client id and export
                                                            ' key are read from fields 92 and 93; with more than
                                                            ' 93, local taxes are also read from field 94.
                                                            If lines.Length > 91 Then
                                                                .IDCliente = CInt(GetDecimalValue(lines, 92))
                                                                .Exportacion = GetStringValue(lines, 93, True)
                                                                If lines.Length > 93 Then
                                                                    .ImpuestosLocales = GetStringValue(lines, 94)
                                                                End If
                                                            End If
                                                        End With

                                                        'Detalle
                                                        While Not InputFileCFDIDetall.EndOfStream
                                                            ' The 4.0 detail adds ObjetoImp at field 17, which
                                                            ' moves the withholdings to 18–21 and the customs
                                                            ' data to 22–24. Fields 25 to 28 are skipped, and
                                                            ' observations start at 29.
                                                            datafile = InputFileCFDIDetall.ReadLine()
                                                            Dim dataf As String() = Split(datafile, "|")
                                                            If dataf IsNot Nothing Then
                                                                If datafile.Trim <> String.Empty AndAlso datafile.Substring(0, 1) = "|" Then
                                                                    Dim dataDetalle As New CLS_OperacionDetalleInfo
                                                                    With dataDetalle
                                                                        .ClaveProdServ = GetStringValue(dataf, 2, True)
                                                                        .Cantidad = GetDecimalValue(dataf, 3, True)
                                                                        .ClaveUnidad = GetStringValue(dataf, 4, True)
                                                                        .Unidades = CStr(IIf(IsNumeric(GetStringValue(dataf, 5)), "NO APLICA", GetStringValue(dataf, 5)))
                                                                        .Identificacion = GetStringValue(dataf, 6)
                                                                        .Codigo = GetStringValue(dataf, 7)
                                                                        .Descripcion = GetStringValue(dataf, 8, True)
                                                                        .ValorUnitario = GetDecimalValue(dataf, 9, True)
                                                                        .DescuentoPorciento = GetDecimalValue(dataf, 10)
                                                                        .DescuentoImporte = GetDecimalValue(dataf, 11)
                                                                        .IvaPorciento = GetDecimalValue(dataf, 12)
                                                                        .IvaImporte = GetDecimalValue(dataf, 13)
                                                                        .IepsPorcentaje = GetDecimalValue(dataf, 14)
                                                                        .IepsImporte = GetDecimalValue(dataf, 15)
                                                                        .Importe = GetDecimalValue(dataf, 16, True)
                                                                        .ObjetoImp = GetStringValue(dataf, 17, True)
                                                                        .IVARetPorcentaje = GetDecimalValue(dataf, 18)
                                                                        .IVARetImporte = GetDecimalValue(dataf, 19)
                                                                        .ISRRetPorcentaje = GetDecimalValue(dataf, 20)
                                                                        .ISRRetImporte = GetDecimalValue(dataf, 21)

                                                                        ' As in the 3.3 detail, a customs field of "0" is
                                                                        ' blanked.
                                                                        .Pedimento = CStr(IIf(String.Compare(GetStringValue(dataf, 22), "0", True) = 0, "", GetStringValue(dataf, 22)))
                                                                        .FhaPedimento = CStr(IIf(String.Compare(GetStringValue(dataf, 23), "0", True) = 0, "", GetStringValue(dataf, 23)))
                                                                        .AduanaPedimento = CStr(IIf(String.Compare(GetStringValue(dataf, 24), "0", True) = 0, "", GetStringValue(dataf, 24)))
                                                                        .Observaciones = GetStringValue(dataf, 29)
                                                                        .Observaciones2 = GetStringValue(dataf, 30)
                                                                        .Observaciones3 = GetStringValue(dataf, 31)
                                                                        .Observaciones4 = GetStringValue(dataf, 32)
                                                                        .Observaciones5 = GetStringValue(dataf, 33)
                                                                        .Observaciones6 = GetStringValue(dataf, 34)
                                                                        .Observaciones7 = GetStringValue(dataf, 35)
                                                                        .Observaciones8 = GetStringValue(dataf, 36)
                                                                        .Observaciones9 = GetStringValue(dataf, 37)
                                                                        .Observaciones10 = GetStringValue(dataf, 38)
                                                                        .ExtraNumerico1 = GetDecimalValue(dataf, 39)
                                                                        .ExtraNumerico2 = GetDecimalValue(dataf, 40)
                                                                        .ExtraNumerico3 = GetDecimalValue(dataf, 41)
                                                                        .ExtraNumerico4 = GetDecimalValue(dataf, 42)
                                                                        .ExtraNumerico5 = GetDecimalValue(dataf, 43)
                                                                        .ExtraNumerico6 = GetDecimalValue(dataf, 44)
                                                                        .ExtraNumerico7 = GetDecimalValue(dataf, 45)
                                                                        .ExtraNumerico8 = GetDecimalValue(dataf, 46)
                                                                        .ExtraNumerico9 = GetDecimalValue(dataf, 47)
                                                                        .ExtraNumerico10 = GetDecimalValue(dataf, 48)
                                                                        ' Fields 49 and 50 give True only for exactly 1.
                                                                        .ExcluirDelCFD = CBool(IIf(GetDecimalValue(dataf, 49) = 1, True, False))
                                                                        .ExcluirDeImpresion = CBool(IIf(GetDecimalValue(dataf, 50) = 1, True, False))

                                                                        ' CuentaPredial is read only when field 51 exists.
                                                                        If (dataf.Length > 50) Then
                                                                            .CuentaPredial = GetStringValue(dataf, 51)
                                                                        End If

                                                                    End With

                                                                    'Se agrega el detalle
                                                                    Operacion.Detalle.Add(dataDetalle)
                                                                End If
                                                            End If
                                                        End While
                                                    End If
                                                    ' The original .com path still exists at this point,
                                                    ' and it exists exactly when its reader was opened
                                                    ' above.
                                                    If File.Exists(FileNameComplem) Then
                                                        While Not InputFileCFDIComplem.EndOfStream
                                                            ' ReadToEnd consumes the whole complement, so this
                                                            ' loop body runs once. The complement is a single
                                                            ' pipe record, and a second record in the same file
                                                            ' simply continues the field sequence.
                                                            datafile = InputFileCFDIComplem.ReadToEnd()
                                                            'Se realiza el Split con el separador de campos de los transactions
                                                            Dim linesCCE As String() = Split(datafile, "|")
                                                            If linesCCE IsNot Nothing Then
                                                                ' The complement must start with a pipe; a blank
                                                                ' file, or one starting with any other character,
                                                                ' leaves Operacion.CCE untouched.
                                                                If datafile.Trim <> String.Empty AndAlso datafile.Substring(0, 1) = "|" Then
                                                                    ' The list holds just this one complement, and it
                                                                    ' replaces whatever Operacion.CCE held before.
                                                                    Dim InterfaseCFDICCEX As New List(Of CLS_ComercioExteriorInfo)
                                                                    Dim dataComercioExt As CLS_ComercioExteriorInfo = New CLS_ComercioExteriorInfo
                                                                    With dataComercioExt
                                                                        ' Complement fields are indexed directly, not
                                                                        ' through GetStringValue, so a complement shorter
                                                                        ' than 53 pieces throws IndexOutOfRangeException and
                                                                        ' the whole invoice fails. Field 1 is never read.
                                                                        .Version = linesCCE(2).Trim
                                                                        .MotivoTraslado = linesCCE(3).Trim
                                                                        .TipoOperacion = linesCCE(4).Trim
                                                                        .ClaveDePedimento = linesCCE(5).Trim
                                                                        If Not String.IsNullOrEmpty(linesCCE(6).Trim) Then
                                                                            ' Convert.ToInt32 throws on non-numeric text and
                                                                            ' fails the file, while an empty field leaves
                                                                            ' CertificadoOrigen unset; Subdivision follows the
                                                                            ' same rule.
                                                                            .CertificadoOrigen = Convert.ToInt32(linesCCE(6).Trim)
                                                                        End If
                                                                        .NumCertificadoOrigen = linesCCE(7).Trim
                                                                        .NumeroExportadorConfiable = linesCCE(8).Trim
                                                                        .Incoterm = linesCCE(9).Trim
                                                                        If Not String.IsNullOrEmpty(linesCCE(10).Trim) Then
                                                                            .Subdivision = Convert.ToInt32(linesCCE(10).Trim)
                                                                        End If
                                                                        .Observaciones = linesCCE(11).Trim
                                                                        ' An empty exchange rate or total becomes 0;
                                                                        ' Convert.ToDecimal reads the decimal separator from
                                                                        ' the current culture.
                                                                        .TipoCambioUSD = If(Not String.IsNullOrEmpty(linesCCE(12).Trim), Convert.ToDecimal(linesCCE(12).Trim), 0)
                                                                        .TotalUSD = If(Not String.IsNullOrEmpty(linesCCE(13).Trim), Convert.ToDecimal(linesCCE(13).Trim), 0)

                                                                        ' Fresh objects are built for each party, and their
                                                                        ' fields come in fixed blocks: emitter 14–24, owner
                                                                        ' 25–26, receiver 27–38 and recipient 39–52.
                                                                        .Emisor = New CLS_Emisor()
                                                                        .Emisor.Curp = linesCCE(14).Trim
                                                                        .Emisor.Domicilio = New CLS_Domicilio()
                                                                        .Emisor.Domicilio.Calle = linesCCE(15).Trim
                                                                        .Emisor.Domicilio.NumeroExterior = linesCCE(16).Trim
                                                                        .Emisor.Domicilio.NumeroInterior = linesCCE(17).Trim
                                                                        .Emisor.Domicilio.Colonia = linesCCE(18).Trim
                                                                        .Emisor.Domicilio.Localidad = linesCCE(19).Trim
                                                                        .Emisor.Domicilio.Referencia = linesCCE(20).Trim
                                                                        .Emisor.Domicilio.Municipio = linesCCE(21).Trim
                                                                        .Emisor.Domicilio.Estado = linesCCE(22).Trim
                                                                        .Emisor.Domicilio.Pais = linesCCE(23).Trim
                                                                        .Emisor.Domicilio.CodigoPostal = linesCCE(24).Trim

                                                                        .Propietario = New CLS_Propietario()
                                                                        .Propietario.NumRegIdTrib = linesCCE(25).Trim
                                                                        .Propietario.ResidenciaFiscal = linesCCE(26).Trim

                                                                        .Receptor = New CLS_Receptor()
                                                                        .Receptor.Curp = linesCCE(27).Trim
                                                                        .Receptor.NumRegIdTrib = linesCCE(28).Trim
                                                                        .Receptor.Domicilio = New CLS_Domicilio()
                                                                        .Receptor.Domicilio.Calle = linesCCE(29).Trim
                                                                        .Receptor.Domicilio.NumeroExterior = linesCCE(30).Trim
                                                                        .Receptor.Domicilio.NumeroInterior = linesCCE(31).Trim
                                                                        .Receptor.Domicilio.Colonia = linesCCE(32).Trim
                                                                        .Receptor.Domicilio.Localidad = linesCCE(33).Trim
                                                                        .Receptor.Domicilio.Referencia = linesCCE(34).Trim
                                                                        .Receptor.Domicilio.Municipio = linesCCE(35).Trim
                                                                        .Receptor.Domicilio.Estado = linesCCE(36).Trim
                                                                        .Receptor.Domicilio.Pais = linesCCE(37).Trim
                                                                        .Receptor.Domicilio.CodigoPostal = linesCCE(38).Trim

                                                                        .Destinatario = New CLS_Destinatario()
                                                                        .Destinatario.NumRegIdTrib = linesCCE(39).Trim
                                                                        .Destinatario.Rfc = linesCCE(40).Trim
                                                                        .Destinatario.Curp = linesCCE(41).Trim
                                                                        .Destinatario.Nombre = linesCCE(42).Trim

                                                                        .Destinatario.Domicilio = New CLS_Domicilio()
                                                                        .Destinatario.Domicilio.Calle = linesCCE(43).Trim
                                                                        .Destinatario.Domicilio.NumeroExterior = linesCCE(44).Trim
                                                                        .Destinatario.Domicilio.NumeroInterior = linesCCE(45).Trim
                                                                        .Destinatario.Domicilio.Colonia = linesCCE(46).Trim
                                                                        .Destinatario.Domicilio.Localidad = linesCCE(47).Trim
                                                                        .Destinatario.Domicilio.Referencia = linesCCE(48).Trim
                                                                        .Destinatario.Domicilio.Municipio = linesCCE(49).Trim
                                                                        .Destinatario.Domicilio.Estado = linesCCE(50).Trim
                                                                        .Destinatario.Domicilio.Pais = linesCCE(51).Trim
                                                                        .Destinatario.Domicilio.CodigoPostal = linesCCE(52).Trim

                                                                        ' Goods start at field 55, so fields 53 and 54 are
                                                                        ' skipped, and they come in groups of 12. The loop
                                                                        ' continues while index contTem exists: with 67
                                                                        ' pieces one group (55–66) is read and the next
                                                                        ' start, 67, stops it; with 79 pieces two groups are
                                                                        ' read.
                                                                        .Mercancias = New List(Of CLS_Mercancia)
                                                                        Dim contTem As New Integer
                                                                        contTem = 55
                                                                        While True
                                                                            If linesCCE.Count() >= (contTem + 1) Then
                                                                                Dim Mercancia As New CLS_Mercancia
                                                                                Mercancia.NoIdentificacion = linesCCE(contTem).Trim
                                                                                Mercancia.FraccionArancelaria = linesCCE(contTem + 1).Trim
                                                                                ' CDec converts with the current culture, and an
                                                                                ' empty quantity, unit value or dollar value becomes
                                                                                ' 0.
                                                                                Mercancia.CantidadAduana = CDec(IIf(Not String.IsNullOrEmpty(linesCCE(contTem + 2).Trim), linesCCE(contTem + 2).Trim, 0))
                                                                                Mercancia.UnidadAduana = linesCCE(contTem + 3).Trim
                                                                                Mercancia.ValorUnitarioAduana = CDec(IIf(Not String.IsNullOrEmpty(linesCCE(contTem + 4).Trim), linesCCE(contTem + 4).Trim, 0))
                                                                                Mercancia.ValorDolares = CDec(IIf(Not String.IsNullOrEmpty(linesCCE(contTem + 5).Trim), linesCCE(contTem + 5).Trim, 0))

                                                                                ' Each good receives exactly one specific
                                                                                ' description, built from offsets 6 to 9 of its
                                                                                ' group.
                                                                                Mercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
                                                                                Dim DescripcionEspecifica As New CLS_DescripcionEspecifica
                                                                                DescripcionEspecifica.Marca = linesCCE(contTem + 6).Trim
                                                                                DescripcionEspecifica.Modelo = linesCCE(contTem + 7).Trim
                                                                                DescripcionEspecifica.SubModelo = linesCCE(contTem + 8).Trim
                                                                                DescripcionEspecifica.NumeroSerie = linesCCE(contTem + 9).Trim
                                                                                Mercancia.DescripcionesEspecificas.Add(DescripcionEspecifica)

                                                                                .Mercancias.Add(Mercancia)
                                                                                ' The index advances by 12 although only offsets 0
                                                                                ' to 9 are read, so the last two fields of every
                                                                                ' group are ignored.
                                                                                contTem = contTem + 12
                                                                            Else
                                                                                Exit While
                                                                            End If
                                                                        End While
                                                                    End With

                                                                    InterfaseCFDICCEX.Add(dataComercioExt)

                                                                    ' Assigned only after all goods were parsed, so a
                                                                    ' failure part-way leaves CCE unset.
                                                                    Operacion.CCE = InterfaseCFDICCEX
                                                                End If
                                                            End If
                                                        End While
                                                    End If
                                                    ' The readers are closed before the files are moved,
                                                    ' because Windows will not move a file that is still
                                                    ' open.
                                                    InputFileCFDIHeader.Close()
                                                    InputFileCFDIDetall.Close()
                                                    If InputFileCFDIComplem IsNot Nothing Then
                                                        InputFileCFDIComplem.Close()
                                                    End If
                                                    InputFileCFDIHeader.Dispose()
                                                    InputFileCFDIDetall.Dispose()
                                                    If InputFileCFDIComplem IsNot Nothing Then
                                                        InputFileCFDIComplem.Dispose()
                                                    End If

                                                    'Validando si se conserva o no la carpeta de la compania
                                                    Dim OutPutBase As String = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                                    Dim OutPutCandidate As String = CStr(IIf(lines(1) = "3.3",
                                                        String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), lines(5).Trim),
                                                        String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), If(lines(1) = "4.0", lines(11), lines(3)).Trim)))
                                                    ' The output folder name comes from a raw header
                                                    ' field, so it is resolved and checked before
                                                    ' anything is created or moved. The field is 5 for a
                                                    ' 3.3 layout, 11 for 4.0 and 3 otherwise, and it is not the
                                                    ' Welrolor series lookup. A value such as "..\x"
                                                    ' resolves outside the month folder and sends the
                                                    ' file to the error path with the input files still
                                                    ' in place. An empty field resolves to the month
                                                    ' folder itself, which passes the check, so the
                                                    ' files land directly in it.
                                                    If Not IsPathInsideFolder(OutPutBase, OutPutCandidate) Then
                                                        Throw New System.Exception("La serie del Layout no es válida para la ruta de salida.")
                                                    End If
                                                    ' Only a path that passed the check is stored in
                                                    ' OutPutPath, which the error mover also receives.
                                                    OutPutPath = OutPutCandidate

                                                    'Según los parámetros de la interface se cambia la ruta del archivo 
                                                    If Not Directory.Exists(OutPutPath) Then
                                                        ' CreateDirectory also creates the month folder when
                                                        ' it is missing.
                                                        Directory.CreateDirectory(OutPutPath)
                                                    End If

                                                    ' The header keeps its name as is, while detail and
                                                    ' complement take upper-case .CPO and .COM
                                                    ' extensions.
                                                    Dim FileNameDesti As String = Path.Combine(OutPutPath, oFile.Name)
                                                    Dim FileNameDestiCpo As String = Path.Combine(OutPutPath, Replace(oFile.Name, oFile.Extension, ".CPO"))
                                                    Dim FileNameDestiCom As String = Path.Combine(OutPutPath, Replace(oFile.Name, oFile.Extension, ".COM"))

                                                    ' Output copies left by an earlier run with the same
                                                    ' name are deleted first, because File.Move throws
                                                    ' when the target exists; reprocessing a file
                                                    ' replaces its earlier output.
                                                    If File.Exists(FileNameDesti) Then File.Delete(FileNameDesti)
                                                    If File.Exists(FileNameDestiCpo) Then File.Delete(FileNameDestiCpo)
                                                    If File.Exists(FileNameDestiCom) Then File.Delete(FileNameDestiCom)

                                                    'Moviendo los Archivos a el directorio OUTPUT
                                                    File.Move(FileNameDetail, FileNameDesti)
                                                    ' FileNameEncab now follows the header to its new
                                                    ' place, so the Welrolor error branch can still read
                                                    ' it if a later move or Insert fails. Insert runs
                                                    ' only after all moves, so a failed insert leaves
                                                    ' the files in the output folder.
                                                    FileNameEncab = FileNameDesti
                                                    File.Move(FileNameAddit, FileNameDestiCpo)
                                                    ' The original .com path is tested because so far
                                                    ' only the header and .cpo have been moved.
                                                    If File.Exists(FileNameComplem) Then
                                                        File.Move(FileNameComplem, FileNameDestiCom)
                                                    End If

                                                    'Se inserta 
                                                    'Timbra el Documento
                                                    Insert(Operacion)
                                                End If
                                            End If
                                        Else
                                            ' Raised when the .cpo file is missing, since the
                                            ' header comes from the directory listing; this file's
                                            ' own catch handles it like any parse error.
                                            Throw New System.Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Readers that were never opened are still Nothing and are
                                    ' skipped. When the failure came after the normal close,
                                    ' closing again does no harm.
                                    If InputFileCFDIHeader IsNot Nothing Then
                                        InputFileCFDIHeader.Close()
                                        InputFileCFDIHeader.Dispose()
                                    End If
                                    If InputFileCFDIDetall IsNot Nothing Then
                                        InputFileCFDIDetall.Close()
                                        InputFileCFDIDetall.Dispose()
                                    End If
                                    If InputFileCFDIComplem IsNot Nothing Then
                                        InputFileCFDIComplem.Close()
                                        InputFileCFDIComplem.Dispose()
                                    End If
                                    'Cuando hay error de importacion
                                    If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                        'Se leera el contenido del archivo para los folios y UUIDS
                                        Dim contador As New Integer
                                        contador = 0
                                        Dim contador2 As Integer = 0
                                        Dim ENCAB_ERROR As String = ""
                                        Dim TipoError As String = ""
                                        Dim ErrorDescrip As String = ""
                                        Dim data_ As String()
                                        ' The error report needs the folio and field count, so the
                                        ' header is read again from FileNameEncab, the input path
                                        ' or, once moved, the output copy. contador is the number
                                        ' of pipe pieces in the whole file. If this reread throws,
                                        ' the exception leaves the catch and ends the whole import
                                        ' through the outer catch.
                                        InputFileCFDIHeader = New StreamReader(FileNameEncab, GetEncodingType(gSystemConfig.Encoding))
                                        Dim datafile_ As String = InputFileCFDIHeader.ReadToEnd()
                                        data_ = datafile_.Split("|")
                                        contador = data_.Length
                                        InputFileCFDIHeader.Close()
                                        InputFileCFDIHeader.Dispose()
                                        ' Codes are chosen by substring match on the message, so
                                        ' the exact Spanish texts thrown above are part of the
                                        ' contract, and the first match wins. Changing one of them
                                        ' moves that failure to 005, 006 or 013.
                                        If ex.Message.Contains("Error en RFC Emisor del Layout.") Then
                                            TipoError = "028"
                                            ErrorDescrip = "Error en RFC Emisor del Layout."
                                            ENCAB_ERROR = "No se encuentra el RFC emisor en la lista de RFCs configurados en el archivo CompanyInfo.xml"
                                        ElseIf ex.Message.Contains("Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito.") Then
                                            TipoError = "026"
                                            ErrorDescrip = "Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito."
                                            ENCAB_ERROR = "Se encuentra vacio el TipoRelacionn(Posicion 17 )  o CFDIsRelacionados(Posicion 18 )  para la serie de Nota de Crédito"
                                        ElseIf ex.Message.Contains("Error se encontro mas de un registro en el Layout de encabezado.") Then
                                            TipoError = "025"
                                            ErrorDescrip = "Error en numero de registros del Layout encabezado"
                                            ENCAB_ERROR = "Se encontraron mas de un registro en el encabezado"
                                        ElseIf ex.Message.Contains("Error en el TipoCambio de la factura.") Then
                                            TipoError = "033"
                                            ErrorDescrip = "Error en el TipoCambio de la factura."
                                            ENCAB_ERROR = "Error TipoCambio llego como vacio o cero,en el encabezado del archivo.DIG, para modena extranjera."
                                        ElseIf contador < 83 Then
                                            TipoError = "005"
                                            ErrorDescrip = "Error en total de campos del Layout"
                                            ENCAB_ERROR = "El total de campos no coincide con los campos estandares del Layout."
                                        Else
                                            'Aqui comprobar campos obligatorios
                                            Dim resulvalida = VerificarCamposObligatorios(data_)
                                            ' With enough fields, the required positions are
                                            ' checked. A non-empty result supplies code,
                                            ' description and detail in that order; otherwise the
                                            ' raw exception text is reported under 013.
                                            If resulvalida IsNot Nothing AndAlso resulvalida.Count > 0 Then
                                                TipoError = resulvalida.Item(0).ToString
                                                ErrorDescrip = resulvalida.Item(1).ToString
                                                ENCAB_ERROR = resulvalida.Item(2).ToString
                                            Else
                                                TipoError = "013"
                                                ErrorDescrip = "Error de Importacion"
                                                ' Line breaks are removed so the description stays
                                                ' on the single line of the .RES file.
                                                ENCAB_ERROR = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                            End If
                                        End If

                                        ' UUID and stamping date are empty because nothing was
                                        ' stamped. Serie is the value the Welrolor lookup set for
                                        ' this file, or the value it held before if the failure
                                        ' came earlier.
                                        CreateFileCodWelrolor(oFile.Name, "", Serie, GetDecimalValue(data_, 4), TipoError, String.Format("{0} ({1})", ErrorDescrip, ENCAB_ERROR), "")

                                    End If
                                    ' MsgStr carries the file name and the original error text,
                                    ' and it is what SetNewMensaje records.
                                    Dim MsgStr As String = String.Format("ErrorImportacion:{0}:{1}", oFile.Name, ex.Message)

                                    '---Moviendo archivos de importación error---
                                    'Moviendo los Archivos a el directorio de errores
                                    ex = New CoreException(ex.Message, MsgStr)

                                    ' OutPutPath is this file's output folder only if the failure
                                    ' came after it was set. Otherwise it holds the previous
                                    ' file's folder or is still empty. The catch never rethrows,
                                    ' so the loop goes on with the next file.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(oFile.Name, OutPutPath)
                                    CoreException.CoreException_EnviarCorreoError(String.Format("ErrorImportacion:{0}", oFile.Name), "")
                                    SetNewMensaje(MsgStr)

                                End Try

                            Next
                        Else
                            ' Payment files are looked for only when the .dig listing was empty.
                            Dim FileReadPag As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.pag")
                            ' One CLS_RecepcionPagosDAO serves every payment file of this call for
                            ' the control-number check.
                            Dim OCRepoPagos As New CLS_RecepcionPagosDAO

                            If Not FileReadPag Is Nothing AndAlso FileReadPag.Length > 0 Then

                                For Each FileName As String In FileReadPag

                                    ' contador counts the H records read so far in this file, so
                                    ' the last payment added sits at index contador - 1.
                                    Dim contador As Integer = 0

                                    Dim OFile As New FileInfo(FileName)
                                    Dim InputFileInterphase As StreamReader = Nothing
                                    ' Stays empty until the reader is opened; afterwards it tracks
                                    ' the input path and, after the move, the output copy, for the
                                    ' Welrolor error report.
                                    Dim FileNameE As String = String.Empty
                                    Dim Version As String = ""
                                    Try

                                        ' The same extension recheck as for .dig files keeps out
                                        ' longer extensions the wildcard returned.
                                        If String.Compare(OFile.Extension, ".pag", True) = 0 Then
                                            Dim FileNameDetail As String = OFile.FullName

                                            If File.Exists(FileNameDetail) Then
                                                InputFileInterphase = New StreamReader(FileNameDetail, GetEncodingType(gSystemConfig.Encoding))
                                                FileNameE = FileNameDetail
                                                Dim InterphasePago As String = ""
                                                Dim InterfasePagosList As List(Of CLS_InterphasePago) = New List(Of CLS_InterphasePago)
                                                Dim InterfaseDoctoRelList As List(Of CLS_InterphaseDoctoRelacionado) = New List(Of CLS_InterphaseDoctoRelacionado)
                                                ' Payment files are read line by line. Each line is
                                                ' one record whose field 0 is its type: H for a
                                                ' payment, D for a related document of the latest H.
                                                ' Records do not start with a pipe, and other
                                                ' non-blank lines are ignored.
                                                While Not InputFileInterphase.EndOfStream
                                                    InterphasePago = InputFileInterphase.ReadLine()
                                                    ' Empty pieces are kept, so trailing pipes add to
                                                    ' lines.Count, which the version-dependent tail
                                                    ' below relies on.
                                                    Dim lines As String() = Split(InterphasePago, "|")
                                                    If lines IsNot Nothing Then
                                                        If InterphasePago.Trim <> String.Empty Then

                                                            ' A fresh payment object is built for every
                                                            ' non-blank line, but only H lines add it to the
                                                            ' list.
                                                            Dim ReceptorPag As New CLS_InterphasePago

                                                            'inicia la lectura de la cabecera
                                                            If lines(0) = "H" Then
                                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                    ' Welrolor mode checks the emitter RFC of every H line
                                                                    ' against ListRFcsInterface, which must then be
                                                                    ' non-null. Field 4 is used in multi-company mode
                                                                    ' and the company RFC otherwise.
                                                                    Dim confCom As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(no) no.RfcCompany = If(oConfigInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(lines, 4), GetCompanyEmisorRfc()))
                                                                    If confCom Is Nothing Or confCom.Count = 0 Then
                                                                        Throw New System.Exception("Error en RFC Emisor del Layout.")
                                                                    End If
                                                                End If

                                                                ' A new H first attaches the documents gathered
                                                                ' since the previous H to that payment. Tracing H,
                                                                ' D, D, H, D: the second H gives the first payment
                                                                ' two documents, and the last D is attached at end
                                                                ' of file. An H directly after an H throws "Error de
                                                                ' formato.", while a final H without documents
                                                                ' passes.
                                                                If contador >= 1 AndAlso InterfaseDoctoRelList.Count >= 1 Then
                                                                    InterfasePagosList(contador - 1).Documentos = InterfaseDoctoRelList
                                                                    InterfaseDoctoRelList = New List(Of CLS_InterphaseDoctoRelacionado)
                                                                ElseIf contador >= 1 And InterfaseDoctoRelList.Count = 0 Then
                                                                    Throw New System.Exception("Error de formato.")
                                                                End If
                                                                With ReceptorPag
                                                                    .Version = GetStringValue(lines, 1)
                                                                    Version = .Version
                                                                    If GetStringValue(lines, 2) <> "" Then
                                                                        ' When VerificaPago returns True the control number
                                                                        ' is taken. When it returns False, the number is
                                                                        ' still taken if field 24, the status, is "C";
                                                                        ' otherwise the file fails as a control number
                                                                        ' already in use. An empty field 2 always fails.
                                                                        If OCRepoPagos.VerificaPago(GetStringValue(lines, 2), ConnectionString) Then
                                                                            .NoDeControl = GetStringValue(lines, 2)
                                                                        Else
                                                                            If GetStringValue(lines, 24) = "C" Then
                                                                                .NoDeControl = GetStringValue(lines, 2)
                                                                            Else
                                                                                Throw New System.Exception("El NoDeControl: " & GetStringValue(lines, 2) & " ya está en uso.")
                                                                            End If

                                                                        End If
                                                                    Else
                                                                        Throw New System.Exception("El campo (NoDeControl) es obligatorio")
                                                                    End If
                                                                    .CuentaPago = GetStringValue(lines, 3)
                                                                    ' Same emitter choice as for invoices: field 4 in
                                                                    ' multi-company mode, otherwise the company RFC; IIf
                                                                    ' evaluates both arms.
                                                                    .EmisorRFC = CStr(IIf(oConfigInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(lines, 4), GetCompanyEmisorRfc()))
                                                                    .RFC = GetStringValue(lines, 5)
                                                                    .RazonSocial = GetStringValue(lines, 6)
                                                                    .ReceptorEmail = GetStringValue(lines, 7)
                                                                    .FechaPago = GetStringValue(lines, 8)
                                                                    .FormaDePagoP = GetStringValue(lines, 9)
                                                                    .MonedaP = GetStringValue(lines, 10)
                                                                    ' Same exchange-rate rules as the invoices. Welrolor
                                                                    ' mode turns MXN with 0 into 1 and rejects a foreign
                                                                    ' currency with 0 (code 031). Other modes take the
                                                                    ' value as sent.
                                                                    If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                        If GetStringValue(lines, 10) = "MXN" Then
                                                                            .TipoCambioP = If(GetDecimalValue(lines, 11) = 0, 1, GetDecimalValue(lines, 11))
                                                                        Else
                                                                            If GetDecimalValue(lines, 11) = 0 Then
                                                                                Throw New System.Exception("Error en TipoCambioP.")
                                                                            End If
                                                                            .TipoCambioP = GetDecimalValue(lines, 11)
                                                                        End If
                                                                    Else
                                                                        .TipoCambioP = GetDecimalValue(lines, 11)
                                                                    End If
                                                                    ' CInt rounds the decimal branch id with halves to
                                                                    ' even, and a value outside the Integer range throws
                                                                    ' OverflowException.
                                                                    .IdSucursal = CInt(GetDecimalValue(lines, 12))
                                                                    .NumOperacion = GetStringValue(lines, 13)
                                                                    .RfcEmisorCtaOrd = GetStringValue(lines, 14)
                                                                    .NomBancoOrdExt = GetStringValue(lines, 15)
                                                                    .CtaOrdenante = GetStringValue(lines, 16)
                                                                    .RfcEmisorCtaBen = GetStringValue(lines, 17)
                                                                    .CtaBeneficiario = GetStringValue(lines, 18)
                                                                    .TipoCadPago = GetStringValue(lines, 19)
                                                                    .CertPago = GetStringValue(lines, 20)
                                                                    .CadPago = GetStringValue(lines, 21)
                                                                    .SelloPago = GetStringValue(lines, 22)
                                                                    ' The amount and status are taken as sent; nothing
                                                                    ' here checks the amount against the related
                                                                    ' documents' paid amounts.
                                                                    .Monto = GetDecimalValue(lines, 23)
                                                                    .FacturakFileNameTXT = OFile.Name
                                                                    .Estatus = GetStringValue(lines, 24)
                                                                    .MotivoCancelacion = GetStringValue(lines, 25)
                                                                    .FolioSustitucion = GetStringValue(lines, 26)
                                                                    .Observaciones = GetStringValue(lines, 27)
                                                                    .Observaciones2 = GetStringValue(lines, 28)
                                                                    .Observaciones3 = GetStringValue(lines, 29)
                                                                    .Observaciones4 = GetStringValue(lines, 30)
                                                                    .Observaciones5 = GetStringValue(lines, 31)
                                                                    .Observaciones6 = GetStringValue(lines, 32)
                                                                    .Observaciones7 = GetStringValue(lines, 33)
                                                                    .Observaciones8 = GetStringValue(lines, 34)
                                                                    .Observaciones9 = GetStringValue(lines, 35)
                                                                    .Observaciones10 = GetStringValue(lines, 36)
                                                                    ' The extra numbers are stored as integers: CInt
                                                                    ' turns 2.5 into 2 and 3.5 into 4, and a value
                                                                    ' beyond the Integer range fails the file.
                                                                    .Extranumerico = CInt(GetDecimalValue(lines, 37))
                                                                    .Extranumerico2 = CInt(GetDecimalValue(lines, 38))
                                                                    .Extranumerico3 = CInt(GetDecimalValue(lines, 39))
                                                                    .Extranumerico4 = CInt(GetDecimalValue(lines, 40))
                                                                    .Extranumerico5 = CInt(GetDecimalValue(lines, 41))
                                                                    .Extranumerico6 = CInt(GetDecimalValue(lines, 42))
                                                                    .Extranumerico7 = CInt(GetDecimalValue(lines, 43))
                                                                    .Extranumerico8 = CInt(GetDecimalValue(lines, 44))
                                                                    .Extranumerico9 = CInt(GetDecimalValue(lines, 45))
                                                                    .Extranumerico10 = CInt(GetDecimalValue(lines, 46))

                                                                    ' Version 2.0 reads fields 47 to 51 in a fixed
                                                                    ' order. Other versions choose by piece count: 49 or
                                                                    ' 50 pieces take the relation data and ERPProcesado
                                                                    ' from 49; exactly 51 adds IDCliente at 49 and
                                                                    ' ERPProcesado at 50; exactly 52 adds esEditable at
                                                                    ' 50 and ERPProcesado at 51. With 48 or fewer
                                                                    ' pieces, ERPProcesado is field 47.
                                                                    If Version = "2.0" Then
                                                                        .TipoRelacionCFDIRelacionado = GetStringValue(lines, 47)
                                                                        .UUIDCFDIRelacionado = GetStringValue(lines, 48)
                                                                        .IDCliente = CInt(GetDecimalValue(lines, 49))
                                                                        ' CBool on the decimal makes any nonzero value True,
                                                                        ' not only 1.
                                                                        .esEditable = CBool(GetDecimalValue(lines, 50))
                                                                        .ERPProcesado = GetDecimalValue(lines, 51)
                                                                    Else
                                                                        If (lines.Count > 48) Then
                                                                            If (lines.Count > 48 And lines.Count <= 50) Then
                                                                                .TipoRelacionCFDIRelacionado = GetStringValue(lines, 47)
                                                                                .UUIDCFDIRelacionado = GetStringValue(lines, 48)
                                                                                .ERPProcesado = GetDecimalValue(lines, 49)
                                                                                .IDCliente = 0
                                                                                .esEditable = 0
                                                                            End If
                                                                            If (lines.Count = 51) Then
                                                                                .TipoRelacionCFDIRelacionado = GetStringValue(lines, 47)
                                                                                .UUIDCFDIRelacionado = GetStringValue(lines, 48)
                                                                                .IDCliente = CInt(GetDecimalValue(lines, 49))
                                                                                .ERPProcesado = GetDecimalValue(lines, 50)
                                                                                .esEditable = 0
                                                                            End If
                                                                            If (lines.Count = 52) Then
                                                                                .TipoRelacionCFDIRelacionado = GetStringValue(lines, 47)
                                                                                .UUIDCFDIRelacionado = GetStringValue(lines, 48)
                                                                                .IDCliente = CInt(GetDecimalValue(lines, 49))
                                                                                ' In the 52-piece case only exactly 1 makes the
                                                                                ' payment editable.
                                                                                .esEditable = CBool(IIf(GetDecimalValue(lines, 50) <> 1, 0, 1))
                                                                                .ERPProcesado = GetDecimalValue(lines, 51)
                                                                            End If
                                                                        Else
                                                                            .ERPProcesado = GetDecimalValue(lines, 47)
                                                                            .IDCliente = 0
                                                                            .esEditable = 0
                                                                        End If
                                                                    End If
                                                                End With
                                                                'Agrega el pago a la lista
                                                                InterfasePagosList.Add(ReceptorPag)
                                                                contador = contador + 1
                                                            Else
                                                                ' Lines that are neither H nor D build this object
                                                                ' but never add it.
                                                                Dim ReceptorRelac As New CLS_InterphaseDoctoRelacionado
                                                                With ReceptorRelac
                                                                    'INGRESO DE DOCTOS RELAC
                                                                    If (lines(0) = "D") Then
                                                                        ' Field 1 is the document id and field 2 a control
                                                                        ' number; the document is tied to a payment only by
                                                                        ' its position after an H, not by comparing control
                                                                        ' numbers.
                                                                        .IdDocumento = GetStringValue(lines, 1)
                                                                        .NoDeControl = GetStringValue(lines, 2)
                                                                        .Serie = GetStringValue(lines, 3)
                                                                        .Folio = GetStringValue(lines, 4)
                                                                        .MonedaDR = GetStringValue(lines, 5)
                                                                        .MetodoDePagoDR = GetStringValue(lines, 6)
                                                                        ' A related document follows the same currency rule
                                                                        ' on fields 5 and 7. A foreign currency with rate 0
                                                                        ' maps to code 032 in Welrolor mode.
                                                                        If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                            If GetStringValue(lines, 5) = "MXN" Then
                                                                                .TipoCambioDR = If(GetDecimalValue(lines, 7) = 0, 1, GetDecimalValue(lines, 7))
                                                                            Else
                                                                                If GetDecimalValue(lines, 7) = 0 Then
                                                                                    Throw New System.Exception("Error en el TipoCambioDR.")
                                                                                End If
                                                                                .TipoCambioDR = GetDecimalValue(lines, 7)
                                                                            End If
                                                                        Else
                                                                            .TipoCambioDR = GetDecimalValue(lines, 7)
                                                                        End If
                                                                        .NumParcialidad = GetDecimalValue(lines, 8)
                                                                        .ImpSaldoAnt = GetDecimalValue(lines, 9)
                                                                        .ImpPagado = GetDecimalValue(lines, 10)
                                                                        .ImpSaldoInsoluto = GetDecimalValue(lines, 11)
                                                                        .Observaciones = GetStringValue(lines, 12)
                                                                        .Observaciones2 = GetStringValue(lines, 13)
                                                                        .Observaciones3 = GetStringValue(lines, 14)
                                                                        .Observaciones4 = GetStringValue(lines, 15)
                                                                        .Observaciones5 = GetStringValue(lines, 16)
                                                                        .Observaciones6 = GetStringValue(lines, 17)
                                                                        .Observaciones7 = GetStringValue(lines, 18)
                                                                        .Observaciones8 = GetStringValue(lines, 19)
                                                                        .Observaciones9 = GetStringValue(lines, 20)
                                                                        .Observaciones10 = GetStringValue(lines, 21)
                                                                        .Extranumerico = CInt(GetDecimalValue(lines, 22))
                                                                        .Extranumerico2 = CInt(GetDecimalValue(lines, 23))
                                                                        .Extranumerico3 = CInt(GetDecimalValue(lines, 24))
                                                                        .Extranumerico4 = CInt(GetDecimalValue(lines, 25))
                                                                        .Extranumerico5 = CInt(GetDecimalValue(lines, 26))
                                                                        .Extranumerico6 = CInt(GetDecimalValue(lines, 27))
                                                                        .Extranumerico7 = CInt(GetDecimalValue(lines, 28))
                                                                        .Extranumerico8 = CInt(GetDecimalValue(lines, 29))
                                                                        .Extranumerico9 = CInt(GetDecimalValue(lines, 30))
                                                                        .Extranumerico10 = CInt(GetDecimalValue(lines, 31))
                                                                        ' The document waits in the pending list until the
                                                                        ' next H or the end of the file attaches it.
                                                                        InterfaseDoctoRelList.Add(ReceptorRelac)
                                                                    End If

                                                                End With
                                                            End If
                                                        End If
                                                    End If

                                                    ' Checked after every line, so the documents after
                                                    ' the last H are attached as soon as the final line
                                                    ' is read; an empty file never enters the loop.
                                                    If (InputFileInterphase.EndOfStream) Then
                                                        If contador >= 1 AndAlso InterfaseDoctoRelList.Count >= 1 Then
                                                            InterfasePagosList(contador - 1).Documentos = InterfaseDoctoRelList
                                                            InterfaseDoctoRelList = New List(Of CLS_InterphaseDoctoRelacionado)
                                                        End If
                                                    End If

                                                End While

                                                ' Closed before the move, as with invoice files.
                                                InputFileInterphase.Close()
                                                InputFileInterphase.Dispose()


                                                ' Payments always go to a fixed PAG subfolder of the
                                                ' month folder, built without any field from the
                                                ' file.
                                                OutPutPath = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "PAG")

                                                If Not Directory.Exists(OutPutPath) Then
                                                    Directory.CreateDirectory(OutPutPath)
                                                End If

                                                Dim Fullname As String = Path.Combine(OutPutPath, OFile.Name)

                                                ' An earlier output copy with the same name is
                                                ' deleted so that File.Move does not throw.
                                                If File.Exists(Fullname) Then File.Delete(Fullname)

                                                'Moviendo los Archivos a el directorio OUTPUT
                                                File.Move(FileNameDetail, Fullname)
                                                ' FileNameE follows the moved file. InsertPago then
                                                ' receives every payment of the file in one call,
                                                ' after the move.
                                                FileNameE = Fullname
                                                InsertPago(InterfasePagosList)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        If InputFileInterphase IsNot Nothing Then
                                            InputFileInterphase.Close()
                                            InputFileInterphase.Dispose()
                                        End If
                                        Dim ENCAB_ERROR As String = ""
                                        Dim TipoError As String = ""
                                        Dim ErrorDescrip As String = ""
                                        'ERRORES PAGOS WELROLOR
                                        If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                            'Se leera el contenido del archivo para los folios y UUIDS
                                            Dim totalCampos As New Integer
                                            totalCampos = 0

                                            Dim data_ As String()
                                            ' For the Welrolor report the whole payment file is
                                            ' reread from FileNameE and split as one record,
                                            ' giving the total piece count and field 4 for the
                                            ' report.
                                            InputFileInterphase = New StreamReader(FileNameE, GetEncodingType(gSystemConfig.Encoding))
                                            Dim datafile_ As String = InputFileInterphase.ReadToEnd()
                                            data_ = datafile_.Split("|")
                                            totalCampos = data_.Length
                                            InputFileInterphase.Close()
                                            InputFileInterphase.Dispose()
                                            ' As in the invoice catch, known messages are matched
                                            ' first, then fewer than 49 pieces gives 005, and only
                                            ' then are the payment required fields checked.
                                            If (ex.Message.Contains("Error se encontro mas de un registro en el Layout de encabezado.")) Then
                                                TipoError = "025"
                                                ErrorDescrip = "Error en numero de registros del Layout encabezado"
                                                ENCAB_ERROR = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                            ElseIf ex.Message.Contains("Error en RFC Emisor del Layout.") Then
                                                TipoError = "028"
                                                ErrorDescrip = "Error en RFC Emisor del Layout."
                                                ENCAB_ERROR = "No se encuentra el RFC emisor en la lista de RFCs configurados en el archivo CompanyInfo.xml"
                                            ElseIf ex.Message.Contains("Error en TipoCambioP.") Then
                                                TipoError = "031"
                                                ErrorDescrip = "Error en TipoCambioP."
                                                ENCAB_ERROR = "El TipoCambioP llego como vacío o cero,  en el encabezado del archivo .PAG, para moneda extranjera."
                                            ElseIf ex.Message.Contains("Error en el TipoCambioDR.") Then
                                                TipoError = "032"
                                                ErrorDescrip = "Error en el TipoCambioDR."
                                                ENCAB_ERROR = "El TipoCambioDR llego como vacío o cero,  en el detalle del archivo .PAG, para moneda extranjera."
                                            ElseIf totalCampos < 49 Then
                                                TipoError = "005"
                                                ErrorDescrip = "Error en total de campos del Layout"
                                                ENCAB_ERROR = "El total de campos no coincide con los campos estandares del Layout."
                                            Else
                                                'Aqui comprobar campos obligatorios
                                                Dim resulvalida = VerificarCamposObligatoriosPagos(data_)
                                                If resulvalida IsNot Nothing AndAlso resulvalida.Count > 0 Then
                                                    TipoError = resulvalida.Item(0).ToString
                                                    ErrorDescrip = resulvalida.Item(1).ToString
                                                    ENCAB_ERROR = resulvalida.Item(2).ToString
                                                Else
                                                    TipoError = "013"
                                                    ErrorDescrip = "Error de Importacion"
                                                    ENCAB_ERROR = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                                End If
                                            End If
                                            ' Series is always empty for payments, and the folio
                                            ' comes from field 4 of the reread file.
                                            CreateFileCodWelrolor(OFile.Name, "", "", GetDecimalValue(data_, 4), TipoError, String.Format("{0} ({1})", ErrorDescrip, ENCAB_ERROR), "")

                                        End If
                                        Dim MsgStr As String = String.Format("ErrorImportacion:{0}:{1}", OFile.Name, ex.Message)

                                        '---Moviendo archivos de importación error---
                                        'Moviendo los Archivos a el directorio de errores
                                        ex = New CoreException(ex.Message, MsgStr)

                                        ' Same handling as for invoices, using the
                                        ' payment-specific mover. OutPutPath may still hold a
                                        ' folder set for an earlier file.
                                        CoreException.CoreException_MoverArchivosImportacion_AErrorPago(OFile.Name, OutPutPath)
                                        CoreException.CoreException_EnviarCorreoError(String.Format("ErrorImportacion:{0}", OFile.Name), "")
                                        SetNewMensaje(MsgStr)
                                    End Try
                                Next
                            End If
                        End If

                    Else
                        ' Configuration errors go straight to the outer catch before any file is
                        ' listed.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

            Catch ex As Exception
                ' Everything that escapes the per-file handlers is printed to the console and
                ' rethrown as a plain Exception prefixed with the method name. Only the message
                ' survives, not the original type or stack.
                Dim MsgErr As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(MsgErr)
                Throw New Exception(MsgErr)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the rest of the reader and splits it on pipes, the same whole-file split the
        ''' header import does inline; a Nothing reader returns Nothing.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
            Dim Data As String
            Dim lines As String() = Nothing
            If mFile IsNot Nothing Then
                Data = mFile.ReadToEnd()
                If Data IsNot Nothing Then
                    lines = Data.Split("|")
                End If
            End If
            Return lines
        End Function

        ''' <summary>
        ''' Both paths are made absolute with Path.GetFullPath, which resolves "." and ".." against
        ''' the current directory, and both get a trailing separator before a case-insensitive
        ''' prefix test. The separator stops a sibling with a longer name from passing: C:\in_M and
        ''' C:\in_M2\A become C:\in_M\ and C:\in_M2\A\, which fails.
        ''' </summary>
        Private Function IsPathInsideFolder(ByVal BaseFolder As String, ByVal Candidate As String) As Boolean
            Dim sep As String = Path.DirectorySeparatorChar.ToString()
            Dim fullBase As String = Path.GetFullPath(BaseFolder)
            If Not fullBase.EndsWith(sep) Then fullBase &= sep
            Dim fullCandidate As String = Path.GetFullPath(Candidate)
            If Not fullCandidate.EndsWith(sep) Then fullCandidate &= sep
            Return fullCandidate.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Removes every occurrence of the full Environment.NewLine sequence; on Windows, a lone
        ''' line feed or carriage return stays in the text.
        ''' </summary>
        Private Function DelSaltodelinea(ByVal Cadena As String) As String
            DelSaltodelinea = Cadena.Replace(Environment.NewLine, "")
            Return DelSaltodelinea
        End Function

        ''' <summary>
        ''' Maps the configured index to an encoding: 1 is ASCII, 2 UTF-7, 3 UTF-8, and 0 or any
        ''' other value the system default, which is the ANSI code page on .NET Framework and UTF-8
        ''' on .NET Core. The parameter named Encoding hides the type, hence the full
        ''' System.Text.Encoding names.
        ''' </summary>
        Private Function GetEncodingType(ByVal Encoding As Integer) As Encoding
            'ENUM
            Select Case Encoding
                Case 0 : Return System.Text.Encoding.Default
                Case 1 : Return System.Text.Encoding.ASCII
                Case 2 : Return System.Text.Encoding.UTF7
                Case 3 : Return System.Text.Encoding.UTF8
                Case Else : Return System.Text.Encoding.Default
            End Select
        End Function

        'Crear archivos con el codigo de error Welrolor
        Public Sub CreateFileCodWelrolor(ByVal FileName As String, ByVal UUID As String, ByVal Serie As String, ByVal Folio As String, ByVal Codigo As String, ByVal Descripcion As String, ByVal FechaTimbrado As String)
            'Invoice_Files / EXPOR_FCTURAS / 01_093 - 2018_02_05_001033.dig
            Try
                ' Writes one result file per input name. The second underscore-separated piece of
                ' the name is the file kind, so 01_093_X.dig gives "093". A name without an
                ' underscore throws here, and like every failure in this method it is swallowed,
                ' so no .RES file is written.
                Dim DataFileName As String() = FileName.Split("_")
                Dim TipoArchivo As String = DataFileName(1)
                ' The result file goes into the parent of the configured output directory, not
                ' into the directory itself.
                Dim DirNameOutput As String = Directory.GetParent(gSystemConfig.OutputDirectory).FullName

                ' Create a file to write to.
                Dim FileNameDig As String = String.Format("{0}\\{1}.RES", DirNameOutput, Mid(FileName, 1, FileName.Length - 4))

                ' The .RES name drops the last four characters of the input name, which for .dig
                ' and .pag names is the dot and extension: A_1.dig gives A_1.RES. An existing .RES
                ' is never overwritten, so the first result written for a name remains.
                If File.Exists(FileNameDig) = False Then
                    Dim sw As FileStream = File.Create(FileNameDig)
                    ' Add text to the file.
                    Dim info As Byte() = New UTF8Encoding(True).GetBytes($"|{TipoArchivo}|{Serie}|{Folio}|{UUID}|{FechaTimbrado}|{Codigo}|{Descripcion}|")
                    ' The content is |kind|series|folio|UUID|stamp date|code|description|.
                    ' UTF8Encoding(True).GetBytes does not emit the byte-order mark, so the file
                    ' begins with the pipe.
                    sw.Write(info, 0, info.Length)
                    sw.Close()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Checks fixed header positions in ascending order and appends the label of each empty
        ''' one. The result is empty when all are filled, otherwise exactly three strings: code 006,
        ''' a description, and a detail naming the fields. Fields 8 and 20 empty give "(Forma de
        ''' pago,Receptor Rfc,)". The caller passes at least 83 pieces, so every index exists.
        ''' </summary>
        Public Function VerificarCamposObligatorios(ByVal HeaderString As String()) As List(Of String)
            Dim ListaRes As New List(Of String)
            Dim errCampos As String = ""

            If String.IsNullOrEmpty(HeaderString(1)) Then
                errCampos += "Version,"
            End If

            If String.IsNullOrEmpty(HeaderString(2)) Then
                errCampos += "RFC Emisor,"
            End If

            If String.IsNullOrEmpty(HeaderString(3)) Then
                errCampos += "TipoComprobante,"
            End If

            If String.IsNullOrEmpty(HeaderString(8)) Then
                errCampos += "Forma de pago,"
            End If

            If String.IsNullOrEmpty(HeaderString(10)) Then
                errCampos += "Version,"
            End If

            If String.IsNullOrEmpty(HeaderString(12)) Then
                errCampos += "Metodo de Pago,"
            End If

            If String.IsNullOrEmpty(HeaderString(14)) Then
                errCampos += "No. de Control,"
            End If

            If String.IsNullOrEmpty(HeaderString(19)) Then
                errCampos += "ClaveCliente,"
            End If

            If String.IsNullOrEmpty(HeaderString(20)) Then
                errCampos += "Receptor Rfc,"
            End If

            If String.IsNullOrEmpty(HeaderString(21)) Then
                errCampos += "Receptor Nombre Comercial,"
            End If

            If String.IsNullOrEmpty(HeaderString(22)) Then
                errCampos += "Receptor Razon Social ,"
            End If

            If String.IsNullOrEmpty(HeaderString(23)) Then
                errCampos += "Receptor Calle,"
            End If

            If String.IsNullOrEmpty(HeaderString(24)) Then
                errCampos += "Receptor noExterior,"
            End If

            If String.IsNullOrEmpty(HeaderString(27)) Then
                errCampos += "Receptor Colonia,"
            End If

            If String.IsNullOrEmpty(HeaderString(29)) Then
                errCampos += "Receptor Municipio,"
            End If

            If String.IsNullOrEmpty(HeaderString(30)) Then
                errCampos += "Receptor Estado,"
            End If

            If String.IsNullOrEmpty(HeaderString(31)) Then
                errCampos += "Receptor Pais,"
            End If

            If String.IsNullOrEmpty(HeaderString(32)) Then
                errCampos += "Receptor CodigoPostal,"
            End If

            If String.IsNullOrEmpty(HeaderString(41)) Then
                errCampos += "UsoCFDI,"
            End If

            If String.IsNullOrEmpty(HeaderString(42)) Then
                errCampos += "Subtotal,"
            End If

            If String.IsNullOrEmpty(HeaderString(51)) Then
                errCampos += "TasaIva,"
            End If

            If String.IsNullOrEmpty(HeaderString(52)) Then
                errCampos += "TotalIva,"
            End If

            If String.IsNullOrEmpty(HeaderString(53)) Then
                errCampos += "TotalImporte,"
            End If
            If errCampos <> "" Then
                ListaRes.Add("006")
                ListaRes.Add("Error en campos obligatorios")
                ListaRes.Add($"No se envió un campo obligatorio en el Layout ({errCampos}), se especifiacrá el campo.")
            End If
            Return ListaRes
        End Function
        ''' <summary>
        ''' Reads the series table from the book database through CONFIG.CONN_STRING_BOOK and keeps
        ''' rows with NUM_DOC above 0; the import reads its RFC_Emisor, TipoDocumento and Serie
        ''' columns. An empty table name returns Nothing, which the import treats as no series
        ''' configured. Errors are rethrown with the message only.
        ''' </summary>
        Public Function GetSeriesWelrolor() As DataTable
            Try
                Dim dbMaestra As New CLS_MAESTRA With {
                    .ConnectionString = CONFIG.CONN_STRING_BOOK
                }
                Dim nameTable As String = dbMaestra.GetHeaderTableName("Tab_CIAXTIPO_Welrolor")
                If Not String.IsNullOrEmpty(nameTable) Then
                    Dim Query As String = $"SELECT * FROM {nameTable} WHERE NUM_DOC > 0"
                    Return DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.CONN_STRING_BOOK)
                End If
                Return Nothing
            Catch ex As Exception
                Throw New System.Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Returns NUM_DOC of the first operation type described exactly as 'NOTAS DE CRÉDITO', or
        ''' 0 when no row matches; the physical table name comes from GetHeaderTableName.
        ''' </summary>
        Public Function GetNC() As Integer
            Dim dt As DataTable
            Dim dbMaestra As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim nameTable As String = dbMaestra.GetHeaderTableName("eFact_OperType")

            Dim TDoc As Integer = 0
            Dim Query As String = String.Format("select NUM_DOC from {0} where TypeDescription = 'NOTAS DE CRÉDITO'", nameTable)
            dt = DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
            If dt.Rows.Count > 0 Then
                ' Item returns an Object, which VB converts to Integer on assignment; a DBNull
                ' here would throw.
                TDoc = dt.Rows(0).Item("NUM_DOC")
            End If
            Return TDoc
        End Function
        ''' <summary>
        ''' Returns the first folio-table row for a series joined to its operation type, or Nothing.
        ''' The left join keeps series whose OperationType has no type row, with null type columns.
        ''' CFDType 1, 2 and 5 are labeled Ingreso, Egreso and pago, and any other value gives a
        ''' null label.
        ''' </summary>
        Public Function GetCatalogoSeries(ByVal Serie As String) As DataRow
            Dim dt As DataTable
            Dim dbMaestra As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim nameTableSerie As String = dbMaestra.GetHeaderTableName("eFact_Folios")
            Dim nameTableOperType As String = dbMaestra.GetHeaderTableName("eFact_OperType")

            Dim TDoc As Integer = 0
            ' Nothing becomes an empty string, and single quotes are doubled before the series
            ' goes into the query text, so O'X is searched as O'X.
            Dim Query As String = String.Format("SELECT EP.TypeDescription , EF.RFC,EF.Series ,EF.OperationType,EP.CFDType, CASE  WHEN EP.CFDType=1 THEN 'Ingreso' 
                                              when EP.CFDType=2 then 'Egreso' when EP.CFDType=5 then 'pago' end as 'tipo de comprobante'  
                                              FROM {0} EF LEFT OUTER JOIN {1} EP ON EF.OperationType = EP.NUM_DOC where Series='{2}'", nameTableSerie, nameTableOperType, If(Serie, "").Replace("'", "''"))
            dt = DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
            If dt.Rows.Count > 0 Then
                Return dt.Rows.Item(0)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Same contract as VerificarCamposObligatorios, over a whole payment file split as one
        ''' record, where field 0 is the record type. The caller passes at least 49 pieces, so
        ''' indexes 0 to 12 exist.
        ''' </summary>
        Public Function VerificarCamposObligatoriosPagos(ByVal HeaderString As String()) As List(Of String)
            Dim ListaRes As New List(Of String)
            Dim errCampos As String = ""

            If String.IsNullOrEmpty(HeaderString(0)) Then
                errCampos += "Header,"
            End If

            If String.IsNullOrEmpty(HeaderString(1)) Then
                errCampos += "Version,"
            End If

            If String.IsNullOrEmpty(HeaderString(2)) Then
                errCampos += "NoDeControl,"
            End If

            If String.IsNullOrEmpty(HeaderString(5)) Then
                errCampos += "RFC Cliente,"
            End If

            If String.IsNullOrEmpty(HeaderString(6)) Then
                errCampos += "Razon Social,"
            End If

            If String.IsNullOrEmpty(HeaderString(8)) Then
                errCampos += "FechaPago,"
            End If

            If String.IsNullOrEmpty(HeaderString(9)) Then
                errCampos += "FormaDePago,"
            End If

            If String.IsNullOrEmpty(HeaderString(10)) Then
                errCampos += "MonedaP,"
            End If

            If String.IsNullOrEmpty(HeaderString(12)) Then
                errCampos += "IdSucursal,"
            End If

            If errCampos <> "" Then
                ListaRes.Add("006")
                ListaRes.Add("Error en campos obligatorios")
                ListaRes.Add($"No se envió un campo obligatorio en el Layout ({errCampos}), se especifiacrá el campo.")
            End If
            Return ListaRes
        End Function
        ''' <summary>
        ''' Builds a new CLS_CompaniaBAL on the system connection string at each call and returns
        ''' the company RFC. A missing record or any exception gives an empty string, which the
        ''' callers then use as the emitter RFC without raising an error.
        ''' </summary>
        Private Function GetCompanyEmisorRfc() As String
            'Obteniendo Informacion de la Compania Emisora
            Dim oCompaniaBal As CLS_CompaniaBAL
            Dim oCompaniaInfo As CLS_CompaniaInfo
            Dim rfc As String = String.Empty
            Try
                oCompaniaBal = New CLS_CompaniaBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                oCompaniaInfo = oCompaniaBal.GetCompaniaInfo
                If oCompaniaInfo IsNot Nothing Then
                    rfc = oCompaniaInfo.Rfc
                End If
                Return rfc
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function
    End Class
End Namespace
