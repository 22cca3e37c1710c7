Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_PropertyParser
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Depends on gSystemConfig being set before ImportDocuments runs, since it supplies
    ''' InputDirectory and SucursalPrefix. A null config or an empty directory aborts the whole
    ''' import rather than a single file.
    ''' </summary>
    Public Class CLS_InterfaseFenmerenDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Backing field for conv. The constructor fills it with an empty three-column table, and
        ''' the property setter can replace it.
        ''' </summary>
        Private m_conv As DataTable

        ''' <summary>
        ''' Passes the connection string to the base class, then builds conv with the text columns
        ''' Id, Fact and UnitNew and no rows.
        ''' </summary>
        Public Sub New(SQLConnString As String)
            MyBase.New(SQLConnString)

            conv = New DataTable
            conv.Columns.Add("Id", GetType(String))
            conv.Columns.Add("Fact", GetType(String))
            conv.Columns.Add("UnitNew", GetType(String))
        End Sub


        ''' <summary>
        ''' Scans the input directory once and handles each header file on its own, in this order:
        ''' parse the header, parse the detail lines, parse the optional complement, close the
        ''' readers, move the files, then Insert. Errors inside one file are caught per file.
        ''' Configuration errors and directory listing errors are caught by the outer handler, which
        ''' writes to the console and throws a new prefixed exception.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim myDirectoryTree As String = ""
                        ' GetFiles throws when the directory does not exist, which reaches the
                        ' outer handler before any file is touched. With a three-letter extension
                        ' pattern, GetFiles also matches longer extensions that begin with .dig,
                        ' which is why the extension is compared again below.
                        Dim files() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")
                        If files IsNot Nothing AndAlso files.Length > 0 Then
                            For Each item In files
                                Dim File As New FileInfo(item)
                                ' Reset for every file so the error handler never receives the
                                ' destination folder of a previous file. It stays empty until the
                                ' serie folder has been validated.
                                myDirectoryTree = ""
                                ' Declared outside the inner Try so the handler can close
                                ' whichever readers were opened before a failure.
                                Dim fDatos As StreamReader = Nothing
                                Dim fConceptos As StreamReader = Nothing
                                Dim fComplemento As StreamReader = Nothing
                                Try
                                    ' The comparison ignores case, so .DIG passes. A .digx file
                                    ' matched by the search pattern is skipped without reaching
                                    ' the error path.
                                    If String.Compare(File.Extension, ".dig", True) = 0 Then
                                        Dim archivoDatos As String = File.FullName
                                        ' The sibling names swap the extension: for example,
                                        ' C:\in\F001.dig gives C:\in\F001.CPO and C:\in\F001.com.
                                        Dim archivoConceptos As String = Replace(File.FullName, File.Extension, ".CPO")
                                        Dim archivoComplemento As String = Replace(File.FullName, File.Extension, ".com")
                                        ' The header and the detail file are both required; if the
                                        ' .CPO is missing, the exception in the Else branch sends
                                        ' this file down the per-file error path. The .com file is
                                        ' optional.
                                        If System.IO.File.Exists(archivoDatos) AndAlso System.IO.File.Exists(archivoConceptos) Then
                                            fDatos = New StreamReader(archivoDatos, Encoding.UTF8)
                                            fConceptos = New StreamReader(archivoConceptos, Encoding.UTF8)
                                            If System.IO.File.Exists(archivoComplemento) Then
                                                ' The complement is read with the system default
                                                ' code page, while the header and detail files are
                                                ' read as UTF-8. Each file must therefore be written
                                                ' in its own encoding for accented text to come
                                                ' through.
                                                fComplemento = New StreamReader(archivoComplemento, System.Text.Encoding.Default)
                                            End If
                                            If fDatos IsNot Nothing Then
                                                ' The whole header file is one record, so any line
                                                ' breaks inside it stay part of the field text.
                                                Dim strLine As String = fDatos.ReadToEnd()
                                                If strLine IsNot Nothing Then
                                                    ' Fields are taken by position from index 1; index 0
                                                    ' holds whatever precedes the first pipe and is not
                                                    ' read. For '|F|1500|A|3|...', index 1 is F, 2 is
                                                    ' 1500 and 3 is A.
                                                    Dim vars() As String = strLine.Split("|"c)
                                                    Dim myDocumentInfo As New EntityObjects.CLS_InterfaseGenericOperationInfo
                                                    With myDocumentInfo
                                                        .TipoComprobante.Descripcion = GetStringValue(vars, 1)
                                                        .FolioNumber = GetDecimalValue(vars, 2)
                                                        .FolioSerie = GetStringValue(vars, 3)
                                                        ' The stored serie is the trimmed comprobante type
                                                        ' followed by the trimmed serie: for example, 'F '
                                                        ' and ' A' give 'FA'. The destination folder further
                                                        ' down uses only the raw field 3, not this combined
                                                        ' value.
                                                        .FolioSerie = .TipoComprobante.Descripcion.Trim() & .FolioSerie.Trim()
                                                        .Sucursal.Id = GetDecimalValue(vars, 4)
                                                        .FormaPago = GetStringValue(vars, 6)
                                                        'OJO No tomamos en cuenta el valor de  «5» - Tipo Operacion
                                                        .CondicionesPago = GetStringValue(vars, 7)
                                                        .MetodoPago = GetStringValue(vars, 8)
                                                        .MotivoDescuento = GetStringValue(vars, 9)
                                                        .Moneda = GetStringValue(vars, 10)
                                                        .Paridad = GetDecimalValue(vars, 11)

                                                        .NumeroControl = GetStringValue(vars, 12)
                                                        .NumeroOrden = GetStringValue(vars, 13)
                                                        .NumeroRemision = GetStringValue(vars, 14)
                                                        .Receptor.ClaveCliente = GetStringValue(vars, 15)
                                                        ' When a .com complement exists, the fixed literal
                                                        ' RFC replaces whatever field 16 holds. Field 16 is
                                                        ' used only for files without a complement.
                                                        .Receptor.Rfc = IIf(System.IO.File.Exists(archivoComplemento), "XEXX010101000", GetStringValue(vars, 16))
                                                        .Receptor.NombreComercial = GetStringValue(vars, 17)
                                                        .Receptor.RazonSocial = GetStringValue(vars, 18)
                                                        'DOMICILIO FISCAL
                                                        .Receptor.DomicilioFical.Calle = GetStringValue(vars, 19)
                                                        .Receptor.DomicilioFical.noExterior = GetStringValue(vars, 20)
                                                        .Receptor.DomicilioFical.noInterior = GetStringValue(vars, 21)
                                                        .Receptor.DomicilioFical.Referencia = GetStringValue(vars, 22)
                                                        .Receptor.DomicilioFical.Colonia = GetStringValue(vars, 23)
                                                        .Receptor.DomicilioFical.Localidad = GetStringValue(vars, 24)
                                                        .Receptor.DomicilioFical.Municipio = GetStringValue(vars, 25)
                                                        .Receptor.DomicilioFical.Estado = GetStringValue(vars, 26)
                                                        .Receptor.DomicilioFical.Pais = GetStringValue(vars, 27)
                                                        .Receptor.DomicilioFical.CodigoPostal = GetStringValue(vars, 28)
                                                        .Receptor.Email = GetStringValue(vars, 29)
                                                        'ENTREGAR A
                                                        .EntregarA.NombreComercial = GetStringValue(vars, 30)
                                                        .EntregarA.RazonSocial = GetStringValue(vars, 31)
                                                        .EntregarA.DomicilioFical.Calle = GetStringValue(vars, 32)
                                                        .EntregarA.DomicilioFical.Estado = GetStringValue(vars, 33)
                                                        ' Totals are copied as given in the file; nothing
                                                        ' here recomputes them from the detail lines.
                                                        .Subtotal = GetDecimalValue(vars, 34)
                                                        .DescuentoPorciento = GetDecimalValue(vars, 35)
                                                        .DescuentoImporte = GetDecimalValue(vars, 36)
                                                        .IvaRetenido = GetDecimalValue(vars, 37)
                                                        .IsrRetenido = GetDecimalValue(vars, 38)
                                                        .TasaIva = GetDecimalValue(vars, 39)
                                                        .TotalIva = GetDecimalValue(vars, 40)
                                                        ' The ISH values start at zero so files too short to
                                                        ' carry fields 56 and 57 still get a defined value.
                                                        ' Those fields can overwrite them below, and the
                                                        ' HOTEL branch at the end overrides both.
                                                        .ISHPorciento = 0
                                                        .ISHImporte = 0
                                                        .TotalImporte = GetDecimalValue(vars, 41)
                                                        .Estatus = GetStringValue(vars, 42)
                                                        .Observaciones1 = GetStringValue(vars, 43)
                                                        .Observaciones2 = GetStringValue(vars, 44)
                                                        .Observaciones3 = GetStringValue(vars, 45)
                                                        .Observaciones4 = GetStringValue(vars, 46)
                                                        .Observaciones5 = GetStringValue(vars, 47)
                                                        .ExtraNumerico1 = GetDecimalValue(vars, 48)
                                                        .ExtraNumerico2 = GetDecimalValue(vars, 49)
                                                        .ExtraNumerico3 = GetDecimalValue(vars, 50)
                                                        .ExtraNumerico4 = GetDecimalValue(vars, 51)
                                                        .ExtraNumerico5 = GetDecimalValue(vars, 52)
                                                        ' Fields from 53 onward are optional: each is read
                                                        ' only when the split produced that index, so
                                                        ' shorter files still import and the property keeps
                                                        ' its default. Length > 53 means index 53 exists.
                                                        ' Only the value 1 marks the document editable; any
                                                        ' other number gives False.
                                                        If vars.Length > 53 Then
                                                            .esEditable = IIf(GetDecimalValue(vars, 53) = 1, True, False)
                                                        End If
                                                        If vars.Length > 54 Then
                                                            .IepsPorciento = GetDecimalValue(vars, 54)
                                                        End If
                                                        If vars.Length > 55 Then
                                                            .IepsImporte = GetDecimalValue(vars, 55)
                                                        End If
                                                        If vars.Length > 56 Then
                                                            .ISHPorciento = GetDecimalValue(vars, 56)
                                                        End If
                                                        If vars.Length > 57 Then
                                                            .ISHImporte = GetDecimalValue(vars, 57)
                                                        End If
                                                        ' Only the file name, without its directory, is kept
                                                        ' with the document.
                                                        .FacturakFileNameTXT = File.Name
                                                        If vars.Length > 58 Then
                                                            .NumCtaPago = GetStringValue(vars, 58)
                                                        End If
                                                        ''Campos de sustitucion
                                                        If vars.Length > 59 Then
                                                            .SerieFolioFiscalOriginal = GetStringValue(vars, 59)
                                                        End If
                                                        If vars.Length > 60 Then
                                                            .FolioFiscalOriginal = GetStringValue(vars, 60)
                                                        End If
                                                        If vars.Length > 61 Then
                                                            .MontoFolioFiscalOriginal = GetDecimalValue(vars, 61)
                                                        End If
                                                        ' A present but empty date field is skipped, so the
                                                        ' original fiscal date stays unset instead of going
                                                        ' through ParseExact.
                                                        If vars.Length > 62 AndAlso Not String.IsNullOrEmpty(GetStringValue(vars, 62)) Then
                                                            .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(vars, 62))
                                                        End If
                                                        ''Campos de observaciones ampliadas
                                                        If vars.Length > 63 Then
                                                            .Observaciones6 = GetStringValue(vars, 63)
                                                        End If
                                                        If vars.Length > 64 Then
                                                            .Observaciones7 = GetStringValue(vars, 64)
                                                        End If
                                                        If vars.Length > 65 Then
                                                            .Observaciones8 = GetStringValue(vars, 65)
                                                        End If
                                                        If vars.Length > 66 Then
                                                            .Observaciones9 = GetStringValue(vars, 66)
                                                        End If
                                                        If vars.Length > 67 Then
                                                            .Observaciones10 = GetStringValue(vars, 67)
                                                        End If
                                                        'Extra numericos
                                                        If vars.Length > 68 Then
                                                            .ExtraNumerico6 = GetDecimalValue(vars, 68)
                                                        End If
                                                        If vars.Length > 69 Then
                                                            .ExtraNumerico7 = GetDecimalValue(vars, 69)
                                                        End If
                                                        If vars.Length > 70 Then
                                                            .ExtraNumerico8 = GetDecimalValue(vars, 70)
                                                        End If
                                                        If vars.Length > 71 Then
                                                            .ExtraNumerico9 = GetDecimalValue(vars, 71)
                                                        End If
                                                        If vars.Length > 72 Then
                                                            .ExtraNumerico10 = GetDecimalValue(vars, 72)
                                                        End If
                                                        If vars.Length > 73 Then
                                                            .PDFFile = GetStringValue(vars, 73)
                                                        End If

                                                        ' Runs after all optional fields, so for the HOTEL
                                                        ' prefix ExtraNumerico1 and ExtraNumerico2 replace
                                                        ' any ISH values from fields 56 and 57. Example:
                                                        ' ExtraNumerico1 of 3 and ExtraNumerico2 of 45.00
                                                        ' give ISHPorciento 3 and ISHImporte 45.00, whatever
                                                        ' fields 56 and 57 held.
                                                        If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                            .ISHPorciento = .ExtraNumerico1
                                                            .ISHImporte = .ExtraNumerico2
                                                        End If
                                                    End With

                                                    ' Each line of the .CPO file can become one detail
                                                    ' entry, appended to Detalle in file order.
                                                    While Not fConceptos.EndOfStream
                                                        Dim myLine As String = fConceptos.ReadLine
                                                        Dim varsDett() As String = Split(myLine, "|")
                                                        ' Blank lines are skipped, and so are lines whose
                                                        ' first character is not a pipe, including lines
                                                        ' with spaces before the pipe. The trim test runs
                                                        ' first, so Substring is never called on an empty
                                                        ' line.
                                                        If (Not varsDett Is Nothing AndAlso myLine.Trim() <> String.Empty AndAlso myLine.Substring(0, 1) = "|") Then
                                                            Dim myLine2 As New CLS_OperacionDetalleInfo
                                                            With myLine2
                                                                ' Detail fields start at index 2; index 1 is not
                                                                ' read. For '|1|2|PZA|...', Cantidad is 2 and
                                                                ' Unidades is PZA.
                                                                .Cantidad = GetDecimalValue(varsDett, 2)
                                                                .Unidades = GetStringValue(varsDett, 3)
                                                                .Identificacion = GetStringValue(varsDett, 4)
                                                                .Codigo = GetStringValue(varsDett, 5)
                                                                .Descripcion = GetStringValue(varsDett, 6)
                                                                .ValorUnitario = GetDecimalValue(varsDett, 7)
                                                                .DescuentoPorciento = GetDecimalValue(varsDett, 8)
                                                                .DescuentoImporte = GetDecimalValue(varsDett, 9)
                                                                .IvaPorciento = GetDecimalValue(varsDett, 10)
                                                                .IvaImporte = GetDecimalValue(varsDett, 11)
                                                                .Importe = GetDecimalValue(varsDett, 12)
                                                                .Observaciones = GetStringValue(varsDett, 13)
                                                                'Campos para aduanas
                                                                If varsDett.Length > 14 Then
                                                                    .Pedimento = GetStringValue(varsDett, 14)
                                                                End If
                                                                If varsDett.Length > 15 Then
                                                                    .FhaPedimento = GetStringValue(varsDett, 15)
                                                                End If
                                                                If varsDett.Length > 16 Then
                                                                    .AduanaPedimento = GetStringValue(varsDett, 16)
                                                                End If
                                                                If varsDett.Length > 17 Then
                                                                    .IepsPorcentaje = GetDecimalValue(varsDett, 17)
                                                                End If
                                                                If varsDett.Length > 18 Then
                                                                    .IepsImporte = GetDecimalValue(varsDett, 18)
                                                                End If

                                                                If varsDett.Length > 19 Then
                                                                    .Observaciones2 = GetStringValue(varsDett, 19)
                                                                End If
                                                                If varsDett.Length > 20 Then
                                                                    .Observaciones3 = GetStringValue(varsDett, 20)
                                                                End If
                                                                If varsDett.Length > 21 Then
                                                                    .Observaciones4 = GetStringValue(varsDett, 21)
                                                                End If
                                                                If varsDett.Length > 22 Then
                                                                    .Observaciones5 = GetStringValue(varsDett, 22)
                                                                End If
                                                                If varsDett.Length > 23 Then
                                                                    .ExtraNumerico1 = GetDecimalValue(varsDett, 23)
                                                                End If
                                                                If varsDett.Length > 24 Then
                                                                    .ExtraNumerico2 = GetDecimalValue(varsDett, 24)
                                                                End If
                                                                If varsDett.Length > 25 Then
                                                                    .ExtraNumerico3 = GetDecimalValue(varsDett, 25)
                                                                End If
                                                                If varsDett.Length > 26 Then
                                                                    .ExtraNumerico4 = GetDecimalValue(varsDett, 26)
                                                                End If
                                                                If varsDett.Length > 27 Then
                                                                    .ExtraNumerico5 = GetDecimalValue(varsDett, 27)
                                                                End If
                                                                If varsDett.Length > 28 Then
                                                                    ' Convert.ToBoolean on a number gives True for any
                                                                    ' non-zero value, so 1 or 2 both exclude the line
                                                                    ' and 0 keeps it.
                                                                    .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(varsDett, 28))
                                                                End If
                                                                If varsDett.Length > 29 Then
                                                                    .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(varsDett, 29))
                                                                End If
                                                                If varsDett.Length > 30 Then
                                                                    .Observaciones6 = GetStringValue(varsDett, 30)
                                                                End If
                                                                If varsDett.Length > 31 Then
                                                                    .Observaciones7 = GetStringValue(varsDett, 31)
                                                                End If
                                                                If varsDett.Length > 32 Then
                                                                    .Observaciones8 = GetStringValue(varsDett, 32)
                                                                End If
                                                                If varsDett.Length > 33 Then
                                                                    .Observaciones9 = GetStringValue(varsDett, 33)
                                                                End If
                                                                If varsDett.Length > 34 Then
                                                                    .Observaciones10 = GetStringValue(varsDett, 34)
                                                                End If
                                                                'Extra Numericos
                                                                If varsDett.Length > 35 Then
                                                                    .ExtraNumerico6 = GetDecimalValue(varsDett, 35)
                                                                End If
                                                                If varsDett.Length > 36 Then
                                                                    .ExtraNumerico7 = GetDecimalValue(varsDett, 36)
                                                                End If
                                                                If varsDett.Length > 37 Then
                                                                    .ExtraNumerico8 = GetDecimalValue(varsDett, 37)
                                                                End If
                                                                If varsDett.Length > 38 Then
                                                                    .ExtraNumerico9 = GetDecimalValue(varsDett, 38)
                                                                End If
                                                                If varsDett.Length > 39 Then
                                                                    .ExtraNumerico10 = GetDecimalValue(varsDett, 39)
                                                                End If

                                                            End With
                                                            myDocumentInfo.Detalle.Add(myLine2)
                                                        End If
                                                    End While

                                                    ' The complement is parsed only when the .com file
                                                    ' exists, which is also the only case in which
                                                    ' fComplemento was opened.
                                                    If System.IO.File.Exists(archivoComplemento) Then
                                                        While Not fComplemento.EndOfStream
                                                            ' ReadToEnd consumes the whole stream, so the loop
                                                            ' body runs once and the complement file is treated
                                                            ' as a single pipe-separated record.
                                                            Dim myLine As String = fComplemento.ReadToEnd()
                                                            Dim varsDett() As String = Split(myLine, "|")
                                                            ' The record must start with a pipe, as detail lines
                                                            ' do. Otherwise no complement is attached and the
                                                            ' document is still imported.
                                                            If (Not varsDett Is Nothing AndAlso myLine.Trim() <> String.Empty AndAlso myLine.Substring(0, 1) = "|") Then
                                                                ' A fresh list per record, holding just this one
                                                                ' complement, is assigned to CCE.
                                                                Dim myComexList As New List(Of CLS_ComercioExteriorInfo)
                                                                Dim myComex As New CLS_ComercioExteriorInfo
                                                                With myComex
                                                                    .Version = "1.0"
                                                                    ' Complement fields are indexed directly from 3 to
                                                                    ' 29 without length checks. A record with fewer than
                                                                    ' 30 fields therefore throws, and the whole file
                                                                    ' goes down the per-file error path. Indexes 1 and 2
                                                                    ' are not read.
                                                                    .TipoOperacion = varsDett(3).Trim()
                                                                    .ClaveDePedimento = varsDett(4).Trim()
                                                                    ' Integer fields are converted only when non-blank.
                                                                    ' Non-numeric text makes Convert.ToInt32 throw, with
                                                                    ' the same per-file error outcome.
                                                                    If Not String.IsNullOrEmpty(varsDett(5).Trim()) Then
                                                                        .CertificadoOrigen = Convert.ToInt32(varsDett(5).Trim())
                                                                    End If
                                                                    .NumCertificadoOrigen = varsDett(6).Trim()
                                                                    .NumeroExportadorConfiable = varsDett(7).Trim()
                                                                    .Incoterm = varsDett(8).Trim()
                                                                    If Not String.IsNullOrEmpty(varsDett(9).Trim()) Then
                                                                        .Subdivision = Convert.ToInt32(varsDett(9).Trim())
                                                                    End If
                                                                    .Observaciones = varsDett(10).Trim()
                                                                    ' Blank amounts become 0. Convert.ToDecimal parses
                                                                    ' with the current culture, so the decimal separator
                                                                    ' must match the machine settings.
                                                                    .TipoCambioUSD = If(Not String.IsNullOrEmpty(varsDett(11).Trim()), Convert.ToDecimal(varsDett(11).Trim()), 0D)
                                                                    .TotalUSD = If(Not String.IsNullOrEmpty(varsDett(12).Trim()), Convert.ToDecimal(varsDett(12).Trim()), 0D)
                                                                    .Emisor = New CLS_Emisor
                                                                    .Emisor.Curp = varsDett(13).Trim()

                                                                    .Receptor = New CLS_Receptor
                                                                    .Receptor.Curp = varsDett(14).Trim()
                                                                    .Receptor.NumRegIdTrib = varsDett(15).Trim()

                                                                    .Destinatario = New CLS_Destinatario
                                                                    .Destinatario.NumRegIdTrib = varsDett(16).Trim()
                                                                    .Destinatario.Rfc = varsDett(17).Trim()
                                                                    .Destinatario.Curp = varsDett(18).Trim()
                                                                    .Destinatario.Nombre = varsDett(19).Trim()
                                                                    .Destinatario.Domicilio = New CLS_Domicilio
                                                                    .Destinatario.Domicilio.Calle = varsDett(20).Trim()
                                                                    .Destinatario.Domicilio.NumeroExterior = varsDett(21).Trim()
                                                                    .Destinatario.Domicilio.NumeroInterior = varsDett(22).Trim()
                                                                    .Destinatario.Domicilio.Colonia = varsDett(23).Trim()
                                                                    .Destinatario.Domicilio.Localidad = varsDett(24).Trim()
                                                                    .Destinatario.Domicilio.Referencia = varsDett(25).Trim()
                                                                    .Destinatario.Domicilio.Municipio = varsDett(26).Trim()
                                                                    .Destinatario.Domicilio.Estado = varsDett(27).Trim()
                                                                    .Destinatario.Domicilio.Pais = varsDett(28).Trim()
                                                                    .Destinatario.Domicilio.CodigoPostal = varsDett(29).Trim()
                                                                    .Mercancias = New List(Of CLS_Mercancia)
                                                                    ' Goods start at index 32; indexes 30 and 31 are not
                                                                    ' read. A block is read only while indexes countX
                                                                    ' through countX+9 all exist. Example: a record of
                                                                    ' 42 fields yields one good from indexes 32 to 41,
                                                                    ' and a second good, starting at 44, needs at least
                                                                    ' 54 fields.
                                                                    Dim countX As Integer = 32
                                                                    While (varsDett.Count >= countX + 10)
                                                                        Dim myMercancia As New CLS_Mercancia
                                                                        myMercancia.NoIdentificacion = varsDett(countX).Trim()
                                                                        myMercancia.FraccionArancelaria = varsDett(countX + 1).Trim()
                                                                        ' Customs quantity, unit and unit value are fixed to
                                                                        ' zero or empty rather than read from the record. Of
                                                                        ' each block, only offsets 0, 1, 5, 8 and 9 are
                                                                        ' used.
                                                                        myMercancia.CantidadAduana = 0
                                                                        myMercancia.UnidadAduana = ""
                                                                        myMercancia.ValorUnitarioAduana = 0

                                                                        ' A blank dollar value becomes 0; otherwise the
                                                                        ' trimmed text is assigned.
                                                                        myMercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(varsDett(countX + 5).Trim()), varsDett(countX + 5).Trim(), 0)
                                                                        myMercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
                                                                        ' Each good carries exactly one specific
                                                                        ' description, built from offsets 8 and 9.
                                                                        Dim myDescripcionEspecifica As New CLS_DescripcionEspecifica
                                                                        myDescripcionEspecifica.SubModelo = varsDett(countX + 8).Trim()
                                                                        myDescripcionEspecifica.NumeroSerie = varsDett(countX + 9).Trim()
                                                                        myMercancia.DescripcionesEspecificas.Add(myDescripcionEspecifica)
                                                                        myComex.Mercancias.Add(myMercancia)
                                                                        ' Advances by 12 positions, two beyond the
                                                                        ' ten-position window tested in the loop condition.
                                                                        countX = countX + 4 + 8
                                                                    End While
                                                                End With
                                                                myComexList.Add(myComex)
                                                                myDocumentInfo.CCE = myComexList
                                                            End If
                                                        End While
                                                    End If


                                                    ' The readers are closed before the moves below
                                                    ' because open handles keep the files locked, and
                                                    ' File.Move would fail.
                                                    fDatos.Close()
                                                    fConceptos.Close()
                                                    If Not fComplemento Is Nothing Then
                                                        fComplemento.Close()
                                                    End If
                                                    fDatos.Dispose()
                                                    fConceptos.Dispose()
                                                    If Not fComplemento Is Nothing Then
                                                        fComplemento.Dispose()
                                                    End If
                                                    ' The destination is the input directory as returned
                                                    ' by mod_path_, followed by an underscore and the
                                                    ' current year and month as six digits, then the
                                                    ' serie from raw field 3. Indexing vars(3) directly
                                                    ' throws when the header has fewer than four fields.
                                                    Dim myMonthFolder As String = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                                    Dim mySerieFolder As String = String.Format("{0}\{1}", myMonthFolder, vars(3).Trim())
                                                    ' Rejects a serie that resolves outside the month
                                                    ' folder, such as one containing '..' or a rooted
                                                    ' path. The exception goes to the per-file handler
                                                    ' while myDirectoryTree is still empty. An empty
                                                    ' serie resolves to the month folder itself and
                                                    ' passes.
                                                    If Not IsInsideFolder(myMonthFolder, mySerieFolder) Then
                                                        Throw New Exception("La serie del comprobante no es un nombre de carpeta válido.")
                                                    End If
                                                    ' Set only after validation, so from here on the
                                                    ' handler knows which folder the files are being
                                                    ' moved into.
                                                    myDirectoryTree = mySerieFolder
                                                    If Not System.IO.Directory.Exists(myDirectoryTree) Then
                                                        ' CreateDirectory also creates the month folder when
                                                        ' it does not exist yet.
                                                        System.IO.Directory.CreateDirectory(myDirectoryTree)
                                                    End If
                                                    Dim myFileDatos As String = Path.Combine(myDirectoryTree, File.Name)
                                                    Dim myFileComplemento As String = Path.Combine(myDirectoryTree, Replace(File.Name, File.Extension, ".CPO"))
                                                    Dim myFileComex As String = Path.Combine(myDirectoryTree, Replace(File.Name, File.Extension, ".com"))
                                                    ' Earlier copies with the same name in the serie
                                                    ' folder are deleted first, because File.Move
                                                    ' refuses to overwrite an existing destination.
                                                    ' Re-importing a file therefore replaces the
                                                    ' previous copy.
                                                    If System.IO.File.Exists(myFileDatos) Then
                                                        System.IO.File.Delete(myFileDatos)
                                                    End If
                                                    If System.IO.File.Exists(myFileComplemento) Then
                                                        System.IO.File.Delete(myFileComplemento)
                                                    End If
                                                    If System.IO.File.Exists(myFileComex) Then
                                                        System.IO.File.Delete(myFileComex)
                                                    End If
                                                    ' The files are moved before Insert, so if Insert
                                                    ' throws, the handler receives the serie folder
                                                    ' where the files now are.
                                                    System.IO.File.Move(archivoDatos, myFileDatos)
                                                    System.IO.File.Move(archivoConceptos, myFileComplemento)
                                                    If System.IO.File.Exists(archivoComplemento) Then
                                                        System.IO.File.Move(archivoComplemento, myFileComex)
                                                    End If

                                                    ' The fully built operation is handed to Insert only
                                                    ' after every file has been moved.
                                                    Insert(myDocumentInfo)

                                                End If
                                            End If
                                        Else
                                            ' Reached when the .dig file exists but its .CPO
                                            ' sibling does not.
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Any reader opened before the failure is closed here. Calling
                                    ' Close and Dispose again on readers already closed in the
                                    ' normal path does no harm.
                                    If fDatos IsNot Nothing Then
                                        fDatos.Close()
                                        fDatos.Dispose()
                                    End If
                                    If fConceptos IsNot Nothing Then
                                        fConceptos.Close()
                                        fConceptos.Dispose()
                                    End If
                                    If fComplemento IsNot Nothing Then
                                        fComplemento.Close()
                                        fComplemento.Dispose()
                                    End If
                                    ' The message names the file and the cause, for example
                                    ' ErrorImportacion:F001.dig:No encontré la tabla de detalle.
                                    ' It is reported through the CoreException helpers and
                                    ' SetNewMensaje, and the loop then continues with the next
                                    ' file.
                                    Dim myMsgError = "ErrorImportacion:" & File.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, myMsgError)
                                    ' Receives only the file name and the destination folder, not
                                    ' the full source paths.
                                    Call CoreException.CoreException_MoverArchivosImportacion_AError(File.Name, myDirectoryTree)
                                    Call CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & File.Name, "")
                                    SetNewMensaje(myMsgError)
                                End Try
                            Next
                        End If
                    Else
                        ' This configuration error, like the one below, bypasses the per-file
                        ' handler and goes straight to the outer one.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                ' Configuration errors, directory listing errors and anything thrown outside the
                ' per-file handler end up here. The message is written to the console and rethrown
                ' as a plain Exception with a fixed method-name prefix.
                Dim myMsgError As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(myMsgError)
                Throw New Exception(myMsgError)
            End Try
        End Sub

        ''' <summary>
        ''' Normalizes both paths with GetFullPath, which resolves relative and '..' segments, then
        ''' ends each with exactly one separator so a sibling with a longer name does not match.
        ''' Example: base C:\in\_X and candidate C:\in\_X2\A become C:\in\_X\ and C:\in\_X2\A\,
        ''' which fails. The comparison ignores case, and a candidate equal to the base counts as
        ''' inside.
        ''' </summary>
        Private Function IsInsideFolder(baseFolder As String, candidate As String) As Boolean
            Dim baseFull As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim candidateFull As String = Path.GetFullPath(candidate).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return candidateFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Reads the reader to the end and splits on pipes, the same way the header is split in
        ''' ImportDocuments. Returns Nothing when the reader is Nothing.
        ''' </summary>
        Private Function SplitDataIntoStrings(mFile As StreamReader) As String()
            Dim result As String() = Nothing
            If mFile IsNot Nothing Then
                Dim strLine As String = mFile.ReadToEnd()
                If strLine IsNot Nothing Then
                    result = strLine.Split("|"c)
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Exposes the table created in the constructor; a caller may swap it for another table.
        ''' </summary>
        Public Property conv As DataTable
            Get
                Return m_conv
            End Get
            Set(value As DataTable)
                m_conv = value
            End Set
        End Property
    End Class

End Namespace
