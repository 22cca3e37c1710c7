' Imports invoice XML files from the configured input folder into the sales table, with one class
' per XML layout: cfdv2_2, cfdv3_2 and XMLPelriVia. In each ImportDocuments, every listed file is
' deserialized, and the record GetGenericSQLOperation finds for its folio and series is reused, or
' a new CLS_InterfaseGenericOperationInfo is started. That record is filled from the XML and from
' catalog lookups, passed to Insert, and the file is then moved into a per-month, per-series
' subfolder of the input folder. gSystemConfig and its InputDirectory must be set before any call.
' A failing file goes to the CoreException helpers and SetNewMensaje while the loop goes on.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Config
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace DataLayer.Interfaces
    Partial Public Class CLS_XmlCfdV22
        Inherits CLS_GenericSQLInterfaseDAO
#Region "Book"
        Public Const BookName As String = ""
#End Region
#Region "Constructors"
        ''' <summary>
        ''' The parameterless constructor leaves connection setup to CLS_GenericSQLInterfaseDAO, and
        ''' the other passes its connection string through to it; Insert and GetGenericSQLOperation,
        ''' used by the import, come from that base class.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
#End Region
#Region "Methods"

        ''' <summary>
        ''' Imports every file in gSystemConfig.InputDirectory as a cfdv2_2 Comprobante, one file at
        ''' a time, with its own error handling per file. It returns nothing: results show up as
        ''' stored records, moved files and the messages passed to SetNewMensaje.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                '------------------------------------------------------------
                ' Se genera la tupla en la TABLA DE VENTAS
                '------------------------------------------------------------

                If gSystemConfig Is Nothing Then
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

                If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
                Dim baseDirectory As String = ""
                ' GetFiles with no pattern takes every file of any extension, but only at the top
                ' level, so the _yyyyMM subfolders that imported files are moved into are not read
                ' again on later runs.
                Dim files() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                ' An empty input folder skips the loop and the method ends without error or
                ' message.
                If files IsNot Nothing AndAlso files.Length > 0 Then
                    For Each sFile As String In files

                        ' fInfo is used only for Name, the file name with its extension, which
                        ' names both the moved file and FacturakFileNameTXT.
                        Dim fInfo As New IO.FileInfo(sFile)
                        Dim path As String = sFile
                        Dim comprobante As cfdv2_2.Comprobante = Nothing
                        Dim xmlErrorString As String = ""
                        ' Reading and deserializing run inside the per-file Try, so a failure here
                        ' goes to the per-file handler and the loop goes on with the next file.
                        Try
                            Dim xmlString As String = CLS_Xml.GetXMLString(path, xmlErrorString)
                            comprobante = cfdv2_2.Comprobante.Deserialize(xmlString)
                            ' When Deserialize returns Nothing, none of the steps below run: no
                            ' record is written, the file stays in the input folder and no message
                            ' is recorded, so the next run takes it again.
                            If comprobante IsNot Nothing Then
                                Dim folio As String = comprobante.folio 'este es el numerico (decremental)'
                                ' serie is turned from Nothing into an empty string here. Only the
                                ' lookup below trims it; FolioSerie, the Serie catalog lookup and
                                ' the destination folder use it as read, so a series of " A" looks
                                ' up "A" but lands in a folder named " A".
                                Dim serie As String = IIf(comprobante.serie Is Nothing, "", comprobante.serie) 'esta es la que se puede usar para el filenamePDF

                                'verificar que no exista la tupla
                                Dim newTupla As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(folio, serie.Trim)
                                If newTupla Is Nothing Then
                                    newTupla = New CLS_InterfaseGenericOperationInfo
                                End If

                                ' Fields not assigned in this block keep the values of a record
                                ' returned by GetGenericSQLOperation. Its taxes and IvaRetenido
                                ' are cleared first, so only this file's ones are stored.
                                With newTupla
                                    'Fecha de la ultima modificacion
                                    .FechaFactura = Now
                                    'Fecha de envio
                                    .InvoiceDate = Now
                                    'Condiciones de pago
                                    .CondicionesPago = ""
                                    'Folio-Serie
                                    .FolioSerie = serie
                                    'Forma de pago
                                    .FormaPago = comprobante.formaDePago
                                    'Emisor
                                    .RfcEmisor = comprobante.Emisor.rfc
                                    'modificable
                                    .esEditable = True
                                    'Metodo de pago
                                    .MetodoPago = comprobante.metodoDePago
                                    'Moneda
                                    .Moneda = IIf(String.IsNullOrEmpty(comprobante.Moneda), "MXN", comprobante.Moneda)
                                    'Paridad
                                    If comprobante.TipoCambio IsNot Nothing Then
                                        ' With no TipoCambio, Paridad keeps what the reused record
                                        ' holds, or the value a new
                                        ' CLS_InterfaseGenericOperationInfo starts with.
                                        .Paridad = comprobante.TipoCambio
                                    End If
                                    'Numero de control
                                    .NumeroControl = folio
                                    'Numero de cuenta
                                    .NumCtaPago = comprobante.NumCtaPago
                                    'Impuestos
                                    .Impuestos.Clear()
                                    ' Only the first Traslado is read. For example, Traslados with
                                    ' importe "160.00" and "40.00" give TotalIva = 160 and a
                                    ' single Impuestos entry. Val reads up to the first character
                                    ' it cannot parse and always takes a period as the decimal
                                    ' point, so "1,600.00" would give 1.
                                    If comprobante.Impuestos IsNot Nothing AndAlso comprobante.Impuestos.Traslados IsNot Nothing AndAlso comprobante.Impuestos.Traslados.Count > 0 Then
                                        Dim impuesto As cfdv2_2.ComprobanteImpuestosTraslado = comprobante.Impuestos.Traslados(0)
                                        If impuesto IsNot Nothing Then
                                            ' The CLS_ImpuestoInfo added to Impuestos copies
                                            ' importe and tasa as read, while TotalIva goes
                                            ' through Val.
                                            Dim iREtenido As New CLS_ImpuestoInfo
                                            .TasaIva = impuesto.tasa
                                            .TotalIva = Val(impuesto.importe)
                                            iREtenido.Importe = impuesto.importe
                                            iREtenido.Tasa = impuesto.tasa
                                            .Impuestos.Add(iREtenido)
                                        End If
                                    End If
                                    'Retenciones
                                    .IvaRetenido = 0
                                    ' Because IvaRetenido was set to 0 just above, a document with
                                    ' no Retenciones stores 0 even on a reused record; otherwise
                                    ' only the first Retencion counts, so an importe of "32.00"
                                    ' gives 32.
                                    If comprobante.Impuestos IsNot Nothing AndAlso comprobante.Impuestos.Retenciones IsNot Nothing AndAlso comprobante.Impuestos.Retenciones.Count > 0 Then
                                        Dim retencion As cfdv2_2.ComprobanteImpuestosRetencion = comprobante.Impuestos.Retenciones(0)
                                        If retencion IsNot Nothing Then
                                            .IvaRetenido = Val(retencion.importe)
                                        End If
                                    End If
                                    'Subtotal
                                    .Subtotal = Val(comprobante.subTotal)
                                    'Descuento
                                    .DescuentoImporte = Val(comprobante.descuento)
                                    'Total
                                    .TotalImporte = comprobante.total
                                    'Es editable
                                    .esEditable = False
                                    'Tipo de comprobante 
                                    Dim oTipoComprobante As New CLS_TipoComprobanteBAL
                                    ' esEditable, set True earlier in this block, has just been
                                    ' set False, so records from this method are stored
                                    ' non-editable. The catalog id passed to GetTipoComprobante is
                                    ' chosen by document type. Descripcion is then written onto
                                    ' the returned object: egreso gets "CR", and ingreso, traslado
                                    ' and any other value get "F". Any unlisted type falls back to
                                    ' id 1, as ingreso does.
                                    Select Case comprobante.tipoDeComprobante

                                        Case cfdv2_2.ComprobanteTipoDeComprobante.ingreso
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(1)
                                            .TipoComprobante.Descripcion = "F"
                                        Case cfdv2_2.ComprobanteTipoDeComprobante.egreso
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(2)
                                            .TipoComprobante.Descripcion = "CR"
                                        Case cfdv2_2.ComprobanteTipoDeComprobante.traslado
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(3)
                                            .TipoComprobante.Descripcion = "F"
                                        Case Else
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(1)
                                            .TipoComprobante.Descripcion = "F"
                                    End Select

                                    'Sucursal
                                    Dim oSucursalBAL As New CLS_SucursalBAL
                                    ' The branch is always looked up with id 1, whatever the XML
                                    ' says, and the same object is later reused for ExpedidoEn.
                                    .Sucursal = oSucursalBAL.GetSucursal(1)

                                    'Serie
                                    Dim oSerieBAL As New CLS_SerieBAL
                                    ' The series catalog is searched with FolioSerie, the
                                    ' untrimmed series set above.
                                    .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)

                                    'Receptor
                                    .Receptor.Rfc = comprobante.Receptor.rfc
                                    .Receptor.RazonSocial = comprobante.Receptor.nombre
                                    ' Without a Domicilio, every address field keeps what the
                                    ' reused record or the new object already held; with one, each
                                    ' listed field, including noInterior, is overwritten, even
                                    ' with Nothing.
                                    If comprobante.Receptor.Domicilio IsNot Nothing Then
                                    .Receptor.DomicilioFical.Calle = comprobante.Receptor.Domicilio.calle
                                    ' The postal code is stored as read, so "01234" keeps its
                                    ' leading zero.
                                    .Receptor.DomicilioFical.CodigoPostal = CStr(comprobante.Receptor.Domicilio.codigoPostal)
                                    .Receptor.DomicilioFical.Colonia = comprobante.Receptor.Domicilio.colonia
                                    .Receptor.DomicilioFical.Estado = comprobante.Receptor.Domicilio.estado
                                    .Receptor.DomicilioFical.Localidad = comprobante.Receptor.Domicilio.localidad
                                    .Receptor.DomicilioFical.Municipio = comprobante.Receptor.Domicilio.municipio
                                    .Receptor.DomicilioFical.noExterior = comprobante.Receptor.Domicilio.noExterior
                                    .Receptor.DomicilioFical.noInterior = comprobante.Receptor.Domicilio.noInterior
                                    .Receptor.DomicilioFical.Pais = comprobante.Receptor.Domicilio.pais
                                    End If
                                    Dim oClientBO As New eBOOK.BusinessLayer.DefaultBooks.Client

                                    Dim client As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo)
                                    ' The client book is searched by the receptor's RFC; when
                                    ' several clients match, the first one's Email is taken, and
                                    ' when none match, Receptor.Email keeps its earlier value.
                                    client = oClientBO.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = comprobante.Receptor.rfc})

                                    If client IsNot Nothing AndAlso client.Count > 0 Then
                                        .Receptor.Email = client(0).Email
                                    End If


                                    'Expedido en
                                    .ExpedidoEn = .Sucursal

                                    'el nombre del archivo txt (para que lo cree)
                                    .FacturakFileNameTXT = fInfo.Name

                                    'Carga Detalle
                                    .Detalle.Clear()
                                    ' Detalle was just cleared, so a reused record's lines are
                                    ' replaced rather than added to, with one
                                    ' CLS_OperacionDetalleInfo per Concepto in document order.
                                    For i1 As Int32 = 0 To comprobante.Conceptos.Count - 1
                                        Dim concepto As cfdv2_2.ComprobanteConcepto = comprobante.Conceptos(i1)
                                        Dim detalleNewTupla As New CLS_OperacionDetalleInfo
                                        detalleNewTupla.Cantidad = concepto.cantidad
                                        ' A unit made only of spaces, for example "  ", trims to
                                        ' an empty string and is stored as "No Aplica"; any other
                                        ' unit is stored untrimmed.
                                        detalleNewTupla.Unidades = IIf(concepto.unidad.Trim = "", "No Aplica", concepto.unidad)
                                        detalleNewTupla.Descripcion = concepto.descripcion
                                        detalleNewTupla.Importe = concepto.importe
                                        detalleNewTupla.ValorUnitario = concepto.valorUnitario
                                        .Detalle.Add(detalleNewTupla)
                                    Next

                                    ' The month folder name is the input directory as returned by
                                    ' Funciones.mod_path_, followed by Now formatted as "_yyyyMM":
                                    ' an underscore, the four-digit year and the two-digit month.
                                    ' Now is read again for each file, so a run that crosses a
                                    ' month boundary can split its files between two month
                                    ' folders.
                                    Dim monthDirectory As String = String.Format("{0}{1}", _
                                                           Funciones.mod_path_(gSystemConfig.InputDirectory), _
                                                           Format(Now, "_yyyyMM"))
                                    ' The series folder is the month folder, a backslash, the
                                    ' series and a trailing backslash; with an input folder of
                                    ' D:\in and series "A" it is D:\in\_yyyyMM\A\ with the current
                                    ' year and month filled in.
                                    Dim serieDirectory As String = String.Format("{0}\{1}", monthDirectory, serie + "\")
                                    ' The series comes from the XML, so the resolved folder is
                                    ' checked against the month folder. A series such as "..\..\X"
                                    ' resolves outside it and fails the check, and the exception
                                    ' sends the file to the per-file handler before Insert runs.
                                    If Not IsInsideDirectory(monthDirectory, serieDirectory) Then
                                        Throw New Exception("La serie del comprobante no es válida para el directorio de destino.")
                                    End If
                                    ' baseDirectory is declared outside the loop and set only
                                    ' here, so a file that fails before this point passes the
                                    ' previous file's series folder to the error handler, or the
                                    ' initial value for the first file.
                                    baseDirectory = serieDirectory

                                    ' CreateDirectory also creates the _yyyyMM level when it does
                                    ' not exist yet, as on the first file imported in a month.
                                    If Not IO.Directory.Exists(baseDirectory) Then
                                        IO.Directory.CreateDirectory(baseDirectory)
                                    End If

                                    ' Insert runs before the move, so an Insert failure leaves the
                                    ' file in the input folder for the error handler. Insert is
                                    ' called both for a new record and for one returned by
                                    ' GetGenericSQLOperation.
                                    Insert(newTupla)

                                    'si el archivo de destino existe, eliminarlo 
                                    Dim fileMove As String = IO.Path.Combine(baseDirectory, fInfo.Name)

                                    ' File.Move throws when the destination exists, so a file of
                                    ' the same name already moved into this series folder this
                                    ' month is deleted and replaced by the new one.
                                    If IO.File.Exists(fileMove) Then
                                        IO.File.Delete(fileMove)
                                    End If


                                    ' Once moved, the file is no longer in the input folder, so
                                    ' later runs do not import it again.
                                    IO.File.Move(sFile, String.Format("{0}{1}", Funciones.mod_path_(baseDirectory), fInfo.Name))

                                End With
                            End If
                        Catch ex As Exception
                            ' The per-file handler builds "ErrorImportacion:" plus the file path
                            ' and the exception message. It passes the file and baseDirectory to
                            ' CoreException_MoverArchivosImportacion_AError and a shorter text to
                            ' CoreException_EnviarCorreoError, and records the full text with
                            ' SetNewMensaje. Nothing is rethrown, so the loop goes on. A failure
                            ' after Insert, for example in File.Move, still leaves the record
                            ' stored.
                            Dim xmlexError As String = "ErrorImportacion:" & sFile & ":" & ex.Message
                            ex = New CoreException(ex.Message, xmlexError)
                            CoreException.CoreException_MoverArchivosImportacion_AError(sFile, baseDirectory)
                            CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & sFile, "")
                            SetNewMensaje(xmlexError)
                        End Try
                    Next
                End If

            Catch ex As Exception
                ' Only the message is rethrown, prefixed with the class and method name.
                ' Configuration errors and folder listing errors end here.
                Dim msg As String = String.Format("CLS_XmlCfdV22.ImportDocuments: {0}", ex.Message)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when candidate, resolved to a full path, lies under basePath. The base is
        ''' resolved, its trailing separators are trimmed, and exactly one separator is appended:
        ''' "D:\in\_x" and "D:\in\_x\" both give the root "D:\in\_x\". Thanks to that separator,
        ''' "D:\in\_x\A\" passes while "D:\in\_x2\A\" fails, and "D:\in\_x\..\y\" resolves to
        ''' "D:\in\y\" and fails. The comparison is ordinal and ignores case.
        ''' </summary>
        Private Shared Function IsInsideDirectory(ByVal basePath As String, ByVal candidate As String) As Boolean
            Dim root As String = IO.Path.GetFullPath(basePath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim full As String = IO.Path.GetFullPath(candidate)
            Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        End Function
#End Region
    End Class

    Partial Public Class CLS_XmlCfdV32
        Inherits CLS_GenericSQLInterfaseDAO
#Region "Book"
        Public Const BookName As String = ""
#End Region
#Region "Constructors"
        ''' <summary>
        ''' These constructors do the same as in CLS_XmlCfdV22: they leave connection setup to
        ''' CLS_GenericSQLInterfaseDAO, or pass the connection string to it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
