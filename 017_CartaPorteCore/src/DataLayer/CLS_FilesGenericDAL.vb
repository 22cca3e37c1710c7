' Imports pipe-delimited invoice and payment layouts from the configured input folder and passes
' the objects it builds to Insert and InsertPago. ImportDocuments drives the run. It handles .dig
' headers, each with a .cpo detail file, optional .com foreign-trade data and an .xml sibling, and
' turns to .pag payment files only when no .dig file is present. Each set is parsed by fixed field
' positions, moved to a monthly archive and then stored. Failures are handled per file, and in
' WELROLOR feedback mode CreateFileCodWelrolor writes a coded response chosen with the
' required-field checks.
Imports CLS_ConfiguracionBAL = CartaPorteCore.BusinessLayer.CLS_ConfiguracionBAL
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CartaPorteCore.BusinessLayer

Namespace DataLayer
    ''' <summary>
    ''' Imports .dig/.cpo/.com invoice sets and .pag payment files from the configured input folder,
    ''' archives them per month, and stores them through the inherited data access. In WELROLOR
    ''' feedback mode, failures also produce a .RES response file.
    ''' </summary>
    Public Class CLS_FilesGenericDAL
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Passes the SQL connection string to the inherited data access. The instance
        ''' ConnectionString it sets is used by VerificaPago, GetNC and GetCatalogoSeries. The
        ''' series table and the company RFC are read through global connection strings instead.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Per-file failures are caught, moved to the error folder and reported, and the loop
        ''' continues with the next file. ListRFcsInterface may be Nothing only when WELROLOR
        ''' feedback is off.
        ''' </summary>
        Public Sub ImportDocuments(Optional ByVal ListRFcsInterface As List(Of CLS_ConfiguracionInfo) = Nothing)
            ' The outer Try only sees configuration errors and anything that escapes a per-file
            ' Catch, such as a failure inside an error handler. It rethrows with a method prefix,
            ' so one such failure ends the whole run.
            Try

                ' Both the settings object and the input directory must be present; otherwise the
                ' Else branches at the end throw, and the outer Catch turns that into the prefixed
                ' exception the caller sees.
                If MOD_General.gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(MOD_General.gSystemConfig.InputDirectory) Then

                        Dim mConfiguracion As New CLS_ConfiguracionInfo
                        Dim mConfiguracionBAL As New CLS_ConfiguracionBAL
                        ' The interface configuration is loaded once per run. Its InterfaseType
                        ' decides whether the emisor RFC comes from the file (MultiEmpresa) or
                        ' from the company record, for invoices and payments alike.
                        mConfiguracion = mConfiguracionBAL.LoadConfiguracionInterfase()

                        ' Kept across files, like serie below. It is set only once a file's
                        ' archive folder is known, so a file that fails earlier hands the previous
                        ' file's folder, or an empty string for the first file, to the error-move
                        ' helper.
                        Dim FolioDestination As String = ""

                        ' The "*.dig" pattern goes through Directory.GetFiles, which on Windows
                        ' also matches longer extensions that begin with "dig". The exact
                        ' extension test inside the loop is what limits parsing to .dig files.
                        Dim files As String() = Directory.GetFiles(MOD_General.gSystemConfig.InputDirectory, "*.dig")

                        ' Also kept across files. It is set only on the WELROLOR 3.3 path, so the
                        ' error response for a file that fails before that point carries the
                        ' series of the last file that reached it.
                        Dim serie As String = ""
                        Dim dtseries As DataTable
                        ' This test decides the mode of the whole run. When at least one .dig
                        ' match exists, only invoices are processed, and .pag payment files wait
                        ' for a run that finds no .dig file.
                        If files IsNot Nothing AndAlso files.Length > 0 Then
                            ' The series table is read once per run and only in WELROLOR mode;
                            ' otherwise dtseries stays Nothing.
                            If MOD_General.gSystemConfig.FeedBackProcess = Facturak.CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                dtseries = GetSeriesWelrolor()
                            End If
                            ' Files are handled one at a time, in the order GetFiles returns them.
                            ' Each iteration has its own readers and its own Try, so one bad file
                            ' does not stop the others.
                            For Each mFilePath As String In files
                                Dim mFileInfo As New FileInfo(mFilePath)
                                ' The readers start as Nothing so the Catch can tell which of them
                                ' were opened and close only those before it moves the files away.
                                Dim mStreamReaderDig As StreamReader = Nothing
                                Dim mStreamReaderPag As StreamReader = Nothing
                                Dim mStreamReaderCom As StreamReader = Nothing

                                ' Holds the path the error handler reopens to build the WELROLOR
                                ' response. It is set before any step in the Try that can throw,
                                ' and it switches to the archive path once the .dig file has been
                                ' moved.
                                Dim mFileName As String = ""

                                Dim mEDICartaPorteBAL As New CLS_EDICartaPorte_BAL
                                ' Sibling files differ only in the extension, for example "a.dig"
                                ' becomes "a.xml".
                                Dim mFullFileName As String = Path.ChangeExtension(mFileInfo.FullName, ".xml")

                                ' The EDI insert runs for every matched file, before the extension
                                ' check and before any parsing, and its result gates everything
                                ' that follows.
                                Dim mEDICartaPorte As EntityObjects.CLS_EDICartaPorte_Info = mEDICartaPorteBAL.InsertCCartaPorteByEDI(mFullFileName)

                                ' A zero CartaPorteId skips the file silently: nothing is parsed,
                                ' archived or reported. The files stay in the input folder, where
                                ' the next run finds them again.
                                If mEDICartaPorte.CartaPorteId <> 0 Then

                                    Try

                                        ' The compare ignores case, so "A.DIG" is accepted. A
                                        ' longer extension picked up by the wildcard fails this
                                        ' test, and that file is skipped without an error.
                                        If String.Compare(mFileInfo.Extension, ".dig", True) = 0 Then
                                            Dim mFullFileNameDIG As String = mFileInfo.FullName
                                            ' The detail file of an invoice set has the .cpo
                                            ' extension even though the variables call it PAG. It
                                            ' is archived under the upper-case .CPO extension.
                                            Dim mFullFileNamePAG As String = Path.ChangeExtension(mFileInfo.FullName, ".cpo")
                                            Dim mFullFileNameCOM As String = Path.ChangeExtension(mFileInfo.FullName, ".com")

                                            mFileName = mFullFileNameDIG

                                            ' A set needs both the header file and the detail
                                            ' file; the .com file is optional. If the .cpo file is
                                            ' missing, the Else branch throws and the file goes
                                            ' through the per-file error path.
                                            If File.Exists(mFullFileNameDIG) AndAlso File.Exists(mFullFileNamePAG) Then

                                                ' Header and detail use the configured encoding
                                                ' through GetEncodingType, while the .com file below
                                                ' is always read with the system default code page.
                                                mStreamReaderDig = New StreamReader(mFullFileNameDIG, GetEncodingType(MOD_General.gSystemConfig.Encoding))
                                                mStreamReaderPag = New StreamReader(mFullFileNamePAG, GetEncodingType(MOD_General.gSystemConfig.Encoding))

                                                If File.Exists(mFullFileNameCOM) Then
                                                    mStreamReaderCom = New StreamReader(mFullFileNameCOM, Encoding.Default)
                                                End If

                                                If mStreamReaderDig IsNot Nothing Then

                                                    Dim mFileDigString As String = ""
                                                    Dim mFilesDigString() As String
                                                    Dim mFilesPagString() As String
                                                    Dim mFilesComString() As String
                                                    Dim content_string As String = Nothing
                                                    Dim Count As Integer = 0

                                                    ' The whole header file is split on "|" as one
                                                    ' string, so extra lines merge into the same field
                                                    ' array. That is why WELROLOR counts the lines
                                                    ' separately below.
                                                    mFileDigString = mStreamReaderDig.ReadToEnd()

                                                    ' In WELROLOR mode the header is opened a second
                                                    ' time only to count its non-empty lines, because
                                                    ' ReadToEnd above already merged every line into one
                                                    ' string. A line holding a single space is not
                                                    ' counted; for example, the three lines "|3.3|...",
                                                    ' "" and " " give Count 1.
                                                    If MOD_General.gSystemConfig.FeedBackProcess = Facturak.CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                        Dim sr1 As New StreamReader(mFullFileNameDIG, GetEncodingType(MOD_General.gSystemConfig.Encoding))
                                                        While (Not sr1.EndOfStream)
                                                            content_string = sr1.ReadLine()
                                                            If Not String.IsNullOrEmpty(content_string) And content_string <> " " Then
                                                                Count = Count + 1
                                                            End If
                                                        End While
                                                        If sr1 IsNot Nothing Then
                                                            sr1.Close()
                                                            sr1.Dispose()
                                                        End If
                                                    End If

                                                    If mFileDigString IsNot Nothing Then


                                                        ' The layout keeps a leading delimiter, so element 0
                                                        ' is empty and the fields start at index 1; for
                                                        ' example, "|3.3|RFC|I|" gives "", "3.3", "RFC",
                                                        ' "I", "". Every index used below counts from this
                                                        ' array.
                                                        mFilesDigString = mFileDigString.Split("|")

                                                        Dim mOperacionDigInfo As New Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo

                                                        ' Only a version field of exactly "3.3" selects the
                                                        ' wide layout. Any other value, including "3.30",
                                                        ' falls into the legacy layout, where index 1 is the
                                                        ' receipt type. A file with no "|" at all has no
                                                        ' index 1 and fails here, caught per file.
                                                        If mFilesDigString(1) = "3.3" Then

                                                            ' IIf evaluates both arguments, so
                                                            ' GetCompanyEmisorRfc runs its company lookup even
                                                            ' in MultiEmpresa mode, where its result is
                                                            ' discarded and field 2 of the file is used.
                                                            mOperacionDigInfo.RfcEmisor = CType(IIf(mConfiguracion.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa,
                                                                     GetStringValue(mFilesDigString, 2), GetCompanyEmisorRfc()), String)

                                                            mOperacionDigInfo.Version = GetStringValue(mFilesDigString, 1)

                                                            ' TipoComprobante holds the text of field 3; on the
                                                            ' legacy layout the same property comes from field
                                                            ' 1.
                                                            mOperacionDigInfo.TipoComprobante.Descripcion = GetStringValue(mFilesDigString, 3)

                                                            ' Field 4 is also the folio the WELROLOR error
                                                            ' response reports.
                                                            mOperacionDigInfo.FolioNumber = GetDecimalValue(mFilesDigString, 4)

                                                            If MOD_General.gSystemConfig.FeedBackProcess = Facturak.CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                ' More than one non-empty header line is rejected
                                                                ' with the text the catch maps to code 025; the
                                                                ' check exists only on this layout.
                                                                If Count > 1 Then
                                                                    Throw New Exception("Error se encontro mas de un registro en el Layout de encabezado.")
                                                                End If
                                                                ' The emisor RFC is checked against
                                                                ' ListRFcsInterface only when the series table
                                                                ' loaded and has rows. With an unconfigured or empty
                                                                ' table, the RFC goes unchecked and the series stays
                                                                ' empty.
                                                                If dtseries IsNot Nothing AndAlso dtseries.Rows.Count > 0 Then
                                                                    ' FindAll compares RfcCompany with the emisor RFC
                                                                    ' exactly, so a difference in case or a stray space
                                                                    ' counts as a missing RFC.
                                                                    Dim FillList = ListRFcsInterface.FindAll(Function(p) p.RfcCompany = mOperacionDigInfo.RfcEmisor)
                                                                    If FillList Is Nothing Or FillList.Count = 0 Then
                                                                        ' Matched textually in the catch to produce response
                                                                        ' code 028, so keep the text in sync with that
                                                                        ' branch. ListRFcsInterface must be passed whenever
                                                                        ' WELROLOR feedback is active, because FindAll is
                                                                        ' called on it here.
                                                                        Throw New Exception("Error en RFC Emisor del Layout.")
                                                                    End If
                                                                    ' The document type is the file name up to its first
                                                                    ' underscore; for example, "FAC_00123.dig" gives
                                                                    ' "FAC". A name without an underscore gives the
                                                                    ' whole name, extension included.
                                                                    Dim FillType = mFileInfo.Name.Split("_")(0)
                                                                    ' Looks up the series for this emisor and document
                                                                    ' type in the in-memory table. Only the first
                                                                    ' matching row is used, and no match leaves an empty
                                                                    ' series rather than raising an error.
                                                                    Dim rows As DataRow() = dtseries.Select($"RFC_Emisor='{mOperacionDigInfo.RfcEmisor}' and TipoDocumento='{FillType}'")
                                                                    If rows.Count > 0 Then
                                                                        mOperacionDigInfo.FolioSerie = rows(0)("Serie").ToString
                                                                        ' Copied to the loop-level serie so the error
                                                                        ' handler can report it in the response file.
                                                                        serie = rows(0)("Serie").ToString
                                                                    Else
                                                                        mOperacionDigInfo.FolioSerie = ""
                                                                        serie = ""
                                                                    End If
                                                                Else
                                                                    mOperacionDigInfo.FolioSerie = ""
                                                                    serie = ""
                                                                End If
                                                            Else
                                                                ' Outside WELROLOR, the series comes from field 5 of
                                                                ' the file; in WELROLOR mode field 5 is not read.
                                                                mOperacionDigInfo.FolioSerie = GetStringValue(mFilesDigString, 5)
                                                            End If

                                                            ' Index 7 is skipped on this layout; the next value
                                                            ' read is field 8.
                                                            mOperacionDigInfo.Sucursal.Id = GetDecimalValue(mFilesDigString, 6)

                                                            mOperacionDigInfo.FormaPago = GetStringValue(mFilesDigString, 8)

                                                            mOperacionDigInfo.CondicionesPago = GetStringValue(mFilesDigString, 9)

                                                            mOperacionDigInfo.MetodoPago = GetStringValue(mFilesDigString, 10)

                                                            mOperacionDigInfo.MotivoDescuento = GetStringValue(mFilesDigString, 11)

                                                            mOperacionDigInfo.Moneda = GetStringValue(mFilesDigString, 12)

                                                            If MOD_General.gSystemConfig.FeedBackProcess = Facturak.CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                ' The currency compare is case-sensitive, so "mxn"
                                                                ' is treated as a foreign currency and needs a
                                                                ' non-zero rate.
                                                                If GetStringValue(mFilesDigString, 12) = "MXN" Then
                                                                    ' WELROLOR rule: MXN with a zero or empty rate gets
                                                                    ' 1. Any other currency with a zero rate is rejected
                                                                    ' with code 033.
                                                                    mOperacionDigInfo.Paridad = If(GetDecimalValue(mFilesDigString, 13) = decimal.Zero, 1D, GetDecimalValue(mFilesDigString, 13))
                                                                Else
                                                                    ' The catch matches this thrown text to produce code
                                                                    ' 033, so the two must change together.
                                                                    If GetDecimalValue(mFilesDigString, 13) = decimal.Zero Then
                                                                        Throw New Exception("Error en el TipoCambio de la factura.")
                                                                    End If
                                                                End If
                                                            Else
                                                                ' Outside WELROLOR, the rate defaults to 1 only for
                                                                ' MXN with a zero rate. A foreign currency with rate
                                                                ' 0 keeps 0; for example "USD" with "0" gives
                                                                ' Paridad 0.
                                                                mOperacionDigInfo.Paridad = If(GetStringValue(mFilesDigString, 12) = "MXN" And GetDecimalValue(mFilesDigString, 13) = decimal.Zero, 1D, GetDecimalValue(mFilesDigString, 13))

                                                            End If

                                                            ' Field 14 is the control number, one of the
                                                            ' positions the required-field check reports when it
                                                            ' is empty.
                                                            mOperacionDigInfo.NumeroControl = GetStringValue(mFilesDigString, 14)

                                                            mOperacionDigInfo.NumeroOrden = GetStringValue(mFilesDigString, 15)

                                                            mOperacionDigInfo.NumeroRemision = GetStringValue(mFilesDigString, 16)

                                                            ' Fields 17 and 18 carry the relation type and the
                                                            ' related UUID, the positions named by the catch's
                                                            ' code 026 message.
                                                            mOperacionDigInfo.TipoRelacionCFDIRelacionado = GetStringValue(mFilesDigString, 17)
                                                            mOperacionDigInfo.UUIDCFDIRelacionado = GetStringValue(mFilesDigString, 18)

                                                            mOperacionDigInfo.Receptor.ClaveCliente = GetStringValue(mFilesDigString, 19)

                                                            mOperacionDigInfo.Receptor.Rfc = GetStringValue(mFilesDigString, 20)

                                                            mOperacionDigInfo.Receptor.NombreComercial = GetStringValue(mFilesDigString, 21)

                                                            mOperacionDigInfo.Receptor.RazonSocial = GetStringValue(mFilesDigString, 22)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Calle = GetStringValue(mFilesDigString, 23)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.noExterior = GetStringValue(mFilesDigString, 24)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.noInterior = GetStringValue(mFilesDigString, 25)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Referencia = GetStringValue(mFilesDigString, 26)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Colonia = GetStringValue(mFilesDigString, 27)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Localidad = GetStringValue(mFilesDigString, 28)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Municipio = GetStringValue(mFilesDigString, 29)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Estado = GetStringValue(mFilesDigString, 30)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Pais = GetStringValue(mFilesDigString, 31)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.CodigoPostal = GetStringValue(mFilesDigString, 32)

                                                            mOperacionDigInfo.Receptor.Email = GetStringValue(mFilesDigString, 33)

                                                            mOperacionDigInfo.EntregarA.NombreComercial = GetStringValue(mFilesDigString, 34)

                                                            mOperacionDigInfo.EntregarA.RazonSocial = GetStringValue(mFilesDigString, 35)

                                                            mOperacionDigInfo.EntregarA.DomicilioFical.Calle = GetStringValue(mFilesDigString, 36)

                                                            mOperacionDigInfo.EntregarA.DomicilioFical.Estado = GetStringValue(mFilesDigString, 37)

                                                            mOperacionDigInfo.EntregarA.DomicilioFical.Pais = GetStringValue(mFilesDigString, 38)

                                                            ' Foreign residence, foreign tax ID and UsoCFDI are
                                                            ' read only on the 3.3 layout; the legacy layout has
                                                            ' no positions for them.
                                                            mOperacionDigInfo.ResidenciaFiscal = GetStringValue(mFilesDigString, 39)
                                                            mOperacionDigInfo.NumRegIdTrib = GetStringValue(mFilesDigString, 40)

                                                            mOperacionDigInfo.UsoCFDI = GetStringValue(mFilesDigString, 41)

                                                            ' Amounts are taken as read through GetDecimalValue;
                                                            ' no total is recomputed or checked against the
                                                            ' detail lines in this method.
                                                            mOperacionDigInfo.Subtotal = GetDecimalValue(mFilesDigString, 42)

                                                            mOperacionDigInfo.DescuentoPorciento = GetDecimalValue(mFilesDigString, 43)

                                                            mOperacionDigInfo.DescuentoImporte = GetDecimalValue(mFilesDigString, 44)

                                                            mOperacionDigInfo.IepsPorciento = GetDecimalValue(mFilesDigString, 45)

                                                            mOperacionDigInfo.IepsImporte = GetDecimalValue(mFilesDigString, 46)

                                                            mOperacionDigInfo.ISHPorciento = GetDecimalValue(mFilesDigString, 47)

                                                            mOperacionDigInfo.ISHImporte = GetDecimalValue(mFilesDigString, 48)

                                                            mOperacionDigInfo.IvaRetenido = GetDecimalValue(mFilesDigString, 49)

                                                            mOperacionDigInfo.IsrRetenido = GetDecimalValue(mFilesDigString, 50)

                                                            mOperacionDigInfo.TasaIva = GetDecimalValue(mFilesDigString, 51)

                                                            mOperacionDigInfo.TotalIva = GetDecimalValue(mFilesDigString, 52)

                                                            mOperacionDigInfo.TotalImporte = GetDecimalValue(mFilesDigString, 53)

                                                            mOperacionDigInfo.Estatus = GetStringValue(mFilesDigString, 54)

                                                            mOperacionDigInfo.Observaciones1 = GetStringValue(mFilesDigString, 55)

                                                            mOperacionDigInfo.Observaciones2 = GetStringValue(mFilesDigString, 56)

                                                            mOperacionDigInfo.Observaciones3 = GetStringValue(mFilesDigString, 57)

                                                            mOperacionDigInfo.Observaciones4 = GetStringValue(mFilesDigString, 58)

                                                            mOperacionDigInfo.Observaciones5 = GetStringValue(mFilesDigString, 59)

                                                            mOperacionDigInfo.Observaciones6 = GetStringValue(mFilesDigString, 60)

                                                            mOperacionDigInfo.Observaciones7 = GetStringValue(mFilesDigString, 61)

                                                            mOperacionDigInfo.Observaciones8 = GetStringValue(mFilesDigString, 62)

                                                            mOperacionDigInfo.Observaciones9 = GetStringValue(mFilesDigString, 63)

                                                            mOperacionDigInfo.Observaciones10 = GetStringValue(mFilesDigString, 64)

                                                            '' Extras 

                                                            mOperacionDigInfo.ExtraNumerico1 = GetDecimalValue(mFilesDigString, 65)

                                                            mOperacionDigInfo.ExtraNumerico2 = GetDecimalValue(mFilesDigString, 66)

                                                            mOperacionDigInfo.ExtraNumerico3 = GetDecimalValue(mFilesDigString, 67)

                                                            mOperacionDigInfo.ExtraNumerico4 = GetDecimalValue(mFilesDigString, 68)

                                                            mOperacionDigInfo.ExtraNumerico5 = GetDecimalValue(mFilesDigString, 69)


                                                            mOperacionDigInfo.ExtraNumerico6 = GetDecimalValue(mFilesDigString, 70)

                                                            mOperacionDigInfo.ExtraNumerico7 = GetDecimalValue(mFilesDigString, 71)

                                                            mOperacionDigInfo.ExtraNumerico8 = GetDecimalValue(mFilesDigString, 72)

                                                            mOperacionDigInfo.ExtraNumerico9 = GetDecimalValue(mFilesDigString, 73)

                                                            mOperacionDigInfo.ExtraNumerico10 = GetDecimalValue(mFilesDigString, 74)

                                                            ' Only a value of exactly 1 marks the document
                                                            ' editable; 0, 2 or an empty field all give False.
                                                            mOperacionDigInfo.esEditable = CType(IIf(GetDecimalValue(mFilesDigString, 75) = decimal.One, True, False), Boolean)

                                                            mOperacionDigInfo.NumCtaPago = GetStringValue(mFilesDigString, 76)

                                                            'CAMPOS DE FOLIO RELACIONADO NOTA DE CRED|FAC , SOLO CUANDO ES NOTA DE CREDITO, SERIE Y FOLIO FACTURA ORIGINAL
                                                            mOperacionDigInfo.SerieFolioFiscalOriginal = GetStringValue(mFilesDigString, 77)
                                                            mOperacionDigInfo.FolioFiscalOriginal = GetStringValue(mFilesDigString, 78)
                                                            mOperacionDigInfo.MontoFolioFiscalOriginal = GetDecimalValue(mFilesDigString, 79)

                                                            ' An empty or "0" original-folio date gets a fixed
                                                            ' default date; any other value is parsed by the
                                                            ' branch that follows.
                                                            If GetStringValue(mFilesDigString, 80) = "" OrElse GetStringValue(mFilesDigString, 80) = "0" Then
                                                                mOperacionDigInfo.FechaFolioFiscalOriginal = CType("01/01/01", Date)
                                                            Else
                                                                ' For the license serial compared here, the date is
                                                                ' parsed with CType, which uses the current culture.
                                                                ' It must be later than the moment 72 hours before
                                                                ' now; for example, a date 80 hours old throws the
                                                                ' message that the invoice can no longer be stamped.
                                                                ' Other serials go through CLS_DateTime.ParseExact
                                                                ' with no age limit.
                                                                If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then
                                                                    If Date.Now.AddHours(-72) < CType(GetStringValue(mFilesDigString, 80), Date) Then
                                                                        mOperacionDigInfo.FechaFolioFiscalOriginal = CType(GetStringValue(mFilesDigString, 80), Date)
                                                                    Else
                                                                        Throw New Exception("La factura no se puede timbrar porque han pasado más de 72 horas después de su emisión.")
                                                                    End If

                                                                Else
                                                                    mOperacionDigInfo.FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(mFilesDigString, 80))
                                                                End If
                                                            End If

                                                            ' Kept as text, unlike the other amounts of the
                                                            ' related folio.
                                                            mOperacionDigInfo.MontoCFDisRelacionados = GetStringValue(mFilesDigString, 81)



                                                            ' Records the source file name on the operation, as
                                                            ' the legacy layout also does.
                                                            mOperacionDigInfo.FacturakFileNameTXT = mFileInfo.Name

                                                            ' With the HOTEL branch prefix, the lodging-tax
                                                            ' percentage and amount are replaced by
                                                            ' ExtraNumerico1 and ExtraNumerico2, so fields 65
                                                            ' and 66 override fields 47 and 48.
                                                            If MOD_General.gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                mOperacionDigInfo.ISHPorciento = mOperacionDigInfo.ExtraNumerico1
                                                                mOperacionDigInfo.ISHImporte = mOperacionDigInfo.ExtraNumerico2
                                                            End If

                                                            ' For this one emisor and receptor pair,
                                                            ' Observaciones2 and Observaciones4 are rearranged
                                                            ' from six characters "AABBCC" into "20CC-BB-AA";
                                                            ' for example, "123456" becomes "2056-34-12". Each
                                                            ' value needs at least six characters, or Substring
                                                            ' throws and the file fails.
                                                            If mOperacionDigInfo.RfcEmisor = "AAA010101AA1" AndAlso mOperacionDigInfo.Receptor.Rfc = "BBB010101BB2" Then
                                                                mOperacionDigInfo.Observaciones2 = $"20{mOperacionDigInfo.Observaciones2.Substring(4, 2)}-{mOperacionDigInfo.Observaciones2.Substring(2, 2)}-{mOperacionDigInfo.Observaciones2.Substring(0, 2)}"
                                                                mOperacionDigInfo.Observaciones4 = $"20{mOperacionDigInfo.Observaciones4.Substring(4, 2)}-{mOperacionDigInfo.Observaciones4.Substring(2, 2)}-{mOperacionDigInfo.Observaciones4.Substring(0, 2)}"
                                                            End If

                                                            ' The configured client message is appended after a
                                                            ' space, so an empty Observaciones3 ends up starting
                                                            ' with that space.
                                                            If Not String.IsNullOrEmpty(MOD_General.gSystemConfig.MessageToClient) Then
                                                                mOperacionDigInfo.Observaciones3 += " " & MOD_General.gSystemConfig.MessageToClient
                                                            End If

                                                            ' Fields 83 and 84 are optional and read only when
                                                            ' the array reaches them; for example, an array of
                                                            ' 84 elements sets IDCliente and leaves
                                                            ' ImpuestosLocales unset. Index 82 is not read.
                                                            If mFilesDigString.Length > 83 Then
                                                                mOperacionDigInfo.IDCliente = GetDecimalValue(mFilesDigString, 83)
                                                                If mFilesDigString.Length > 84 Then
                                                                    mOperacionDigInfo.ImpuestosLocales = GetStringValue(mFilesDigString, 84)
                                                                End If
                                                            End If

                                                            ' The .cpo file holds one detail per line. The
                                                            ' header string variable is reused for each line,
                                                            ' since the header array was already split.
                                                            While (Not mStreamReaderPag.EndOfStream)

                                                                'SE AGREGA VALIDACION PARA SALTO DE LINEA , EN ARCHIVO PAG
                                                                mFileDigString = mStreamReaderPag.ReadLine()

                                                                Dim mFilesDetalleDigString() As String = Split(mFileDigString, "|")

                                                                ' Blank lines and lines that do not start with "|"
                                                                ' are skipped without an error, including a line
                                                                ' with a space before its first delimiter.
                                                                If Not mFilesDetalleDigString Is Nothing AndAlso mFileDigString.Trim() <> String.Empty AndAlso mFileDigString.Substring(0, 1) = "|" Then

                                                                    Dim mOperacionDetalleDigInfo As New CLS_OperacionDetalleInfo

                                                                    With mOperacionDetalleDigInfo

                                                                        ' Detail fields also count from index 1. Index 1
                                                                        ' itself is not read on this layout, so the product
                                                                        ' or service key starts at index 2.
                                                                        .ClaveProdServ = GetStringValue(mFilesDetalleDigString, 2)

                                                                        .Cantidad = GetDecimalValue(mFilesDetalleDigString, 3)

                                                                        .ClaveUnidad = GetStringValue(mFilesDetalleDigString, 4)

                                                                        ' A numeric unit text is replaced by "NO APLICA";
                                                                        ' for example, "5" becomes "NO APLICA" while "PZA"
                                                                        ' is kept.
                                                                        .Unidades = CType(IIf(IsNumeric(GetStringValue(mFilesDetalleDigString, 5)), "NO APLICA", GetStringValue(mFilesDetalleDigString, 5)), String)

                                                                        .Identificacion = GetStringValue(mFilesDetalleDigString, 6)

                                                                        .Codigo = GetStringValue(mFilesDetalleDigString, 7)

                                                                        .Descripcion = GetStringValue(mFilesDetalleDigString, 8)

                                                                        .ValorUnitario = GetDecimalValue(mFilesDetalleDigString, 9)

                                                                        .DescuentoPorciento = GetDecimalValue(mFilesDetalleDigString, 10)

                                                                        .DescuentoImporte = GetDecimalValue(mFilesDetalleDigString, 11)

                                                                        .IvaPorciento = GetDecimalValue(mFilesDetalleDigString, 12)

                                                                        .IvaImporte = GetDecimalValue(mFilesDetalleDigString, 13)

                                                                        .IepsPorcentaje = GetDecimalValue(mFilesDetalleDigString, 14)

                                                                        .IepsImporte = GetDecimalValue(mFilesDetalleDigString, 15)

                                                                        .Importe = GetDecimalValue(mFilesDetalleDigString, 16)

                                                                        .IVARetPorcentaje = GetDecimalValue(mFilesDetalleDigString, 17)

                                                                        .IVARetImporte = GetDecimalValue(mFilesDetalleDigString, 18)

                                                                        .ISRRetPorcentaje = GetDecimalValue(mFilesDetalleDigString, 19)

                                                                        .ISRRetImporte = GetDecimalValue(mFilesDetalleDigString, 20)

                                                                        ' For the three customs fields, a value of "0" means
                                                                        ' none and is stored as an empty string; any other
                                                                        ' text is kept as read.
                                                                        .Pedimento = CType(IIf(String.Compare(GetStringValue(mFilesDetalleDigString, 21), "0", True) = 0, "", GetStringValue(mFilesDetalleDigString, 21)), String)

                                                                        .FhaPedimento = CType(IIf(String.Compare(GetStringValue(mFilesDetalleDigString, 22), "0", True) = 0, "", GetStringValue(mFilesDetalleDigString, 22)), String)

                                                                        .AduanaPedimento = CType(IIf(String.Compare(GetStringValue(mFilesDetalleDigString, 23), "0", True) = 0, "", GetStringValue(mFilesDetalleDigString, 23)), String)

                                                                        .Observaciones = GetStringValue(mFilesDetalleDigString, 24)

                                                                        .Observaciones2 = GetStringValue(mFilesDetalleDigString, 25)

                                                                        .Observaciones3 = GetStringValue(mFilesDetalleDigString, 26)

                                                                        .Observaciones4 = GetStringValue(mFilesDetalleDigString, 27)

                                                                        .Observaciones5 = GetStringValue(mFilesDetalleDigString, 28)

                                                                        .Observaciones6 = GetStringValue(mFilesDetalleDigString, 29)

                                                                        .Observaciones7 = GetStringValue(mFilesDetalleDigString, 30)

                                                                        .Observaciones8 = GetStringValue(mFilesDetalleDigString, 31)

                                                                        .Observaciones9 = GetStringValue(mFilesDetalleDigString, 32)

                                                                        .Observaciones10 = GetStringValue(mFilesDetalleDigString, 33)

                                                                        .ExtraNumerico1 = GetDecimalValue(mFilesDetalleDigString, 34)

                                                                        .ExtraNumerico2 = GetDecimalValue(mFilesDetalleDigString, 35)

                                                                        .ExtraNumerico3 = GetDecimalValue(mFilesDetalleDigString, 36)

                                                                        .ExtraNumerico4 = GetDecimalValue(mFilesDetalleDigString, 37)

                                                                        .ExtraNumerico5 = GetDecimalValue(mFilesDetalleDigString, 38)

                                                                        .ExtraNumerico6 = GetDecimalValue(mFilesDetalleDigString, 39)

                                                                        .ExtraNumerico7 = GetDecimalValue(mFilesDetalleDigString, 40)

                                                                        .ExtraNumerico8 = GetDecimalValue(mFilesDetalleDigString, 41)

                                                                        .ExtraNumerico9 = GetDecimalValue(mFilesDetalleDigString, 42)

                                                                        .ExtraNumerico10 = GetDecimalValue(mFilesDetalleDigString, 43)

                                                                        ' Both exclusion flags are True only when the field
                                                                        ' is exactly 1, matching esEditable in the header.
                                                                        .ExcluirDelCFD = CType(IIf(GetDecimalValue(mFilesDetalleDigString, 44) = decimal.One, True, False), Boolean)

                                                                        .ExcluirDeImpresion = CType(IIf(GetDecimalValue(mFilesDetalleDigString, 45) = decimal.One, True, False), Boolean)

                                                                        ' The property-account field is optional; only a
                                                                        ' line split into more than 46 elements sets it.
                                                                        If mFilesDetalleDigString.Length > 46 Then
                                                                            .CuentaPredial = GetStringValue(mFilesDetalleDigString, 46)
                                                                        End If

                                                                    End With

                                                                    ' Each accepted line adds one detail. A .cpo file
                                                                    ' with no accepted line leaves the operation with no
                                                                    ' details, and no error is raised here.
                                                                    mOperacionDigInfo.Detalle.Add(mOperacionDetalleDigInfo)

                                                                End If

                                                            End While

                                                        Else

                                                            ' The legacy layout always takes the emisor RFC from
                                                            ' the company record. It skips the MultiEmpresa
                                                            ' option, the WELROLOR RFC check and the series
                                                            ' lookup.
                                                            mOperacionDigInfo.RfcEmisor =
                                                                 GetCompanyEmisorRfc()

                                                            ' Here index 1 is the receipt type, so every
                                                            ' position is shifted against the 3.3 layout; for
                                                            ' example, the folio is field 2 rather than field 4.
                                                            mOperacionDigInfo.TipoComprobante.Descripcion = GetStringValue(mFilesDigString, 1)

                                                            mOperacionDigInfo.FolioNumber = GetDecimalValue(mFilesDigString, 2)

                                                            mOperacionDigInfo.FolioSerie = GetStringValue(mFilesDigString, 3)

                                                            mOperacionDigInfo.Sucursal.Id = GetDecimalValue(mFilesDigString, 4)

                                                            mOperacionDigInfo.FormaPago = GetStringValue(mFilesDigString, 6)

                                                            mOperacionDigInfo.CondicionesPago = GetStringValue(mFilesDigString, 7)

                                                            mOperacionDigInfo.MetodoPago = GetStringValue(mFilesDigString, 8)

                                                            mOperacionDigInfo.MotivoDescuento = GetStringValue(mFilesDigString, 9)

                                                            mOperacionDigInfo.Moneda = GetStringValue(mFilesDigString, 10)

                                                            ' The rate is taken as read, with no MXN default and
                                                            ' no zero check.
                                                            mOperacionDigInfo.Paridad = GetDecimalValue(mFilesDigString, 11)

                                                            mOperacionDigInfo.NumeroControl = GetStringValue(mFilesDigString, 12)

                                                            mOperacionDigInfo.NumeroOrden = GetStringValue(mFilesDigString, 13)

                                                            mOperacionDigInfo.NumeroRemision = GetStringValue(mFilesDigString, 14)

                                                            mOperacionDigInfo.Receptor.ClaveCliente = GetStringValue(mFilesDigString, 15)

                                                            mOperacionDigInfo.Receptor.Rfc = GetStringValue(mFilesDigString, 16)

                                                            mOperacionDigInfo.Receptor.NombreComercial = GetStringValue(mFilesDigString, 17)

                                                            mOperacionDigInfo.Receptor.RazonSocial = GetStringValue(mFilesDigString, 18)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Calle = GetStringValue(mFilesDigString, 19)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.noExterior = GetStringValue(mFilesDigString, 20)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.noInterior = GetStringValue(mFilesDigString, 21)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Referencia = GetStringValue(mFilesDigString, 22)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Colonia = GetStringValue(mFilesDigString, 23)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Localidad = GetStringValue(mFilesDigString, 24)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Municipio = GetStringValue(mFilesDigString, 25)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Estado = GetStringValue(mFilesDigString, 26)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.Pais = GetStringValue(mFilesDigString, 27)

                                                            mOperacionDigInfo.Receptor.DomicilioFical.CodigoPostal = GetStringValue(mFilesDigString, 28)

                                                            mOperacionDigInfo.Receptor.Email = GetStringValue(mFilesDigString, 29)

                                                            mOperacionDigInfo.EntregarA.NombreComercial = GetStringValue(mFilesDigString, 30)

                                                            mOperacionDigInfo.EntregarA.RazonSocial = GetStringValue(mFilesDigString, 31)

                                                            mOperacionDigInfo.EntregarA.DomicilioFical.Calle = GetStringValue(mFilesDigString, 32)

                                                            mOperacionDigInfo.EntregarA.DomicilioFical.Estado = GetStringValue(mFilesDigString, 33)

                                                            ' This layout has no IEPS or lodging-tax fields at
                                                            ' fixed positions; those come later as optional
                                                            ' fields.
                                                            mOperacionDigInfo.Subtotal = GetDecimalValue(mFilesDigString, 34)

                                                            mOperacionDigInfo.DescuentoPorciento = GetDecimalValue(mFilesDigString, 35)

                                                            mOperacionDigInfo.DescuentoImporte = GetDecimalValue(mFilesDigString, 36)

                                                            mOperacionDigInfo.IvaRetenido = GetDecimalValue(mFilesDigString, 37)

                                                            mOperacionDigInfo.IsrRetenido = GetDecimalValue(mFilesDigString, 38)

                                                            mOperacionDigInfo.TasaIva = GetDecimalValue(mFilesDigString, 39)

                                                            mOperacionDigInfo.TotalIva = GetDecimalValue(mFilesDigString, 40)

                                                            ' Lodging tax starts at zero. It is replaced only if
                                                            ' fields 56 and 57 exist, and again by the HOTEL
                                                            ' rule further down.
                                                            mOperacionDigInfo.ISHPorciento = 0

                                                            mOperacionDigInfo.ISHImporte = 0

                                                            mOperacionDigInfo.TotalImporte = GetDecimalValue(mFilesDigString, 41)

                                                            mOperacionDigInfo.Estatus = GetStringValue(mFilesDigString, 42)

                                                            mOperacionDigInfo.Observaciones1 = GetStringValue(mFilesDigString, 43)

                                                            mOperacionDigInfo.Observaciones2 = GetStringValue(mFilesDigString, 44)

                                                            mOperacionDigInfo.Observaciones3 = GetStringValue(mFilesDigString, 45)

                                                            mOperacionDigInfo.Observaciones4 = GetStringValue(mFilesDigString, 46)

                                                            mOperacionDigInfo.Observaciones5 = GetStringValue(mFilesDigString, 47)

                                                            '' Extras 

                                                            mOperacionDigInfo.ExtraNumerico1 = GetDecimalValue(mFilesDigString, 48)

                                                            mOperacionDigInfo.ExtraNumerico2 = GetDecimalValue(mFilesDigString, 49)

                                                            mOperacionDigInfo.ExtraNumerico3 = GetDecimalValue(mFilesDigString, 50)

                                                            mOperacionDigInfo.ExtraNumerico4 = GetDecimalValue(mFilesDigString, 51)

                                                            mOperacionDigInfo.ExtraNumerico5 = GetDecimalValue(mFilesDigString, 52)

                                                            ' From here on each field is optional and read only
                                                            ' when the array is long enough, so shorter files
                                                            ' leave the remaining properties at their defaults.
                                                            ' For example, a 60-element array reads up to index
                                                            ' 59 and stops.
                                                            If mFilesDigString.Length > 53 Then

                                                                mOperacionDigInfo.esEditable = CType(IIf(GetDecimalValue(mFilesDigString, 53) = decimal.One, True, False), Boolean)

                                                            End If

                                                            If mFilesDigString.Length > 54 Then

                                                                mOperacionDigInfo.IepsPorciento = GetDecimalValue(mFilesDigString, 54)

                                                            End If

                                                            If mFilesDigString.Length > 55 Then

                                                                mOperacionDigInfo.IepsImporte = GetDecimalValue(mFilesDigString, 55)

                                                            End If

                                                            If mFilesDigString.Length > 56 Then

                                                                mOperacionDigInfo.ISHPorciento = GetDecimalValue(mFilesDigString, 56)

                                                            End If

                                                            If mFilesDigString.Length > 57 Then

                                                                mOperacionDigInfo.ISHImporte = GetDecimalValue(mFilesDigString, 57)

                                                            End If

                                                            mOperacionDigInfo.FacturakFileNameTXT = mFileInfo.Name

                                                            If mFilesDigString.Length > 58 Then

                                                                mOperacionDigInfo.NumCtaPago = GetStringValue(mFilesDigString, 58)

                                                            End If

                                                            'CAMPOS DE FOLIO RELACIONADO NOTA DE CRED|FAC , SOLO CUANDO ES NOTA DE CREDITO, SERIE Y FOLIO FACTURA ORIGINAL

                                                            If mFilesDigString.Length > 59 Then

                                                                mOperacionDigInfo.SerieFolioFiscalOriginal = GetStringValue(mFilesDigString, 59)

                                                            End If

                                                            If mFilesDigString.Length > 60 Then

                                                                mOperacionDigInfo.FolioFiscalOriginal = GetStringValue(mFilesDigString, 60)

                                                            End If

                                                            If mFilesDigString.Length > 61 Then

                                                                mOperacionDigInfo.MontoFolioFiscalOriginal = GetDecimalValue(mFilesDigString, 61)

                                                            End If

                                                            ' An empty date field leaves
                                                            ' FechaFolioFiscalOriginal untouched, instead of the
                                                            ' fixed default the 3.3 layout assigns.
                                                            If mFilesDigString.Length > 62 Then
                                                                If Not String.IsNullOrEmpty(GetStringValue(mFilesDigString, 62)) Then
                                                                    mOperacionDigInfo.FechaFolioFiscalOriginal =
                                                                         CLS_DateTime.ParseExact(GetStringValue(mFilesDigString, 62))
                                                                End If

                                                            End If

                                                            If mFilesDigString.Length > 63 Then

                                                                mOperacionDigInfo.Observaciones6 = GetStringValue(mFilesDigString, 63)

                                                            End If

                                                            If mFilesDigString.Length > 64 Then

                                                                mOperacionDigInfo.Observaciones7 = GetStringValue(mFilesDigString, 64)

                                                            End If

                                                            If mFilesDigString.Length > 65 Then

                                                                mOperacionDigInfo.Observaciones8 = GetStringValue(mFilesDigString, 65)

                                                            End If

                                                            If mFilesDigString.Length > 66 Then

                                                                mOperacionDigInfo.Observaciones9 = GetStringValue(mFilesDigString, 66)

                                                            End If

                                                            If mFilesDigString.Length > 67 Then

                                                                mOperacionDigInfo.Observaciones10 = GetStringValue(mFilesDigString, 67)

                                                            End If

                                                            '' Extras 


                                                            If mFilesDigString.Length > 68 Then

                                                                mOperacionDigInfo.ExtraNumerico6 = GetDecimalValue(mFilesDigString, 68)

                                                            End If

                                                            If mFilesDigString.Length > 69 Then

                                                                mOperacionDigInfo.ExtraNumerico7 = GetDecimalValue(mFilesDigString, 69)

                                                            End If

                                                            If mFilesDigString.Length > 70 Then

                                                                mOperacionDigInfo.ExtraNumerico8 = GetDecimalValue(mFilesDigString, 70)

                                                            End If

                                                            If mFilesDigString.Length > 71 Then

                                                                mOperacionDigInfo.ExtraNumerico9 = GetDecimalValue(mFilesDigString, 71)

                                                            End If

                                                            If mFilesDigString.Length > 72 Then

                                                                mOperacionDigInfo.ExtraNumerico10 = GetDecimalValue(mFilesDigString, 72)

                                                            End If

                                                            If mFilesDigString.Length > 73 Then

                                                                ' The PDF flag is read as a decimal from the last
                                                                ' optional position.
                                                                mOperacionDigInfo.PDFFile = GetDecimalValue(mFilesDigString, 73)

                                                            End If


                                                            ' Same HOTEL override as on the 3.3 layout, applied
                                                            ' after the optional lodging-tax fields so the
                                                            ' extras win.
                                                            If MOD_General.gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                mOperacionDigInfo.ISHPorciento = mOperacionDigInfo.ExtraNumerico1
                                                                mOperacionDigInfo.ISHImporte = mOperacionDigInfo.ExtraNumerico2
                                                            End If

                                                            ' Legacy detail lines follow the same skip rules as
                                                            ' on the 3.3 layout but have fewer fixed fields,
                                                            ' starting with the quantity at index 2.
                                                            While (Not mStreamReaderPag.EndOfStream)

                                                                mFileDigString = mStreamReaderPag.ReadLine()

                                                                Dim mFilesDetalleDigString() As String = Split(mFileDigString, "|")

                                                                If Not mFilesDetalleDigString Is Nothing AndAlso mFileDigString.Trim() <> String.Empty AndAlso mFileDigString.Substring(0, 1) = "|" Then

                                                                    Dim mOperacionDetalleDigInfo As New CLS_OperacionDetalleInfo

                                                                    With mOperacionDetalleDigInfo

                                                                        .Cantidad = GetDecimalValue(mFilesDetalleDigString, 2)

                                                                        .Unidades = CType(IIf(IsNumeric(GetStringValue(mFilesDetalleDigString, 3)), "NO APLICA", GetStringValue(mFilesDetalleDigString, 3)), String)

                                                                        .Identificacion = GetStringValue(mFilesDetalleDigString, 4)

                                                                        .Codigo = GetStringValue(mFilesDetalleDigString, 5)

                                                                        .Descripcion = GetStringValue(mFilesDetalleDigString, 6)

                                                                        .ValorUnitario = GetDecimalValue(mFilesDetalleDigString, 7)

                                                                        .DescuentoPorciento = GetDecimalValue(mFilesDetalleDigString, 8)

                                                                        .DescuentoImporte = GetDecimalValue(mFilesDetalleDigString, 9)

                                                                        .IvaPorciento = GetDecimalValue(mFilesDetalleDigString, 10)

                                                                        .IvaImporte = GetDecimalValue(mFilesDetalleDigString, 11)

                                                                        .Importe = GetDecimalValue(mFilesDetalleDigString, 12)

                                                                        .Observaciones = GetStringValue(mFilesDetalleDigString, 13)

                                                                        ' Fields from index 14 onward are optional, and each
                                                                        ' is read only when the line has enough elements.
                                                                        If mFilesDetalleDigString.Length > 14 Then
                                                                            .Pedimento = GetStringValue(mFilesDetalleDigString, 14)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 15 Then
                                                                            .FhaPedimento = GetStringValue(mFilesDetalleDigString, 15)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 16 Then
                                                                            .AduanaPedimento = GetStringValue(mFilesDetalleDigString, 16)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 17 Then
                                                                            .IepsPorcentaje = GetDecimalValue(mFilesDetalleDigString, 17)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 18 Then
                                                                            .IepsImporte = GetDecimalValue(mFilesDetalleDigString, 18)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 19 Then
                                                                            .Observaciones2 = GetStringValue(mFilesDetalleDigString, 19)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 20 Then
                                                                            .Observaciones3 = GetStringValue(mFilesDetalleDigString, 20)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 21 Then
                                                                            .Observaciones4 = GetStringValue(mFilesDetalleDigString, 21)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 22 Then
                                                                            .Observaciones5 = GetStringValue(mFilesDetalleDigString, 22)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 23 Then
                                                                            .ExtraNumerico1 = GetDecimalValue(mFilesDetalleDigString, 23)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 24 Then
                                                                            .ExtraNumerico2 = GetDecimalValue(mFilesDetalleDigString, 24)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 25 Then
                                                                            .ExtraNumerico3 = GetDecimalValue(mFilesDetalleDigString, 25)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 26 Then
                                                                            .ExtraNumerico4 = GetDecimalValue(mFilesDetalleDigString, 26)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 27 Then
                                                                            .ExtraNumerico5 = GetDecimalValue(mFilesDetalleDigString, 27)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 28 Then
                                                                            ' CBool makes any non-zero value True, so a 2
                                                                            ' excludes the line here, while the 3.3 layout would
                                                                            ' treat it as False.
                                                                            .ExcluirDelCFD = CBool(GetDecimalValue(mFilesDetalleDigString, 28))
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 29 Then
                                                                            .ExcluirDeImpresion = CBool(GetDecimalValue(mFilesDetalleDigString, 29))
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 30 Then
                                                                            .Observaciones6 = GetStringValue(mFilesDetalleDigString, 30)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 31 Then
                                                                            .Observaciones7 = GetStringValue(mFilesDetalleDigString, 31)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 32 Then
                                                                            .Observaciones8 = GetStringValue(mFilesDetalleDigString, 32)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 33 Then
                                                                            .Observaciones9 = GetStringValue(mFilesDetalleDigString, 33)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 34 Then
                                                                            .Observaciones10 = GetStringValue(mFilesDetalleDigString, 34)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 35 Then
                                                                            .ExtraNumerico6 = GetDecimalValue(mFilesDetalleDigString, 35)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 36 Then
                                                                            .ExtraNumerico7 = GetDecimalValue(mFilesDetalleDigString, 36)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 37 Then
                                                                            .ExtraNumerico8 = GetDecimalValue(mFilesDetalleDigString, 37)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 38 Then
                                                                            .ExtraNumerico9 = GetDecimalValue(mFilesDetalleDigString, 38)
                                                                        End If

                                                                        If mFilesDetalleDigString.Length > 39 Then
                                                                            .ExtraNumerico10 = GetDecimalValue(mFilesDetalleDigString, 39)
                                                                        End If

                                                                    End With

                                                                    mOperacionDigInfo.Detalle.Add(mOperacionDetalleDigInfo)

                                                                End If

                                                            End While
                                                        End If

                                                        ' The .com file is read in one piece, so the loop
                                                        ' body runs once. The whole text is split on "|",
                                                        ' and a trailing line break stays in the last field,
                                                        ' where Trim removes it.
                                                        If File.Exists(mFullFileNameCOM) Then
                                                            While (Not mStreamReaderCom.EndOfStream)
                                                                mFileDigString = mStreamReaderCom.ReadToEnd()

                                                                Dim mFilesDetalleComString() As String = Split(mFileDigString, "|")

                                                                ' The complement is built only when the text starts
                                                                ' with "|"; otherwise CCE is left unset.
                                                                If Not mFilesDetalleComString Is Nothing AndAlso mFileDigString.Trim() <> String.Empty AndAlso mFileDigString.Substring(0, 1) = "|" Then

                                                                    Dim mLcCom As New List(Of Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo)
                                                                    Dim mComExt As New Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo
                                                                    With mComExt

                                                                        ' These positions are indexed directly, so a .com
                                                                        ' file with fewer than 53 elements throws an index
                                                                        ' error and the whole set fails.
                                                                        .Version = mFilesDetalleComString(2).Trim
                                                                        .MotivoTraslado = mFilesDetalleComString(3).Trim
                                                                        .TipoOperacion = mFilesDetalleComString(4).Trim
                                                                        .ClaveDePedimento = mFilesDetalleComString(5).Trim
                                                                        If Not String.IsNullOrEmpty(mFilesDetalleComString(6).Trim) Then
                                                                            ' The certificate flag and the subdivision are
                                                                            ' converted only when non-empty. Non-numeric text
                                                                            ' makes Convert.ToInt32 throw, which fails the set.
                                                                            .CertificadoOrigen = Convert.ToInt32(mFilesDetalleComString(6).Trim)
                                                                        End If
                                                                        .NumCertificadoOrigen = mFilesDetalleComString(7).Trim
                                                                        .NumeroExportadorConfiable = mFilesDetalleComString(8).Trim
                                                                        .Incoterm = mFilesDetalleComString(9).Trim
                                                                        If Not String.IsNullOrEmpty(mFilesDetalleComString(10).Trim) Then
                                                                            .Subdivision = Convert.ToInt32(mFilesDetalleComString(10).Trim)
                                                                        End If
                                                                        .Observaciones = mFilesDetalleComString(11).Trim
                                                                        ' An empty dollar rate or total becomes 0; other
                                                                        ' text must convert through Convert.ToDecimal with
                                                                        ' the current culture.
                                                                        .TipoCambioUSD = If(Not String.IsNullOrEmpty(mFilesDetalleComString(12).Trim), Convert.ToDecimal(mFilesDetalleComString(12).Trim), 0D)
                                                                        .TotalUSD = If(Not String.IsNullOrEmpty(mFilesDetalleComString(13).Trim), Convert.ToDecimal(mFilesDetalleComString(13).Trim), 0D)
                                                                        .Emisor = New Facturak.EntityObjects.Complementos.CLS_Emisor()
                                                                        .Emisor.Curp = mFilesDetalleComString(14).Trim
                                                                        .Emisor.Domicilio = New Facturak.EntityObjects.Complementos.CLS_Domicilio()
                                                                        .Emisor.Domicilio.Calle = mFilesDetalleComString(15).Trim
                                                                        .Emisor.Domicilio.NumeroExterior = mFilesDetalleComString(16).Trim
                                                                        .Emisor.Domicilio.NumeroInterior = mFilesDetalleComString(17).Trim
                                                                        .Emisor.Domicilio.Colonia = mFilesDetalleComString(18).Trim
                                                                        .Emisor.Domicilio.Localidad = mFilesDetalleComString(19).Trim
                                                                        .Emisor.Domicilio.Referencia = mFilesDetalleComString(20).Trim
                                                                        .Emisor.Domicilio.Municipio = mFilesDetalleComString(21).Trim
                                                                        .Emisor.Domicilio.Estado = mFilesDetalleComString(22).Trim
                                                                        .Emisor.Domicilio.Pais = mFilesDetalleComString(23).Trim
                                                                        .Emisor.Domicilio.CodigoPostal = mFilesDetalleComString(24).Trim
                                                                        .Propietario = New Facturak.EntityObjects.Complementos.CLS_Propietario()
                                                                        .Propietario.NumRegIdTrib = mFilesDetalleComString(25).Trim
                                                                        .Propietario.ResidenciaFiscal = mFilesDetalleComString(26).Trim
                                                                        .Receptor = New Facturak.EntityObjects.Complementos.CLS_Receptor()
                                                                        .Receptor.Curp = mFilesDetalleComString(27).Trim
                                                                        .Receptor.NumRegIdTrib = mFilesDetalleComString(28).Trim
                                                                        .Receptor.Domicilio = New Facturak.EntityObjects.Complementos.CLS_Domicilio()
                                                                        .Receptor.Domicilio.Calle = mFilesDetalleComString(29).Trim
                                                                        .Receptor.Domicilio.NumeroExterior = mFilesDetalleComString(30).Trim
                                                                        .Receptor.Domicilio.NumeroInterior = mFilesDetalleComString(31).Trim
                                                                        .Receptor.Domicilio.Colonia = mFilesDetalleComString(32).Trim
                                                                        .Receptor.Domicilio.Localidad = mFilesDetalleComString(33).Trim
                                                                        .Receptor.Domicilio.Referencia = mFilesDetalleComString(34).Trim
                                                                        .Receptor.Domicilio.Municipio = mFilesDetalleComString(35).Trim
                                                                        .Receptor.Domicilio.Estado = mFilesDetalleComString(36).Trim
                                                                        .Receptor.Domicilio.Pais = mFilesDetalleComString(37).Trim
                                                                        .Receptor.Domicilio.CodigoPostal = mFilesDetalleComString(38).Trim
                                                                        .Destinatario = New Facturak.EntityObjects.Complementos.CLS_Destinatario()
                                                                        .Destinatario.NumRegIdTrib = mFilesDetalleComString(39).Trim
                                                                        .Destinatario.Rfc = mFilesDetalleComString(40).Trim
                                                                        .Destinatario.Curp = mFilesDetalleComString(41).Trim
                                                                        .Destinatario.Nombre = mFilesDetalleComString(42).Trim
                                                                        .Destinatario.Domicilio = New Facturak.EntityObjects.Complementos.CLS_Domicilio()
                                                                        .Destinatario.Domicilio.Calle = mFilesDetalleComString(43).Trim
                                                                        .Destinatario.Domicilio.NumeroExterior = mFilesDetalleComString(44).Trim
                                                                        .Destinatario.Domicilio.NumeroInterior = mFilesDetalleComString(45).Trim
                                                                        .Destinatario.Domicilio.Colonia = mFilesDetalleComString(46).Trim
                                                                        .Destinatario.Domicilio.Localidad = mFilesDetalleComString(47).Trim
                                                                        .Destinatario.Domicilio.Referencia = mFilesDetalleComString(48).Trim
                                                                        .Destinatario.Domicilio.Municipio = mFilesDetalleComString(49).Trim
                                                                        .Destinatario.Domicilio.Estado = mFilesDetalleComString(50).Trim
                                                                        .Destinatario.Domicilio.Pais = mFilesDetalleComString(51).Trim
                                                                        .Destinatario.Domicilio.CodigoPostal = mFilesDetalleComString(52).Trim


                                                                        '' Creamos Mercancia para asignar objetos
                                                                        .Mercancias = New List(Of Facturak.Entity.CLS_Mercancia)()

                                                                        ' Goods entries start at index 55; indices 53 and 54
                                                                        ' are not read.
                                                                        Dim index As Integer = 55
                                                                        ' Iteramos mientras haya suficientes elementos para un Mercancia y sus DescripcionesEspecificas
                                                                        While mFilesDetalleComString.Count() >= index + 1
                                                                            ' Creamos un nuevo Mercancia y le asignamos sus propiedades desde las posiciones correctas
                                                                            Dim mercancia As New Facturak.Entity.CLS_Mercancia()
                                                                            mercancia.NoIdentificacion = mFilesDetalleComString(index).Trim
                                                                            mercancia.FraccionArancelaria = mFilesDetalleComString(index + 1).Trim  '56
                                                                            ' IIf yields either the text or the integer 0, and
                                                                            ' CType turns that into Decimal, so empty text
                                                                            ' becomes 0 and other text is parsed with the
                                                                            ' current culture.
                                                                            mercancia.CantidadAduana = CType(IIf(Not String.IsNullOrEmpty(mFilesDetalleComString(index + 2).Trim), mFilesDetalleComString(index + 2).Trim, 0), Decimal) '57
                                                                            mercancia.UnidadAduana = mFilesDetalleComString(index + 3).Trim  '58
                                                                            mercancia.ValorUnitarioAduana = CType(IIf(Not String.IsNullOrEmpty(mFilesDetalleComString(index + 4).Trim), mFilesDetalleComString(index + 4).Trim, 0), Decimal)  '59
                                                                            mercancia.ValorDolares = CType(IIf(Not String.IsNullOrEmpty(mFilesDetalleComString(index + 5).Trim), mFilesDetalleComString(index + 5).Trim, 0), Decimal)  '60

                                                                            mercancia.DescripcionesEspecificas = New List(Of Facturak.Entity.CLS_DescripcionEspecifica)()

                                                                            ' Each goods entry carries exactly one specific
                                                                            ' description, built from the four fields after its
                                                                            ' values.
                                                                            Dim descripcionEspecifica As New Facturak.Entity.CLS_DescripcionEspecifica()
                                                                            descripcionEspecifica.Marca = mFilesDetalleComString(index + 6).Trim
                                                                            descripcionEspecifica.Modelo = mFilesDetalleComString(index + 7).Trim
                                                                            descripcionEspecifica.SubModelo = mFilesDetalleComString(index + 8).Trim
                                                                            descripcionEspecifica.NumeroSerie = mFilesDetalleComString(index + 9).Trim

                                                                            mercancia.DescripcionesEspecificas.Add(descripcionEspecifica)

                                                                            .Mercancias.Add(mercancia)
                                                                            index = index + 12
                                                                        End While

                                                                    End With

                                                                    ' The complement list holds a single entry per
                                                                    ' invoice and replaces any earlier CCE value.
                                                                    mLcCom.Add(mComExt)

                                                                    mOperacionDigInfo.CCE = mLcCom

                                                                End If

                                                            End While
                                                        End If

                                                        ' The readers are closed before the files are moved,
                                                        ' because open handles would keep Windows from
                                                        ' moving them.
                                                        mStreamReaderDig.Close()
                                                        mStreamReaderPag.Close()
                                                        If mStreamReaderCom IsNot Nothing Then
                                                            mStreamReaderCom.Close()
                                                        End If
                                                        mStreamReaderDig.Dispose()
                                                        mStreamReaderPag.Dispose()
                                                        If mStreamReaderCom IsNot Nothing Then
                                                            mStreamReaderCom.Dispose()
                                                        End If

                                                        ' The archive base is the input directory, after
                                                        ' mod_path_, followed by the current year and month
                                                        ' as "_yyyyMM". Each invoice set then goes into a
                                                        ' subfolder named after its series.
                                                        Dim mArchiveBase As String = String.Format("{0}{1}", LORVAVEX.PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                                        ' Uses the header array split at the start, not the
                                                        ' reused line variable, so the series comes from
                                                        ' field 5 of the file (3.3) or field 3 (older
                                                        ' layout), even when WELROLOR looked up a different
                                                        ' series. IIf evaluates both branches, so both
                                                        ' indices 3 and 5 must exist.
                                                        Dim mFolioDestination As String = CType(IIf(mFilesDigString(1) = "3.3", String.Format("{0}\{1}", mArchiveBase, mFilesDigString(5).Trim),
                                                                                     String.Format("{0}\{1}", mArchiveBase, mFilesDigString(3).Trim)), String)

                                                        ' Rejects a series that would place the archive
                                                        ' folder outside the base, such as one containing
                                                        ' "..\". An empty series resolves to the base itself
                                                        ' and is accepted, so that set lands directly in the
                                                        ' month folder.
                                                        If Not IsPathUnderBase(mArchiveBase, mFolioDestination) Then
                                                            Throw New Exception("La serie del folio no es válida para el directorio de archivo.")
                                                        End If

                                                        ' Copied to the loop-level variable only after the
                                                        ' path check passes, so a rejected series leaves the
                                                        ' previous value for the error move.
                                                        FolioDestination = mFolioDestination

                                                        ' Created on demand; CreateDirectory also builds the
                                                        ' month folder when this is its first set.
                                                        If Not Directory.Exists(FolioDestination) Then
                                                            Directory.CreateDirectory(FolioDestination)
                                                        End If

                                                        ' Archive names keep the file's base name and swap
                                                        ' its extension through a case-sensitive Replace;
                                                        ' for example, "FAC_1.dig" becomes "FAC_1.CPO",
                                                        ' "FAC_1.xml" and "FAC_1.COM".
                                                        Dim FileNameExcahnged_digNew As String = Path.Combine(FolioDestination, mFileInfo.Name)
                                                        Dim FileNameExcahnged_pagNew As String = Path.Combine(FolioDestination, Replace(mFileInfo.Name, mFileInfo.Extension, ".CPO", , , vbBinaryCompare))

                                                        Dim FileNameExcahnged_xmlNew As String = Path.Combine(FolioDestination, Replace(mFileInfo.Name, mFileInfo.Extension, ".xml", , , vbBinaryCompare))
                                                        Dim FileNameExcahnged_comNew As String = Path.Combine(FolioDestination, Replace(mFileInfo.Name, mFileInfo.Extension, ".COM", , , vbBinaryCompare))

                                                        ' Any earlier copy in the archive is deleted first,
                                                        ' because File.Move throws when the destination
                                                        ' already exists, and a re-imported set would then
                                                        ' fail.
                                                        If File.Exists(FileNameExcahnged_digNew) Then

                                                            File.Delete(FileNameExcahnged_digNew)

                                                        End If

                                                        If File.Exists(FileNameExcahnged_pagNew) Then
                                                            File.Delete(FileNameExcahnged_pagNew)
                                                        End If

                                                        If File.Exists(FileNameExcahnged_xmlNew) Then

                                                            File.Delete(FileNameExcahnged_xmlNew)

                                                        End If

                                                        If File.Exists(FileNameExcahnged_comNew) Then

                                                            File.Delete(FileNameExcahnged_comNew)

                                                        End If

                                                        ' The .dig file moves first and mFileName follows
                                                        ' it, so from here on the error handler reads the
                                                        ' header from the archive. If a later move fails,
                                                        ' the files already moved stay in the archive.
                                                        File.Move(mFullFileNameDIG, FileNameExcahnged_digNew)
                                                        mFileName = FileNameExcahnged_digNew

                                                        File.Move(mFullFileNamePAG, FileNameExcahnged_pagNew)

                                                        ' The .xml sibling must exist at this point; without
                                                        ' it File.Move throws, and the set fails after its
                                                        ' .dig and .cpo files were archived.
                                                        File.Move(mFullFileName, FileNameExcahnged_xmlNew)

                                                        If File.Exists(mFullFileNameCOM) Then

                                                            File.Move(mFullFileNameCOM, FileNameExcahnged_comNew)

                                                        End If

                                                        ' Storage is the last step, after archiving. A
                                                        ' failure here still goes through the per-file
                                                        ' catch, with FolioDestination already pointing at
                                                        ' this set's folder.
                                                        Insert(mOperacionDigInfo, mEDICartaPorte)

                                                    End If
                                                End If
                                            Else
                                                ' Raised when the .cpo detail file is absent; this
                                                ' text is not among those the catch maps to a
                                                ' specific code.
                                                Throw New Exception("No encontré la tabla de detalle.")
                                            End If

                                        End If

                                    Catch ex As Exception

                                        ' Close and Dispose can run again on readers already
                                        ' closed at the end of parsing without harm, so the catch
                                        ' does not track how far the file got.
                                        If mStreamReaderDig IsNot Nothing Then
                                            mStreamReaderDig.Close()
                                            mStreamReaderDig.Dispose()
                                        End If
                                        If mStreamReaderPag IsNot Nothing Then
                                            mStreamReaderPag.Close()
                                            mStreamReaderPag.Dispose()
                                        End If
                                        If mStreamReaderCom IsNot Nothing Then
                                            mStreamReaderCom.Close()
                                            mStreamReaderCom.Dispose()
                                        End If

                                        ' In WELROLOR mode every failure produces a response. The
                                        ' code is chosen in this order: the specific messages
                                        ' thrown above, then a header with fewer than 83 fields,
                                        ' then the required-field check, and finally the generic
                                        ' code 013 with the exception text.
                                        If MOD_General.gSystemConfig.FeedBackProcess = Facturak.CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                            Dim HeaderFile() As String
                                            Dim Cont As Integer = 0
                                            Dim Message = ""
                                            Dim Codigo = ""
                                            Dim Descripcion = ""
                                            ' The error response reads the header again from the
                                            ' .dig path saved earlier (its archive path once it was
                                            ' moved) and splits the whole text, as the import does.
                                            mStreamReaderDig = New StreamReader(mFileName, GetEncodingType(MOD_General.gSystemConfig.Encoding))
                                            ' Split the same way as the import, so Cont counts the
                                            ' fields of all lines together; a two-line header can
                                            ' reach 83 even when each line is short.
                                            HeaderFile = mStreamReaderDig.ReadToEnd.Split("|")
                                            Cont = HeaderFile.Length
                                            mStreamReaderDig.Close()
                                            mStreamReaderDig.Dispose()

                                            ' Matching uses Contains on the message, so any
                                            ' exception whose text includes one of these phrases
                                            ' gets the specific code, wherever it was raised.
                                            If ex.Message.Contains("Error en RFC Emisor del Layout.") Then
                                                Codigo = "028"
                                                Descripcion = "Error en RFC Emisor del Layout."
                                                Message = "No se encuentra el RFC emisor en la lista de RFCs configurados en el archivo CompanyInfo.xml"
                                            ElseIf ex.Message.Contains("Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito.") Then
                                                Codigo = "026"
                                                Descripcion = "Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito."
                                                Message = "Se encuentra vacio el TipoRelacionn(Posicion 17 )  o CFDIsRelacionados(Posicion 18 )  para la serie de Nota de Crédito"
                                            ElseIf ex.Message.Contains("Error se encontro mas de un registro en el Layout de encabezado.") Then
                                                Codigo = "025"
                                                Descripcion = "Error en numero de registros del Layout encabezado"
                                                Message = "Se encontraron mas de un registro en el encabezado"
                                            ElseIf ex.Message.Contains("Error en el TipoCambio de la factura.") Then
                                                Codigo = "033"
                                                Descripcion = "Error en el TipoCambio de la factura."
                                                Message = "Error TipoCambio llego como vacio o cero,en el encabezado del archivo.DIG, para modena extranjera."
                                            ElseIf Cont < 83 Then
                                                Codigo = "005"
                                                Descripcion = "Error en total de campos del Layout"
                                                Message = "El total de campos no coincide con los campos estandares del Layout."
                                            Else
                                                ' An empty list means every required field was
                                                ' present; a non-empty one holds the code,
                                                ' description and message, in that order.
                                                Dim ListError As List(Of String) = VerificarCamposObligatorios(HeaderFile)
                                                If ListError IsNot Nothing AndAlso ListError.Count > 0 Then
                                                    Codigo = ListError.Item(0).ToString()
                                                    Descripcion = ListError.Item(1).ToString()
                                                    Message = ListError.Item(2).ToString()
                                                Else
                                                    Codigo = "013"
                                                    Descripcion = "Error de Importacion"
                                                    ' Line breaks are removed so the message fits on the
                                                    ' single response line.
                                                    Message = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                                End If
                                            End If

                                            ' The folio is field 4 of the reread header and the
                                            ' series is the loop-level value. UUID and stamp date
                                            ' are empty in an error response.
                                            CreateFileCodWelrolor(mFileInfo.Name, "", serie, GetDecimalValue(HeaderFile, 4), Codigo, $"{Descripcion} ({Message})", "")

                                        End If

                                        ' This text, prefixed with the file name, is what
                                        ' SetNewMensaje receives, so the entry identifies the set.
                                        Dim mEx As String = ("ErrorImportacion:" & mFileInfo.Name & ":" & ex.Message)

                                        ' The wrapping CoreException is only assigned, not thrown,
                                        ' so control stays in the loop and the next file is
                                        ' processed.
                                        ex = New CoreException(ex.Message, mEx)

                                        ' The error-move helper gets the bare file name and the
                                        ' last known archive folder, so a set that was already
                                        ' archived before the failure can still be found.
                                        Facturak.CoreException.CoreException_MoverArchivosImportacion_AError(mFileInfo.Name, FolioDestination)

                                        ' One mail goes out per failed file, after its files were
                                        ' handed to the error move.
                                        Facturak.CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & mFileInfo.Name, "")

                                        Facturak.MOD_Interfase.SetNewMensaje(mEx)

                                    End Try

                                End If


                            Next
                        Else
                            ' Payment files are scanned only in runs with no .dig match. Each .pag
                            ' file becomes one batch of payments, stored together by InsertPago.
                            Dim mFiles As String() = Directory.GetFiles(MOD_General.gSystemConfig.InputDirectory, "*.pag")

                            ' One DAO is shared by all payment files to check whether a
                            ' NoDeControl is still free, using this instance's connection string.
                            Dim mCLS_RecepcionPagosDAO As New Facturak.DataLayer.Complementos.CLS_RecepcionPagosDAO
                            If mFiles IsNot Nothing AndAlso mFiles.Length > 0 Then

                                For Each mFilePath As String In mFiles

                                    ' Counts the H records read so far in this file; index - 1 is
                                    ' the payment the pending D records will be attached to.
                                    Dim index As Integer = 0


                                    Dim mFileInfo As New FileInfo(mFilePath)

                                    Dim mStreamReaderPag As StreamReader = Nothing

                                    Dim mFileName As String = ""

                                    Try

                                        If String.Compare(mFileInfo.Extension, ".pag", True) = 0 Then

                                            Dim mFullFileNamePAG As String = mFileInfo.FullName

                                            If File.Exists(mFullFileNamePAG) Then

                                                ' Only the configured encoding applies to .pag
                                                ' files.
                                                mStreamReaderPag = New StreamReader(mFullFileNamePAG, GetEncodingType(MOD_General.gSystemConfig.Encoding))

                                                ' Set right after opening so the error handler can
                                                ' reread the original file; it changes to the
                                                ' archive path after the move.
                                                mFileName = mFullFileNamePAG

                                                Dim mListInterphasePago As New List(Of Facturak.EntityObjects.Complementos.CLS_InterphasePago)

                                                Dim mListInterphaseDocto As New List(Of Facturak.EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado)

                                                While (Not mStreamReaderPag.EndOfStream)


                                                    'SE AGREGA VALIDACION PARA SALTO DE LINEA , EN ARCHIVO PAG
                                                    Dim mFileDigString As String = mStreamReaderPag.ReadLine()

                                                    ' Payment lines have no leading delimiter, so
                                                    ' element 0 is the record type; for example,
                                                    ' "H|1.0|NC01|" gives "H", "1.0", "NC01", "".
                                                    Dim mFilesString() = Split(mFileDigString, "|")

                                                    ' Blank lines are skipped, and any record type other
                                                    ' than H or D is ignored without an error.
                                                    If Not mFilesString Is Nothing AndAlso mFileDigString.Trim() <> String.Empty Then

                                                        Dim mDocumento As New Facturak.EntityObjects.Complementos.CLS_InterphasePago
                                                        With mDocumento

                                                            If mFilesString(0) = "H" Then

                                                                If MOD_General.gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                    ' Unlike IIf, the If operator evaluates only the
                                                                    ' branch it picks, so here the company lookup runs
                                                                    ' only outside MultiEmpresa mode.
                                                                    Dim FillList = ListRFcsInterface.FindAll(Function(p) p.RfcCompany = If(mConfiguracion.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(mFilesString, 4), GetCompanyEmisorRfc()))
                                                                    If FillList Is Nothing Or FillList.Count = 0 Then
                                                                        Throw New Exception("Error en RFC Emisor del Layout.")
                                                                    End If
                                                                End If

                                                                ' A new H closes the previous payment: the D records
                                                                ' gathered since then are attached to it and a fresh
                                                                ' list starts. An H directly after another H throws
                                                                ' "Error de formato.", so every payment but the last
                                                                ' needs at least one D. D records before the first H
                                                                ' are kept and end up among the first payment's
                                                                ' documents.
                                                                If index >= 1 AndAlso mListInterphaseDocto.Count >= 1 Then

                                                                    mListInterphasePago.Item(index - 1).Documentos = mListInterphaseDocto

                                                                    mListInterphaseDocto = New List(Of Facturak.EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado)
                                                                ElseIf index >= 1 And mListInterphaseDocto.Count = 0 Then
                                                                    Throw New Exception("Error de formato.")
                                                                End If

                                                                .Version = GetStringValue(mFilesString, 1)

                                                                If Not GetStringValue(mFilesString, 2) = "" Then
                                                                    ' When VerificaPago returns True, the control number
                                                                    ' can be used. When it returns False, the number is
                                                                    ' accepted only if status field 24 is "C"; otherwise
                                                                    ' the file fails with an in-use message.
                                                                    If mCLS_RecepcionPagosDAO.VerificaPago(GetStringValue(mFilesString, 2), Me.ConnectionString) Then
                                                                        .NoDeControl = GetStringValue(mFilesString, 2)
                                                                    Else
                                                                        If Not GetStringValue(mFilesString, 24) = "C" Then
                                                                            Throw New Exception("El NoDeControl: " & GetStringValue(mFilesString, 2) & " ya está en uso.")
                                                                        Else
                                                                            .NoDeControl = GetStringValue(mFilesString, 2)
                                                                        End If
                                                                    End If

                                                                Else
                                                                    ' A header without a control number fails the whole
                                                                    ' file.
                                                                    Throw New Exception("El campo (NoDeControl) es obligatorio")
                                                                End If

                                                                .CuentaPago = GetStringValue(mFilesString, 3)

                                                                ' IIf evaluates both arguments, so the company
                                                                ' lookup also runs in MultiEmpresa mode, where field
                                                                ' 4 is used instead.
                                                                .EmisorRFC = CType(IIf(mConfiguracion.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa,
                                                                                       GetStringValue(mFilesString, 4), GetCompanyEmisorRfc()), String)

                                                                .RFC = GetStringValue(mFilesString, 5)

                                                                .RazonSocial = GetStringValue(mFilesString, 6)

                                                                .ReceptorEmail = GetStringValue(mFilesString, 7)

                                                                .FechaPago = GetStringValue(mFilesString, 8)

                                                                .FormaDePagoP = GetStringValue(mFilesString, 9)

                                                                .MonedaP = GetStringValue(mFilesString, 10)

                                                                ' The same WELROLOR rate rule as in the invoice
                                                                ' header: MXN with 0 or an empty rate becomes 1, and
                                                                ' a foreign currency with 0 throws the text the
                                                                ' catch maps to code 031. In this mode the rate is
                                                                ' stored as text formatted with the current culture.
                                                                If MOD_General.gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                    If GetStringValue(mFilesString, 10) = "MXN" Then
                                                                        .TipoCambioP = CType(If(GetDecimalValue(mFilesString, 11) = decimal.Zero, 1D, GetDecimalValue(mFilesString, 11)), String)
                                                                    Else
                                                                        If GetDecimalValue(mFilesString, 11) = decimal.Zero Then
                                                                            Throw New Exception("Error en TipoCambioP.")
                                                                        End If
                                                                        .TipoCambioP = CType(GetDecimalValue(mFilesString, 11), String)
                                                                    End If
                                                                Else
                                                                    ' Outside WELROLOR the rate is kept as read, with no
                                                                    ' MXN default and no zero check.
                                                                    .TipoCambioP = GetDecimalValue(mFilesString, 11)
                                                                End If

                                                                .IdSucursal = GetDecimalValue(mFilesString, 12)

                                                                .NumOperacion = GetStringValue(mFilesString, 13)

                                                                .RfcEmisorCtaOrd = GetStringValue(mFilesString, 14)

                                                                .NomBancoOrdExt = GetStringValue(mFilesString, 15)

                                                                .CtaOrdenante = GetStringValue(mFilesString, 16)

                                                                .RfcEmisorCtaBen = GetStringValue(mFilesString, 17)

                                                                .CtaBeneficiario = GetStringValue(mFilesString, 18)

                                                                .TipoCadPago = GetStringValue(mFilesString, 19)

                                                                .CertPago = GetStringValue(mFilesString, 20)

                                                                .CadPago = GetStringValue(mFilesString, 21)

                                                                .SelloPago = GetStringValue(mFilesString, 22)

                                                                .Monto = GetDecimalValue(mFilesString, 23)

                                                                ' Each payment records the name of its source .pag
                                                                ' file.
                                                                .FacturakFileNameTXT = mFileInfo.Name

                                                                .Estatus = GetStringValue(mFilesString, 24)

                                                                .Observaciones = GetStringValue(mFilesString, 25)
                                                                .Observaciones2 = GetStringValue(mFilesString, 26)
                                                                .Observaciones3 = GetStringValue(mFilesString, 27)
                                                                .Observaciones4 = GetStringValue(mFilesString, 28)
                                                                .Observaciones5 = GetStringValue(mFilesString, 29)

                                                                .Observaciones6 = GetStringValue(mFilesString, 30)
                                                                .Observaciones7 = GetStringValue(mFilesString, 31)
                                                                .Observaciones8 = GetStringValue(mFilesString, 32)
                                                                .Observaciones9 = GetStringValue(mFilesString, 33)
                                                                .Observaciones10 = GetStringValue(mFilesString, 34)

                                                                .Extranumerico = GetDecimalValue(mFilesString, 35)
                                                                .Extranumerico2 = GetDecimalValue(mFilesString, 36)
                                                                .Extranumerico3 = GetDecimalValue(mFilesString, 37)
                                                                .Extranumerico4 = GetDecimalValue(mFilesString, 38)
                                                                .Extranumerico5 = GetDecimalValue(mFilesString, 39)
                                                                .Extranumerico6 = GetDecimalValue(mFilesString, 40)
                                                                .Extranumerico7 = GetDecimalValue(mFilesString, 41)
                                                                .Extranumerico8 = GetDecimalValue(mFilesString, 42)
                                                                .Extranumerico9 = GetDecimalValue(mFilesString, 43)
                                                                .Extranumerico10 = GetDecimalValue(mFilesString, 44)


                                                                ' The tail of the H record depends on its exact
                                                                ' element count. With 47 or 48, relation type, UUID
                                                                ' and ERPProcesado come from 45 to 47. With 49,
                                                                ' IDCliente is at 47 and ERPProcesado at 48. With
                                                                ' 50, esEditable is added at 48 and ERPProcesado
                                                                ' moves to 49. More than 50 matches none of these
                                                                ' and leaves the tail fields at their defaults.
                                                                If mFilesString.Count() > 46 Then
                                                                    If mFilesString.Count() > 46 And mFilesString.Count() <= 48 Then
                                                                        .TipoRelacionCFDIRelacionado = GetStringValue(mFilesString, 45)
                                                                        .UUIDCFDIRelacionado = GetStringValue(mFilesString, 46)
                                                                        .ERPProcesado = GetDecimalValue(mFilesString, 47)
                                                                        .IDCliente = 0
                                                                        .esEditable = False
                                                                    End If
                                                                    If mFilesString.Count() = 49 Then

                                                                        .TipoRelacionCFDIRelacionado = GetStringValue(mFilesString, 45)
                                                                        .UUIDCFDIRelacionado = GetStringValue(mFilesString, 46)
                                                                        .IDCliente = GetDecimalValue(mFilesString, 47)
                                                                        .ERPProcesado = GetDecimalValue(mFilesString, 48)
                                                                        .esEditable = False
                                                                    End If

                                                                    If mFilesString.Count() = 50 Then

                                                                        .TipoRelacionCFDIRelacionado = GetStringValue(mFilesString, 45)
                                                                        .UUIDCFDIRelacionado = GetStringValue(mFilesString, 46)
                                                                        .IDCliente = GetDecimalValue(mFilesString, 47)
                                                                        .esEditable = If(GetDecimalValue(mFilesString, 48) = decimal.One, True, False)
                                                                        .ERPProcesado = GetDecimalValue(mFilesString, 49)
                                                                    End If
                                                                Else
                                                                    ' With 46 elements or fewer, ERPProcesado sits at
                                                                    ' index 45 and there is no relation or client field.
                                                                    .ERPProcesado = GetDecimalValue(mFilesString, 45)
                                                                    .IDCliente = 0
                                                                    .esEditable = False

                                                                End If


                                                                mListInterphasePago.Add(mDocumento)

                                                                ' Incremented after the add, so index always equals
                                                                ' the number of payments in the list.
                                                                index = index + 1

                                                            Else
                                                                Dim mInterphaseDoctoRelacionado As New Facturak.EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado
                                                                With mInterphaseDoctoRelacionado

                                                                    ' Only D records become related documents; for any
                                                                    ' other type, the object built here is dropped.
                                                                    If mFilesString(0) = "D" Then


                                                                        ' Related-document fields follow the record type
                                                                        ' directly, starting with the document ID at index
                                                                        ' 1.
                                                                        .IdDocumento = GetStringValue(mFilesString, 1)

                                                                        .NoDeControl = GetStringValue(mFilesString, 2)

                                                                        .Serie = GetStringValue(mFilesString, 3)

                                                                        .Folio = GetStringValue(mFilesString, 4)

                                                                        .MonedaDR = GetStringValue(mFilesString, 5)

                                                                        .MetodoDePagoDR = GetStringValue(mFilesString, 6)

                                                                        ' Document rates follow the same WELROLOR rule, with
                                                                        ' code 032 for a zero foreign rate.
                                                                        If MOD_General.gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                                                            If GetStringValue(mFilesString, 5) = "MXN" Then
                                                                                .TipoCambioDR = CType(If(GetDecimalValue(mFilesString, 7) = decimal.Zero, 1D, GetDecimalValue(mFilesString, 7)), String)
                                                                            Else
                                                                                If GetDecimalValue(mFilesString, 7) = decimal.Zero Then
                                                                                    Throw New Exception("Error en el TipoCambioDR.")
                                                                                Else
                                                                                    .TipoCambioDR = CType(GetDecimalValue(mFilesString, 7), String)
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            .TipoCambioDR = GetDecimalValue(mFilesString, 7)
                                                                        End If


                                                                        .NumParcialidad = GetDecimalValue(mFilesString, 8)

                                                                        .ImpSaldoAnt = GetDecimalValue(mFilesString, 9)

                                                                        .ImpPagado = GetDecimalValue(mFilesString, 10)

                                                                        .ImpSaldoInsoluto = GetDecimalValue(mFilesString, 11)

                                                                        .Observaciones = GetStringValue(mFilesString, 12)
                                                                        .Observaciones2 = GetStringValue(mFilesString, 13)
                                                                        .Observaciones3 = GetStringValue(mFilesString, 14)
                                                                        .Observaciones4 = GetStringValue(mFilesString, 15)
                                                                        .Observaciones5 = GetStringValue(mFilesString, 16)
                                                                        .Observaciones6 = GetStringValue(mFilesString, 17)
                                                                        .Observaciones7 = GetStringValue(mFilesString, 18)
                                                                        .Observaciones8 = GetStringValue(mFilesString, 19)
                                                                        .Observaciones9 = GetStringValue(mFilesString, 20)
                                                                        .Observaciones10 = GetStringValue(mFilesString, 21)

                                                                        .Extranumerico = GetDecimalValue(mFilesString, 22)
                                                                        .Extranumerico2 = GetDecimalValue(mFilesString, 23)
                                                                        .Extranumerico3 = GetDecimalValue(mFilesString, 24)
                                                                        .Extranumerico4 = GetDecimalValue(mFilesString, 25)
                                                                        .Extranumerico5 = GetDecimalValue(mFilesString, 26)
                                                                        .Extranumerico6 = GetDecimalValue(mFilesString, 27)
                                                                        .Extranumerico7 = GetDecimalValue(mFilesString, 28)
                                                                        .Extranumerico8 = GetDecimalValue(mFilesString, 29)
                                                                        .Extranumerico9 = GetDecimalValue(mFilesString, 30)
                                                                        .Extranumerico10 = GetDecimalValue(mFilesString, 31)

                                                                        ' Documents collect in the current list until the
                                                                        ' next H, or the end of the file, attaches them to a
                                                                        ' payment.
                                                                        mListInterphaseDocto.Add(mInterphaseDoctoRelacionado)

                                                                    End If

                                                                End With

                                                            End If


                                                        End With

                                                    End If

                                                    ' At the end of the stream the pending D records go
                                                    ' to the last payment. A final H without D records
                                                    ' is stored with no documents and no error.
                                                    If mStreamReaderPag.EndOfStream Then

                                                        If index >= 1 AndAlso mListInterphaseDocto.Count >= 1 Then

                                                            mListInterphasePago.Item(index - 1).Documentos = mListInterphaseDocto

                                                            mListInterphaseDocto = New List(Of Facturak.EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado)
                                                        End If

                                                    End If

                                                End While

                                                ' The reader is closed before the move so the file
                                                ' is not locked.
                                                mStreamReaderPag.Close()

                                                mStreamReaderPag.Dispose()

                                                ' All payment files share one archive folder per
                                                ' month, "PAG" under the "_yyyyMM" base, instead of
                                                ' a folder per series.
                                                FolioDestination = String.Format("{0}{1}\{2}", LORVAVEX.PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "PAG")

                                                If Not Directory.Exists(FolioDestination) Then
                                                    Directory.CreateDirectory(FolioDestination)
                                                End If

                                                Dim FileNameExcahnged As String = Path.Combine(FolioDestination, mFileInfo.Name)

                                                ' An earlier copy with the same name is removed
                                                ' first, because File.Move will not overwrite it.
                                                If File.Exists(FileNameExcahnged) Then
                                                    File.Delete(FileNameExcahnged)
                                                End If

                                                ' Moved before InsertPago, so a failed insert leaves
                                                ' the file archived, and the error handler gets this
                                                ' folder and reads the file from its archive path.
                                                File.Move(mFullFileNamePAG, FileNameExcahnged)
                                                mFileName = FileNameExcahnged

                                                '' Grabamos el Documento creado en base de datos
                                                InsertPago(mListInterphasePago)


                                            End If

                                        End If


                                    Catch ex As Exception


                                        ' Closes the reader if the failure happened while reading;
                                        ' after a normal close, repeating the call is harmless.
                                        If mStreamReaderPag IsNot Nothing Then

                                            mStreamReaderPag.Close()

                                            mStreamReaderPag.Dispose()

                                        End If
                                        If MOD_General.gSystemConfig.FeedBackProcess = Facturak.CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor Then
                                            Dim HeaderFile() As String
                                            Dim Cont As Integer = 0
                                            Dim Message = ""
                                            Dim Codigo = ""
                                            Dim Descripcion = ""

                                            ' The file is reread from mFileName, which points to
                                            ' the archive once the move has happened. It is split
                                            ' as a whole, so Cont counts the fields across every H
                                            ' and D line.
                                            mStreamReaderPag = New StreamReader(mFileName, GetEncodingType(MOD_General.gSystemConfig.Encoding))
                                            HeaderFile = mStreamReaderPag.ReadToEnd.Split("|")
                                            Cont = HeaderFile.Length
                                            mStreamReaderPag.Close()
                                            mStreamReaderPag.Dispose()

                                            ' Codes are chosen in order: the matched messages,
                                            ' then fewer than 49 fields, then
                                            ' VerificarCamposObligatoriosPagos, then 013. For code
                                            ' 025 the exception text itself becomes the message.
                                            If ex.Message.Contains("Error se encontro mas de un registro en el Layout de encabezado.") Then
                                                Codigo = "025"
                                                Descripcion = "Error en numero de registros del Layout encabezado"
                                                Message = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                            ElseIf ex.Message.Contains("Error en RFC Emisor del Layout.") Then
                                                Codigo = "028"
                                                Descripcion = "Error en RFC Emisor del Layout."
                                                Message = "No se encuentra el RFC emisor en la lista de RFCs configurados en el archivo CompanyInfo.xml"
                                            ElseIf ex.Message.Contains("Error en TipoCambioP.") Then
                                                Codigo = "031"
                                                Descripcion = "Error en TipoCambioP."
                                                Message = "El TipoCambioP llego como vacío o cero,  en el encabezado del archivo .PAG, para moneda extranjera."
                                            ElseIf ex.Message.Contains("Error en el TipoCambioDR.") Then
                                                Codigo = "032"
                                                Descripcion = "Error en el TipoCambioDR."
                                                Message = "El TipoCambioDR llego como vacío o cero,  en el detalle del archivo .PAG, para moneda extranjera."
                                            ElseIf Cont < 49 Then
                                                Codigo = "005"
                                                Descripcion = "Error en total de campos del Layout"
                                                Message = "El total de campos no coincide con los campos estandares del Layout."
                                            Else
                                                Dim ListError As List(Of String) = VerificarCamposObligatoriosPagos(HeaderFile)
                                                If ListError IsNot Nothing AndAlso ListError.Count > 0 Then
                                                    Codigo = ListError.Item(0).ToString()
                                                    Descripcion = ListError.Item(1).ToString()
                                                    Message = ListError.Item(2).ToString()
                                                Else
                                                    Codigo = "013"
                                                    Descripcion = "Error de Importacion"
                                                    Message = ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                                End If
                                            End If

                                            ' Payment responses carry no series; the folio
                                            ' argument is element 4 of the whole-file split, taken
                                            ' the same way as for invoices.
                                            CreateFileCodWelrolor(mFileInfo.Name, "", "", GetDecimalValue(HeaderFile, 4), Codigo, $"{Descripcion} ({Message})", "")

                                        End If
                                        Dim mEx As String = ("ErrorImportacion:" & mFileInfo.Name & ":" & ex.Message)

                                        ex = New CoreException(ex.Message, mEx)

                                        ' Payment files use their own error-move helper.
                                        ' FolioDestination is the month's PAG folder once it has
                                        ' been computed for this or an earlier payment file in the
                                        ' run.
                                        Facturak.CoreException.CoreException_MoverArchivosImportacion_AErrorPago(mFileInfo.Name, FolioDestination)

                                        Facturak.CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & mFileInfo.Name, "")

                                        Facturak.MOD_Interfase.SetNewMensaje(mEx)

                                    End Try

                                Next
                            End If
                        End If

                    Else

                        ' Thrown inside the outer Try, so the caller sees it with the method
                        ' prefix.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")

                    End If

                Else

                    Throw New Exception("Debe completar la configuración de la interface.")

                End If

            Catch ex As Exception
                ' The text is written to the console, and only the message is kept in the rethrown
                ' exception.
                Dim mEx = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(mEx)
                Throw New Exception(mEx)
            End Try

        End Sub

        ''' <summary>
        ''' Reads everything left in the reader and splits it on "|", the same treatment the invoice
        ''' header gets inline; a Nothing reader gives Nothing back.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()

            Dim mFileString As String = Nothing

            Dim mFilesString() As String = Nothing

            If mFile IsNot Nothing Then

                mFileString = mFile.ReadToEnd()

                If mFileString IsNot Nothing Then

                    mFilesString = mFileString.Split("|")

                End If

            End If


            Return mFilesString

        End Function

        ''' <summary>
        ''' Both paths are made absolute with GetFullPath, which resolves ".." segments, and
        ''' trailing separators are trimmed before a case-insensitive compare. The target passes
        ''' when it equals the base or starts with the base plus a separator; for example, with base
        ''' "C:\In_X", "C:\In_X\A" passes and "C:\In_XY\A" fails, because the separator must follow.
        ''' </summary>
        Private Function IsPathUnderBase(ByVal basePath As String, ByVal targetPath As String) As Boolean
            Dim mBase As String = Path.GetFullPath(basePath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Dim mTarget As String = Path.GetFullPath(targetPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Return String.Equals(mTarget, mBase, StringComparison.OrdinalIgnoreCase) OrElse
                mTarget.StartsWith(mBase & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Removes only Environment.NewLine sequences, CR LF on Windows, so a lone LF or CR stays
        ''' in the text.
        ''' </summary>
        Private Function DelSaltodelinea(ByVal Cadena As String) As String


            Return Cadena.Replace(Environment.NewLine, "")

        End Function

        ''' <summary>
        ''' Maps the configured encoding number to a .NET encoding. Any value not listed falls back
        ''' to the system default code page, the same as the ANSI case.
        ''' </summary>
        Private Overloads Function GetEncodingType(ByVal Encoding As Int32) As Text.Encoding

            Select Case Encoding

                Case CLS_ConfiguracionInfo.eEncodingType._Default 'ANSI

                    Return System.Text.Encoding.Default

                Case CLS_ConfiguracionInfo.eEncodingType.ASCII

                    Return System.Text.Encoding.ASCII

                Case CLS_ConfiguracionInfo.eEncodingType.UTF7

                    Return System.Text.Encoding.UTF7

                Case CLS_ConfiguracionInfo.eEncodingType.UTF8

                    Return System.Text.Encoding.UTF8

                Case Else

                    Return System.Text.Encoding.Default

            End Select

        End Function


        ''' <summary>
        ''' Writes the WELROLOR response file on a best-effort basis: every exception is swallowed,
        ''' so a failed write never replaces the import error being handled.
        ''' </summary>
        Public Sub CreateFileCodWelrolor(ByVal FileName As String, ByVal UUID As String, ByVal Serie As String, ByVal Folio As String, _
                                   ByVal Codigo As String, ByVal Descripcion As String, ByVal FechaTimbrado As String)
            Try
                ' The document token is the second part of the file name split on "_"; for
                ' example, "FAC_00123_A.dig" gives "00123". A name without an underscore throws
                ' here, and because of the empty catch no response is written.
                Dim doc As String = FileName.Split("_")(1)

                ' The response goes to the parent of the configured output directory; when that
                ' path ends with a separator, GetParent returns the directory itself.
                Dim Periodicidad As String = System.IO.Directory.GetParent(MOD_General.gSystemConfig.OutputDirectory).FullName
                ' The name drops its last four characters, the extension with its dot, and gets
                ' .RES; for example, "FAC_1.dig" becomes "FAC_1.RES".
                Dim FullFileName As String = String.Format("{0}\\{1}.RES", Periodicidad, Mid(FileName, 1, FileName.Length - 4))
                ' An existing response file is never overwritten, so the first response written
                ' for a name is the one that stays.
                If Not File.Exists(FullFileName) Then
                    Dim fs As FileStream = File.Create(FullFileName)
                    ' One pipe-delimited line with leading and trailing delimiters: document,
                    ' series, folio, UUID, stamp date, code and description. GetBytes does not
                    ' emit the byte-order mark, even though the encoding is created with one.
                    Dim info As Byte() = New UTF8Encoding(True).GetBytes($"|{doc}|{Serie}|{Folio}|{UUID}|{FechaTimbrado}|{Codigo}|{Descripcion}|")
                    fs.Write(info, 0, info.Length)
                    fs.Close()
                End If



            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Checks the required positions of a 3.3 header split from the whole file and collects the
        ''' labels of the empty ones, each followed by a comma. A field holding only spaces counts
        ''' as present. It indexes directly up to 53, so the caller only calls it with at least 83
        ''' elements.
        ''' </summary>
        Public Function VerificarCamposObligatorios(ByVal HeaderString As String()) As List(Of String)
            Dim Listerror As New List(Of String)
            Dim mensaje As String = ""
            'version
            If String.IsNullOrEmpty(HeaderString(1)) Then
                mensaje = mensaje & "Version,"
            End If
            'RFC_Emisor
            If String.IsNullOrEmpty(HeaderString(2)) Then
                mensaje = mensaje & "RFC Emisor,"
            End If
            'tipoComprobante
            If String.IsNullOrEmpty(HeaderString(3)) Then
                mensaje = mensaje & "TipoComprobante,"
            End If
            'Forma de pago
            If String.IsNullOrEmpty(HeaderString(8)) Then
                mensaje = mensaje & "Forma de pago,"
            End If

            If String.IsNullOrEmpty(HeaderString(10)) Then
                mensaje = mensaje & "Version,"
            End If

            If String.IsNullOrEmpty(HeaderString(12)) Then
                mensaje = mensaje & "Metodo de Pago,"
            End If
            'NoControl
            If String.IsNullOrEmpty(HeaderString(14)) Then
                mensaje = mensaje & "No. de Control,"
            End If
            'Receptor ClaveCliente
            If String.IsNullOrEmpty(HeaderString(19)) Then
                mensaje = mensaje & "ClaveCliente,"
            End If
            'Receptor Rfc
            If String.IsNullOrEmpty(HeaderString(20)) Then
                mensaje = mensaje & "Receptor Rfc,"
            End If
            'Receptor Nomobre comercial
            If String.IsNullOrEmpty(HeaderString(21)) Then
                mensaje = mensaje & "Receptor Nombre Comercial,"
            End If
            'Receptor Razon Social
            If String.IsNullOrEmpty(HeaderString(22)) Then
                mensaje = mensaje & "Receptor Razon Social ,"
            End If
            'Receptor Domici Calle
            If String.IsNullOrEmpty(HeaderString(23)) Then
                mensaje = mensaje & "Receptor Calle,"
            End If
            If String.IsNullOrEmpty(HeaderString(24)) Then
                mensaje = mensaje & "Receptor noExterior,"
            End If
            If String.IsNullOrEmpty(HeaderString(27)) Then
                mensaje = mensaje & "Receptor Colonia,"
            End If
            If String.IsNullOrEmpty(HeaderString(29)) Then
                mensaje = mensaje & "Receptor Municipio,"
            End If
            If String.IsNullOrEmpty(HeaderString(30)) Then
                mensaje = mensaje & "Receptor Estado,"
            End If
            If String.IsNullOrEmpty(HeaderString(31)) Then
                mensaje = mensaje & "Receptor Pais,"
            End If
            If String.IsNullOrEmpty(HeaderString(32)) Then
                mensaje = mensaje & "Receptor CodigoPostal,"
            End If
            'UsoCFDI 
            If String.IsNullOrEmpty(HeaderString(41)) Then
                mensaje = mensaje & "UsoCFDI,"
            End If
            'Subtotal 
            If String.IsNullOrEmpty(HeaderString(42)) Then
                mensaje = mensaje & "Subtotal,"
            End If
            'Tasa Iva
            If String.IsNullOrEmpty(HeaderString(51)) Then
                mensaje = mensaje & "TasaIva,"
            End If
            'TotalIva
            If String.IsNullOrEmpty(HeaderString(52)) Then
                mensaje = mensaje & "TotalIva,"
            End If
            'TotalImporte
            If String.IsNullOrEmpty(HeaderString(53)) Then
                mensaje = mensaje & "TotalImporte,"
            End If

            ' The result is either empty or three entries: code "006", a description and a message
            ' naming the fields. For example, empty fields 20 and 41 put "Receptor Rfc,UsoCFDI,"
            ' into the message.
            If Not String.IsNullOrEmpty(mensaje) Then
                Listerror.Add("006")
                Listerror.Add("Error en campos obligatorios")
                Listerror.Add($"No se envió un campo obligatorio en el Layout ({mensaje}), se especifiacrá el campo.")
            End If

            Return Listerror
        End Function

        ''' <summary>
        ''' Reads the WELROLOR series table through the book connection, not the instance connection
        ''' string. Only rows with NUM_DOC &gt; 0 are returned, and Nothing when the table name is
        ''' not configured.
        ''' </summary>
        Public Function GetSeriesWelrolor() As DataTable
            Try
                Dim DAO As New CLS_MAESTRA

                ' The same book connection serves both the table-name lookup and the query.
                DAO.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK
                Dim TableName As String = DAO.GetHeaderTableName("Tab_CIAXTIPO_Welrolor")

                If Not String.IsNullOrEmpty(TableName) Then
                    ' The looked-up table name is formatted into the query. Only rows with a
                    ' positive NUM_DOC are read, and ImportDocuments narrows them further by RFC
                    ' and document type.
                    Dim mSQLQuery = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", TableName)

                    Return SqlHelper.ExecuteDatatable(mSQLQuery, LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)

                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ' Only the message survives the rethrow. ImportDocuments calls this outside its
                ' per-file catch, so a failure here ends the run through the outer catch.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns the NUM_DOC of the operation type described as credit notes, read through the
        ''' instance connection. It gives 0 when no row matches and uses the first row when several
        ''' do.
        ''' </summary>
        Public Function GetNC() As Integer

            Dim DAO As New CLS_MAESTRA

            DAO.ConnectionString = ConnectionString
            Dim TableName As String = DAO.GetHeaderTableName("eFact_OperType")

            Dim Nota As Integer = 0
            ' The description must match exactly, accented character included; a type name written
            ' any other way yields 0.
            Dim mSQLQuery = String.Format("select NUM_DOC from {0} where TypeDescription = 'NOTAS DE CRÉDITO'", TableName)

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(mSQLQuery, ConnectionString)

            If dt.Rows.Count > 0 Then
                Nota = dt.Rows(0)("NUM_DOC")
            End If

            Return Nota

        End Function

        ''' <summary>
        ''' Finds the folio-catalog entry for a series, joined to its operation type, and returns
        ''' the first matching row or Nothing.
        ''' </summary>
        Public Function GetCatalogoSeries(ByVal Serie As String) As DataRow

            Dim DAO As New CLS_MAESTRA

            DAO.ConnectionString = ConnectionString
            Dim TableName As String = DAO.GetHeaderTableName("eFact_Folios")
            Dim TableNameType As String = DAO.GetHeaderTableName("eFact_OperType")
            ' The LEFT OUTER JOIN keeps series with no matching operation type, whose type columns
            ' are then null. The CASE labels CFDType 1, 2 and 5 and gives null for any other
            ' value.
            Dim mSQLQuery = String.Format("SELECT EP.TypeDescription , EF.RFC,EF.Series ,EF.OperationType,EP.CFDType, CASE  WHEN EP.CFDType=1 THEN 'Ingreso' 
                                              when EP.CFDType=2 then 'Egreso' when EP.CFDType=5 then 'pago' end as 'tipo de comprobante'  
                                              FROM {0} EF LEFT OUTER JOIN {1} EP ON EF.OperationType = EP.NUM_DOC where Series=@Serie", TableName, TableNameType)

            Dim dt As New DataTable
            Using mConnection As New SqlConnection(ConnectionString)
                Using mCommand As New SqlCommand(mSQLQuery, mConnection)
                    ' The series is passed as a parameter; Nothing is sent as an empty string,
                    ' which matches only series stored as empty.
                    mCommand.Parameters.AddWithValue("@Serie", If(Serie, String.Empty))
                    Using mAdapter As New SqlDataAdapter(mCommand)
                        mAdapter.Fill(dt)
                    End Using
                End Using
            End Using

            ' Only the series is filtered, so when several RFCs share a series, the first row
            ' returned is the one used.
            If dt.Rows.Count > 0 Then
                GetCatalogoSeries = dt.Rows(0)
            Else
                GetCatalogoSeries = Nothing
            End If

        End Function

        ''' <summary>
        ''' Checks the required positions of a payment file split as a whole: index 0 is the record
        ''' type of the first line, and the rest are fields of that H record. It reads indices 0 to
        ''' 12 directly, so the caller only calls it with at least 49 elements. It returns an empty
        ''' list, or code "006" with a description and message as in the invoice check.
        ''' </summary>
        Public Function VerificarCamposObligatoriosPagos(ByVal HeaderString As String()) As List(Of String)
            Dim Listerror As New List(Of String)
            Dim mensaje As String = ""
            'header
            If String.IsNullOrEmpty(HeaderString(0)) Then
                mensaje = mensaje & "Header,"
            End If
            'version
            If String.IsNullOrEmpty(HeaderString(1)) Then
                mensaje = mensaje & "Version,"
            End If
            'NoControl
            If String.IsNullOrEmpty(HeaderString(2)) Then
                mensaje = mensaje & "NoDeControl,"
            End If

            If String.IsNullOrEmpty(HeaderString(5)) Then
                mensaje = mensaje & "RFC Cliente,"
            End If
            If String.IsNullOrEmpty(HeaderString(6)) Then
                mensaje = mensaje & "Razon Social,"
            End If
            If String.IsNullOrEmpty(HeaderString(8)) Then
                mensaje = mensaje & "FechaPago,"
            End If
            If String.IsNullOrEmpty(HeaderString(9)) Then
                mensaje = mensaje & "FormaDePago,"
            End If
            If String.IsNullOrEmpty(HeaderString(10)) Then
                mensaje = mensaje & "MonedaP,"
            End If
            If String.IsNullOrEmpty(HeaderString(12)) Then
                mensaje = mensaje & "IdSucursal,"
            End If

            If Not String.IsNullOrEmpty(mensaje) Then
                Listerror.Add("006")
                Listerror.Add("Error en campos obligatorios")
                Listerror.Add($"No se envió un campo obligatorio en el Layout ({mensaje}), se especifiacrá el campo.")
            End If

            Return Listerror
        End Function

        ''' <summary>
        ''' Returns an empty string when no company record exists or the lookup throws. In WELROLOR
        ''' mode an empty RFC then fails the emisor check with code 028.
        ''' </summary>
        Private Function GetCompanyEmisorRfc() As String

            ' Starts empty so that a missing company record returns an empty RFC.
            Dim Rfc As String = String.Empty

            Try

                Dim mBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                ' The company is read through the system connection, not this instance's
                ' connection string.
                mBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                Dim mInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = mBAL.GetCompaniaInfo()

                If mInfo IsNot Nothing Then

                    Rfc = mInfo.Rfc

                End If

                Return Rfc

            Catch ex As Exception
                Return String.Empty
            End Try


        End Function

    End Class

End Namespace
'End of namespace
'End of file
