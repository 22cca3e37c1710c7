' Imports invoice documents dropped as pipe-delimited text files into the configured input
' directory and hands each one to the inherited Insert as one populated operation object. Each
' .dig header file needs a same-named .CPO detail file; a .com foreign-trade file is optional. All
' three are read by field position, and their contents are mapped onto the operation: header
' fields, one item per detail line, and at most one foreign-trade complement. The readers are then
' closed, the files are moved into a monthly archive folder keyed by series, and only then is
' Insert called. A failure in one file is reported through the CoreException handlers and the loop
' continues with the next file.
Imports LORVAVEX.PROCNASA
Imports System.IO

Namespace DataLayer.Interfaces

    Public Class CLS_InterfaseFenmerenDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "Variables"

        ''' <summary>
        ''' Backing store for conv. The constructor gives it three String columns (Id, Fact,
        ''' UnitNew) and no rows.
        ''' </summary>
        Private m_conv As DataTable

#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Returns the same table instance held in m_conv. Assigning a new table replaces the
        ''' schema the constructor built.
        ''' </summary>
        Public Property conv() As DataTable
            Get
                Return m_conv
            End Get
            Set(ByVal value As DataTable)
                m_conv = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Passes the connection string to the base DAO before building the conv schema, so the
        ''' columns exist as soon as construction ends.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)

            MyBase.New(SQLConnString)

            conv = New DataTable()
            conv.Columns.Add("Id", GetType(String))
            conv.Columns.Add("Fact", GetType(String))
            conv.Columns.Add("UnitNew", GetType(String))


        End Sub

        ''' <summary>
        ''' Processes every .dig file in gSystemConfig.InputDirectory in one pass. Missing
        ''' configuration or an empty directory setting throws before any file is touched. The outer
        ''' handler then prefixes the message, writes it to the console and rethrows. Errors inside
        ''' a single file are handled by the inner Catch instead, so one bad file does not stop the
        ''' rest.
        ''' </summary>
        Public Sub ImportDocuments()

            Try

                If gSystemConfig IsNot Nothing Then

                    If Not (String.IsNullOrEmpty(gSystemConfig.InputDirectory)) Then

                        Dim DirectorioCompresion As String = ""
                        ' GetFiles throws when the directory does not exist, and that exception
                        ' reaches the outer Catch. An empty result skips the loop without any
                        ' message.
                        Dim Archivos As String() = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")

                        If Archivos IsNot Nothing AndAlso Archivos.Length > 0 Then

                            ' Files are taken in the order GetFiles returns them, which is not
                            ' guaranteed to be sorted.
                            For Each _file As String In Archivos
                                Dim fileinfo As New IO.FileInfo(_file)
                                DirectorioCompresion = ""
                                ' The three readers are declared per file and start as Nothing, so
                                ' the Catch can close whichever ones were actually opened.
                                Dim FacturakDigFile As StreamReader = Nothing
                                Dim FacturakDetFile As StreamReader = Nothing
                                Dim FacturakCEFile As StreamReader = Nothing
                                Try

                                    ' A search pattern with a three-character extension can also
                                    ' return longer extensions that begin with .dig. This
                                    ' case-insensitive comparison keeps only exact matches: A.DIG
                                    ' passes, A.digx is skipped.
                                    If String.Compare(fileinfo.Extension, ".dig", True) = 0 Then

                                        Dim NameDig As String = fileinfo.FullName
                                        ' The companion names swap the extension. C:\in\F100.dig
                                        ' gives C:\in\F100.CPO for the detail lines and
                                        ' C:\in\F100.com for the foreign-trade data.
                                        Dim NameDet As String = Replace(fileinfo.FullName, fileinfo.Extension, ".CPO")
                                        Dim NameCE As String = Replace(fileinfo.FullName, fileinfo.Extension, ".com")
                                        Dim exists As Boolean = File.Exists(NameDig)
                                        Dim exists2 As Boolean = File.Exists(NameDet)

                                        ' The detail file is required. When the header or the
                                        ' detail file is missing, the Else branch throws and the
                                        ' inner Catch reports this file.
                                        If exists AndAlso exists2 Then

                                            ' Header and detail are decoded as UTF-8. The optional
                                            ' .com file uses Encoding.Default, the system's ANSI
                                            ' code page.
                                            FacturakDigFile = New StreamReader(NameDig, System.Text.Encoding.UTF8)
                                            FacturakDetFile = New StreamReader(NameDet, System.Text.Encoding.UTF8)
                                            If IO.File.Exists(NameCE) Then
                                                FacturakCEFile = New StreamReader(NameCE, System.Text.Encoding.Default)
                                            End If

                                            If Not FacturakDigFile Is Nothing Then
                                                ' The whole header file is treated as one record:
                                                ' ReadToEnd followed by Split on '|' gives
                                                ' positional fields. Index 0 is never mapped; the
                                                ' first field read is index 1.
                                                Dim DataFromFacturakDigFile As String = FacturakDigFile.ReadToEnd
                                                Dim splitArray As String()
                                                If DataFromFacturakDigFile IsNot Nothing Then
                                                    splitArray = DataFromFacturakDigFile.Split("|"c)

                                                    ' There is one operation object per header file. The
                                                    ' detail items and the complement read later are
                                                    ' attached to it before Insert.
                                                    Dim Operacion As New Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
                                                    With Operacion
                                                        ' Fields 1 to 52 are read with no length check. From
                                                        ' field 53 on, each read is guarded, so a shorter
                                                        ' header leaves those properties as the new object
                                                        ' holds them.
                                                        .TipoComprobante.Descripcion = GetStringValue(splitArray, 1)
                                                        .FolioNumber = GetDecimalValue(splitArray, 2)
                                                        ' The raw series read here is overwritten on the
                                                        ' next step by the document-type description plus
                                                        ' the series, both trimmed. Field 1 " F" and field 3
                                                        ' "A " give FolioSerie "FA". The archive folder
                                                        ' below still uses the raw field 3.
                                                        .FolioSerie = GetStringValue(splitArray, 3)
                                                        'Concatenando Serie
                                                        .FolioSerie = .TipoComprobante.Descripcion.Trim + .FolioSerie.Trim
                                                        ' Field 5 is not mapped; payment data continues at
                                                        ' field 6.
                                                        .Sucursal.Id = GetDecimalValue(splitArray, 4)
                                                        .FormaPago = GetStringValue(splitArray, 6)
                                                        .CondicionesPago = GetStringValue(splitArray, 7)
                                                        .MetodoPago = GetStringValue(splitArray, 8)
                                                        .MotivoDescuento = GetStringValue(splitArray, 9)
                                                        .Moneda = GetStringValue(splitArray, 10)
                                                        .Paridad = GetDecimalValue(splitArray, 11)
                                                        .NumeroControl = GetStringValue(splitArray, 12)
                                                        .NumeroOrden = GetStringValue(splitArray, 13)
                                                        .NumeroRemision = GetStringValue(splitArray, 14)
                                                        .Receptor.ClaveCliente = GetStringValue(splitArray, 15)
                                                        ' When a .com file accompanies the header, the
                                                        ' receiver RFC is set to a fixed literal instead of
                                                        ' field 16. IIf evaluates both branches, so field 16
                                                        ' is still read either way.
                                                        .Receptor.Rfc = IIf(IO.File.Exists(NameCE), "XEXX010101000", GetStringValue(splitArray, 16))
                                                        .Receptor.NombreComercial = GetStringValue(splitArray, 17)
                                                        .Receptor.RazonSocial = GetStringValue(splitArray, 18)
                                                        .Receptor.DomicilioFical.Calle = GetStringValue(splitArray, 19)
                                                        .Receptor.DomicilioFical.noExterior = GetStringValue(splitArray, 20)
                                                        .Receptor.DomicilioFical.noInterior = GetStringValue(splitArray, 21)
                                                        .Receptor.DomicilioFical.Referencia = GetStringValue(splitArray, 22)
                                                        .Receptor.DomicilioFical.Colonia = GetStringValue(splitArray, 23)
                                                        .Receptor.DomicilioFical.Localidad = GetStringValue(splitArray, 24)
                                                        .Receptor.DomicilioFical.Municipio = GetStringValue(splitArray, 25)
                                                        .Receptor.DomicilioFical.Estado = GetStringValue(splitArray, 26)
                                                        .Receptor.DomicilioFical.Pais = GetStringValue(splitArray, 27)
                                                        .Receptor.DomicilioFical.CodigoPostal = GetStringValue(splitArray, 28)
                                                        .Receptor.Email = GetStringValue(splitArray, 29)
                                                        ' The delivery party takes only four values: name,
                                                        ' legal name, street (field 32) and state (field
                                                        ' 33).
                                                        .EntregarA.NombreComercial = GetStringValue(splitArray, 30)
                                                        .EntregarA.RazonSocial = GetStringValue(splitArray, 31)
                                                        .EntregarA.DomicilioFical.Calle = GetStringValue(splitArray, 32)
                                                        .EntregarA.DomicilioFical.Estado = GetStringValue(splitArray, 33)
                                                        .Subtotal = GetDecimalValue(splitArray, 34)
                                                        .DescuentoPorciento = GetDecimalValue(splitArray, 35)
                                                        .DescuentoImporte = GetDecimalValue(splitArray, 36)
                                                        .IvaRetenido = GetDecimalValue(splitArray, 37)
                                                        .IsrRetenido = GetDecimalValue(splitArray, 38)
                                                        .TasaIva = GetDecimalValue(splitArray, 39)
                                                        .TotalIva = GetDecimalValue(splitArray, 40)
                                                        ' Both ISH amounts start at zero, so a header
                                                        ' without fields 56 and 57 still ends with a defined
                                                        ' value. The optional fields and the HOTEL rule
                                                        ' further down may overwrite them.
                                                        .ISHPorciento = 0D
                                                        .ISHImporte = 0D
                                                        .TotalImporte = GetDecimalValue(splitArray, 41)
                                                        .Estatus = GetStringValue(splitArray, 42)
                                                        .Observaciones1 = GetStringValue(splitArray, 43)
                                                        .Observaciones2 = GetStringValue(splitArray, 44)
                                                        .Observaciones3 = GetStringValue(splitArray, 45)
                                                        .Observaciones4 = GetStringValue(splitArray, 46)
                                                        .Observaciones5 = GetStringValue(splitArray, 47)
                                                        .ExtraNumerico1 = GetDecimalValue(splitArray, 48)
                                                        .ExtraNumerico2 = GetDecimalValue(splitArray, 49)
                                                        .ExtraNumerico3 = GetDecimalValue(splitArray, 50)
                                                        .ExtraNumerico4 = GetDecimalValue(splitArray, 51)
                                                        .ExtraNumerico5 = GetDecimalValue(splitArray, 52)
                                                        ' Each optional field is read only when the array
                                                        ' reaches it: Length > 53 means index 53 exists. A
                                                        ' header split into 54 pieces therefore sets
                                                        ' esEditable and nothing after it.
                                                        If splitArray.Length > 53 Then
                                                            ' esEditable is True only when field 53 reads as
                                                            ' exactly 1; 0, 2 or any other number gives False.
                                                            .esEditable = IIf(GetDecimalValue(splitArray, 53) = 1D, True, False)
                                                        End If
                                                        If splitArray.Length > 54 Then
                                                            .IepsPorciento = GetDecimalValue(splitArray, 54)
                                                        End If
                                                        If splitArray.Length > 55 Then
                                                            .IepsImporte = GetDecimalValue(splitArray, 55)
                                                        End If
                                                        If splitArray.Length > 56 Then
                                                            .ISHPorciento = GetDecimalValue(splitArray, 56)
                                                        End If
                                                        If splitArray.Length > 57 Then
                                                            .ISHImporte = GetDecimalValue(splitArray, 57)
                                                        End If
                                                        ' Keeps the source file name, for example F100.dig,
                                                        ' on the operation; the file itself is moved later.
                                                        .FacturakFileNameTXT = fileinfo.Name
                                                        If splitArray.Length > 58 Then
                                                            .NumCtaPago = GetStringValue(splitArray, 58)
                                                        End If
                                                        If splitArray.Length > 59 Then
                                                            .SerieFolioFiscalOriginal = GetStringValue(splitArray, 59)
                                                        End If
                                                        If splitArray.Length > 60 Then
                                                            .FolioFiscalOriginal = GetStringValue(splitArray, 60)
                                                        End If
                                                        If splitArray.Length > 61 Then
                                                            .MontoFolioFiscalOriginal = GetDecimalValue(splitArray, 61)
                                                        End If
                                                        If splitArray.Length > 62 Then
                                                            ' An empty field 62 leaves FechaFolioFiscalOriginal
                                                            ' unset. Otherwise the text is parsed with
                                                            ' CLS_DateTime.ParseExact.
                                                            If Not String.IsNullOrEmpty(GetStringValue(splitArray, 62)) Then
                                                                .FechaFolioFiscalOriginal = PROCNASA.BusinessLayer.CLS_DateTime.ParseExact(GetStringValue(splitArray, 62))
                                                            End If

                                                        End If

                                                        If splitArray.Length > 63 Then
                                                            .Observaciones6 = GetStringValue(splitArray, 63)
                                                        End If

                                                        If splitArray.Length > 64 Then
                                                            .Observaciones7 = GetStringValue(splitArray, 64)
                                                        End If

                                                        If splitArray.Length > 65 Then
                                                            .Observaciones8 = GetStringValue(splitArray, 65)
                                                        End If

                                                        If splitArray.Length > 66 Then
                                                            .Observaciones9 = GetStringValue(splitArray, 66)
                                                        End If

                                                        If splitArray.Length > 67 Then
                                                            .Observaciones10 = GetStringValue(splitArray, 67)
                                                        End If

                                                        If splitArray.Length > 68 Then
                                                            .ExtraNumerico6 = GetDecimalValue(splitArray, 68)
                                                        End If

                                                        If splitArray.Length > 69 Then
                                                            .ExtraNumerico7 = GetDecimalValue(splitArray, 69)
                                                        End If

                                                        If splitArray.Length > 70 Then
                                                            .ExtraNumerico8 = GetDecimalValue(splitArray, 70)
                                                        End If

                                                        If splitArray.Length > 71 Then
                                                            .ExtraNumerico9 = GetDecimalValue(splitArray, 71)
                                                        End If

                                                        If splitArray.Length > 72 Then
                                                            .ExtraNumerico10 = GetDecimalValue(splitArray, 72)
                                                        End If

                                                        If splitArray.Length > 73 Then
                                                            ' PDFFile is the last optional header field;
                                                            ' anything after index 73 is ignored.
                                                            .PDFFile = GetStringValue(splitArray, 73)
                                                        End If

                                                        ' This runs after fields 56 and 57 have been read.
                                                        ' For a HOTEL prefix, the ISH values therefore come
                                                        ' from ExtraNumerico1 and ExtraNumerico2 (fields 48
                                                        ' and 49), and any explicit ISH fields are
                                                        ' discarded.
                                                        If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                            .ISHPorciento = .ExtraNumerico1
                                                            .ISHImporte = .ExtraNumerico2
                                                        End If

                                                    End With

                                                    ' The detail file is read line by line, and each
                                                    ' qualifying line adds one item to Operacion.Detalle
                                                    ' in file order. DataFromFacturakDigFile is reused
                                                    ' for each line, since the header text is no longer
                                                    ' needed once splitArray exists.
                                                    While Not FacturakDetFile.EndOfStream
                                                        DataFromFacturakDigFile = FacturakDetFile.ReadLine

                                                        Dim SplitLine As String()

                                                        SplitLine = Split(DataFromFacturakDigFile, "|")

                                                        If Not SplitLine Is Nothing Then
                                                            ' Only non-blank lines whose first character is '|'
                                                            ' are items. A blank line, or one starting with a
                                                            ' space or any other character, is skipped without
                                                            ' error. The Trim test runs first, so Substring is
                                                            ' never called on an empty line.
                                                            If DataFromFacturakDigFile.Trim <> String.Empty AndAlso DataFromFacturakDigFile.Substring(0, 1) = "|" Then
                                                                Dim OperacionDet As New CLS_OperacionDetalleInfo
                                                                With OperacionDet

                                                                    ' Because of the leading pipe, SplitLine(0) is empty
                                                                    ' and index 1 is not mapped, so quantity is field 2.
                                                                    ' In "|x|3|PZA|..." the quantity is 3 and the unit
                                                                    ' is PZA.
                                                                    .Cantidad = GetDecimalValue(SplitLine, 2)
                                                                    .Unidades = GetStringValue(SplitLine, 3)
                                                                    .Identificacion = GetStringValue(SplitLine, 4)
                                                                    .Codigo = GetStringValue(SplitLine, 5)
                                                                    .Descripcion = GetStringValue(SplitLine, 6)
                                                                    .ValorUnitario = GetDecimalValue(SplitLine, 7)
                                                                    .DescuentoPorciento = GetDecimalValue(SplitLine, 8)
                                                                    .DescuentoImporte = GetDecimalValue(SplitLine, 9)
                                                                    .IvaPorciento = GetDecimalValue(SplitLine, 10)
                                                                    .IvaImporte = GetDecimalValue(SplitLine, 11)
                                                                    .Importe = GetDecimalValue(SplitLine, 12)
                                                                    .Observaciones = GetStringValue(SplitLine, 13)
                                                                    ' Fields from 14 on are optional, and each is set
                                                                    ' only when the line is long enough. Shorter detail
                                                                    ' lines still import, with those properties left as
                                                                    ' constructed.
                                                                    If SplitLine.Length > 14 Then
                                                                        .Pedimento = GetStringValue(SplitLine, 14)
                                                                    End If

                                                                    If SplitLine.Length > 15 Then
                                                                        .FhaPedimento = GetStringValue(SplitLine, 15)
                                                                    End If

                                                                    If SplitLine.Length > 16 Then
                                                                        .AduanaPedimento = GetStringValue(SplitLine, 16)
                                                                    End If

                                                                    If SplitLine.Length > 17 Then
                                                                        .IepsPorcentaje = GetDecimalValue(SplitLine, 17)
                                                                    End If

                                                                    If SplitLine.Length > 18 Then
                                                                        .IepsImporte = GetDecimalValue(SplitLine, 18)
                                                                    End If

                                                                    If SplitLine.Length > 19 Then
                                                                        .Observaciones2 = GetStringValue(SplitLine, 19)
                                                                    End If

                                                                    If SplitLine.Length > 20 Then
                                                                        .Observaciones3 = GetStringValue(SplitLine, 20)
                                                                    End If

                                                                    If SplitLine.Length > 21 Then
                                                                        .Observaciones4 = GetStringValue(SplitLine, 21)
                                                                    End If

                                                                    If SplitLine.Length > 22 Then
                                                                        .Observaciones5 = GetStringValue(SplitLine, 22)
                                                                    End If

                                                                    If SplitLine.Length > 23 Then
                                                                        .ExtraNumerico1 = GetDecimalValue(SplitLine, 23)
                                                                    End If

                                                                    If SplitLine.Length > 24 Then
                                                                        .ExtraNumerico2 = GetDecimalValue(SplitLine, 24)
                                                                    End If

                                                                    If SplitLine.Length > 25 Then
                                                                        .ExtraNumerico3 = GetDecimalValue(SplitLine, 25)
                                                                    End If

                                                                    If SplitLine.Length > 26 Then
                                                                        .ExtraNumerico4 = GetDecimalValue(SplitLine, 26)
                                                                    End If

                                                                    If SplitLine.Length > 27 Then
                                                                        .ExtraNumerico5 = GetDecimalValue(SplitLine, 27)
                                                                    End If

                                                                    If SplitLine.Length > 28 Then
                                                                        ' Convert.ToBoolean on a decimal gives False for 0
                                                                        ' and True for any other value. So 1, 2 or -1 all
                                                                        ' set the flag; the same holds for
                                                                        ' ExcluirDeImpresion.
                                                                        .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(SplitLine, 28))
                                                                    End If

                                                                    If SplitLine.Length > 29 Then
                                                                        .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(SplitLine, 29))
                                                                    End If

                                                                    If SplitLine.Length > 30 Then
                                                                        .Observaciones6 = GetStringValue(SplitLine, 30)
                                                                    End If

                                                                    If SplitLine.Length > 31 Then
                                                                        .Observaciones7 = GetStringValue(SplitLine, 31)
                                                                    End If

                                                                    If SplitLine.Length > 32 Then
                                                                        .Observaciones8 = GetStringValue(SplitLine, 32)
                                                                    End If

                                                                    If SplitLine.Length > 33 Then
                                                                        .Observaciones9 = GetStringValue(SplitLine, 33)
                                                                    End If

                                                                    If SplitLine.Length > 34 Then
                                                                        .Observaciones10 = GetStringValue(SplitLine, 34)
                                                                    End If

                                                                    If SplitLine.Length > 35 Then
                                                                        .ExtraNumerico6 = GetDecimalValue(SplitLine, 35)
                                                                    End If

                                                                    If SplitLine.Length > 36 Then
                                                                        .ExtraNumerico7 = GetDecimalValue(SplitLine, 36)
                                                                    End If

                                                                    If SplitLine.Length > 37 Then
                                                                        .ExtraNumerico8 = GetDecimalValue(SplitLine, 37)
                                                                    End If

                                                                    If SplitLine.Length > 38 Then
                                                                        .ExtraNumerico9 = GetDecimalValue(SplitLine, 38)
                                                                    End If

                                                                    If SplitLine.Length > 39 Then
                                                                        .ExtraNumerico10 = GetDecimalValue(SplitLine, 39)
                                                                    End If

                                                                End With
                                                                ' Items are added in the order they appear in the
                                                                ' .CPO file.
                                                                Operacion.Detalle.Add(OperacionDet)

                                                            End If
                                                        End If

                                                    End While

                                                    'Complemento de Comercio Exterior

                                                    If IO.File.Exists(NameCE) Then

                                                        ' ReadToEnd consumes the whole .com file on the
                                                        ' first pass, so this loop body runs at most once.
                                                        ' An empty .com file skips it and leaves
                                                        ' Operacion.CCE unset.
                                                        While Not FacturakCEFile.EndOfStream
                                                            DataFromFacturakDigFile = FacturakCEFile.ReadToEnd

                                                            Dim SplitLine As String()

                                                            SplitLine = Split(DataFromFacturakDigFile, "|")

                                                            If Not SplitLine Is Nothing Then
                                                                ' Uses the same test as the detail lines: the
                                                                ' content must be non-blank and start with '|'.
                                                                If DataFromFacturakDigFile.Trim <> String.Empty AndAlso DataFromFacturakDigFile.Substring(0, 1) = "|" Then

                                                                    ' A new list is built and assigned to Operacion.CCE,
                                                                    ' so the operation carries exactly one foreign-trade
                                                                    ' complement from this file.
                                                                    Dim ListaCCE As New List(Of Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo)
                                                                    Dim CCE As New Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo

                                                                    With CCE
                                                                        .Version = "1.0"
                                                                        ' The .com record is expected to have at least 30
                                                                        ' fields, because indexes 3 to 29 are read directly.
                                                                        ' An index beyond the array raises an exception that
                                                                        ' the per-file Catch reports.
                                                                        .TipoOperacion = SplitLine(3).Trim()
                                                                        .ClaveDePedimento = SplitLine(4).Trim()
                                                                        ' CertificadoOrigen and Subdivision are set only
                                                                        ' when their fields are non-blank. Convert.ToInt32
                                                                        ' throws on non-numeric text such as "X", which ends
                                                                        ' this file's import through the Catch.
                                                                        If Not String.IsNullOrEmpty(SplitLine(5).Trim()) Then
                                                                            .CertificadoOrigen = Convert.ToInt32(SplitLine(5).Trim())
                                                                        End If
                                                                        .NumCertificadoOrigen = SplitLine(6).Trim()
                                                                        .NumeroExportadorConfiable = SplitLine(7).Trim()
                                                                        .Incoterm = SplitLine(8).Trim()
                                                                        If Not String.IsNullOrEmpty(SplitLine(9).Trim()) Then
                                                                            .Subdivision = Convert.ToInt32(SplitLine(9).Trim())
                                                                        End If

                                                                        .Observaciones = SplitLine(10).Trim()
                                                                        ' A blank amount becomes 0D. A non-blank one is
                                                                        ' parsed by Convert.ToDecimal using the current
                                                                        ' culture's number format.
                                                                        .TipoCambioUSD = If(Not String.IsNullOrEmpty(SplitLine(11).Trim()), Convert.ToDecimal(SplitLine(11).Trim()), 0D)

                                                                        .TotalUSD = If(Not String.IsNullOrEmpty(SplitLine(12).Trim()), Convert.ToDecimal(SplitLine(12).Trim()), 0D)

                                                                        ' Emisor, Receptor, Destinatario and the Domicilio
                                                                        ' are each created fresh before their properties are
                                                                        ' set.
                                                                        .Emisor = New Facturak.EntityObjects.Complementos.CLS_Emisor()
                                                                        .Emisor.Curp = SplitLine(13).Trim()

                                                                        .Receptor = New Facturak.EntityObjects.Complementos.CLS_Receptor()
                                                                        .Receptor.Curp = SplitLine(14).Trim()
                                                                        .Receptor.NumRegIdTrib = SplitLine(15).Trim()

                                                                        .Destinatario = New Facturak.EntityObjects.Complementos.CLS_Destinatario()
                                                                        .Destinatario.NumRegIdTrib = SplitLine(16).Trim()
                                                                        .Destinatario.Rfc = SplitLine(17).Trim()
                                                                        .Destinatario.Curp = SplitLine(18).Trim()
                                                                        .Destinatario.Nombre = SplitLine(19).Trim()

                                                                        .Destinatario.Domicilio = New Facturak.EntityObjects.Complementos.CLS_Domicilio()
                                                                        .Destinatario.Domicilio.Calle = SplitLine(20).Trim()
                                                                        .Destinatario.Domicilio.NumeroExterior = SplitLine(21).Trim()
                                                                        .Destinatario.Domicilio.NumeroInterior = SplitLine(22).Trim()
                                                                        .Destinatario.Domicilio.Colonia = SplitLine(23).Trim()
                                                                        .Destinatario.Domicilio.Localidad = SplitLine(24).Trim()
                                                                        .Destinatario.Domicilio.Referencia = SplitLine(25).Trim()
                                                                        .Destinatario.Domicilio.Municipio = SplitLine(26).Trim()
                                                                        .Destinatario.Domicilio.Estado = SplitLine(27).Trim()
                                                                        .Destinatario.Domicilio.Pais = SplitLine(28).Trim()
                                                                        .Destinatario.Domicilio.CodigoPostal = SplitLine(29).Trim()

                                                                        .Mercancias = New List(Of Facturak.Entity.CLS_Mercancia)

                                                                        ' Goods start at field 32 in blocks of 12. The first
                                                                        ' block reads fields 32, 33, 37, 40 and 41, and the
                                                                        ' next block begins at 44. A block is read only when
                                                                        ' it reaches its serial number at mcont + 9.
                                                                        Dim mcont As Integer = 32
                                                                        ' The test Count >= mcont + 10 ensures index mcont +
                                                                        ' 9 exists. With 42 fields the first block (32 to
                                                                        ' 41) is read and the loop stops, since the next
                                                                        ' block needs 54 fields. With 53 fields there is
                                                                        ' still only one block.
                                                                        While SplitLine.Count >= (mcont + 10)
                                                                            'Mercancias en bucle
                                                                            Dim mercancia As New Facturak.Entity.CLS_Mercancia
                                                                            mercancia.NoIdentificacion = SplitLine(mcont).Trim()
                                                                            mercancia.FraccionArancelaria = SplitLine(mcont + 1).Trim()
                                                                            ' Customs quantity, unit and unit value are not
                                                                            ' taken from the file; every good gets 0, "" and 0.
                                                                            mercancia.CantidadAduana = 0
                                                                            mercancia.UnidadAduana = ""
                                                                            mercancia.ValorUnitarioAduana = 0

                                                                            ' IIf returns Object: a non-blank value at block
                                                                            ' offset 5 is assigned as text and converted
                                                                            ' implicitly, and a blank one becomes 0.
                                                                            mercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(SplitLine(mcont + 5).Trim()), SplitLine(mcont + 5).Trim(), 0)

                                                                            mercancia.DescripcionesEspecificas = New List(Of Facturak.Entity.CLS_DescripcionEspecifica)
                                                                            ' Each good gets exactly one specific description,
                                                                            ' built from block offsets 8 and 9.
                                                                            Dim descEspecifica As New Facturak.Entity.CLS_DescripcionEspecifica
                                                                            descEspecifica.SubModelo = SplitLine(mcont + 8).Trim()
                                                                            descEspecifica.NumeroSerie = SplitLine(mcont + 9).Trim()
                                                                            mercancia.DescripcionesEspecificas.Add(descEspecifica)
                                                                            'last add de mercancia
                                                                            .Mercancias.Add(mercancia)

                                                                            'sumar el shift para recorrer mercancias
                                                                            mcont += 12 'las posiciones del bloque de el detalle de Mercancias

                                                                        End While

                                                                    End With
                                                                    ListaCCE.Add(CCE)
                                                                    Operacion.CCE = ListaCCE

                                                                End If
                                                            End If

                                                        End While
                                                    End If


                                                    ' The readers must be closed before the moves below.
                                                    ' An open StreamReader keeps its file open, and
                                                    ' File.Move fails on an open file.
                                                    FacturakDigFile.Close()
                                                    FacturakDetFile.Close()
                                                    If FacturakCEFile IsNot Nothing Then
                                                        FacturakCEFile.Close()
                                                    End If
                                                    FacturakDigFile.Dispose()
                                                    FacturakDetFile.Dispose()
                                                    If FacturakCEFile IsNot Nothing Then
                                                        FacturakCEFile.Dispose()
                                                    End If

                                                    ' The monthly folder is whatever mod_path_ returns
                                                    ' for the input directory, followed by an
                                                    ' underscore, a four-digit year and a two-digit
                                                    ' month taken from the local clock.
                                                    Dim DirectorioMensual As String = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                                    ' The series subfolder uses raw header field 3,
                                                    ' trimmed, not the combined FolioSerie.
                                                    Dim DirectorioDestino As String = String.Format("{0}\{1}", DirectorioMensual, splitArray(3).Trim())
                                                    Dim RutaMensual As String = IO.Path.GetFullPath(DirectorioMensual).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
                                                    Dim RutaDestino As String = IO.Path.GetFullPath(DirectorioDestino).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
                                                    ' Both paths are fully resolved and stripped of
                                                    ' trailing separators before comparing. The series
                                                    ' folder is accepted when it equals the monthly
                                                    ' folder (as with an empty field 3) or lies beneath
                                                    ' it. A value such as ..\other resolves outside it
                                                    ' and throws, and this file's Catch reports it.
                                                    If Not (String.Equals(RutaDestino, RutaMensual, StringComparison.OrdinalIgnoreCase) OrElse RutaDestino.StartsWith(RutaMensual & IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)) Then
                                                        Throw New Exception("La serie del documento no es un nombre de carpeta válido.")
                                                    End If

                                                    DirectorioCompresion = DirectorioDestino

                                                    ' CreateDirectory also creates the monthly folder
                                                    ' when it does not exist yet.
                                                    If Not Directory.Exists(DirectorioCompresion) Then
                                                        Directory.CreateDirectory(DirectorioCompresion)
                                                    End If

                                                    ' The header keeps its source file name, and the
                                                    ' other two names swap its extension for .CPO and
                                                    ' .com inside the archive folder.
                                                    Dim fileOk As String = System.IO.Path.Combine(DirectorioCompresion, fileinfo.Name)
                                                    Dim fileOKCPO As String = System.IO.Path.Combine(DirectorioCompresion, Replace(fileinfo.Name, fileinfo.Extension, ".CPO"))
                                                    Dim fileOKCOM As String = System.IO.Path.Combine(DirectorioCompresion, Replace(fileinfo.Name, fileinfo.Extension, ".com"))

                                                    ' Existing archived copies are deleted first because
                                                    ' File.Move throws when the destination exists.
                                                    ' Importing the same name again therefore replaces
                                                    ' the earlier archive.
                                                    If System.IO.File.Exists(fileOk) Then
                                                        System.IO.File.Delete(fileOk)
                                                    End If
                                                    If System.IO.File.Exists(fileOKCPO) Then
                                                        System.IO.File.Delete(fileOKCPO)
                                                    End If
                                                    If System.IO.File.Exists(fileOKCOM) Then
                                                        System.IO.File.Delete(fileOKCOM)
                                                    End If

                                                    'Moviendo archivo
                                                    System.IO.File.Move(NameDig, fileOk)
                                                    System.IO.File.Move(NameDet, fileOKCPO)

                                                    ' The .com file is moved only when it exists on
                                                    ' disk.
                                                    If IO.File.Exists(NameCE) Then
                                                        System.IO.File.Move(NameCE, fileOKCOM)
                                                    End If

                                                    ' Insert runs only after every file has been moved.
                                                    ' An exception from it therefore reaches the Catch
                                                    ' with DirectorioCompresion already pointing at the
                                                    ' archive folder.
                                                    Insert(Operacion)

                                                End If
                                            End If

                                        Else
                                            ' Raised when the .dig or its .CPO is missing. The
                                            ' inner Catch handles it, so the directory scan
                                            ' continues.
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' A reader may already have been closed by the normal path;
                                    ' calling Close and Dispose again on a StreamReader does no
                                    ' harm.
                                    If FacturakDigFile IsNot Nothing Then
                                        FacturakDigFile.Close()
                                        FacturakDigFile.Dispose()
                                    End If

                                    If FacturakDetFile IsNot Nothing Then
                                        FacturakDetFile.Close()
                                        FacturakDetFile.Dispose()
                                    End If

                                    If FacturakCEFile IsNot Nothing Then
                                        FacturakCEFile.Close()
                                        FacturakCEFile.Dispose()
                                    End If

                                    ' The text names the failing file, for example
                                    ' "ErrorImportacion:F100.dig:" followed by the exception
                                    ' message. The same text is passed to SetNewMensaje below.
                                    Dim ErrorMessage As String = "ErrorImportacion:" & fileinfo.Name & ":" + ex.Message

                                    ex = New CoreException(ex.Message, ErrorMessage)

                                    ' DirectorioCompresion is cleared for each file and set only
                                    ' when the file reaches the archive step. For a file that fails
                                    ' earlier, it is "".
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fileinfo.Name, DirectorioCompresion)

                                    ' The error notice carries the same ErrorImportacion prefix
                                    ' and file name, with an empty second argument.
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fileinfo.Name, "")

                                    ' The Catch does not rethrow, so after reporting, the For Each
                                    ' moves on to the next .dig file.
                                    MOD_Interfase.SetNewMensaje(ErrorMessage)

                                End Try
                            Next

                        End If

                    Else
                        ' Configuration errors like this one are thrown before any file is read
                        ' and are rewrapped by the outer Catch.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If

                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

            Catch ex As Exception
                ' The message is prefixed with CLS_FilesGenericDAO.ImportDocuments and echoed to
                ' the console. The original exception is then replaced by a new Exception that
                ' carries only this text.
                Dim ErrorMessage As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the rest of the reader and splits it on '|', the same way ImportDocuments splits
        ''' the header, and returns Nothing when the reader is Nothing. Text with no pipe gives a
        ''' one-element array, and empty text gives a single empty string.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
            Dim DataFromFile As String
            Dim splitArray As String() = Nothing
            If Not mFile Is Nothing Then
                DataFromFile = mFile.ReadToEnd
                If Not DataFromFile Is Nothing Then
                    splitArray = DataFromFile.Split("|"c)
                End If
            End If
            Return splitArray
        End Function

    End Class


End Namespace