#End Region
#Region "Methods"

        ''' <summary>
        ''' Runs the same per-file import as CLS_XmlCfdV22.ImportDocuments, but on cfdv3_2 types.
        ''' Moneda is copied without a default, and the series is used exactly as read for the
        ''' lookup, the catalogs and the folder.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                '------------------------------------------------------------
                ' Se genera la tupla en la TABLA DE VENTAS
                '------------------------------------------------------------

                If gSystemConfig Is Nothing Then
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

                If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
                Dim baseDirectory As String = ""
                ' As in CLS_XmlCfdV22, every top-level file of any extension is listed, and the
                ' dated subfolders are not read.
                Dim files() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                If files IsNot Nothing AndAlso files.Length > 0 Then
                    For Each sFile As String In files

                        Dim fInfo As New IO.FileInfo(sFile)
                        Dim path As String = sFile
                        Dim comprobante As cfdv3_2.Comprobante = Nothing
                        Dim xmlErrorString As String = ""
                        ' As in CLS_XmlCfdV22, reading and deserializing run inside the per-file
                        ' Try, so a failure here is handled per file.
                        Try
                            Dim xmlString As String = CLS_Xml.GetXMLString(path, xmlErrorString)
                            comprobante = cfdv3_2.Comprobante.Deserialize(xmlString)
                            ' A Nothing result skips the file without a record, a move or a
                            ' message, so it stays in the input folder for the next run.
                            If comprobante IsNot Nothing Then
                                Dim folio As String = comprobante.folio 'este es el numerico (decremental)'
                                ' serie is not trimmed or replaced when Nothing, so
                                ' GetGenericSQLOperation, GetSeriesBySerie and the folder path all
                                ' receive it as it came from the XML.
                                Dim serie As String = comprobante.serie 'esta es la que se puede usar para el filenamePDF

                                'verificar que no exista la tupla
                                Dim newTupla As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(folio, serie)
                                If newTupla Is Nothing Then
                                    newTupla = New CLS_InterfaseGenericOperationInfo
                                End If

                                With newTupla
                                    'Fecha de la ultima modificacion
                                    .FechaFactura = Now
                                    'Fecha de envio
                                    .InvoiceDate = Now
                                    'Condiciones de pago
                                    .CondicionesPago = ""
                                    'Folio-Serie
                                    .FolioSerie = serie
                                    'Forma de pago
                                    .FormaPago = comprobante.formaDePago
                                    'Emisor
                                    .RfcEmisor = comprobante.Emisor.rfc
                                    'modificable
                                    .esEditable = True
                                    'Metodo de pago
                                    .MetodoPago = comprobante.metodoDePago
                                    'Moneda
                                    .Moneda = comprobante.Moneda
                                    'Paridad
                                    If comprobante.TipoCambio IsNot Nothing Then
                                        ' Without TipoCambio, Paridad keeps the reused record's
                                        ' value, or the new object's initial value.
                                        .Paridad = comprobante.TipoCambio
                                    End If
                                    'Numero de control
                                    .NumeroControl = folio
                                    'Numero de cuenta
                                    .NumCtaPago = comprobante.NumCtaPago
                                    'Impuestos
                                    .Impuestos.Clear()
                                    ' Only the first Traslado sets TasaIva and TotalIva and
                                    ' becomes the single Impuestos entry; TotalIva goes through
                                    ' Val, so "160.00" gives 160.
                                    If comprobante.Impuestos IsNot Nothing AndAlso comprobante.Impuestos.Traslados IsNot Nothing AndAlso comprobante.Impuestos.Traslados.Count > 0 Then
                                        Dim impuesto As cfdv3_2.ComprobanteImpuestosTraslado = comprobante.Impuestos.Traslados(0)
                                        If impuesto IsNot Nothing Then
                                            Dim iREtenido As New CLS_ImpuestoInfo
                                            .TasaIva = impuesto.tasa
                                            .TotalIva = Val(impuesto.importe)
                                            iREtenido.Importe = impuesto.importe
                                            iREtenido.Tasa = impuesto.tasa
                                            .Impuestos.Add(iREtenido)
                                        End If
                                    End If
                                    'Retenciones
                                    .IvaRetenido = 0
                                    ' IvaRetenido was reset to 0 above, so it holds either 0 or
                                    ' the Val of the first Retencion's importe, for example
                                    ' "32.00" giving 32.
                                    If comprobante.Impuestos IsNot Nothing AndAlso comprobante.Impuestos.Retenciones IsNot Nothing AndAlso comprobante.Impuestos.Retenciones.Count > 0 Then
                                        Dim retencion As cfdv3_2.ComprobanteImpuestosRetencion = comprobante.Impuestos.Retenciones(0)
                                        If retencion IsNot Nothing Then
                                            .IvaRetenido = Val(retencion.importe)
                                        End If
                                    End If
                                    'Subtotal
                                    .Subtotal = Val(comprobante.subTotal)
                                    'Descuento
                                    .DescuentoImporte = Val(comprobante.descuento)
                                    'Total
                                    .TotalImporte = comprobante.total
                                    'Es editable
                                    .esEditable = False
                                    'Tipo de comprobante 
                                    Dim oTipoComprobante As New CLS_TipoComprobanteBAL
                                    ' The mapping matches CLS_XmlCfdV22: egreso takes catalog id 2
                                    ' and "CR", traslado takes id 3 and "F", and ingreso and any
                                    ' other type take id 1 and "F". Descripcion is overwritten on
                                    ' the object GetTipoComprobante returns.
                                    Select Case comprobante.tipoDeComprobante

                                        Case cfdv3_2.ComprobanteTipoDeComprobante.ingreso
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(1)
                                            .TipoComprobante.Descripcion = "F"
                                        Case cfdv3_2.ComprobanteTipoDeComprobante.egreso
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(2)
                                            .TipoComprobante.Descripcion = "CR"
                                        Case cfdv3_2.ComprobanteTipoDeComprobante.traslado
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(3)
                                            .TipoComprobante.Descripcion = "F"
                                        Case Else
                                            .TipoComprobante = oTipoComprobante.GetTipoComprobante(1)
                                            .TipoComprobante.Descripcion = "F"
                                    End Select

                                    'Sucursal
                                    Dim oSucursalBAL As New CLS_SucursalBAL
                                    ' The branch is always id 1, regardless of the document, and
                                    ' ExpedidoEn later points to the same object.
                                    .Sucursal = oSucursalBAL.GetSucursal(1)

                                    'Serie
                                    Dim oSerieBAL As New CLS_SerieBAL
                                    ' GetSeriesBySerie is called with FolioSerie, which holds
                                    ' serie as read.
                                    .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)

                                    'Receptor
                                    .Receptor.Rfc = comprobante.Receptor.rfc
                                    .Receptor.RazonSocial = comprobante.Receptor.nombre
                                    ' Without a Domicilio the address fields keep their earlier
                                    ' values; with one, each assigned field is overwritten, even
                                    ' with Nothing.
                                    If comprobante.Receptor.Domicilio IsNot Nothing Then
                                    .Receptor.DomicilioFical.Calle = comprobante.Receptor.Domicilio.calle
                                    ' Leading zeros are kept, so "01234" is stored as "01234".
                                    .Receptor.DomicilioFical.CodigoPostal = CStr(comprobante.Receptor.Domicilio.codigoPostal)
                                    .Receptor.DomicilioFical.Colonia = comprobante.Receptor.Domicilio.colonia
                                    .Receptor.DomicilioFical.Estado = comprobante.Receptor.Domicilio.estado
                                    .Receptor.DomicilioFical.Localidad = comprobante.Receptor.Domicilio.localidad
                                    .Receptor.DomicilioFical.Municipio = comprobante.Receptor.Domicilio.municipio
                                    .Receptor.DomicilioFical.noExterior = comprobante.Receptor.Domicilio.noExterior
                                    .Receptor.DomicilioFical.Pais = comprobante.Receptor.Domicilio.pais
                                    End If

                                    'Expedido en
                                    .ExpedidoEn = .Sucursal

                                    'el nombre del archivo txt (para que lo cree)
                                    .FacturakFileNameTXT = fInfo.Name

                                    'Carga Detalle
                                    .Detalle.Clear()
                                    ' Detalle is cleared first, so the record ends with exactly
                                    ' one detail line per Concepto, in document order.
                                    For i1 As Int32 = 0 To comprobante.Conceptos.Count - 1
                                        Dim concepto As cfdv3_2.ComprobanteConcepto = comprobante.Conceptos(i1)
                                        Dim detalleNewTupla As New CLS_OperacionDetalleInfo
                                        detalleNewTupla.Cantidad = concepto.cantidad
                                        ' A unit that is blank after trimming, such as "   ", is
                                        ' stored as "No Aplica"; other units are stored untrimmed.
                                        detalleNewTupla.Unidades = IIf(concepto.unidad.Trim = "", "No Aplica", concepto.unidad)
                                        detalleNewTupla.Descripcion = concepto.descripcion
                                        detalleNewTupla.Importe = concepto.importe
                                        detalleNewTupla.ValorUnitario = concepto.valorUnitario
                                        .Detalle.Add(detalleNewTupla)
                                    Next

                                    ' The month folder is the mod_path_ result of the input
                                    ' directory plus "_yyyyMM" taken from Now at the moment this
                                    ' file is processed.
                                    Dim monthDirectory As String = String.Format("{0}{1}", _
                                                           Funciones.mod_path_(gSystemConfig.InputDirectory), _
                                                           Format(Now, "_yyyyMM"))
                                    ' For series "B" the target is the month folder followed by
                                    ' \B\, so each series gets its own subfolder per month.
                                    Dim serieDirectory As String = String.Format("{0}\{1}", monthDirectory, serie + "\")
                                    ' The path is resolved before anything is written, so a series
                                    ' that climbs out of the month folder through ".." throws here
                                    ' and the file goes to the per-file handler.
                                    If Not IsInsideDirectory(monthDirectory, serieDirectory) Then
                                        Throw New Exception("La serie del comprobante no es válida para el directorio de destino.")
                                    End If
                                    ' baseDirectory lives across loop iterations, so the error
                                    ' handler for a file that fails earlier gets the previous
                                    ' file's folder, or the initial value on the first file.
                                    baseDirectory = serieDirectory

                                    ' CreateDirectory also creates the missing month level on the
                                    ' first file of a month.
                                    If Not IO.Directory.Exists(baseDirectory) Then
                                        IO.Directory.CreateDirectory(baseDirectory)
                                    End If

                                    ' Insert runs before the move, so an Insert failure leaves the
                                    ' file in the input folder for the error handler.
                                    Insert(newTupla)

                                    'si el archivo de destino existe, eliminarlo 
                                    Dim fileMove As String = IO.Path.Combine(baseDirectory, fInfo.Name)

                                    ' File.Move will not overwrite, so an earlier file with the
                                    ' same name in this series folder is deleted first.
                                    If IO.File.Exists(fileMove) Then
                                        IO.File.Delete(fileMove)
                                    End If


                                    ' After the move the input folder no longer holds the file,
                                    ' which keeps the next run from importing it again.
                                    IO.File.Move(sFile, String.Format("{0}{1}", Funciones.mod_path_(baseDirectory), fInfo.Name))

                                End With
                            End If
                        Catch ex As Exception
                            ' The error text includes the file path and the exception message. The
                            ' file and baseDirectory go to the CoreException move helper, a
                            ' shorter text goes to the mail helper, and SetNewMensaje records the
                            ' full text; the loop then goes on with the next file.
                            Dim xmlexError As String = "ErrorImportacion:" & sFile & ":" & ex.Message
                            ex = New CoreException(ex.Message, xmlexError)
                            CoreException.CoreException_MoverArchivosImportacion_AError(sFile, baseDirectory)
                            CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & sFile, "")
                            SetNewMensaje(xmlexError)
                        End Try
                    Next
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_XmlCfdV32.ImportDocuments: {0}", ex.Message)
                ' Before rethrowing, the prefixed message is also written to standard output.
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' True when the full path of candidate starts with the full path of basePath plus one
        ''' separator, ignoring case. For example, base "D:\in\_x" accepts "D:\in\_x\B\" and rejects
        ''' "D:\in\_x2\B\" and "D:\in\_x\..\z\".
        ''' </summary>
        Private Shared Function IsInsideDirectory(ByVal basePath As String, ByVal candidate As String) As Boolean
            Dim root As String = IO.Path.GetFullPath(basePath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim full As String = IO.Path.GetFullPath(candidate)
            Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        End Function
#End Region
    End Class

    Partial Public Class CLS_XMLPelriViaDAO
        Inherits CLS_GenericSQLInterfaseDAO
#Region "Book"
        Public Const BookName As String = ""
#End Region
#Region "Constructors"
        ''' <summary>
        ''' These constructors defer to CLS_GenericSQLInterfaseDAO, either with no arguments or with
        ''' the given connection string.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
