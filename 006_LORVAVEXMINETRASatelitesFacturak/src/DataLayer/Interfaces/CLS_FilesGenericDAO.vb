Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.TranslationLayer.Complementos
Imports System.IO
Imports System.Text
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Loads the pipe-separated layout files from gSystemConfig.InputDirectory into the invoicing
    ''' system. A document is a .dig header plus a .cpo concept file with the same base name, and an
    ''' optional .com foreign-trade complement; payments arrive as .pag files. Processed files are
    ''' archived in monthly folders. In Facturak_To_Welrolor mode a failed file also produces a .RES
    ''' response with a code.
    ''' </summary>
    Public Class CLS_FilesGenericDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "New"
        ''' <summary>
        ''' Passes the connection string to the base class. The inherited ConnectionString is what
        ''' GetNC, GetCatalogoSeries and the payment control-number check use. The series table and
        ''' the company RFC lookup use the global configuration strings instead.
        ''' </summary>
        Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
#End Region

#Region "Methods"

        ''' <summary>
        ''' Requires gSystemConfig and its InputDirectory and throws when either is missing.
        ''' ListRFcsInterface is read only in Facturak_To_Welrolor mode, where it must hold the
        ''' accepted emitter RFCs. A failure in one file is handled inside the loop and does not
        ''' stop the others.
        ''' </summary>
        Public Overridable Sub ImportDocuments(Optional ByVal ListRFcsInterface As List(Of CLS_ConfiguracionInfo) = Nothing)
            ' The outer Try catches configuration problems and failures that escape the per-file
            ' handlers, such as GetFiles on a missing folder or a failing series query. Each file
            ' has its own Try further down, so one bad file does not stop the others.
            Try

                ' Both configuration checks come before any database call. An incomplete
                ' configuration therefore throws before the interface, company or general settings
                ' are loaded.
                If Not gSystemConfig Is Nothing Then

                    ' The input folder must be a non-empty path. Whether the folder exists is not
                    ' tested here; GetFiles throws if it does not, and the outer catch reports
                    ' that.
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                        '29/08/2016: Agregar configuración para Procnasa
                        Dim InterfaseConfig As New CLS_ConfiguracionInfo
                        Dim InterfaseBAL As New CLS_ConfiguracionBAL
                        ' InterfaseType decides where the emitter RFC comes from. In MultiEmpresa
                        ' mode it is taken from the layout. In every other mode it comes from the
                        ' single company record returned by GetCompanyEmisorRfc.
                        InterfaseConfig = InterfaseBAL.LoadConfiguracionInterfase
                        '_____________________________________________________________

                        '31/08/2017: Obtener DBF de las Series de Welrolor
                        Dim dtSerie As DataTable
                        '_______________________________________________

                        'Obtiene los Datos de la empresa
                        Dim ObjBalCia As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                        ' The company record and the general configuration are loaded once per
                        ' run. Only the 4.0 layout reads them, as fallbacks when the layout leaves
                        ' the emitter's legal name (position 6) or tax regime (position 7) empty.
                        Dim ObjCompania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = ObjBalCia.GetCompaniaInfo

                        Dim BAL As New BusinessLayer.CLS_GeneralConfigBAL
                        Dim GeneralConfigInfo As New CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
                        ' LoadGeneralConfiguracion replaces the freshly created object. Only its
                        ' RegimenFiscal is read further down.
                        GeneralConfigInfo = BAL.LoadGeneralConfiguracion

                        'si tiene indicado el directorio de creacion de carpetas
                        Dim strNombreCarpeta As String = ""
                        Dim FilesArray As String()
                        ' GetFiles with a three-letter extension pattern such as *.dig also
                        ' returns files whose extension only starts with .dig, for example .digx.
                        ' That is why each file's extension is compared again inside the loop.
                        FilesArray = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")

                        ' SerieDoc is shared by every file of the run and is set only by the
                        ' series lookup in Facturak_To_Welrolor mode. The .RES response of a failed
                        ' file uses whatever value it holds at that moment.
                        Dim SerieDoc As String = ""

                        ' The .pag payment files are read only in the Else branch below. A run
                        ' that finds any .dig file therefore imports no payments; they wait for a
                        ' run whose input folder holds no .dig files.
                        If Not FilesArray Is Nothing AndAlso FilesArray.Length > 0 Then
                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                ' The series table is read once per run and only in
                                ' Facturak_To_Welrolor mode; in other modes dtSerie is never read.
                                dtSerie = GetSeriesWelrolor()
                            End If
                            ' Files are handled in the order GetFiles returns them. Readers,
                            ' strError and the header object are declared per iteration, so the
                            ' catch only touches what this file opened.
                            For Each strFile As String In FilesArray
                                ' InfoArchivo keeps the original input name and extension
                                ' throughout. Archive names, the stored file name and the .RES
                                ' response are all derived from it, even after the file has been
                                ' moved.
                                Dim InfoArchivo As New IO.FileInfo(strFile)

                                Dim encabezadoReader As StreamReader = Nothing
                                Dim conceptsReader As StreamReader = Nothing
                                Dim ComplementoReader As StreamReader = Nothing
                                ' strError holds the header path that the catch reopens to build
                                ' the .RES response. It is first set to the input path and is
                                ' moved to the archive path once the header has been moved.
                                Dim strError As String = ""
                                Try
                                    ' Exact, case-insensitive extension test: FAC_1.DIG passes,
                                    ' FAC_1.digx does not.
                                    If String.Compare(InfoArchivo.Extension, ".dig", True) = 0 Then
                                        Dim ArchivoEncabezado As String = InfoArchivo.FullName
                                        ' The paired files share the header's base name.
                                        ' C:\In\FA_7.dig gives C:\In\FA_7.cpo for the concepts and
                                        ' C:\In\FA_7.com for the foreign-trade complement.
                                        Dim ArchivoConceptos As String = Replace(InfoArchivo.FullName, InfoArchivo.Extension, ".cpo")
                                        Dim ArchivoComplemento As String = Replace(InfoArchivo.FullName, InfoArchivo.Extension, ".com")
                                        ' From here on, any failure in this file can be reported,
                                        ' because the catch has a header path to reopen.
                                        strError = ArchivoEncabezado

                                        'Verifica que existen los archivos para procesar (.dig , .cpo)
                                        If File.Exists(ArchivoEncabezado) AndAlso File.Exists(ArchivoConceptos) Then
                                            ' Header and concept files use the configured encoding
                                            ' through GetEncodingType. When the concept file is
                                            ' missing, nothing is opened and the Else branch at
                                            ' the end throws the detail-table error.
                                            encabezadoReader = New StreamReader(ArchivoEncabezado, GetEncodingType(gSystemConfig.Encoding))
                                            conceptsReader = New StreamReader(ArchivoConceptos, GetEncodingType(gSystemConfig.Encoding))

                                            If File.Exists(ArchivoComplemento) Then
                                                ' The foreign-trade complement is always read with
                                                ' the system default encoding, whatever
                                                ' gSystemConfig.Encoding says. Its reader is opened
                                                ' only when the file exists, so ComplementoReader
                                                ' stays Nothing otherwise.
                                                ComplementoReader = New StreamReader(ArchivoComplemento, System.Text.Encoding.Default)
                                            End If

                                            Dim strEncabezado As String = ""
                                            Dim FistHeaderString As String()

                                            ' encabezadoReader was just created, so this test
                                            ' passes whenever both required files exist.
                                            If Not encabezadoReader Is Nothing Then
                                                ' The whole header file is read at once and split on
                                                ' "|" below. A second line therefore does not start
                                                ' a new record; it continues the field list. Only
                                                ' the line count in Facturak_To_Welrolor mode rejects
                                                ' such a file.
                                                Dim StrReadFirstLine As String = encabezadoReader.ReadToEnd()
                                                'Verifica que en el archivo  encabezado no exista mas de un registro
                                                Dim layoutString As String
                                                ' cont counts the non-blank lines of the header
                                                ' file. It is filled only in Facturak_To_Welrolor
                                                ' mode and stays 0 otherwise, so the
                                                ' more-than-one-record check can fire only in that
                                                ' mode.
                                                Dim cont As Integer = 0

                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                    Dim TCEncabezadoReader As StreamReader

                                                    ' A second reader opens the same header file because
                                                    ' the first one has already been read to the end.
                                                    ' Each line that is neither empty nor a single space
                                                    ' adds one to cont: two data lines plus a trailing
                                                    ' blank line give 2.
                                                    TCEncabezadoReader = New StreamReader(ArchivoEncabezado, GetEncodingType(gSystemConfig.Encoding))
                                                    While Not TCEncabezadoReader.EndOfStream
                                                        layoutString = TCEncabezadoReader.ReadLine
                                                        If Not String.IsNullOrEmpty(layoutString) And layoutString <> " " Then
                                                            cont = cont + 1
                                                        End If
                                                    End While
                                                    ' The counting reader is closed right after
                                                    ' counting, so it does not hold the header open
                                                    ' while the file is later moved.
                                                    If Not TCEncabezadoReader Is Nothing Then
                                                        TCEncabezadoReader.Close()
                                                        TCEncabezadoReader.Dispose()
                                                    End If
                                                End If
                                                ' ReadToEnd returns an empty string rather than
                                                ' Nothing at the end of the stream. An empty header
                                                ' therefore still reaches the split, yields a single
                                                ' element, and fails on position 1 inside the
                                                ' per-file Try.
                                                If Not StrReadFirstLine Is Nothing Then
                                                    ' Split on "|" keeps empty fields. Because the
                                                    ' layout starts with a separator, element 0 is the
                                                    ' empty text before it and field numbering starts at
                                                    ' 1. For example, |3.3|RFC|I|15|... gives the
                                                    ' version 3.3 at 1 and the folio 15 at 4.
                                                    FistHeaderString = StrReadFirstLine.Split("|")

                                                    ' There is one operation header per file. Each of
                                                    ' the three layout branches fills this same object
                                                    ' and adds its concept lines to Detalle; it reaches
                                                    ' Insert only after the files are archived.
                                                    Dim ohHeader As New CLS_InterfaseGenericOperationInfo

                                                    ' Field 1 selects the layout. "3.3" goes here. "4.0"
                                                    ' uses the longest layout, which has an up-front
                                                    ' length check. Any other non-empty value uses the
                                                    ' older positional layout, where field 1 is the
                                                    ' document type.
                                                    If FistHeaderString(1) = "3.3" Then
                                                        With ohHeader
                                                            ' IIf evaluates both branches, so
                                                            ' GetCompanyEmisorRfc runs even in MultiEmpresa
                                                            ' mode; only the choice of result depends on
                                                            ' InterfaseType. The RFC is set first because the
                                                            ' Welrolor checks below compare against it.
                                                            .RfcEmisor = IIf(InterfaseConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(FistHeaderString, 2), GetCompanyEmisorRfc)
                                                            .Version = GetStringValue(FistHeaderString, 1)
                                                            .TipoComprobante.Descripcion = GetStringValue(FistHeaderString, 3)
                                                            ' The folio is read as a number, so leading zeros in
                                                            ' the text are not kept. The same position is used
                                                            ' again as the folio of any .RES response.
                                                            .FolioNumber = GetDecimalValue(FistHeaderString, 4)

                                                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                ' The line-count check runs inside the header parse,
                                                                ' after RfcEmisor and the folio are set. A header
                                                                ' with two non-blank lines throws the text that the
                                                                ' catch maps to code 025.
                                                                If cont > 1 Then
                                                                    Throw New Exception("Error se encontro mas de un registro en el Layout de encabezado.")
                                                                ElseIf Not dtSerie Is Nothing AndAlso dtSerie.Rows.Count > 0 Then
                                                                    ' ListRFcsInterface must not be Nothing here. The
                                                                    ' emitter RFC must equal the RfcCompany of at least
                                                                    ' one entry, otherwise the file fails with the text
                                                                    ' that the catch maps to code 028.
                                                                    Dim RFCComparado As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(ent) ent.RfcCompany = .RfcEmisor)

                                                                    If RFCComparado Is Nothing Or RFCComparado.Count = 0 Then
                                                                        Throw New System.Exception("Error en RFC Emisor del Layout.")

                                                                    End If
                                                                    ' The document type is the file name up to the first
                                                                    ' underscore: FA_000123.dig gives FA. A name with no
                                                                    ' underscore gives the whole name, extension
                                                                    ' included, which then matches no series row.
                                                                    Dim TipoDocumento As String = InfoArchivo.Name.Split("_")(0)
                                                                    Dim arrayFilasWelrolor As DataRow()
                                                                    ' The filter is built from the header's emitter RFC
                                                                    ' and the file-name prefix. The first matching row
                                                                    ' supplies the series; when no row matches, the
                                                                    ' series is blank rather than an error.
                                                                    arrayFilasWelrolor = dtSerie.Select(String.Format("RFC_Emisor='{0}' and TipoDocumento='{1}'", .RfcEmisor, TipoDocumento))
                                                                    If arrayFilasWelrolor.Count > 0 Then
                                                                        ' FolioSerie and the shared SerieDoc get the same
                                                                        ' value, so a later failure in this file reports
                                                                        ' that series in its .RES response.
                                                                        .FolioSerie = arrayFilasWelrolor(0)("Serie").ToString
                                                                        SerieDoc = arrayFilasWelrolor(0)("Serie").ToString
                                                                    Else
                                                                        .FolioSerie = ""
                                                                        SerieDoc = ""
                                                                    End If
                                                                Else
                                                                    .FolioSerie = ""
                                                                    SerieDoc = ""
                                                                End If
                                                            Else
                                                                ' Outside Facturak_To_Welrolor mode the series is taken
                                                                ' directly from position 5 of the layout.
                                                                .FolioSerie = GetStringValue(FistHeaderString, 5)
                                                            End If
                                                            ' Convert.ToInt32 on a decimal rounds to the nearest
                                                            ' integer, with halves going to the even neighbour:
                                                            ' 2.5 gives 2 and 3.5 gives 4. Position 7 is not
                                                            ' read by this layout.
                                                            .Sucursal.Id = Convert.ToInt32(GetDecimalValue(FistHeaderString, 6))

                                                            ' Payment form, terms, method and discount reason
                                                            ' are copied as text with no check against any
                                                            ' catalogue.
                                                            .FormaPago = GetStringValue(FistHeaderString, 8)
                                                            .CondicionesPago = GetStringValue(FistHeaderString, 9)
                                                            .MetodoPago = GetStringValue(FistHeaderString, 10)
                                                            .MotivoDescuento = GetStringValue(FistHeaderString, 11)

                                                            ' The currency text is compared literally below, so
                                                            ' only the exact upper-case MXN gets the rate
                                                            ' default.
                                                            .Moneda = GetStringValue(FistHeaderString, 12)
                                                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then

                                                                ' In Facturak_To_Welrolor mode a rate of 0 is accepted
                                                                ' only for MXN, where it becomes 1. Any other
                                                                ' currency with rate 0 throws the text that the
                                                                ' catch maps to code 033.
                                                                If GetStringValue(FistHeaderString, 12) = "MXN" Then
                                                                    .Paridad = If(GetDecimalValue(FistHeaderString, 13) = 0, 1, GetDecimalValue(FistHeaderString, 13))
                                                                Else
                                                                    If GetDecimalValue(FistHeaderString, 13) = 0 Then
                                                                        Throw New Exception("Error en el TipoCambio de la factura.")
                                                                    End If
                                                                    .Paridad = GetDecimalValue(FistHeaderString, 13)
                                                                End If
                                                            Else
                                                                ' Outside Facturak_To_Welrolor mode a rate is never
                                                                ' rejected. MXN with 0 becomes 1; any other currency
                                                                ' keeps the value sent. The And evaluates both
                                                                ' comparisons before choosing.
                                                                .Paridad = If(GetStringValue(FistHeaderString, 12) = "MXN" And GetDecimalValue(FistHeaderString, 13) = 0, 1, GetDecimalValue(FistHeaderString, 13))

                                                            End If
                                                            ' Positions 14 to 41 are copied one to one. The
                                                            ' delivery block keeps only the trade name, legal
                                                            ' name, street, state and country.
                                                            .NumeroControl = GetStringValue(FistHeaderString, 14)
                                                            .NumeroOrden = GetStringValue(FistHeaderString, 15)
                                                            .NumeroRemision = GetStringValue(FistHeaderString, 16)
                                                            .TipoRelacionCFDIRelacionado = GetStringValue(FistHeaderString, 17)
                                                            ' The related-CFDI type and UUID at 17 and 18 are
                                                            ' the fields named by response code 026.
                                                            .UUIDCFDIRelacionado = GetStringValue(FistHeaderString, 18)

                                                            ' The receiver block runs from the client key at 19
                                                            ' to the postal code at 32, with the email at 33.
                                                            .Receptor.ClaveCliente = GetStringValue(FistHeaderString, 19)
                                                            .Receptor.Rfc = GetStringValue(FistHeaderString, 20)
                                                            .Receptor.NombreComercial = GetStringValue(FistHeaderString, 21)
                                                            .Receptor.RazonSocial = GetStringValue(FistHeaderString, 22)
                                                            .Receptor.DomicilioFical.Calle = GetStringValue(FistHeaderString, 23)
                                                            .Receptor.DomicilioFical.noExterior = GetStringValue(FistHeaderString, 24)
                                                            .Receptor.DomicilioFical.noInterior = GetStringValue(FistHeaderString, 25)
                                                            .Receptor.DomicilioFical.Referencia = GetStringValue(FistHeaderString, 26)
                                                            .Receptor.DomicilioFical.Colonia = GetStringValue(FistHeaderString, 27)
                                                            .Receptor.DomicilioFical.Localidad = GetStringValue(FistHeaderString, 28)
                                                            .Receptor.DomicilioFical.Municipio = GetStringValue(FistHeaderString, 29)
                                                            .Receptor.DomicilioFical.Estado = GetStringValue(FistHeaderString, 30)
                                                            .Receptor.DomicilioFical.Pais = GetStringValue(FistHeaderString, 31)
                                                            .Receptor.DomicilioFical.CodigoPostal = GetStringValue(FistHeaderString, 32)

                                                            .Receptor.Email = GetStringValue(FistHeaderString, 33)

                                                            .EntregarA.NombreComercial = GetStringValue(FistHeaderString, 34)
                                                            .EntregarA.RazonSocial = GetStringValue(FistHeaderString, 35)
                                                            .EntregarA.DomicilioFical.Calle = GetStringValue(FistHeaderString, 36)

                                                            .EntregarA.DomicilioFical.Estado = GetStringValue(FistHeaderString, 37)
                                                            .EntregarA.DomicilioFical.Pais = GetStringValue(FistHeaderString, 38)
                                                            ' Foreign residence, foreign tax id and CFDI use
                                                            ' follow the delivery block.
                                                            .ResidenciaFiscal = GetStringValue(FistHeaderString, 39)
                                                            .NumRegIdTrib = GetStringValue(FistHeaderString, 40)
                                                            .UsoCFDI = GetStringValue(FistHeaderString, 41)

                                                            ' Totals and tax amounts are taken as sent. Nothing
                                                            ' here recomputes Subtotal or TotalImporte from the
                                                            ' concept lines.
                                                            .Subtotal = GetDecimalValue(FistHeaderString, 42)
                                                            .DescuentoPorciento = GetDecimalValue(FistHeaderString, 43)
                                                            .DescuentoImporte = GetDecimalValue(FistHeaderString, 44)

                                                            ' IEPS and ISH percentage and amount pairs are read
                                                            ' before the withholdings. The ISH pair may be
                                                            ' replaced later for the HOTEL prefix.
                                                            .IepsPorciento = GetDecimalValue(FistHeaderString, 45)
                                                            .IepsImporte = GetDecimalValue(FistHeaderString, 46)

                                                            .ISHPorciento = GetDecimalValue(FistHeaderString, 47)
                                                            .ISHImporte = GetDecimalValue(FistHeaderString, 48)

                                                            .IvaRetenido = GetDecimalValue(FistHeaderString, 49)
                                                            .IsrRetenido = GetDecimalValue(FistHeaderString, 50)
                                                            .TasaIva = GetDecimalValue(FistHeaderString, 51)
                                                            .TotalIva = GetDecimalValue(FistHeaderString, 52)
                                                            .TotalImporte = GetDecimalValue(FistHeaderString, 53)
                                                            .Estatus = GetStringValue(FistHeaderString, 54)

                                                            .Observaciones1 = GetStringValue(FistHeaderString, 55)
                                                            .Observaciones2 = GetStringValue(FistHeaderString, 56)
                                                            .Observaciones3 = GetStringValue(FistHeaderString, 57)
                                                            .Observaciones4 = GetStringValue(FistHeaderString, 58)
                                                            .Observaciones5 = GetStringValue(FistHeaderString, 59)
                                                            .Observaciones6 = GetStringValue(FistHeaderString, 60)
                                                            .Observaciones7 = GetStringValue(FistHeaderString, 61)
                                                            .Observaciones8 = GetStringValue(FistHeaderString, 62)
                                                            .Observaciones9 = GetStringValue(FistHeaderString, 63)
                                                            .Observaciones10 = GetStringValue(FistHeaderString, 64)

                                                            ' Positions 65 to 74 fill the ten extra numeric
                                                            ' fields in order.
                                                            .ExtraNumerico1 = GetDecimalValue(FistHeaderString, 65)
                                                            .ExtraNumerico2 = GetDecimalValue(FistHeaderString, 66)
                                                            .ExtraNumerico3 = GetDecimalValue(FistHeaderString, 67)
                                                            .ExtraNumerico4 = GetDecimalValue(FistHeaderString, 68)
                                                            .ExtraNumerico5 = GetDecimalValue(FistHeaderString, 69)
                                                            .ExtraNumerico6 = GetDecimalValue(FistHeaderString, 70)
                                                            .ExtraNumerico7 = GetDecimalValue(FistHeaderString, 71)
                                                            .ExtraNumerico8 = GetDecimalValue(FistHeaderString, 72)
                                                            .ExtraNumerico9 = GetDecimalValue(FistHeaderString, 73)
                                                            .ExtraNumerico10 = GetDecimalValue(FistHeaderString, 74)

                                                            ' esEditable is True only when position 75 is
                                                            ' exactly 1; 0, 2 or an empty field give False.
                                                            .esEditable = IIf(GetDecimalValue(FistHeaderString, 75) = 1, True, False)

                                                            ' Positions 76 to 80 describe an original fiscal
                                                            ' folio: account, series, folio, amount and date.
                                                            .NumCtaPago = GetStringValue(FistHeaderString, 76)
                                                            .SerieFolioFiscalOriginal = GetStringValue(FistHeaderString, 77)
                                                            .FolioFiscalOriginal = GetStringValue(FistHeaderString, 78)
                                                            .MontoFolioFiscalOriginal = GetDecimalValue(FistHeaderString, 79)
                                                            ' An empty or 0 date stores the fixed text 01/01/01
                                                            ' instead of being parsed.
                                                            If GetStringValue(FistHeaderString, 80) = "" OrElse GetStringValue(FistHeaderString, 80) = "0" Then
                                                                .FechaFolioFiscalOriginal = "01/01/01"
                                                            Else
                                                                ' With the fixed license serial value, the date is
                                                                ' parsed with CDate under the current culture and
                                                                ' must be less than 72 hours old: a date 10 hours
                                                                ' back is kept, one 80 hours back throws. Any other
                                                                ' serial parses through CLS_DateTime.ParseExact with
                                                                ' no age limit.
                                                                If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0000" Then
                                                                    If DateTime.Now.AddHours(-72) < CDate(GetStringValue(FistHeaderString, 80)) Then
                                                                        .FechaFolioFiscalOriginal = CDate(GetStringValue(FistHeaderString, 80))
                                                                    Else
                                                                        Throw New System.Exception("La factura no se puede timbrar porque han pasado más de 72 horas después de su emisión.")
                                                                    End If
                                                                Else
                                                                    .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(FistHeaderString, 80))
                                                                End If
                                                            End If

                                                            ' MontoCFDisRelacionados receives position 81 as raw
                                                            ' text. Position 82 is not read in this layout.
                                                            .MontoCFDisRelacionados = GetStringValue(FistHeaderString, 81)
                                                            ' The input file name, extension included, is stored
                                                            ' with the record.
                                                            .FacturakFileNameTXT = InfoArchivo.Name
                                                            ' For the HOTEL branch prefix, the lodging-tax
                                                            ' fields from positions 47 and 48 are overwritten by
                                                            ' the first two extra numbers. ExtraNumerico1 = 3
                                                            ' and ExtraNumerico2 = 45.6 give ISHPorciento 3 and
                                                            ' ISHImporte 45.6.
                                                            If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                .ISHPorciento = .ExtraNumerico1
                                                                .ISHImporte = .ExtraNumerico2

                                                            End If

                                                            ' For this one fixed emitter and receiver pair,
                                                            ' Observaciones2 and Observaciones4 are rewritten
                                                            ' from six characters abcdef to 20ef-cd-ab. Text
                                                            ' shorter than six characters makes Substring throw,
                                                            ' which fails the file.
                                                            If .RfcEmisor = "EMI010101AB1" AndAlso .Receptor.Rfc = "REC010101CD2" Then
                                                                .Observaciones2 = String.Format("20{0}-{1}-{2}", .Observaciones2.Substring(4, 2), .Observaciones2.Substring(2, 2), .Observaciones2.Substring(0, 2))   'Fecha Envio
                                                                .Observaciones4 = String.Format("20{0}-{1}-{2}", .Observaciones4.Substring(4, 2), .Observaciones4.Substring(2, 2), .Observaciones4.Substring(0, 2))    'fecha de variacion de precio
                                                            End If

                                                            ' A configured client message is appended after a
                                                            ' space, so it follows any text the layout put in
                                                            ' Observaciones3.
                                                            If Not String.IsNullOrEmpty(gSystemConfig.MessageToClient) Then
                                                                .Observaciones3 &= " " & gSystemConfig.MessageToClient
                                                            End If

                                                            ' IDCliente at 83 and local taxes at 84 are
                                                            ' optional. The length checks keep shorter 3.3 files
                                                            ' valid.
                                                            If FistHeaderString.Length > 83 Then
                                                                .IDCliente = GetDecimalValue(FistHeaderString, 83)


                                                            End If
                                                            If FistHeaderString.Length > 84 Then
                                                                .ImpuestosLocales = GetStringValue(FistHeaderString, 84)
                                                            End If
                                                        End With 'OperationHeader

                                                        ' OBTENGO PRECIOS
                                                        While Not conceptsReader.EndOfStream
                                                            ' Each concept line is read on its own. Blank lines
                                                            ' and lines that do not start with "|" are skipped
                                                            ' without error.
                                                            strEncabezado = conceptsReader.ReadLine()
                                                            ' Strings.Split of a line such as |x|01010101|2|...
                                                            ' puts the empty text before the first bar at 0.
                                                            ' Position 1 is not read, and the product key is at
                                                            ' 2.
                                                            Dim dataArray As String() = Microsoft.VisualBasic.Strings.Split(strEncabezado, "|")
                                                            ' The Trim test comes before Substring, and AndAlso
                                                            ' stops at the first False, so an empty or all-space
                                                            ' line never reaches Substring(0, 1).
                                                            If Not dataArray Is Nothing AndAlso Not strEncabezado.Trim = String.Empty AndAlso strEncabezado.Substring(0, 1) = "|" Then
                                                                Dim OperationDetaiInfoItem As New CLS_OperacionDetalleInfo
                                                                With OperationDetaiInfoItem
                                                                    .ClaveProdServ = GetStringValue(dataArray, 2)
                                                                    .Cantidad = GetDecimalValue(dataArray, 3)
                                                                    .ClaveUnidad = GetStringValue(dataArray, 4)
                                                                    ' A unit text that IsNumeric accepts is replaced: 12
                                                                    ' becomes NO APLICA, while PZA stays PZA.
                                                                    .Unidades = IIf(IsNumeric(GetStringValue(dataArray, 5)), "NO APLICA", GetStringValue(dataArray, 5))
                                                                    .Identificacion = GetStringValue(dataArray, 6)
                                                                    .Codigo = GetStringValue(dataArray, 7)
                                                                    .Descripcion = GetStringValue(dataArray, 8)
                                                                    ' Unit value, discounts, VAT, IEPS, amount and
                                                                    ' withholdings are taken as sent, with no check that
                                                                    ' they add up.
                                                                    .ValorUnitario = GetDecimalValue(dataArray, 9)
                                                                    .DescuentoPorciento = GetDecimalValue(dataArray, 10)
                                                                    .DescuentoImporte = GetDecimalValue(dataArray, 11)
                                                                    .IvaPorciento = GetDecimalValue(dataArray, 12)
                                                                    .IvaImporte = GetDecimalValue(dataArray, 13)

                                                                    .IepsPorcentaje = GetDecimalValue(dataArray, 14)
                                                                    .IepsImporte = GetDecimalValue(dataArray, 15)

                                                                    .Importe = GetDecimalValue(dataArray, 16)
                                                                    .IVARetPorcentaje = GetDecimalValue(dataArray, 17)
                                                                    .IVARetImporte = GetDecimalValue(dataArray, 18)
                                                                    .ISRRetPorcentaje = GetDecimalValue(dataArray, 19)
                                                                    .ISRRetImporte = GetDecimalValue(dataArray, 20)
                                                                    ' Customs fields sent as 0 are stored as empty text;
                                                                    ' any other value is stored as sent.
                                                                    .Pedimento = IIf(String.Compare(GetStringValue(dataArray, 21), "0", True) = 0, "", GetStringValue(dataArray, 21))
                                                                    .FhaPedimento = IIf(String.Compare(GetStringValue(dataArray, 22), "0", True) = 0, "", GetStringValue(dataArray, 22))
                                                                    .AduanaPedimento = IIf(String.Compare(GetStringValue(dataArray, 23), "0", True) = 0, "", GetStringValue(dataArray, 23))
                                                                    ' Positions 24 to 33 fill the ten line observations
                                                                    ' and 34 to 43 the ten extra numbers.
                                                                    .Observaciones = GetStringValue(dataArray, 24)
                                                                    .Observaciones2 = GetStringValue(dataArray, 25)
                                                                    .Observaciones3 = GetStringValue(dataArray, 26)
                                                                    .Observaciones4 = GetStringValue(dataArray, 27)
                                                                    .Observaciones5 = GetStringValue(dataArray, 28)
                                                                    .Observaciones6 = GetStringValue(dataArray, 29)
                                                                    .Observaciones7 = GetStringValue(dataArray, 30)
                                                                    .Observaciones8 = GetStringValue(dataArray, 31)
                                                                    .Observaciones9 = GetStringValue(dataArray, 32)
                                                                    .Observaciones10 = GetStringValue(dataArray, 33)

                                                                    .ExtraNumerico1 = GetDecimalValue(dataArray, 34)
                                                                    .ExtraNumerico2 = GetDecimalValue(dataArray, 35)
                                                                    .ExtraNumerico3 = GetDecimalValue(dataArray, 36)
                                                                    .ExtraNumerico4 = GetDecimalValue(dataArray, 37)
                                                                    .ExtraNumerico5 = GetDecimalValue(dataArray, 38)
                                                                    .ExtraNumerico6 = GetDecimalValue(dataArray, 39)
                                                                    .ExtraNumerico7 = GetDecimalValue(dataArray, 40)
                                                                    .ExtraNumerico8 = GetDecimalValue(dataArray, 41)
                                                                    .ExtraNumerico9 = GetDecimalValue(dataArray, 42)
                                                                    .ExtraNumerico10 = GetDecimalValue(dataArray, 43)

                                                                    ' The two exclusion flags are True only for an exact
                                                                    ' 1.
                                                                    .ExcluirDelCFD = IIf(GetDecimalValue(dataArray, 44) = 1, True, False)
                                                                    .ExcluirDeImpresion = IIf(GetDecimalValue(dataArray, 45) = 1, True, False)

                                                                    ' The property-account field at 46 is optional.
                                                                    If dataArray.Length > 46 Then
                                                                        .CuentaPredial = GetStringValue(dataArray, 46)
                                                                    End If
                                                                End With

                                                                ' Lines are added in file order, so Detalle keeps
                                                                ' the .cpo order.
                                                                ohHeader.Detalle.Add(OperationDetaiInfoItem)
                                                            End If

                                                        End While
                                                    ElseIf Not String.IsNullOrEmpty(FistHeaderString(1)) AndAlso FistHeaderString(1) <> "4.0" Then
                                                        With ohHeader
                                                            ' RfcEmisor always comes from the company record
                                                            ' here, even in MultiEmpresa mode, and the Welrolor
                                                            ' RFC and series checks are not run.
                                                            .RfcEmisor = GetCompanyEmisorRfc()

                                                            .TipoComprobante.Descripcion = GetStringValue(FistHeaderString, 1)

                                                            ' Folio, series and branch sit two positions earlier
                                                            ' than in 3.3.
                                                            .FolioNumber = GetDecimalValue(FistHeaderString, 2)
                                                            ' The series always comes from position 3. It is
                                                            ' also the text used for the archive subfolder.
                                                            .FolioSerie = GetStringValue(FistHeaderString, 3)
                                                            .Sucursal.Id = Convert.ToInt32(GetDecimalValue(FistHeaderString, 4))

                                                            .FormaPago = GetStringValue(FistHeaderString, 6)
                                                            .CondicionesPago = GetStringValue(FistHeaderString, 7)
                                                            .MetodoPago = GetStringValue(FistHeaderString, 8)
                                                            .MotivoDescuento = GetStringValue(FistHeaderString, 9)

                                                            .Moneda = GetStringValue(FistHeaderString, 10)
                                                            ' Paridad is copied as sent in every mode, with no
                                                            ' MXN default and no zero check.
                                                            .Paridad = GetDecimalValue(FistHeaderString, 11)
                                                            .NumeroControl = GetStringValue(FistHeaderString, 12)
                                                            .NumeroOrden = GetStringValue(FistHeaderString, 13)
                                                            .NumeroRemision = GetStringValue(FistHeaderString, 14)

                                                            ' The receiver block runs from 15 to 28, with the
                                                            ' email at 29. The delivery block keeps trade name,
                                                            ' legal name, street and state only.
                                                            .Receptor.ClaveCliente = GetStringValue(FistHeaderString, 15)
                                                            .Receptor.Rfc = GetStringValue(FistHeaderString, 16)
                                                            .Receptor.NombreComercial = GetStringValue(FistHeaderString, 17)
                                                            .Receptor.RazonSocial = GetStringValue(FistHeaderString, 18)
                                                            .Receptor.DomicilioFical.Calle = GetStringValue(FistHeaderString, 19)
                                                            .Receptor.DomicilioFical.noExterior = GetStringValue(FistHeaderString, 20)
                                                            .Receptor.DomicilioFical.noInterior = GetStringValue(FistHeaderString, 21)
                                                            .Receptor.DomicilioFical.Referencia = GetStringValue(FistHeaderString, 22)
                                                            .Receptor.DomicilioFical.Colonia = GetStringValue(FistHeaderString, 23)
                                                            .Receptor.DomicilioFical.Localidad = GetStringValue(FistHeaderString, 24)
                                                            .Receptor.DomicilioFical.Municipio = GetStringValue(FistHeaderString, 25)
                                                            .Receptor.DomicilioFical.Estado = GetStringValue(FistHeaderString, 26)
                                                            .Receptor.DomicilioFical.Pais = GetStringValue(FistHeaderString, 27)
                                                            .Receptor.DomicilioFical.CodigoPostal = GetStringValue(FistHeaderString, 28)

                                                            .Receptor.Email = GetStringValue(FistHeaderString, 29)


                                                            .EntregarA.NombreComercial = GetStringValue(FistHeaderString, 30)
                                                            .EntregarA.RazonSocial = GetStringValue(FistHeaderString, 31)
                                                            .EntregarA.DomicilioFical.Calle = GetStringValue(FistHeaderString, 32)

                                                            .EntregarA.DomicilioFical.Estado = GetStringValue(FistHeaderString, 33)


                                                            ' Subtotal through total VAT are read from 34 to 40,
                                                            ' with no IEPS fields in between.
                                                            .Subtotal = GetDecimalValue(FistHeaderString, 34)
                                                            .DescuentoPorciento = GetDecimalValue(FistHeaderString, 35)
                                                            .DescuentoImporte = GetDecimalValue(FistHeaderString, 36)
                                                            .IvaRetenido = GetDecimalValue(FistHeaderString, 37)
                                                            .IsrRetenido = GetDecimalValue(FistHeaderString, 38)
                                                            .TasaIva = GetDecimalValue(FistHeaderString, 39)
                                                            .TotalIva = GetDecimalValue(FistHeaderString, 40)


                                                            ' The ISH fields start at 0. They are filled only
                                                            ' when the optional positions 56 and 57 exist, or
                                                            ' replaced for the HOTEL prefix.
                                                            .ISHPorciento = 0
                                                            .ISHImporte = 0
                                                            .TotalImporte = GetDecimalValue(FistHeaderString, 41)
                                                            .Estatus = GetStringValue(FistHeaderString, 42)

                                                            .Observaciones1 = GetStringValue(FistHeaderString, 43)
                                                            .Observaciones2 = GetStringValue(FistHeaderString, 44)
                                                            .Observaciones3 = GetStringValue(FistHeaderString, 45)
                                                            .Observaciones4 = GetStringValue(FistHeaderString, 46)
                                                            .Observaciones5 = GetStringValue(FistHeaderString, 47)

                                                            ' Only five extra numbers are fixed here; the other
                                                            ' five are optional, at 68 to 72.
                                                            .ExtraNumerico1 = GetDecimalValue(FistHeaderString, 48)
                                                            .ExtraNumerico2 = GetDecimalValue(FistHeaderString, 49)
                                                            .ExtraNumerico3 = GetDecimalValue(FistHeaderString, 50)
                                                            .ExtraNumerico4 = GetDecimalValue(FistHeaderString, 51)
                                                            .ExtraNumerico5 = GetDecimalValue(FistHeaderString, 52)

                                                            ' Everything from position 53 on is optional and
                                                            ' read only when the array is long enough. Shorter
                                                            ' files leave those properties at their defaults.
                                                            If (FistHeaderString.Length > 53) Then
                                                                .esEditable = IIf(GetDecimalValue(FistHeaderString, 53) = 1, True, False)
                                                            End If
                                                            If (FistHeaderString.Length > 54) Then
                                                                .IepsPorciento = GetDecimalValue(FistHeaderString, 54)
                                                            End If
                                                            If (FistHeaderString.Length > 55) Then
                                                                .IepsImporte = GetDecimalValue(FistHeaderString, 55)
                                                            End If
                                                            If (FistHeaderString.Length > 56) Then
                                                                .ISHPorciento = GetDecimalValue(FistHeaderString, 56)
                                                            End If
                                                            If (FistHeaderString.Length > 57) Then
                                                                .ISHImporte = GetDecimalValue(FistHeaderString, 57)
                                                            End If

                                                            ' The file name is stored before the optional tail
                                                            ' is read, so it is set even for the shortest files.
                                                            .FacturakFileNameTXT = InfoArchivo.Name
                                                            If FistHeaderString.Length > 58 Then
                                                                .NumCtaPago = GetStringValue(FistHeaderString, 58)
                                                            End If

                                                            If FistHeaderString.Length > 59 Then

                                                                .SerieFolioFiscalOriginal = GetStringValue(FistHeaderString, 59)
                                                            End If

                                                            If FistHeaderString.Length > 60 Then

                                                                .FolioFiscalOriginal = GetStringValue(FistHeaderString, 60)
                                                            End If

                                                            If FistHeaderString.Length > 61 Then

                                                                .MontoFolioFiscalOriginal = GetDecimalValue(FistHeaderString, 61)
                                                            End If

                                                            If FistHeaderString.Length > 62 Then

                                                                ' An empty date at 62 leaves
                                                                ' FechaFolioFiscalOriginal untouched. The 3.3 and
                                                                ' 4.0 layouts store 01/01/01 instead.
                                                                If Not String.IsNullOrEmpty(GetStringValue(FistHeaderString, 62)) Then
                                                                    .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(FistHeaderString, 62))
                                                                End If
                                                            End If

                                                            ' Observaciones6 to 10 come from 63 to 67 in this
                                                            ' layout, after the folio fields rather than next to
                                                            ' the other observations.
                                                            If FistHeaderString.Length > 63 Then

                                                                .Observaciones6 = GetStringValue(FistHeaderString, 63)
                                                            End If

                                                            If FistHeaderString.Length > 64 Then

                                                                .Observaciones7 = GetStringValue(FistHeaderString, 64)
                                                            End If

                                                            If FistHeaderString.Length > 65 Then

                                                                .Observaciones8 = GetStringValue(FistHeaderString, 65)
                                                            End If

                                                            If FistHeaderString.Length > 66 Then

                                                                .Observaciones9 = GetStringValue(FistHeaderString, 66)
                                                            End If

                                                            If FistHeaderString.Length > 67 Then

                                                                .Observaciones10 = GetStringValue(FistHeaderString, 67)
                                                            End If

                                                            If FistHeaderString.Length > 68 Then

                                                                .ExtraNumerico6 = GetDecimalValue(FistHeaderString, 68)
                                                            End If

                                                            If FistHeaderString.Length > 69 Then

                                                                .ExtraNumerico7 = GetDecimalValue(FistHeaderString, 69)
                                                            End If

                                                            If FistHeaderString.Length > 70 Then

                                                                .ExtraNumerico8 = GetDecimalValue(FistHeaderString, 70)
                                                            End If

                                                            If FistHeaderString.Length > 71 Then

                                                                .ExtraNumerico9 = GetDecimalValue(FistHeaderString, 71)
                                                            End If

                                                            If FistHeaderString.Length > 72 Then

                                                                .ExtraNumerico10 = GetDecimalValue(FistHeaderString, 72)
                                                            End If

                                                            If FistHeaderString.Length > 73 Then

                                                                ' PDFFile exists only in this layout and is read as
                                                                ' a number.
                                                                .PDFFile = GetDecimalValue(FistHeaderString, 73)
                                                            End If

                                                            ' The HOTEL override runs after the optional ISH
                                                            ' positions are read, so for that prefix it always
                                                            ' wins.
                                                            If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                .ISHPorciento = .ExtraNumerico1
                                                                .ISHImporte = .ExtraNumerico2

                                                            End If

                                                        End With 'OperationHeader


                                                        ' Concept lines of the older layout start with the
                                                        ' quantity at position 2 and carry no product or
                                                        ' unit keys. Positions from 14 on are optional.
                                                        While Not conceptsReader.EndOfStream
                                                            strEncabezado = conceptsReader.ReadLine()
                                                            Dim dataArray As String() = Microsoft.VisualBasic.Strings.Split(strEncabezado, "|")
                                                            ' The same blank-line and leading-bar filter applies
                                                            ' as in the 3.3 concepts.
                                                            If Not dataArray Is Nothing AndAlso Not strEncabezado.Trim = String.Empty AndAlso strEncabezado.Substring(0, 1) = "|" Then


                                                                Dim OperationDetaiInfoItem As New CLS_OperacionDetalleInfo
                                                                With OperationDetaiInfoItem
                                                                    .Cantidad = GetDecimalValue(dataArray, 2)
                                                                    .Unidades = IIf(IsNumeric(GetStringValue(dataArray, 3)), "NO APLICA", GetStringValue(dataArray, 3))
                                                                    .Identificacion = GetStringValue(dataArray, 4)
                                                                    .Codigo = GetStringValue(dataArray, 5)
                                                                    .Descripcion = GetStringValue(dataArray, 6)
                                                                    .ValorUnitario = GetDecimalValue(dataArray, 7)
                                                                    .DescuentoPorciento = GetDecimalValue(dataArray, 8)
                                                                    .DescuentoImporte = GetDecimalValue(dataArray, 9)
                                                                    .IvaPorciento = GetDecimalValue(dataArray, 10)
                                                                    .IvaImporte = GetDecimalValue(dataArray, 11)
                                                                    .Importe = GetDecimalValue(dataArray, 12)

                                                                    .Observaciones = GetStringValue(dataArray, 13)
                                                                    ' Customs values are copied as sent here, 0
                                                                    ' included, whereas the 3.3 and 4.0 layouts turn a 0
                                                                    ' into empty text.
                                                                    If dataArray.Length > 14 Then
                                                                        .Pedimento = GetStringValue(dataArray, 14)

                                                                    End If
                                                                    If dataArray.Length > 15 Then
                                                                        .FhaPedimento = GetStringValue(dataArray, 15)

                                                                    End If
                                                                    If dataArray.Length > 16 Then
                                                                        .AduanaPedimento = GetStringValue(dataArray, 16)

                                                                    End If
                                                                    ' IEPS percentage and amount sit after the customs
                                                                    ' fields in this layout.
                                                                    If dataArray.Length > 17 Then
                                                                        .IepsPorcentaje = GetDecimalValue(dataArray, 17)

                                                                    End If
                                                                    If dataArray.Length > 18 Then
                                                                        .IepsImporte = GetDecimalValue(dataArray, 18)

                                                                    End If
                                                                    If dataArray.Length > 19 Then
                                                                        .Observaciones2 = GetStringValue(dataArray, 19)

                                                                    End If
                                                                    If dataArray.Length > 20 Then
                                                                        .Observaciones3 = GetStringValue(dataArray, 20)

                                                                    End If
                                                                    If dataArray.Length > 21 Then
                                                                        .Observaciones4 = GetStringValue(dataArray, 21)

                                                                    End If
                                                                    If dataArray.Length > 22 Then
                                                                        .Observaciones5 = GetStringValue(dataArray, 22)

                                                                    End If
                                                                    If dataArray.Length > 23 Then
                                                                        .ExtraNumerico1 = GetDecimalValue(dataArray, 23)

                                                                    End If
                                                                    If dataArray.Length > 24 Then
                                                                        .ExtraNumerico2 = GetDecimalValue(dataArray, 24)

                                                                    End If
                                                                    If dataArray.Length > 25 Then
                                                                        .ExtraNumerico3 = GetDecimalValue(dataArray, 25)

                                                                    End If
                                                                    If dataArray.Length > 26 Then
                                                                        .ExtraNumerico4 = GetDecimalValue(dataArray, 26)

                                                                    End If
                                                                    If dataArray.Length > 27 Then
                                                                        .ExtraNumerico5 = GetDecimalValue(dataArray, 27)

                                                                    End If
                                                                    If dataArray.Length > 28 Then
                                                                        ' Convert.ToBoolean on a number is True for any
                                                                        ' nonzero value. Here 2 or 0.5 also exclude the
                                                                        ' line, while the 3.3 and 4.0 layouts need exactly
                                                                        ' 1.
                                                                        .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(dataArray, 28))
                                                                    End If
                                                                    If dataArray.Length > 29 Then
                                                                        .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(dataArray, 29))
                                                                    End If

                                                                    ' Observaciones6 to 10 and ExtraNumerico6 to 10 come
                                                                    ' last, from 30 to 39.
                                                                    If dataArray.Length > 30 Then
                                                                        .Observaciones6 = GetStringValue(dataArray, 30)

                                                                    End If
                                                                    If dataArray.Length > 31 Then
                                                                        .Observaciones7 = GetStringValue(dataArray, 31)

                                                                    End If
                                                                    If dataArray.Length > 32 Then
                                                                        .Observaciones8 = GetStringValue(dataArray, 32)

                                                                    End If
                                                                    If dataArray.Length > 33 Then
                                                                        .Observaciones9 = GetStringValue(dataArray, 33)

                                                                    End If
                                                                    If dataArray.Length > 34 Then
                                                                        .Observaciones10 = GetStringValue(dataArray, 34)

                                                                    End If
                                                                    If dataArray.Length > 35 Then
                                                                        .ExtraNumerico6 = GetDecimalValue(dataArray, 35)

                                                                    End If
                                                                    If dataArray.Length > 36 Then
                                                                        .ExtraNumerico7 = GetDecimalValue(dataArray, 36)

                                                                    End If
                                                                    If dataArray.Length > 37 Then
                                                                        .ExtraNumerico8 = GetDecimalValue(dataArray, 37)

                                                                    End If
                                                                    If dataArray.Length > 38 Then
                                                                        .ExtraNumerico9 = GetDecimalValue(dataArray, 38)

                                                                    End If
                                                                    If dataArray.Length > 39 Then
                                                                        .ExtraNumerico10 = GetDecimalValue(dataArray, 39)

                                                                    End If

                                                                End With

                                                                ' Each concept object is created per line, so no
                                                                ' values carry over between lines.
                                                                ohHeader.Detalle.Add(OperationDetaiInfoItem)

                                                            End If
                                                        End While
                                                    ElseIf FistHeaderString(1) = "4.0" Then

                                                        'Inicia la creacion de la clase para almacenar la informacion del layout de la versión 4.0
                                                        If FistHeaderString.Length < 88 Then
                                                            ' A 4.0 header with fewer than 88 fields fails
                                                            ' before any field is read. The message is not one
                                                            ' of the recognized texts, so the catch classifies
                                                            ' it by field count: under 83 fields gives 005,
                                                            ' otherwise the required-field check or 013.
                                                            Throw New System.Exception("No se tiene la cantidad de datos necesarios separados por |")
                                                        Else

                                                            With ohHeader

                                                                ' Several 4.0 fields are read with a third argument
                                                                ' of True, which the older layouts never pass.
                                                                .Version = GetStringValue(FistHeaderString, 1, True)

                                                                ' Unlike IIf in the 3.3 branch, If short-circuits,
                                                                ' so GetCompanyEmisorRfc is called only outside
                                                                ' MultiEmpresa mode.
                                                                .RfcEmisor = If(InterfaseConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(FistHeaderString, 5, True), GetCompanyEmisorRfc())
                                                                ' The test reads position 25, which this layout also
                                                                ' stores as the receiver's client key. On a match,
                                                                ' periodicity, months and year at 2 to 4 are read
                                                                ' with the flag True, and the year goes through
                                                                ' CInt, so non-numeric text fails the file.
                                                                If GetStringValue(FistHeaderString, 25) = "XAXX010101000" Then
                                                                    .Periodicidad = GetStringValue(FistHeaderString, 2, True)
                                                                    .Meses = GetStringValue(FistHeaderString, 3, True)
                                                                    .Anio = CInt(GetStringValue(FistHeaderString, 4, True))
                                                                Else
                                                                    .Periodicidad = GetStringValue(FistHeaderString, 2, False)
                                                                    .Meses = GetStringValue(FistHeaderString, 3, False)
                                                                    ' Otherwise an empty year leaves Anio as Nothing,
                                                                    ' and a non-empty one is converted implicitly on
                                                                    ' assignment.
                                                                    .Anio = If(String.IsNullOrEmpty(GetStringValue(FistHeaderString, 4, False)), Nothing, GetStringValue(FistHeaderString, 4, False))
                                                                End If
                                                                ' An empty legal name or tax regime falls back to
                                                                ' the company record or the general configuration
                                                                ' loaded before the loop.
                                                                .RazonSocial = If(String.IsNullOrEmpty(GetStringValue(FistHeaderString, 6)), ObjCompania.RazonSocial, GetStringValue(FistHeaderString, 6, True))
                                                                .RegimenFiscal = If(String.IsNullOrEmpty(GetStringValue(FistHeaderString, 7)), GeneralConfigInfo.RegimenFiscal, GetStringValue(FistHeaderString, 7, True))
                                                                .FacAtrAdquirente = GetStringValue(FistHeaderString, 8)
                                                                .TipoComprobante.Descripcion = GetStringValue(FistHeaderString, 9, True)
                                                                ' The folio is at position 10 in this layout. The
                                                                ' .RES response still takes its folio from position
                                                                ' 4 of the raw header.
                                                                .FolioNumber = GetDecimalValue(FistHeaderString, 10)
                                                                'validacion para saber si se esta utilizando la serie de welrolor
                                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                    ' This is the same series lookup as in the 3.3
                                                                    ' branch, with the same 025 and 028 failures. It
                                                                    ' runs after RfcEmisor is known, because the lookup
                                                                    ' filters on it.
                                                                    If cont > 1 Then
                                                                        Throw New Exception("Error se encontro mas de un registro en el Layout de encabezado.")
                                                                    ElseIf Not dtSerie Is Nothing AndAlso dtSerie.Rows.Count > 0 Then
                                                                        Dim RFCComparado As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(ent) ent.RfcCompany = .RfcEmisor)

                                                                        If RFCComparado Is Nothing Or RFCComparado.Count = 0 Then
                                                                            Throw New System.Exception("Error en RFC Emisor del Layout.")

                                                                        End If
                                                                        ' The document type is again the file-name text
                                                                        ' before the first underscore.
                                                                        Dim TipoDocumento As String = InfoArchivo.Name.Split("_")(0)
                                                                        Dim arrayFilasWelrolor As DataRow()
                                                                        arrayFilasWelrolor = dtSerie.Select(String.Format("RFC_Emisor='{0}' and TipoDocumento='{1}'", .RfcEmisor, TipoDocumento))
                                                                        If arrayFilasWelrolor.Count > 0 Then
                                                                            .FolioSerie = arrayFilasWelrolor(0)("Serie").ToString
                                                                            SerieDoc = arrayFilasWelrolor(0)("Serie").ToString
                                                                        Else
                                                                            .FolioSerie = ""
                                                                            SerieDoc = ""
                                                                        End If
                                                                    Else
                                                                        .FolioSerie = ""
                                                                        SerieDoc = ""
                                                                    End If
                                                                Else
                                                                    ' Outside Facturak_To_Welrolor mode the series is
                                                                    ' position 11, which is also the text used for the
                                                                    ' archive subfolder.
                                                                    .FolioSerie = GetStringValue(FistHeaderString, 11, True)
                                                                End If

                                                                ' Position 13 is not read by this layout.
                                                                .Sucursal.Id = Convert.ToInt32(GetDecimalValue(FistHeaderString, 12))
                                                                .FormaPago = GetStringValue(FistHeaderString, 14)
                                                                .CondicionesPago = GetStringValue(FistHeaderString, 15)
                                                                .MetodoPago = GetStringValue(FistHeaderString, 16)
                                                                .MotivoDescuento = GetStringValue(FistHeaderString, 17)


                                                                .Moneda = GetStringValue(FistHeaderString, 18, True)

                                                                ' In the 4.0 layout Paridad is assigned only in
                                                                ' Facturak_To_Welrolor mode; in other modes it is not
                                                                ' set by this method.
                                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then

                                                                    If GetStringValue(FistHeaderString, 18) = "MXN" Then
                                                                        .Paridad = If(GetDecimalValue(FistHeaderString, 19) = 0, 1, GetDecimalValue(FistHeaderString, 19))
                                                                    Else
                                                                        If GetDecimalValue(FistHeaderString, 19) = 0 Then
                                                                            Throw New Exception("Error en el TipoCambio de la factura.")
                                                                        End If
                                                                        .Paridad = GetDecimalValue(FistHeaderString, 19)
                                                                    End If
                                                                End If


                                                                ' Control, order and remission numbers come from 20
                                                                ' to 22, and the related-CFDI type and UUID from 23
                                                                ' and 24.
                                                                .NumeroControl = GetStringValue(FistHeaderString, 20, True)
                                                                .NumeroOrden = GetStringValue(FistHeaderString, 21)
                                                                .NumeroRemision = GetStringValue(FistHeaderString, 22)
                                                                .TipoRelacionCFDIRelacionado = GetStringValue(FistHeaderString, 23)
                                                                .UUIDCFDIRelacionado = GetStringValue(FistHeaderString, 24)

                                                                .Receptor.ClaveCliente = GetStringValue(FistHeaderString, 25)
                                                                .Receptor.Rfc = GetStringValue(FistHeaderString, 26, True)
                                                                .Receptor.NombreComercial = GetStringValue(FistHeaderString, 27)
                                                                .Receptor.RazonSocial = GetStringValue(FistHeaderString, 28)
                                                                ' The receiver tax regime at 29 is stored both on
                                                                ' the header and on its Receptor.
                                                                .RegimenFiscalReceptor = GetStringValue(FistHeaderString, 29)
                                                                .Receptor.RegimenFiscalReceptor = GetStringValue(FistHeaderString, 29)
                                                                .Receptor.DomicilioFical.Calle = GetStringValue(FistHeaderString, 30)
                                                                .Receptor.DomicilioFical.noExterior = GetStringValue(FistHeaderString, 31)
                                                                .Receptor.DomicilioFical.noInterior = GetStringValue(FistHeaderString, 32)
                                                                .Receptor.DomicilioFical.Referencia = GetStringValue(FistHeaderString, 33)
                                                                .Receptor.DomicilioFical.Colonia = GetStringValue(FistHeaderString, 34)
                                                                .Receptor.DomicilioFical.Localidad = GetStringValue(FistHeaderString, 35)
                                                                .Receptor.DomicilioFical.Municipio = GetStringValue(FistHeaderString, 36)
                                                                .Receptor.DomicilioFical.Estado = GetStringValue(FistHeaderString, 37)
                                                                .Receptor.DomicilioFical.Pais = GetStringValue(FistHeaderString, 38)
                                                                .Receptor.DomicilioFical.CodigoPostal = GetStringValue(FistHeaderString, 39, True)
                                                                .Receptor.Email = GetStringValue(FistHeaderString, 40)
                                                                ' Position 46 feeds both Receptor.ResidenciaFiscal
                                                                ' and the header ResidenciaFiscal below.
                                                                .Receptor.ResidenciaFiscal = GetStringValue(FistHeaderString, 46)


                                                                ' The delivery block here also includes the country
                                                                ' at 45.
                                                                .EntregarA.NombreComercial = GetStringValue(FistHeaderString, 41)
                                                                .EntregarA.RazonSocial = GetStringValue(FistHeaderString, 42)
                                                                .EntregarA.DomicilioFical.Calle = GetStringValue(FistHeaderString, 43)

                                                                .EntregarA.DomicilioFical.Estado = GetStringValue(FistHeaderString, 44)
                                                                .EntregarA.DomicilioFical.Pais = GetStringValue(FistHeaderString, 45)

                                                                .ResidenciaFiscal = GetStringValue(FistHeaderString, 46)
                                                                .NumRegIdTrib = GetStringValue(FistHeaderString, 47)
                                                                .UsoCFDI = GetStringValue(FistHeaderString, 48, True)

                                                                ' Subtotal and total are read with the flag True;
                                                                ' the discount and tax fields in between are not.
                                                                .Subtotal = GetDecimalValue(FistHeaderString, 49, True)
                                                                .DescuentoPorciento = GetDecimalValue(FistHeaderString, 50)
                                                                .DescuentoImporte = GetDecimalValue(FistHeaderString, 51)
                                                                .IepsPorciento = GetDecimalValue(FistHeaderString, 52)
                                                                .IepsImporte = GetDecimalValue(FistHeaderString, 53)

                                                                .IvaRetenido = GetDecimalValue(FistHeaderString, 54)
                                                                .IsrRetenido = GetDecimalValue(FistHeaderString, 55)
                                                                ' ISH is read at 56 and 57, between the withholdings
                                                                ' and the VAT totals; the HOTEL override below can
                                                                ' still replace it.
                                                                .ISHPorciento = GetDecimalValue(FistHeaderString, 56)
                                                                .ISHImporte = GetDecimalValue(FistHeaderString, 57)
                                                                .TasaIva = GetDecimalValue(FistHeaderString, 58)
                                                                .TotalIva = GetDecimalValue(FistHeaderString, 59)
                                                                .TotalImporte = GetDecimalValue(FistHeaderString, 60, True)
                                                                .Estatus = GetStringValue(FistHeaderString, 61)
                                                                ' Cancellation reason and substitute folio, at 62
                                                                ' and 63, are read only by this invoice layout.
                                                                .MotivoCancelacion = GetStringValue(FistHeaderString, 62)
                                                                .FolioSustitucion = GetStringValue(FistHeaderString, 63)

                                                                ' Positions 64 to 73 fill the observations and 74 to
                                                                ' 83 the extra numbers.
                                                                .Observaciones1 = GetStringValue(FistHeaderString, 64)
                                                                .Observaciones2 = GetStringValue(FistHeaderString, 65)
                                                                .Observaciones3 = GetStringValue(FistHeaderString, 66)
                                                                .Observaciones4 = GetStringValue(FistHeaderString, 67)
                                                                .Observaciones5 = GetStringValue(FistHeaderString, 68)
                                                                .Observaciones6 = GetStringValue(FistHeaderString, 69)
                                                                .Observaciones7 = GetStringValue(FistHeaderString, 70)
                                                                .Observaciones8 = GetStringValue(FistHeaderString, 71)
                                                                .Observaciones9 = GetStringValue(FistHeaderString, 72)
                                                                .Observaciones10 = GetStringValue(FistHeaderString, 73)

                                                                .ExtraNumerico1 = GetDecimalValue(FistHeaderString, 74)
                                                                .ExtraNumerico2 = GetDecimalValue(FistHeaderString, 75)
                                                                .ExtraNumerico3 = GetDecimalValue(FistHeaderString, 76)
                                                                .ExtraNumerico4 = GetDecimalValue(FistHeaderString, 77)
                                                                .ExtraNumerico5 = GetDecimalValue(FistHeaderString, 78)
                                                                .ExtraNumerico6 = GetDecimalValue(FistHeaderString, 79)
                                                                .ExtraNumerico7 = GetDecimalValue(FistHeaderString, 80)
                                                                .ExtraNumerico8 = GetDecimalValue(FistHeaderString, 81)
                                                                .ExtraNumerico9 = GetDecimalValue(FistHeaderString, 82)
                                                                .ExtraNumerico10 = GetDecimalValue(FistHeaderString, 83)

                                                                ' Exactly 1 at 84 makes the record editable.
                                                                .esEditable = IIf(GetDecimalValue(FistHeaderString, 84) = 1, True, False)

                                                                .NumCtaPago = GetStringValue(FistHeaderString, 85)
                                                                .SerieFolioFiscalOriginal = GetStringValue(FistHeaderString, 86)
                                                                .FolioFiscalOriginal = GetStringValue(FistHeaderString, 87)
                                                                .MontoFolioFiscalOriginal = GetDecimalValue(FistHeaderString, 88)
                                                                ' The same date rule as in 3.3 applies, at position
                                                                ' 89: empty or 0 stores 01/01/01, the fixed license
                                                                ' serial adds the 72-hour age limit, and any other
                                                                ' serial parses with CLS_DateTime.ParseExact.
                                                                If GetStringValue(FistHeaderString, 89) = "" OrElse GetStringValue(FistHeaderString, 89) = "0" Then
                                                                    .FechaFolioFiscalOriginal = "01/01/01"
                                                                Else
                                                                    If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0000" Then
                                                                        If DateTime.Now.AddHours(-72) < CDate(GetStringValue(FistHeaderString, 89)) Then
                                                                            .FechaFolioFiscalOriginal = CDate(GetStringValue(FistHeaderString, 89))
                                                                        Else
                                                                            Throw New System.Exception("La factura no se puede timbrar porque han pasado más de 72 horas después de su emisión.")
                                                                        End If
                                                                    Else
                                                                        .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(FistHeaderString, 89))
                                                                    End If
                                                                End If

                                                                ' In Facturak_To_Welrolor mode the related-CFDI amount
                                                                ' is taken from position 60, the same field as
                                                                ' TotalImporte. In other modes position 91 is stored
                                                                ' as text.
                                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                    .MontoCFDisRelacionados = GetDecimalValue(FistHeaderString, 60, True)
                                                                Else
                                                                    .MontoCFDisRelacionados = GetStringValue(FistHeaderString, 91)
                                                                End If

                                                                .FacturakFileNameTXT = InfoArchivo.Name

                                                                ' The same HOTEL override as in the other layouts,
                                                                ' applied after positions 56 and 57 are read.
                                                                If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                    .ISHPorciento = .ExtraNumerico1
                                                                    .ISHImporte = .ExtraNumerico2

                                                                End If


                                                                ' The same six-character rewrite as in 3.3, for the
                                                                ' same fixed emitter and receiver pair.
                                                                If .RfcEmisor = "EMI010101AB1" AndAlso .Receptor.Rfc = "REC010101CD2" Then
                                                                    .Observaciones2 = String.Format("20{0}-{1}-{2}", .Observaciones2.Substring(4, 2), .Observaciones2.Substring(2, 2), .Observaciones2.Substring(0, 2))   'Fecha Envio
                                                                    .Observaciones4 = String.Format("20{0}-{1}-{2}", .Observaciones4.Substring(4, 2), .Observaciones4.Substring(2, 2), .Observaciones4.Substring(0, 2))    'fecha de variacion de precio
                                                                End If

                                                                If Not String.IsNullOrEmpty(gSystemConfig.MessageToClient) Then
                                                                    .Observaciones3 &= " " & gSystemConfig.MessageToClient
                                                                End If

                                                                ' The client id and export key are optional trailing
                                                                ' fields at 92 and 93; local taxes are at 94.
                                                                If FistHeaderString.Length > 91 Then
                                                                    .IDCliente = GetDecimalValue(FistHeaderString, 92)
                                                                    .Exportacion = GetStringValue(FistHeaderString, 93, True)
                                                                End If
                                                                If FistHeaderString.Length > 93 Then
                                                                    .ImpuestosLocales = GetStringValue(FistHeaderString, 94)
                                                                End If

                                                            End With 'OperationHeader
                                                            ' In 4.0 concept lines, ClaveProdServ, quantity,
                                                            ' unit key, description, unit value, amount and
                                                            ' ObjetoImp are read with the flag True. Positions
                                                            ' 25 to 28 are not read, and the observations start
                                                            ' at 29.
                                                            While Not conceptsReader.EndOfStream
                                                                strEncabezado = conceptsReader.ReadLine()
                                                                Dim dataArray As String() = Microsoft.VisualBasic.Strings.Split(strEncabezado, "|")
                                                                ' The same filter applies: only non-blank lines that
                                                                ' begin with "|" become concept lines.
                                                                If Not dataArray Is Nothing AndAlso Not strEncabezado.Trim = String.Empty AndAlso strEncabezado.Substring(0, 1) = "|" Then


                                                                    Dim OperationDetaiInfoItem As New CLS_OperacionDetalleInfo
                                                                    With OperationDetaiInfoItem
                                                                        .ClaveProdServ = GetStringValue(dataArray, 2, True)
                                                                        .Cantidad = GetDecimalValue(dataArray, 3, True)
                                                                        .ClaveUnidad = GetStringValue(dataArray, 4, True)
                                                                        .Unidades = IIf(IsNumeric(GetStringValue(dataArray, 5)), "NO APLICA", GetStringValue(dataArray, 5))
                                                                        .Identificacion = GetStringValue(dataArray, 6)
                                                                        .Codigo = GetStringValue(dataArray, 7)
                                                                        .Descripcion = GetStringValue(dataArray, 8, True)
                                                                        .ValorUnitario = GetDecimalValue(dataArray, 9, True)
                                                                        .DescuentoPorciento = GetDecimalValue(dataArray, 10)
                                                                        .DescuentoImporte = GetDecimalValue(dataArray, 11)
                                                                        .IvaPorciento = GetDecimalValue(dataArray, 12)
                                                                        .IvaImporte = GetDecimalValue(dataArray, 13)

                                                                        .IepsPorcentaje = GetDecimalValue(dataArray, 14)
                                                                        .IepsImporte = GetDecimalValue(dataArray, 15)
                                                                        .Importe = GetDecimalValue(dataArray, 16, True)
                                                                        .ObjetoImp = GetStringValue(dataArray, 17, True)
                                                                        .IVARetPorcentaje = GetDecimalValue(dataArray, 18)
                                                                        .IVARetImporte = GetDecimalValue(dataArray, 19)
                                                                        .ISRRetPorcentaje = GetDecimalValue(dataArray, 20)
                                                                        .ISRRetImporte = GetDecimalValue(dataArray, 21)
                                                                        ' Customs fields sent as 0 become empty text, as in
                                                                        ' 3.3, but here they sit one position later at 22 to
                                                                        ' 24.
                                                                        .Pedimento = IIf(String.Compare(GetStringValue(dataArray, 22), "0", True) = 0, "", GetStringValue(dataArray, 22))
                                                                        .FhaPedimento = IIf(String.Compare(GetStringValue(dataArray, 23), "0", True) = 0, "", GetStringValue(dataArray, 23))
                                                                        .AduanaPedimento = IIf(String.Compare(GetStringValue(dataArray, 24), "0", True) = 0, "", GetStringValue(dataArray, 24))

                                                                        .Observaciones = GetStringValue(dataArray, 29)
                                                                        .Observaciones2 = GetStringValue(dataArray, 30)
                                                                        .Observaciones3 = GetStringValue(dataArray, 31)
                                                                        .Observaciones4 = GetStringValue(dataArray, 32)
                                                                        .Observaciones5 = GetStringValue(dataArray, 33)
                                                                        .Observaciones6 = GetStringValue(dataArray, 34)
                                                                        .Observaciones7 = GetStringValue(dataArray, 35)
                                                                        .Observaciones8 = GetStringValue(dataArray, 36)
                                                                        .Observaciones9 = GetStringValue(dataArray, 37)
                                                                        .Observaciones10 = GetStringValue(dataArray, 38)

                                                                        ' The extra numbers run from 39 to 48, followed by
                                                                        ' the two exact-1 exclusion flags at 49 and 50.
                                                                        .ExtraNumerico1 = GetDecimalValue(dataArray, 39)
                                                                        .ExtraNumerico2 = GetDecimalValue(dataArray, 40)
                                                                        .ExtraNumerico3 = GetDecimalValue(dataArray, 41)
                                                                        .ExtraNumerico4 = GetDecimalValue(dataArray, 42)
                                                                        .ExtraNumerico5 = GetDecimalValue(dataArray, 43)
                                                                        .ExtraNumerico6 = GetDecimalValue(dataArray, 44)
                                                                        .ExtraNumerico7 = GetDecimalValue(dataArray, 45)
                                                                        .ExtraNumerico8 = GetDecimalValue(dataArray, 46)
                                                                        .ExtraNumerico9 = GetDecimalValue(dataArray, 47)
                                                                        .ExtraNumerico10 = GetDecimalValue(dataArray, 48)

                                                                        .ExcluirDelCFD = IIf(GetDecimalValue(dataArray, 49) = 1, True, False)
                                                                        .ExcluirDeImpresion = IIf(GetDecimalValue(dataArray, 50) = 1, True, False)

                                                                        ' CuentaPredial at 51 is optional.
                                                                        If dataArray.Length > 50 Then
                                                                            .CuentaPredial = GetStringValue(dataArray, 51)
                                                                        End If
                                                                    End With
                                                                    ohHeader.Detalle.Add(OperationDetaiInfoItem)

                                                                End If
                                                            End While

                                                        End If 'Validacion de la longitud del Layout version  4.0
                                                    End If
                                                    'Se leera el archivo Extranjeros en caso de existir


                                                    If File.Exists(ArchivoComplemento) Then
                                                        ' ComplementoReader was opened whenever the
                                                        ' complement file existed, so this loop reads it.
                                                        ' ReadToEnd takes the whole file in the first pass,
                                                        ' so the body runs at most once and the complement
                                                        ' becomes one record split on "|".
                                                        While Not ComplementoReader.EndOfStream
                                                            strEncabezado = ComplementoReader.ReadToEnd()
                                                            Dim dataArray As String() = Microsoft.VisualBasic.Strings.Split(strEncabezado, "|")
                                                            ' A complement that does not start with "|" is
                                                            ' ignored without error.
                                                            If Not dataArray Is Nothing AndAlso Not strEncabezado.Trim = String.Empty AndAlso strEncabezado.Substring(0, 1) = "|" Then
                                                                ' The header always ends up with a list holding
                                                                ' exactly one foreign-trade record.
                                                                Dim listaCCE As New List(Of CLS_ComercioExteriorInfo)
                                                                Dim CCE As New CLS_ComercioExteriorInfo

                                                                With CCE

                                                                    ' Complement fields are indexed directly rather than
                                                                    ' through GetStringValue. A complement with too few
                                                                    ' elements throws IndexOutOfRangeException, which
                                                                    ' fails the whole document.
                                                                    .Version = dataArray(2).Trim
                                                                    .MotivoTraslado = dataArray(3).Trim
                                                                    .TipoOperacion = dataArray(4).Trim
                                                                    .ClaveDePedimento = dataArray(5).Trim
                                                                    If Not String.IsNullOrEmpty(dataArray(6).Trim) Then
                                                                        ' An empty certificate-origin or subdivision field
                                                                        ' leaves the property unset. A non-empty one must
                                                                        ' convert with Convert.ToInt32.
                                                                        .CertificadoOrigen = Convert.ToInt32(dataArray(6).Trim)
                                                                    End If
                                                                    .NumCertificadoOrigen = dataArray(7).Trim
                                                                    .NumeroExportadorConfiable = dataArray(8).Trim
                                                                    .Incoterm = dataArray(9).Trim

                                                                    If Not String.IsNullOrEmpty(dataArray(10).Trim) Then
                                                                        .Subdivision = Convert.ToInt32(dataArray(10).Trim)
                                                                    End If

                                                                    .Observaciones = dataArray(11).Trim
                                                                    .TipoCambioUSD = IIf(Not String.IsNullOrEmpty(dataArray(12).Trim), Convert.ToDecimal(dataArray(12).Trim), 0)
                                                                    .TotalUSD = IIf(Not String.IsNullOrEmpty(dataArray(13).Trim), Convert.ToDecimal(dataArray(13).Trim), 0)

                                                                    ' Each nested part (emitter, owner, receiver,
                                                                    ' addressee and their addresses) gets a new object
                                                                    ' before its fields are filled.
                                                                    .Emisor = New CLS_Emisor
                                                                    .Emisor.Curp = dataArray(14).Trim
                                                                    .Emisor.Domicilio = New CLS_Domicilio
                                                                    .Emisor.Domicilio.Calle = dataArray(15).Trim
                                                                    .Emisor.Domicilio.NumeroExterior = dataArray(16).Trim
                                                                    .Emisor.Domicilio.NumeroInterior = dataArray(17).Trim
                                                                    .Emisor.Domicilio.Colonia = dataArray(18).Trim
                                                                    .Emisor.Domicilio.Localidad = dataArray(19).Trim
                                                                    .Emisor.Domicilio.Referencia = dataArray(20).Trim
                                                                    .Emisor.Domicilio.Municipio = dataArray(21).Trim
                                                                    .Emisor.Domicilio.Estado = dataArray(22).Trim
                                                                    .Emisor.Domicilio.Pais = dataArray(23).Trim
                                                                    .Emisor.Domicilio.CodigoPostal = dataArray(24).Trim

                                                                    ' The owner's foreign tax id and residence are at 25
                                                                    ' and 26; the receiver block follows from 27.
                                                                    .Propietario = New CLS_Propietario
                                                                    .Propietario.NumRegIdTrib = dataArray(25).Trim
                                                                    .Propietario.ResidenciaFiscal = dataArray(26).Trim

                                                                    .Receptor = New CLS_Receptor
                                                                    .Receptor.Curp = dataArray(27).Trim
                                                                    .Receptor.NumRegIdTrib = dataArray(28).Trim
                                                                    .Receptor.Domicilio = New CLS_Domicilio
                                                                    .Receptor.Domicilio.Calle = dataArray(29).Trim
                                                                    .Receptor.Domicilio.NumeroExterior = dataArray(30).Trim
                                                                    .Receptor.Domicilio.NumeroInterior = dataArray(31).Trim
                                                                    .Receptor.Domicilio.Colonia = dataArray(32).Trim
                                                                    .Receptor.Domicilio.Localidad = dataArray(33).Trim
                                                                    .Receptor.Domicilio.Referencia = dataArray(34).Trim
                                                                    .Receptor.Domicilio.Municipio = dataArray(35).Trim
                                                                    .Receptor.Domicilio.Estado = dataArray(36).Trim
                                                                    .Receptor.Domicilio.Pais = dataArray(37).Trim
                                                                    .Receptor.Domicilio.CodigoPostal = dataArray(38).Trim

                                                                    ' The addressee block runs from 39 to 52, with its
                                                                    ' address starting at 43.
                                                                    .Destinatario = New CLS_Destinatario
                                                                    .Destinatario.NumRegIdTrib = dataArray(39).Trim
                                                                    .Destinatario.Rfc = dataArray(40).Trim
                                                                    .Destinatario.Curp = dataArray(41).Trim
                                                                    .Destinatario.Nombre = dataArray(42).Trim
                                                                    .Destinatario.Domicilio = New CLS_Domicilio
                                                                    .Destinatario.Domicilio.Calle = dataArray(43).Trim
                                                                    .Destinatario.Domicilio.NumeroExterior = dataArray(44).Trim
                                                                    .Destinatario.Domicilio.NumeroInterior = dataArray(45).Trim
                                                                    .Destinatario.Domicilio.Colonia = dataArray(46).Trim
                                                                    .Destinatario.Domicilio.Localidad = dataArray(47).Trim
                                                                    .Destinatario.Domicilio.Referencia = dataArray(48).Trim
                                                                    .Destinatario.Domicilio.Municipio = dataArray(49).Trim
                                                                    .Destinatario.Domicilio.Estado = dataArray(50).Trim
                                                                    .Destinatario.Domicilio.Pais = dataArray(51).Trim
                                                                    .Destinatario.Domicilio.CodigoPostal = dataArray(52).Trim

                                                                    ' Goods start at position 55; positions 53 and 54
                                                                    ' are not read. Each item takes ten consecutive
                                                                    ' fields from i, and the next item starts 12 later,
                                                                    ' so items begin at 55, 67 and 79.
                                                                    .Mercancias = New List(Of CLS_Mercancia)
                                                                    Dim i As Integer = 55

                                                                    ' The loop runs while position i exists. For
                                                                    ' example, 67 elements give one item at 55, and 79
                                                                    ' elements give two.
                                                                    While dataArray.Count >= i + 1
                                                                        Dim ClsMercancias As New CLS_Mercancia

                                                                        ClsMercancias.NoIdentificacion = dataArray(i).Trim
                                                                        ClsMercancias.FraccionArancelaria = dataArray(i + 1).Trim
                                                                        ' An empty customs quantity, unit value or dollar
                                                                        ' value becomes 0.
                                                                        ClsMercancias.CantidadAduana = IIf(Not String.IsNullOrEmpty(dataArray(i + 2).Trim), dataArray(i + 2).Trim, 0)
                                                                        ClsMercancias.UnidadAduana = dataArray(i + 3).Trim
                                                                        ClsMercancias.ValorUnitarioAduana = IIf(Not String.IsNullOrEmpty(dataArray(i + 4).Trim), dataArray(i + 4).Trim, 0)
                                                                        ClsMercancias.ValorDolares = IIf(Not String.IsNullOrEmpty(dataArray(i + 5).Trim), dataArray(i + 5).Trim, 0)
                                                                        ClsMercancias.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)

                                                                        ' Each goods item gets exactly one specific
                                                                        ' description, built from the four fields after its
                                                                        ' values.
                                                                        Dim ClsDescripcionEspecifica As New CLS_DescripcionEspecifica
                                                                        ClsDescripcionEspecifica.Marca = dataArray(i + 6).Trim
                                                                        ClsDescripcionEspecifica.Modelo = dataArray(i + 7).Trim
                                                                        ClsDescripcionEspecifica.SubModelo = dataArray(i + 8).Trim
                                                                        ClsDescripcionEspecifica.NumeroSerie = dataArray(i + 9).Trim

                                                                        ClsMercancias.DescripcionesEspecificas.Add(ClsDescripcionEspecifica)

                                                                        .Mercancias.Add(ClsMercancias)
                                                                        ' Stepping by 12 leaves the last two fields of each
                                                                        ' block unread.
                                                                        i = i + 12
                                                                    End While

                                                                End With
                                                                listaCCE.Add(CCE)
                                                                ohHeader.CCE = listaCCE
                                                            End If
                                                        End While
                                                    End If

                                                    'Cierra los lectores de archivo
                                                    encabezadoReader.Close()
                                                    ' The readers are closed before the files are moved;
                                                    ' File.Move on a file that is still open for reading
                                                    ' would fail.
                                                    conceptsReader.Close()
                                                    If Not ComplementoReader Is Nothing Then
                                                        ComplementoReader.Close()
                                                    End If
                                                    'Libera recursos
                                                    encabezadoReader.Dispose()
                                                    conceptsReader.Dispose()
                                                    If Not ComplementoReader Is Nothing Then
                                                        ComplementoReader.Dispose()
                                                    End If

                                                    ' The monthly folder name is the text mod_path_
                                                    ' returns for the input folder with the current year
                                                    ' and month appended as _yyyyMM.
                                                    Dim CarpetaMensual As String = $"{PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory)}{Format(Now, "_yyyyMM")}"
                                                    ' The subfolder name is the trimmed raw text at
                                                    ' index 5 for 3.3, 11 for 4.0 and 3 for every other
                                                    ' layout. It is not the series taken from the series
                                                    ' table.
                                                    Dim CarpetaSerie As String = IIf(FistHeaderString(1) = "3.3",
                                                                           $"{CarpetaMensual}\{FistHeaderString(5).Trim}",
                                                                           $"{CarpetaMensual}\{If(FistHeaderString(1) = "4.0", FistHeaderString(11), FistHeaderString(3)).Trim}")
                                                    ' EstaDentroDeCarpeta rejects subfolder text that
                                                    ' resolves outside the monthly folder, such as
                                                    ' ..\..\other. The throw happens before any folder
                                                    ' is created or file is moved.
                                                    If Not EstaDentroDeCarpeta(CarpetaMensual, CarpetaSerie) Then
                                                        Throw New System.Exception("La serie del Layout no es válida como nombre de carpeta.")
                                                    End If
                                                    ' strNombreCarpeta is declared outside the loop, so
                                                    ' the catch can pass it to the error mover. For a
                                                    ' file that fails before this point, it still holds
                                                    ' the value from an earlier file, or empty.
                                                    strNombreCarpeta = CarpetaSerie


                                                    ' CreateDirectory also creates missing parents, so
                                                    ' the monthly folder appears together with the
                                                    ' series folder.
                                                    If Not IO.Directory.Exists(strNombreCarpeta) Then
                                                        IO.Directory.CreateDirectory(strNombreCarpeta)
                                                    End If
                                                    Dim NewArchivoEncabezado As String = IO.Path.Combine(strNombreCarpeta, InfoArchivo.Name)
                                                    ' Archived companion files get upper-case
                                                    ' extensions: FA_7.dig is archived with FA_7.CPO and
                                                    ' FA_7.COM beside it.
                                                    Dim NewArchivoConceptos As String = IO.Path.Combine(strNombreCarpeta, Replace(InfoArchivo.Name, InfoArchivo.Extension, ".CPO"))
                                                    Dim NewArchivoComplemento As String = IO.Path.Combine(strNombreCarpeta, Replace(InfoArchivo.Name, InfoArchivo.Extension, ".COM"))


                                                    ' Existing archived copies are deleted first,
                                                    ' because the two-argument File.Move throws
                                                    ' IOException when the destination exists. Sending
                                                    ' the same file name again in the same month
                                                    ' replaces the older archive.
                                                    If File.Exists(NewArchivoEncabezado) Then
                                                        File.Delete(NewArchivoEncabezado)
                                                    End If

                                                    If File.Exists(NewArchivoConceptos) Then
                                                        File.Delete(NewArchivoConceptos)
                                                    End If

                                                    If File.Exists(NewArchivoComplemento) Then
                                                        File.Delete(NewArchivoComplemento)
                                                    End If
                                                    ' The header is moved first and strError follows it.
                                                    ' If moving the concept file then fails, the catch
                                                    ' can still reopen the header from the archive.
                                                    File.Move(ArchivoEncabezado, NewArchivoEncabezado)
                                                    strError = NewArchivoEncabezado
                                                    File.Move(ArchivoConceptos, NewArchivoConceptos)

                                                    ' The complement is moved only if it exists.
                                                    If File.Exists(ArchivoComplemento) Then File.Move(ArchivoComplemento, NewArchivoComplemento)

                                                    ' Insert runs only after all moves succeed. If
                                                    ' Insert throws, the files are already archived and
                                                    ' the catch handles the record like any other
                                                    ' failure.
                                                    Insert(ohHeader)
                                                End If 'OperationHeader
                                            End If
                                        Else
                                            ' A missing concept file is reported with this
                                            ' message, and the catch then handles the header as a
                                            ' failed file.
                                            Throw New System.Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As System.Exception
                                    ' Each reader this file opened is closed again here. Closing
                                    ' or disposing a StreamReader that is already closed does not
                                    ' throw, so readers already closed on the success path cause
                                    ' no error.
                                    If encabezadoReader IsNot Nothing Then
                                        encabezadoReader.Close()
                                        encabezadoReader.Dispose()
                                    End If
                                    If conceptsReader IsNot Nothing Then
                                        conceptsReader.Close()
                                        conceptsReader.Dispose()
                                    End If
                                    If ComplementoReader IsNot Nothing Then
                                        ComplementoReader.Close()
                                        ComplementoReader.Dispose()
                                    End If
                                    Dim msg As String
                                    '29/08/2016: Si Procnasa ocupa el process feed back hay que crear un archivo de respuesta
                                    If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                        Dim TotalCampos As Integer = 0
                                        Dim codigo As String = ""
                                        Dim descripcion As String = ""
                                        Dim DescripcionExtend As String = ""
                                        Dim ArrayString As String()
                                        ' The header is reread from strError, which points at the
                                        ' archive copy if the move already happened. The whole
                                        ' file is split on "|", so TotalCampos counts the fields
                                        ' of every line together.
                                        encabezadoReader = New StreamReader(strError, GetEncodingType(gSystemConfig.Encoding))
                                        ArrayString = encabezadoReader.ReadToEnd.Split("|")
                                        TotalCampos = ArrayString.Length
                                        encabezadoReader.Close()
                                        encabezadoReader.Dispose()
                                        ' Known messages are mapped first, in this order: 028
                                        ' emitter RFC, 026 related CFDI for credit notes, 025
                                        ' several header records, 033 exchange rate. Only after
                                        ' that is the field count used.
                                        If ex.Message.Contains("Error en RFC Emisor del Layout.") Then
                                            codigo = "028"
                                            descripcion = "Error en RFC Emisor del Layout."
                                            DescripcionExtend = $"No se encuentra el RFC emisor en la lista de RFCs configurados en el archivo CompanyInfo.xml"
                                        ElseIf ex.Message.Contains("Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito.") Then
                                            codigo = "026"
                                            descripcion = "Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito."
                                            DescripcionExtend = $"Se encuentra vacio el TipoRelacionn(Posicion 17 )  o CFDIsRelacionados(Posicion 18 )  para la serie de Nota de Crédito"
                                        ElseIf ex.Message.Contains("Error se encontro mas de un registro en el Layout de encabezado.") Then
                                            codigo = "025"
                                            descripcion = "Error en numero de registros del Layout encabezado"
                                            DescripcionExtend = "Se encontraron mas de un registro en el encabezado"
                                        ElseIf ex.Message.Contains("Error en el TipoCambio de la factura.") Then
                                            codigo = "033"
                                            descripcion = "Error en el TipoCambio de la factura."
                                            DescripcionExtend = $"Error TipoCambio llego como vacio o cero,en el encabezado del archivo.DIG, para modena extranjera."
                                        ElseIf TotalCampos < 83 Then
                                            codigo = "005"
                                            descripcion = "Error en total de campos del Layout"
                                            DescripcionExtend = $"El total de campos no coincide con los campos estandares del Layout."

                                        Else
                                            ' VerificarCamposObligatorios returns either an empty
                                            ' list or exactly three entries: code, description and
                                            ' detail.
                                            Dim CamposObligatorios As List(Of String) = VerificarCamposObligatorios(ArrayString)
                                            If Not CamposObligatorios Is Nothing AndAlso CamposObligatorios.Count > 0 Then
                                                codigo = CamposObligatorios(0).ToString
                                                descripcion = CamposObligatorios(1).ToString
                                                DescripcionExtend = CamposObligatorios(2).ToString
                                            Else
                                                ' An empty list falls through to 013, with the
                                                ' exception text flattened to one line.
                                                codigo = "013"
                                                descripcion = "Error de Importacion"
                                                DescripcionExtend = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                            End If
                                        End If
                                        ' The response folio is position 4 of the reread header,
                                        ' and the series is whatever SerieDoc holds. The UUID and
                                        ' stamping date are sent empty.
                                        CreateFileCodWelrolor(InfoArchivo.Name, "", SerieDoc, GetDecimalValue(ArrayString, 4), codigo, $"{descripcion} ({DescripcionExtend})", "")
                                    End If
                                    ' msg carries the file name and the exception text. It is
                                    ' recorded through SetNewMensaje and the exception is not
                                    ' rethrown, so the loop continues with the next file.
                                    msg = $"ErrorImportacion:{InfoArchivo.Name}:{ex.Message}"

                                    ' The new CoreException is only assigned to ex and never
                                    ' thrown.
                                    ex = New CoreException(ex.Message, msg)
                                    ' The error mover receives the input file name and
                                    ' strNombreCarpeta. A mail call follows with a text naming the
                                    ' file.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(InfoArchivo.Name, strNombreCarpeta)
                                    CoreException.CoreException_EnviarCorreoError($"ErrorImportacion:{InfoArchivo.Name}", "")
                                    SetNewMensaje(msg)
                                End Try

                            Next
                        Else


                            Dim FilesArrayPagos As String()
                            ' This is the payments branch, reached only when the .dig search found
                            ' nothing. The *.pag pattern has the same longer-extension match,
                            ' filtered again below.
                            FilesArrayPagos = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.pag")
                            ' One payments DAO serves every .pag file for the control-number
                            ' check.
                            Dim DalPagos As New DataLayer.Complementos.CLS_RecepcionPagosDAO
                            If (Not FilesArrayPagos Is Nothing) AndAlso (FilesArrayPagos.Length > 0) Then
                                For Each strFile As String In FilesArrayPagos
                                    ' NumPago counts the H lines read so far in this file, so
                                    ' NumPago - 1 is the index of the current payment in
                                    ' ListadoPagos.
                                    Dim NumPago As Integer = 0
                                    Dim InfoArchivo As New IO.FileInfo(strFile)
                                    Dim pagoReader As StreamReader = Nothing
                                    Dim strError As String = ""
                                    Try
                                        ' Exact, case-insensitive .pag test, as for headers.
                                        If String.Compare(InfoArchivo.Extension, ".pag", True) = 0 Then
                                            Dim ArchivoPago As String = InfoArchivo.FullName
                                            'Verifica que existe el archivo para procesar (.PAG)
                                            If File.Exists(ArchivoPago) Then
                                                pagoReader = New StreamReader(ArchivoPago, GetEncodingType(gSystemConfig.Encoding))
                                                ' strError is set only once the reader is open. The
                                                ' catch reopens this path to build the .RES
                                                ' response.
                                                strError = ArchivoPago

                                                ' A .pag file is a sequence of H payment lines, each
                                                ' followed by its D document lines. For example, H,
                                                ' D, D, H, D gives two payments with two and one
                                                ' documents.
                                                Dim ListadoPagos As New List(Of CLS_InterphasePago)
                                                Dim ListDocumentos As New List(Of CLS_InterphaseDoctoRelacionado)
                                                While Not pagoReader.EndOfStream
                                                    Dim Linea As String = pagoReader.ReadLine
                                                    ' Unlike the header, each .pag line is split on its
                                                    ' own and has no leading bar, so the record marker H
                                                    ' or D sits at position 0.
                                                    Dim dataArrayPagos As String() = Microsoft.VisualBasic.Strings.Split(Linea, "|")
                                                    ' Blank lines are skipped. A line starting with
                                                    ' something other than H or D builds nothing that is
                                                    ' kept.
                                                    If Not dataArrayPagos Is Nothing AndAlso Not Linea.Trim = String.Empty Then


                                                        Dim Pagos As New CLS_InterphasePago
                                                        With Pagos

                                                            ' An H line first closes the previous payment, then
                                                            ' builds the new one.
                                                            If dataArrayPagos(0) = "H" Then
                                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                    ' In Facturak_To_Welrolor mode the RFC at position 4
                                                                    ' must match a configured RfcCompany even outside
                                                                    ' MultiEmpresa mode, where the stored emitter RFC
                                                                    ' later comes from the company record instead.
                                                                    Dim RFCComparado As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(ent) ent.RfcCompany = dataArrayPagos(4))

                                                                    If RFCComparado Is Nothing Or RFCComparado.Count = 0 Then
                                                                        Throw New System.Exception("Error en RFC Emisor del Layout.")

                                                                    End If
                                                                End If


                                                                ' When a new H line arrives, the documents collected
                                                                ' since the previous H are attached to that payment
                                                                ' and a new list is started. A previous payment with
                                                                ' no documents fails the file with a format error.
                                                                If NumPago >= 1 Then
                                                                    If ListDocumentos.Count >= 1 Then
                                                                        ListadoPagos(NumPago - 1).Documentos = ListDocumentos
                                                                        ListDocumentos = New List(Of CLS_InterphaseDoctoRelacionado)
                                                                    ElseIf NumPago >= 1 And ListDocumentos.Count = 0 Then
                                                                        Throw New System.Exception("Error de formato.")
                                                                    End If

                                                                End If

                                                                .Version = GetStringValue(dataArrayPagos, 1)


                                                                ' NoDeControl at 2 is required. If VerificaPago
                                                                ' returns True, the number is used. If it returns
                                                                ' False, the number is accepted only with status C
                                                                ' at 24; otherwise the file fails as already in use.
                                                                If GetStringValue(dataArrayPagos, 2) <> "" Then

                                                                    If DalPagos.VerificaPago(Me.GetStringValue(dataArrayPagos, 2), Me.ConnectionString) Then
                                                                        .NoDeControl = GetStringValue(dataArrayPagos, 2)

                                                                    Else

                                                                        If GetStringValue(dataArrayPagos, 24) = "C" Then
                                                                            .NoDeControl = GetStringValue(dataArrayPagos, 2)
                                                                        Else
                                                                            Throw New System.Exception("El NoDeControl: " & GetStringValue(dataArrayPagos, 2) & " ya está en uso.")
                                                                        End If


                                                                    End If
                                                                Else
                                                                    Throw New System.Exception("El campo (NoDeControl) es obligatorio")
                                                                End If
                                                                ' The payment account is at 3. The emitter RFC
                                                                ' follows, taken from the layout only in
                                                                ' MultiEmpresa mode.
                                                                .CuentaPago = GetStringValue(dataArrayPagos, 3)
                                                                ' IIf evaluates GetCompanyEmisorRfc in both modes;
                                                                ' MultiEmpresa keeps the layout RFC.
                                                                .EmisorRFC = IIf(InterfaseConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(dataArrayPagos, 4), GetCompanyEmisorRfc)
                                                                .RFC = GetStringValue(dataArrayPagos, 5)
                                                                .RazonSocial = GetStringValue(dataArrayPagos, 6)
                                                                .ReceptorEmail = GetStringValue(dataArrayPagos, 7)
                                                                ' FechaPago is kept as text; no parsing happens
                                                                ' here.
                                                                .FechaPago = GetStringValue(dataArrayPagos, 8)
                                                                .FormaDePagoP = GetStringValue(dataArrayPagos, 9)
                                                                .MonedaP = GetStringValue(dataArrayPagos, 10)

                                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then

                                                                    ' Same rule as for invoices: in Facturak_To_Welrolor
                                                                    ' mode MXN with rate 0 becomes 1, and any other
                                                                    ' currency with rate 0 fails with code 031.
                                                                    If GetStringValue(dataArrayPagos, 10) = "MXN" Then
                                                                        .TipoCambioP = If(GetDecimalValue(dataArrayPagos, 11) = 0, 1, GetDecimalValue(dataArrayPagos, 11))
                                                                    Else
                                                                        If GetDecimalValue(dataArrayPagos, 11) = 0 Then
                                                                            Throw New Exception("Error en TipoCambioP.")
                                                                        End If
                                                                        .TipoCambioP = GetDecimalValue(dataArrayPagos, 11)
                                                                    End If

                                                                Else
                                                                    ' Outside Facturak_To_Welrolor mode TipoCambioP is
                                                                    ' taken as sent, with no MXN default and no zero
                                                                    ' check.
                                                                    .TipoCambioP = GetDecimalValue(dataArrayPagos, 11)
                                                                End If

                                                                ' The branch id goes through Convert.ToInt32, which
                                                                ' rounds a fractional value.
                                                                .IdSucursal = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 12))
                                                                .NumOperacion = GetStringValue(dataArrayPagos, 13)
                                                                .RfcEmisorCtaOrd = GetStringValue(dataArrayPagos, 14)
                                                                .NomBancoOrdExt = GetStringValue(dataArrayPagos, 15)
                                                                .CtaOrdenante = GetStringValue(dataArrayPagos, 16)
                                                                .RfcEmisorCtaBen = GetStringValue(dataArrayPagos, 17)
                                                                .CtaBeneficiario = GetStringValue(dataArrayPagos, 18)
                                                                .TipoCadPago = GetStringValue(dataArrayPagos, 19)
                                                                .CertPago = GetStringValue(dataArrayPagos, 20)
                                                                .CadPago = GetStringValue(dataArrayPagos, 21)
                                                                .SelloPago = GetStringValue(dataArrayPagos, 22)
                                                                ' Monto is taken as sent and is not compared with
                                                                ' the documents' paid amounts.
                                                                .Monto = GetDecimalValue(dataArrayPagos, 23)

                                                                .FacturakFileNameTXT = InfoArchivo.Name
                                                                ' The status at 24 is the same field the
                                                                ' control-number check reads for C.
                                                                .Estatus = GetStringValue(dataArrayPagos, 24)
                                                                .MotivoCancelacion = GetStringValue(dataArrayPagos, 25)
                                                                .FolioSustitucion = GetStringValue(dataArrayPagos, 26)

                                                                .Observaciones = GetStringValue(dataArrayPagos, 27)
                                                                .Observaciones2 = GetStringValue(dataArrayPagos, 28)
                                                                .Observaciones3 = GetStringValue(dataArrayPagos, 29)
                                                                .Observaciones4 = GetStringValue(dataArrayPagos, 30)
                                                                .Observaciones5 = GetStringValue(dataArrayPagos, 31)
                                                                .Observaciones6 = GetStringValue(dataArrayPagos, 32)
                                                                .Observaciones7 = GetStringValue(dataArrayPagos, 33)
                                                                .Observaciones8 = GetStringValue(dataArrayPagos, 34)
                                                                .Observaciones9 = GetStringValue(dataArrayPagos, 35)
                                                                .Observaciones10 = GetStringValue(dataArrayPagos, 36)
                                                                ' Extra numbers go through Convert.ToInt32, which
                                                                ' rounds: 2.5 gives 2 and 2.6 gives 3.
                                                                .Extranumerico = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 37))
                                                                .Extranumerico2 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 38))
                                                                .Extranumerico3 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 39))
                                                                .Extranumerico4 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 40))
                                                                .Extranumerico5 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 41))
                                                                .Extranumerico6 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 42))
                                                                .Extranumerico7 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 43))
                                                                .Extranumerico8 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 44))
                                                                .Extranumerico9 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 45))
                                                                .Extranumerico10 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 46))

                                                                ' Version 2.0 lines have a fixed tail: related-CFDI
                                                                ' type at 47, UUID at 48, client at 49, editable at
                                                                ' 50 (any nonzero value is True) and the ERP flag at
                                                                ' 51.
                                                                If .Version = "2.0" Then

                                                                    .TipoRelacionCFDIRelacionado = GetStringValue(dataArrayPagos, 47)
                                                                    .UUIDCFDIRelacionado = GetStringValue(dataArrayPagos, 48)
                                                                    .IDCliente = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 49))
                                                                    .esEditable = Convert.ToBoolean(GetDecimalValue(dataArrayPagos, 50))

                                                                    .ERPProcesado = GetDecimalValue(dataArrayPagos, 51)

                                                                Else


                                                                    ' Other versions are read by element count. Up to 48
                                                                    ' elements: ERP flag at 47. 49 or 50: type 47, UUID
                                                                    ' 48, ERP 49. 51: client at 49, ERP at 50. 52:
                                                                    ' editable (exactly 1) at 50, ERP 51. More than 52
                                                                    ' sets none of these.
                                                                    If dataArrayPagos.Count > 48 Then
                                                                        If dataArrayPagos.Count > 48 And dataArrayPagos.Count <= 50 Then
                                                                            .TipoRelacionCFDIRelacionado = GetStringValue(dataArrayPagos, 47)
                                                                            .UUIDCFDIRelacionado = GetStringValue(dataArrayPagos, 48)
                                                                            .ERPProcesado = GetDecimalValue(dataArrayPagos, 49)
                                                                            .IDCliente = 0
                                                                            .esEditable = False

                                                                        End If
                                                                        If dataArrayPagos.Count = 51 Then
                                                                            .TipoRelacionCFDIRelacionado = GetStringValue(dataArrayPagos, 47)
                                                                            .UUIDCFDIRelacionado = GetStringValue(dataArrayPagos, 48)
                                                                            .IDCliente = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 49))
                                                                            .ERPProcesado = GetDecimalValue(dataArrayPagos, 50)

                                                                            .esEditable = False

                                                                        End If
                                                                        If dataArrayPagos.Count = 52 Then
                                                                            .TipoRelacionCFDIRelacionado = GetStringValue(dataArrayPagos, 47)
                                                                            .UUIDCFDIRelacionado = GetStringValue(dataArrayPagos, 48)
                                                                            .IDCliente = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 49))

                                                                            .esEditable = If(GetDecimalValue(dataArrayPagos, 50) = 1, True, False)
                                                                            .ERPProcesado = GetDecimalValue(dataArrayPagos, 51)

                                                                        End If


                                                                    Else


                                                                        .ERPProcesado = GetDecimalValue(dataArrayPagos, 47)
                                                                        .IDCliente = 0
                                                                        .esEditable = False

                                                                    End If

                                                                End If


                                                                ' Payments are added in file order. NumPago is
                                                                ' raised after the add, so it matches
                                                                ' ListadoPagos.Count.
                                                                ListadoPagos.Add(Pagos)
                                                                NumPago += 1
                                                            Else


                                                                Dim documentos As New CLS_InterphaseDoctoRelacionado
                                                                With documentos
                                                                    ' Only D lines become documents. They collect in
                                                                    ' ListDocumentos until the next H line or the end of
                                                                    ' the file attaches them.
                                                                    If dataArrayPagos(0) = "D" Then
                                                                        .IdDocumento = GetStringValue(dataArrayPagos, 1)
                                                                        .NoDeControl = GetStringValue(dataArrayPagos, 2)
                                                                        .Serie = GetStringValue(dataArrayPagos, 3)
                                                                        .Folio = GetStringValue(dataArrayPagos, 4)
                                                                        .MonedaDR = GetStringValue(dataArrayPagos, 5)
                                                                        .MetodoDePagoDR = GetStringValue(dataArrayPagos, 6)

                                                                        ' The same exchange-rate rule applies to documents,
                                                                        ' with the currency at 5 and the rate at 7. Its
                                                                        ' failure text maps to code 032.
                                                                        If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then

                                                                            If GetStringValue(dataArrayPagos, 5) = "MXN" Then
                                                                                .TipoCambioDR = If(GetDecimalValue(dataArrayPagos, 7) = 0, 1, GetDecimalValue(dataArrayPagos, 7))
                                                                            Else
                                                                                If GetDecimalValue(dataArrayPagos, 7) = 0 Then
                                                                                    Throw New Exception("Error en el TipoCambioDR.")
                                                                                End If
                                                                                .TipoCambioDR = GetDecimalValue(dataArrayPagos, 7)
                                                                            End If
                                                                        Else
                                                                            .TipoCambioDR = GetDecimalValue(dataArrayPagos, 7)
                                                                        End If

                                                                        ' Installment number, previous balance, paid amount
                                                                        ' and remaining balance are taken as sent, with no
                                                                        ' check that they add up.
                                                                        .NumParcialidad = GetDecimalValue(dataArrayPagos, 8)
                                                                        .ImpSaldoAnt = GetDecimalValue(dataArrayPagos, 9)
                                                                        .ImpPagado = GetDecimalValue(dataArrayPagos, 10)
                                                                        .ImpSaldoInsoluto = GetDecimalValue(dataArrayPagos, 11)
                                                                        .Observaciones = GetStringValue(dataArrayPagos, 12)
                                                                        .Observaciones2 = GetStringValue(dataArrayPagos, 13)
                                                                        .Observaciones3 = GetStringValue(dataArrayPagos, 14)
                                                                        .Observaciones4 = GetStringValue(dataArrayPagos, 15)
                                                                        .Observaciones5 = GetStringValue(dataArrayPagos, 16)
                                                                        .Observaciones6 = GetStringValue(dataArrayPagos, 17)
                                                                        .Observaciones7 = GetStringValue(dataArrayPagos, 18)
                                                                        .Observaciones8 = GetStringValue(dataArrayPagos, 19)
                                                                        .Observaciones9 = GetStringValue(dataArrayPagos, 20)
                                                                        .Observaciones10 = GetStringValue(dataArrayPagos, 21)

                                                                        ' The document extras are rounded to integers with
                                                                        ' Convert.ToInt32, like the payment extras.
                                                                        .Extranumerico = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 22))
                                                                        .Extranumerico2 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 23))
                                                                        .Extranumerico3 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 24))
                                                                        .Extranumerico4 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 25))
                                                                        .Extranumerico5 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 26))
                                                                        .Extranumerico6 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 27))
                                                                        .Extranumerico7 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 28))
                                                                        .Extranumerico8 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 29))
                                                                        .Extranumerico9 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 30))
                                                                        .Extranumerico10 = Convert.ToInt32(GetDecimalValue(dataArrayPagos, 31))
                                                                        ListDocumentos.Add(documentos)
                                                                    End If

                                                                End With

                                                            End If
                                                        End With

                                                    End If
                                                    ' This is checked after every line but is true only
                                                    ' once the last line has been read. The remaining
                                                    ' documents then go to the last payment.
                                                    If pagoReader.EndOfStream AndAlso NumPago >= 1 AndAlso ListDocumentos.Count >= 1 Then
                                                        ListadoPagos(NumPago - 1).Documentos = ListDocumentos
                                                        ListDocumentos = New List(Of CLS_InterphaseDoctoRelacionado)
                                                    End If
                                                End While


                                                ' The reader is closed before the move, since the
                                                ' file cannot be moved while it is still open.
                                                pagoReader.Close()
                                                'Libera recursos

                                                pagoReader.Dispose()

                                                ' Payment files go to a PAG subfolder of the same
                                                ' monthly folder that the documents use.
                                                strNombreCarpeta = String.Format("{0}{1}\{2}", PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "PAG")


                                                If Not IO.Directory.Exists(strNombreCarpeta) Then
                                                    IO.Directory.CreateDirectory(strNombreCarpeta)
                                                End If
                                                Dim NewArchivoPago As String = IO.Path.Combine(strNombreCarpeta, InfoArchivo.Name)

                                                ' The same delete-before-move rule applies, because
                                                ' the two-argument File.Move throws when the
                                                ' destination exists.
                                                If File.Exists(NewArchivoPago) Then
                                                    File.Delete(NewArchivoPago)
                                                End If

                                                File.Move(ArchivoPago, NewArchivoPago)
                                                ' From here on the catch reopens the archived copy.
                                                strError = NewArchivoPago


                                                ' InsertPago receives the payments only after the
                                                ' file is archived. If it throws, the catch treats
                                                ' the file like any other failure.
                                                InsertPago(ListadoPagos)
                                            End If
                                        End If
                                    Catch ex As System.Exception
                                        ' The first reader is closed before the same file is
                                        ' reopened below.
                                        If pagoReader IsNot Nothing Then
                                            pagoReader.Close()
                                            pagoReader.Dispose()
                                        End If

                                        If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                            Dim TotalCampos As Integer = 0
                                            Dim codigo As String = ""
                                            Dim descripcion As String = ""
                                            Dim DescripcionExtend As String = ""
                                            Dim ArrayString As String()


                                            ' The reader was disposed above, so the file is
                                            ' reopened by the path kept in strError (its archive
                                            ' path once moved). strError is set only after the
                                            ' first reader opened.
                                            pagoReader = New StreamReader(strError, GetEncodingType(gSystemConfig.Encoding))
                                            ArrayString = pagoReader.ReadToEnd.Split("|")
                                            TotalCampos = ArrayString.Length
                                            pagoReader.Close()
                                            pagoReader.Dispose()

                                            ' Recognized messages map to 025, 028, 031 and 032.
                                            ' Fewer than 49 fields then gives 005.
                                            If ex.Message.Contains("Error se encontro mas de un registro en el Layout de encabezado.") Then
                                                codigo = "025"
                                                descripcion = "Error en numero de registros del Layout encabezado"
                                                DescripcionExtend = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")

                                            ElseIf ex.Message.Contains("Error en RFC Emisor del Layout.") Then
                                                codigo = "028"
                                                descripcion = "Error en RFC Emisor del Layout."
                                                DescripcionExtend = $"No se encuentra el RFC emisor en la lista de RFCs configurados en el archivo CompanyInfo.xml"

                                            ElseIf ex.Message.Contains("Error en TipoCambioP.") Then
                                                codigo = "031"
                                                descripcion = "Error en TipoCambioP."
                                                DescripcionExtend = $"El TipoCambioP llego como vacío o cero,  en el encabezado del archivo .PAG, para moneda extranjera."

                                            ElseIf ex.Message.Contains("Error en el TipoCambioDR.") Then
                                                codigo = "032"
                                                descripcion = "Error en el TipoCambioDR."
                                                DescripcionExtend = $"El TipoCambioDR llego como vacío o cero,  en el detalle del archivo .PAG, para moneda extranjera."

                                            ElseIf TotalCampos < 49 Then
                                                codigo = "005"
                                                descripcion = "Error en total de campos del Layout"
                                                DescripcionExtend = $"El total de campos no coincide con los campos estandares del Layout."

                                            Else
                                                ' This uses the same three-entry contract as for
                                                ' headers. Because the file was split whole, the
                                                ' positions checked are those of the first H line.
                                                Dim CamposObligatorios As List(Of String) = VerificarCamposObligatoriosPagos(ArrayString)
                                                If Not CamposObligatorios Is Nothing AndAlso CamposObligatorios.Count > 0 Then
                                                    codigo = CamposObligatorios(0).ToString
                                                    descripcion = CamposObligatorios(1).ToString
                                                    DescripcionExtend = CamposObligatorios(2).ToString
                                                Else
                                                    codigo = "013"
                                                    descripcion = "Error de Importacion"
                                                    DescripcionExtend = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                                End If
                                            End If
                                            ' No series is reported for payments, and position 4
                                            ' of the split file is passed as the folio.
                                            CreateFileCodWelrolor(InfoArchivo.Name, "", "", GetDecimalValue(ArrayString, 4), codigo, $"{descripcion} ({DescripcionExtend})", "")
                                        End If

                                        Dim msg As String = $"ErrorImportacion:{InfoArchivo.Name}:{ex.Message}"

                                        ex = New CoreException(ex.Message, msg)
                                        ' Payments use their own error mover, which is also given
                                        ' strNombreCarpeta.
                                        CoreException.CoreException_MoverArchivosImportacion_AErrorPago(InfoArchivo.Name, strNombreCarpeta)
                                        CoreException.CoreException_EnviarCorreoError($"ErrorImportacion:{InfoArchivo.Name}", "")
                                        ' The message is recorded and the loop continues with the
                                        ' next payment file.
                                        SetNewMensaje(msg)
                                    End Try

                                Next
                            End If

                        End If
                    Else
                        ' A missing input folder and a missing configuration both reach the outer
                        ' catch, which puts the method name in front.
                        Throw New System.Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New System.Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As System.Exception

                ' The message is written to the console and rethrown as a new exception carrying
                ' only the text.
                Dim MSG As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(MSG)
                Throw New System.Exception(MSG)
            End Try

        End Sub

        ''' <summary>
        ''' Reads whatever remains in the reader and splits it on "|". A Nothing reader gives
        ''' Nothing. An empty stream gives an array with one empty element, because ReadToEnd
        ''' returns an empty string at the end.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
            Dim mData As String
            Dim mDataArray As String() = Nothing

            If Not mFile Is Nothing Then
                mData = mFile.ReadToEnd()
                If Not mData Is Nothing Then
                    mDataArray = mData.Split("|")
                End If
            End If

            Return mDataArray
        End Function

        ''' <summary>
        ''' Removes only Environment.NewLine, which on Windows is CR LF; a lone LF or CR stays in
        ''' the text.
        ''' </summary>
        Private Function DelSaltodelinea(ByVal Cadena As String) As String
            Return Cadena.Replace(Environment.NewLine, "")

        End Function

        ''' <summary>
        ''' Tells whether Ruta resolves to CarpetaBase or somewhere below it. GetFullPath resolves .
        ''' and .., and trailing separators are trimmed. With base C:\In_X, C:\In_X\A is inside but
        ''' C:\In_X\..\Y is not. C:\In_X2 is not inside either, because the base is compared with a
        ''' separator appended. An empty series gives C:\In_X\, which counts as inside.
        ''' </summary>
        Private Function EstaDentroDeCarpeta(ByVal CarpetaBase As String, ByVal Ruta As String) As Boolean
            Dim Base As String = IO.Path.GetFullPath(CarpetaBase).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
            Dim Destino As String = IO.Path.GetFullPath(Ruta).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
            Return String.Equals(Destino, Base, StringComparison.OrdinalIgnoreCase) OrElse
                Destino.StartsWith(Base & IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Maps the configured integer to an Encoding through eSystemFileEncoding. Any value not
        ''' listed falls back to the system default, as does Default itself.
        ''' </summary>
        Private Function GetEncodingType(ByVal Encoding As Integer) As System.Text.Encoding

            Select Case Encoding

                Case eSystemFileEncoding.Default
                    Return System.Text.Encoding.Default

                Case eSystemFileEncoding.ASCII
                    Return System.Text.Encoding.ASCII
                Case eSystemFileEncoding.UTF7
                    Return System.Text.Encoding.UTF7
                Case eSystemFileEncoding.UTF8
                    Return System.Text.Encoding.UTF8

            End Select

            Return System.Text.Encoding.Default

        End Function
        ''' <summary>
        ''' Crea  archivo .RES para  el sistema welrolor
        ''' </summary>
        ''' <param name="FileName">Nombre del archivo de importación</param>
        ''' <param name="Serie">Serie</param>
        ''' <param name="Folio">Folio</param>
        ''' <param name="UUID">IdUUID</param>
        ''' <param name="Codigo">Codigo de respuesta</param>
        ''' <param name="Descripcion">Descripcion del codigo de respuesta</param>
        ''' <remarks></remarks>
        Public Sub CreateFileCodWelrolor(ByVal FileName As String, ByVal UUID As String, ByVal Serie As String, ByVal Folio As String, ByVal Codigo As String, ByVal Descripcion As String, ByVal FechaTimbrado As String)
            ' Every error while building or writing the response is swallowed by the empty catch,
            ' so this method never throws to the import loop.
            Try
                ' The document type is the second underscore-separated part of the file name:
                ' A_B_C.dig gives B. A name without an underscore throws, and no response is
                ' written.
                Dim TipoDocumento As String = FileName.Split("_")(1)
                ' The response goes into the parent of OutputDirectory: C:\Out\Res gives C:\Out.
                Dim PathDirectory As String = IO.Directory.GetParent(gSystemConfig.OutputDirectory).FullName
                ' Mid drops the last four characters, which are the dot and the three-letter
                ' extension: FA_1.dig becomes FA_1.RES.
                Dim NombreArchivo As String = $"{PathDirectory}\\{Mid(FileName, 1, FileName.Length - 4)}.RES"

                'Validamos si Ya existe el archivo COD y si no existe creamos el archivo
                If Not IO.File.Exists(NombreArchivo) Then
                    ' An existing response is never overwritten, so the first code written for a
                    ' base name stays.
                    Dim encabezado As IO.FileStream = IO.File.Create(NombreArchivo)

                    ' The record is one pipe-delimited line: |type|series|folio|UUID|stamp
                    ' date|code|description|. GetBytes returns only the encoded text, so no
                    ' byte-order mark is written even though the encoding was created with the
                    ' preamble flag.
                    Dim info As Byte() = New UTF8Encoding(True).GetBytes($"|{TipoDocumento}|{Serie}|{Folio}|{UUID}|{FechaTimbrado}|{Codigo}|{Descripcion}|")
                    'Crea el archivo COD
                    encabezado.Write(info, 0, info.Length)
                    encabezado.Close()
                End If

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Verificar Si Existen Campos obligatorios para generar error
        ''' </summary>
        ''' <param name="HeaderString"> Recibe el header del Txt </param>
        ''' <returns>
        ''' </returns>
        Public Function VerificarCamposObligatorios(ByVal HeaderString As String()) As List(Of String)

            ' Returns an empty list when none of the checked positions is empty. Otherwise it
            ' returns three entries: code 006, a fixed description, and a detail naming the
            ' missing fields. Positions up to 53 are read directly, and the import calls this only
            ' for arrays of at least 83 elements.
            Dim ListDescripcion = New List(Of String)
            Dim ListaCamposFaltantes As String = ""

            ' The checked positions follow the 3.3 header layout. Names collect with a trailing
            ' comma: empty fields 20 and 41 give Receptor Rfc,UsoCFDI,.
            If String.IsNullOrEmpty(HeaderString(1)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Version,"
            End If
            If String.IsNullOrEmpty(HeaderString(2)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "RFC Emisor,"
            End If
            If String.IsNullOrEmpty(HeaderString(3)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "TipoComprobante,"
            End If
            If String.IsNullOrEmpty(HeaderString(8)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Forma de pago,"
            End If
            If String.IsNullOrEmpty(HeaderString(10)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Version,"
            End If
            If String.IsNullOrEmpty(HeaderString(12)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Metodo de Pago,"
            End If
            If String.IsNullOrEmpty(HeaderString(14)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "No. de Control,"
            End If
            If String.IsNullOrEmpty(HeaderString(19)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "ClaveCliente,"
            End If
            If String.IsNullOrEmpty(HeaderString(20)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Rfc,"
            End If
            If String.IsNullOrEmpty(HeaderString(21)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Nombre Comercial,"
            End If
            If String.IsNullOrEmpty(HeaderString(22)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Razon Social ,"
            End If
            If String.IsNullOrEmpty(HeaderString(23)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Calle,"
            End If
            If String.IsNullOrEmpty(HeaderString(24)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor noExterior,"
            End If
            If String.IsNullOrEmpty(HeaderString(27)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Colonia,"
            End If
            If String.IsNullOrEmpty(HeaderString(29)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Municipio,"
            End If
            If String.IsNullOrEmpty(HeaderString(30)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Estado,"
            End If
            If String.IsNullOrEmpty(HeaderString(31)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor Pais,"
            End If
            If String.IsNullOrEmpty(HeaderString(32)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Receptor CodigoPostal,"
            End If
            If String.IsNullOrEmpty(HeaderString(41)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "UsoCFDI,"
            End If
            If String.IsNullOrEmpty(HeaderString(42)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Subtotal,"
            End If
            If String.IsNullOrEmpty(HeaderString(51)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "TasaIva,"
            End If
            If String.IsNullOrEmpty(HeaderString(52)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "TotalIva,"
            End If
            If String.IsNullOrEmpty(HeaderString(53)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "TotalImporte,"
            End If


            ' Any missing field produces the three entries, which callers read by index 0, 1 and
            ' 2.
            If Not String.IsNullOrEmpty(ListaCamposFaltantes) Then
                ListDescripcion.Add("006")
                ListDescripcion.Add("Error en campos obligatorios")
                ListDescripcion.Add($"No se envió un campo obligatorio en el Layout ({ListaCamposFaltantes}), se especifiacrá el campo.")
            End If


            Return ListDescripcion
        End Function
        ''' <summary>
        ''' Regresa la tabla que contiene las configuraciones para Welrolor (Catalogo de Series)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSeriesWelrolor() As DataTable
            Try
                Dim HeaderTable As String
                ' The physical table name comes from CLS_MAESTRA for the logical name. It uses the
                ' book connection string, not this object's ConnectionString.
                Dim DAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = CONFIG.CONN_STRING_BOOK}
                HeaderTable = DAO.GetHeaderTableName("Tab_CIAXTIPO_Welrolor")


                If Not String.IsNullOrEmpty(HeaderTable) Then
                    Dim RetDataTable As DataTable

                    ' Only rows with NUM_DOC above 0 are returned. ImportDocuments reads their
                    ' RFC_Emisor, TipoDocumento and Serie columns.
                    RetDataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTable), CONFIG.CONN_STRING_BOOK)
                    Return RetDataTable
                Else
                    ' No mapped table name gives Nothing. ImportDocuments then leaves the series
                    ' blank and skips the RFC list check.
                    Return Nothing
                End If

            Catch ex As Exception
                ' Errors are rethrown with the message only, and ImportDocuments's outer catch
                ' then adds its prefix.
                Throw New System.Exception(ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Returns the NUM_DOC of the operation type described exactly as NOTAS DE CRÉDITO, or 0
        ''' when there is none. With several matches, the first row returned wins.
        ''' </summary>
        Public Function GetNC() As Integer


            ' This object's ConnectionString is used for both the name lookup and the query.
            Dim TableHeader As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")
            Dim ValorNC As Integer = 0
            Dim dtNC As DataTable = SqlHelper.ExecuteDatatable(String.Format("select NUM_DOC from {0} where TypeDescription = 'NOTAS DE CRÉDITO'", TableHeader), ConnectionString)

            If dtNC.Rows.Count > 0 Then
                ValorNC = dtNC.Rows(0)("NUM_DOC")
            End If

            Return ValorNC
        End Function
        ''' <summary>
        ''' Looks up a series in the folio table joined to the operation types, and returns the
        ''' first row or Nothing.
        ''' </summary>
        Public Function GetCatalogoSeries(ByVal Serie As String) As DataRow

            Dim db As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableHeader As String = db.GetHeaderTableName("eFact_Folios")
            Dim TableHeader2 As String = db.GetHeaderTableName("eFact_OperType")

            ' The left outer join keeps a folio whose operation type has no match, with NULL type
            ' columns. The CASE labels CFDType 1, 2 and 5 and gives NULL for other values. Single
            ' quotes in Serie are doubled first: A'B becomes A''B.
            Dim dtCatalogo As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT EP.TypeDescription , EF.RFC,EF.Series ,EF.OperationType,EP.CFDType, CASE  WHEN EP.CFDType=1 THEN 'Ingreso' 
                                              when EP.CFDType=2 then 'Egreso' when EP.CFDType=5 then 'pago' end as 'tipo de comprobante'  
                                              FROM {0} EF LEFT OUTER JOIN {1} EP ON EF.OperationType = EP.NUM_DOC where Series='{2}'", TableHeader, TableHeader2, Replace(Serie, "'", "''")), ConnectionString)

            If dtCatalogo.Rows.Count > 0 Then

                Return dtCatalogo.Rows(0)

            Else

                Return Nothing

            End If

        End Function
        ''' <summary>
        ''' Verificar Si Existen Campos obligatorios para generar error
        ''' </summary>
        ''' <param name="HeaderString"> Recibe el header del Txt </param>
        ''' <returns>
        ''' </returns>
        Public Function VerificarCamposObligatoriosPagos(ByVal HeaderString As String()) As List(Of String)

            ' Follows the same three-entry contract as VerificarCamposObligatorios. Positions are
            ' read directly up to 12, so the array needs at least 13 elements.
            Dim ListDescripcion = New List(Of String)
            Dim ListaCamposFaltantes As String = ""

            ' Position 0 is the record marker, which is H for a payment line. The other checks
            ' follow the H-line positions used by the import.
            If String.IsNullOrEmpty(HeaderString(0)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Header,"
            End If
            If String.IsNullOrEmpty(HeaderString(1)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Version,"
            End If
            If String.IsNullOrEmpty(HeaderString(2)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "NoDeControl,"
            End If
            If String.IsNullOrEmpty(HeaderString(5)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "RFC Cliente,"
            End If
            If String.IsNullOrEmpty(HeaderString(6)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "Razon Social,"
            End If
            If String.IsNullOrEmpty(HeaderString(8)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "FechaPago,"
            End If
            If String.IsNullOrEmpty(HeaderString(9)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "FormaDePago,"
            End If
            If String.IsNullOrEmpty(HeaderString(10)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "MonedaP,"
            End If
            If String.IsNullOrEmpty(HeaderString(12)) Then
                ListaCamposFaltantes = ListaCamposFaltantes & "IdSucursal,"
            End If


            ' Any missing field produces the same three entries, with code 006.
            If Not String.IsNullOrEmpty(ListaCamposFaltantes) Then
                ListDescripcion.Add("006")
                ListDescripcion.Add("Error en campos obligatorios")
                ListDescripcion.Add($"No se envió un campo obligatorio en el Layout ({ListaCamposFaltantes}), se especifiacrá el campo.")
            End If


            Return ListDescripcion
        End Function
        ''' <summary>
        ''' Returns an empty string both when there is no company record and when the lookup throws.
        ''' A failure here therefore shows up later as a blank or unmatched emitter RFC, code 028 in
        ''' Facturak_To_Welrolor mode, rather than as an exception.
        ''' </summary>
        Private Function GetCompanyEmisorRfc() As String

            Dim strCompanyEmisorRfc As String = String.Empty

            Try
                ' Each call builds its own BAL on the system connection string and queries again.
                ' The IIf calls in the 3.3 and payment branches make that happen for every record.
                Dim CompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                Dim compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo

                If compania IsNot Nothing Then
                    strCompanyEmisorRfc = compania.Rfc
                End If

                Return strCompanyEmisorRfc
            Catch ex As Exception
                Return String.Empty
            End Try

        End Function
#End Region

    End Class 'CLS_FilesGenericDAO


End Namespace