#End Region
#Region "Methods"

        ''' <summary>
        ''' Imports XMLPelriVia documents with the same per-file flow as the other two classes, with
        ''' these differences. Emisor, Receptor, Domicilio, Impuestos and CamposExtras are read from
        ''' their first element. Paridad is always 1, and the document type comes from the series
        ''' rather than from a type field. Impuestos is not cleared, so a reused record gets the new
        ''' tax entry added to those it already had. esEditable stays True.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                '------------------------------------------------------------
                ' Se genera la tupla en la TABLA DE VENTAS
                '------------------------------------------------------------

                If gSystemConfig Is Nothing Then
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

                If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
                Dim baseDirectory As String = ""
                ' The "*.xml" pattern limits the listing to XML files; with a three-letter
                ' extension pattern GetFiles also matches longer extensions that start with "xml".
                Dim files() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.xml")
                If files IsNot Nothing AndAlso files.Length > 0 Then
                    For Each sFile As String In files

                        Dim fInfo As New IO.FileInfo(sFile)
                        Dim path As String = sFile
                        Dim comprobante As XMLPelriVia.Comprobante = Nothing
                        Dim xmlErrorString As String = ""
                        ' Inside the per-file Try, so a failure here goes to the per-file handler
                        ' and the loop goes on.
                        Try
                            Dim xmlString As String = CLS_Xml.GetXMLString(path, xmlErrorString)
                            comprobante = XMLPelriVia.Comprobante.Deserialize(xmlString)
                            ' A Nothing result leaves the file untouched in the input folder, with
                            ' no record and no message.
                            If comprobante IsNot Nothing Then
                                Dim folio As String = comprobante.folio 'este es el numerico (decremental)'
                                Dim serie As String = comprobante.serie 'esta es la que se puede usar para el filenamePDF

                                'verificar que no exista la tupla
                                Dim newTupla As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(folio, serie)
                                If newTupla Is Nothing Then
                                    newTupla = New CLS_InterfaseGenericOperationInfo
                                End If

                                With newTupla
                                    'Fecha de la ultima modificacion
                                    .FechaFactura = Now
                                    'Fecha de envio
                                    .InvoiceDate = Now
                                    'Condiciones de pago
                                    .CondicionesPago = ""
                                    'Folio-Serie
                                    .FolioSerie = serie
                                    'Forma de pago
                                    .FormaPago = comprobante.formaDePago
                                    'Emisor
                                    .RfcEmisor = comprobante.Emisor(0).rfc
                                    'modificable
                                    .esEditable = True
                                    'Metodo de pago
                                    .MetodoPago = comprobante.metodoDePago
                                    'Moneda
                                    Dim monedaType As XMLPelriVia.ComprobanteCamposExtras = comprobante.CamposExtras(0)
                                    ' With no CamposExtras entry, the currency is "MXN".
                                    If monedaType Is Nothing Then
                                        .Moneda = "MXN"
                                    Else
                                        ' tipoMoneda is trimmed and upper-cased before the test,
                                        ' so "mn " gives "MXN"; every other value, including
                                        ' "USD", gives "USD".
                                        .Moneda = IIf(monedaType.tipoMoneda.Trim.ToUpper() = "MN", "MXN", "USD")
                                    End If

                                    'Numero de control
                                    .NumeroControl = folio
                                    'Paridad
                                    .Paridad = 1
                                    'Impuestos
                                    If comprobante.Impuestos(0).Traslados.Count > 0 Then
                                        ' Only the first Traslado of the first Impuestos block is
                                        ' used: its tasa goes to TasaIva, and Val of its importe
                                        ' to TotalIva, so "160.00" gives 160.
                                        Dim impuesto As XMLPelriVia.ComprobanteImpuestosTrasladosTraslado = comprobante.Impuestos(0).Traslados(0)
                                        If impuesto IsNot Nothing Then
                                            Dim iREtenido As New CLS_ImpuestoInfo
                                            .TasaIva = impuesto.tasa
                                            .TotalIva = Val(impuesto.importe)
                                            iREtenido.Importe = impuesto.importe
                                            iREtenido.Tasa = impuesto.tasa
                                            .Impuestos.Add(iREtenido)
                                        End If
                                    End If
                                    'Retenciones
                                    .IvaRetenido = 0
                                    ' IvaRetenido was reset to 0 just above, so only the first
                                    ' Retencion's importe is counted, through Val: "32.00" gives
                                    ' 32.
                                    If comprobante.Impuestos(0).Retenciones.Count > 0 Then
                                        Dim retencion As XMLPelriVia.ComprobanteImpuestosRetencionesRetencion = comprobante.Impuestos(0).Retenciones(0)
                                        If retencion IsNot Nothing Then
                                            .IvaRetenido = Val(retencion.importe)
                                        End If
                                    End If
                                    'Subtotal
                                    .Subtotal = Val(comprobante.subTotal)
                                    'Total
                                    .TotalImporte = comprobante.Total
                                    'Tipo de comprobante 
                                    Dim oTipoComprobante As New CLS_TipoComprobanteBAL
                                    ' The series alone decides the type: "A" in any case gets
                                    ' clave "F", and every other series gets "CR". For example,
                                    ' "a" upper-cases to "A" and gives "F", while "B" gives "CR".
                                    If UCase(serie) = "A" Then
                                        .TipoComprobante = oTipoComprobante.GetTipoComprobanteByClave("F")
                                        .TipoComprobante.Descripcion = "F"
                                    Else
                                        .TipoComprobante = oTipoComprobante.GetTipoComprobanteByClave("CR")
                                        .TipoComprobante.Descripcion = "CR"
                                    End If


                                    'Sucursal
                                    Dim oSucursalBAL As New CLS_SucursalBAL
                                    ' The branch is always id 1, and the same object is reused for
                                    ' ExpedidoEn below.
                                    .Sucursal = oSucursalBAL.GetSucursal(1)

                                    'Serie
                                    Dim oSerieBAL As New CLS_SerieBAL
                                    ' The series catalog is searched with FolioSerie, the series
                                    ' as read from the XML.
                                    .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)

                                    'Receptor
                                    .Receptor.Rfc = comprobante.Receptor(0).rfc
                                    .Receptor.RazonSocial = comprobante.Receptor(0).nombre
                                    ' The address always comes from the first Domicilio of the
                                    ' first Receptor. Localidad is always stored empty and
                                    ' noExterior as "0", while noInterior is not assigned.
                                    .Receptor.DomicilioFical.Calle = comprobante.Receptor(0).Domicilio(0).calle
                                    ' CodigoPostal is assigned without CStr, unlike the other two
                                    ' classes.
                                    .Receptor.DomicilioFical.CodigoPostal = comprobante.Receptor(0).Domicilio(0).codigoPostal
                                    .Receptor.DomicilioFical.Colonia = comprobante.Receptor(0).Domicilio(0).colonia
                                    .Receptor.DomicilioFical.Estado = comprobante.Receptor(0).Domicilio(0).estado
                                    .Receptor.DomicilioFical.Localidad = ""
                                    .Receptor.DomicilioFical.Municipio = comprobante.Receptor(0).Domicilio(0).municipio
                                    .Receptor.DomicilioFical.noExterior = "0"
                                    .Receptor.DomicilioFical.Pais = comprobante.Receptor(0).Domicilio(0).pais


                                    'Expedido en
                                    .ExpedidoEn = .Sucursal

                                    'el nombre del archivo txt (para que lo cree)
                                    .FacturakFileNameTXT = fInfo.Name

                                    'Carga Detalle
                                    .Detalle.Clear()
                                    ' Detalle is cleared just above, so the record gets exactly
                                    ' one line per Concepto, in order.
                                    For i1 As Int32 = 0 To comprobante.Conceptos.Count - 1
                                        Dim concepto As XMLPelriVia.ComprobanteConceptosConcepto = comprobante.Conceptos(i1)
                                        Dim detalleNewTupla As New CLS_OperacionDetalleInfo
                                        detalleNewTupla.Cantidad = concepto.cantidad
                                        ' A unit that is Nothing or blank after trimming is stored
                                        ' as "N/A", so "  " also gives "N/A".
                                        If concepto.unidad Is Nothing Then
                                            detalleNewTupla.Unidades = "N/A"
                                        Else
                                            detalleNewTupla.Unidades = IIf(concepto.unidad.Trim = "", "N/A", concepto.unidad)
                                        End If
                                        detalleNewTupla.Descripcion = concepto.descripcion
                                        detalleNewTupla.Importe = concepto.importe
                                        detalleNewTupla.ValorUnitario = concepto.valorUnitario
                                        .Detalle.Add(detalleNewTupla)
                                    Next

                                    ' The month folder is the mod_path_ form of the input
                                    ' directory plus "_yyyyMM" from Now, read again for each file.
                                    Dim monthDirectory As String = String.Format("{0}{1}", _
                                                          Funciones.mod_path_(gSystemConfig.InputDirectory), _
                                                          Format(Now, "_yyyyMM"))
                                    Dim serieDirectory As String = String.Format("{0}\{1}", monthDirectory, serie + "\")
                                    ' A series that resolves outside the month folder, such as one
                                    ' starting with "..\", throws here, so the file goes to the
                                    ' per-file handler before any record is written.
                                    If Not IsInsideDirectory(monthDirectory, serieDirectory) Then
                                        Throw New Exception("La serie del comprobante no es válida para el directorio de destino.")
                                    End If
                                    ' Set only after the check passes. Because baseDirectory
                                    ' outlives each iteration, a file that fails earlier hands the
                                    ' error helper the previous file's folder.
                                    baseDirectory = serieDirectory

                                    ' CreateDirectory builds both the month level and the series
                                    ' level when they are missing.
                                    If Not IO.Directory.Exists(baseDirectory) Then
                                        IO.Directory.CreateDirectory(baseDirectory)
                                    End If

                                    ' Insert runs before the move, so an Insert failure leaves the
                                    ' file in the input folder for the error handler.
                                    Insert(newTupla)

                                    'si el archivo de destino existe, eliminarlo 
                                    Dim fileMove As String = IO.Path.Combine(baseDirectory, fInfo.Name)

                                    ' File.Move fails on an existing destination, so a same-named
                                    ' file already in this series folder is deleted and replaced.
                                    If IO.File.Exists(fileMove) Then
                                        IO.File.Delete(fileMove)
                                    End If


                                    ' The source file leaves the input folder here, which keeps
                                    ' the next run from taking it again.
                                    IO.File.Move(sFile, String.Format("{0}{1}", Funciones.mod_path_(baseDirectory), fInfo.Name))

                                End With
                            End If
                        Catch ex As Exception
                            ' The error text holds the file path and the exception message. The
                            ' file and baseDirectory go to the CoreException move helper, a
                            ' shorter text goes to the mail helper, and SetNewMensaje records the
                            ' full text; the remaining files are still processed.
                            Dim xmlexError As String = "ErrorImportacion:" & sFile & ":" & ex.Message
                            ex = New CoreException(ex.Message, xmlexError)
                            CoreException.CoreException_MoverArchivosImportacion_AError(sFile, baseDirectory)
                            CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & sFile, "")
                            SetNewMensaje(xmlexError)
                        End Try
                    Next
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_XMLPelriViaDAO.ImportDocuments: {0}", ex.Message)
                ' The prefixed message is written to standard output and then rethrown as a new
                ' Exception that carries only that text.
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Resolves both paths and checks that the candidate starts with the base plus exactly one
        ''' trailing separator, ignoring case, so that a sibling folder whose name only begins the
        ''' same way does not match.
        ''' </summary>
        Private Shared Function IsInsideDirectory(ByVal basePath As String, ByVal candidate As String) As Boolean
            Dim root As String = IO.Path.GetFullPath(basePath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim full As String = IO.Path.GetFullPath(candidate)
            Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        End Function
#End Region
    End Class
End Namespace
