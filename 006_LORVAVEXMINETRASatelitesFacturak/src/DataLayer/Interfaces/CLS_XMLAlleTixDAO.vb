' Imports sales documents from XML files in the configured input directory into the interface's
' generic operation records. Each import method lists the directory and loads every .xml file into
' a DataSet. It reads one configuration row from the header table of the AlleTixCfg book and fills
' an existing or new CLS_InterfaseGenericOperationInfo matched by folio and series. It then moves
' the file into a folder per month and series and calls the inherited Insert. ImportDocumentsEx
' also classifies lines with ExcluirDeCfdEx, takes the payment method from receipt rows, totals
' the kept lines and regroups descriptions. An error on one file is handled inside the loop so
' later files still run, while missing configuration aborts the whole run.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports System.Text
Imports System.IO

Namespace DataLayer.Interfaces
''' <summary>
''' Interfaz para importar documentos de ventas hacia Minetra haciendo 
''' uso de archivos con formato XML.
''' </summary>
''' <remarks></remarks>
    Public Class CLS_XMLAlleTixDAO : Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Book name given to CLS_MAESTRA.GetHeaderTableName to find the table that holds this
        ''' interface's configuration rows; both import methods and GetDocumentId resolve the table
        ''' through it in the same way.
        ''' </summary>
        Public Const BookName As String = "AlleTixCfg"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The connection string kept by the base class is what CLS_MAESTRA and GetDocumentId use,
        ''' while the configuration row in the import methods is read through
        ''' CONFIG.SystemConnectionString instead.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Import variant whose detail lines come from "Cuerpo" elements and whose subtotal, IVA,
        ''' total and ISH amounts are copied from the file rather than recomputed from the lines.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                ' gSystemConfig and its InputDirectory are preconditions; when either is missing
                ' the exception below is caught by the outer handler and rethrown with the method
                ' name prefixed.
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' Declared outside the file loop, so it keeps the destination of the last
                        ' file that reached the move step and is what the per-file error handler
                        ' receives for later files.
                        Dim DestinoFull As String = ""
                        ' GetFiles is not recursive, so the dated archive subfolders created below
                        ' under the input path are not scanned again; files with other extensions
                        ' are skipped by the check that follows.
                        Dim ArchivosInput As String() = Directory.GetFiles(gSystemConfig.InputDirectory)
                        If ArchivosInput IsNot Nothing AndAlso ArchivosInput.Length > 0 Then
                            For Each ArchivoFull In ArchivosInput
                                Dim finfo As New FileInfo(ArchivoFull)
                                Try
                                    ' Case-insensitive comparison, so ".XML" and ".Xml" are
                                    ' imported too.
                                    If String.Compare(finfo.Extension, ".xml", True) = 0 Then
                                        Dim xmlCapture As New DataSet
                                        ' ReadXml infers one table per repeated element name, so
                                        ' each table lookup below returns Nothing when that
                                        ' element is absent from the file.
                                        xmlCapture.ReadXml(ArchivoFull)
                                        If xmlCapture IsNot Nothing AndAlso xmlCapture.Tables.Count > 0 Then
                                            ' Receptor, Domicilio, Encabezado and Cuerpo are read
                                            ' without a Nothing check, so a file lacking any of
                                            ' them raises an exception that the per-file handler
                                            ' reports; only Impuesto is treated as optional.
                                            Dim SqlTable_Receptor As DataTable = xmlCapture.Tables("Receptor")
                                            Dim SqlTable_Domicilio As DataTable = xmlCapture.Tables("Domicilio")
                                            Dim SqlTable_Header As DataTable = xmlCapture.Tables("Encabezado")
                                            Dim SqlTable_Detalle As DataTable = xmlCapture.Tables("Cuerpo")
                                            Dim SqlTable_Impuesto As DataTable = xmlCapture.Tables("Impuesto")
                                            ' The header table name is resolved again for every
                                            ' file; an empty result throws inside the per-file
                                            ' Try, so it is reported against that file and the
                                            ' loop goes on.
                                            Dim strTable As String = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookName)
                                            If Not String.IsNullOrEmpty(strTable) Then
                                                ' Takes the first configuration row with num_doc >
                                                ' 0; the table name is placed into the SQL text
                                                ' through String.Format.
                                                Dim dtConfig As DataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where num_doc > 0;", strTable), CONFIG.SystemConnectionString)
                                                ' With no configuration row the file is neither
                                                ' imported, moved nor reported and stays in the
                                                ' input directory for the next run.
                                                If dtConfig IsNot Nothing AndAlso dtConfig.Rows.Count > 0 Then
                                                    ' The first Encabezado row's FolioReferencia plus
                                                    ' the configured series look up an existing
                                                    ' operation, so re-importing the same folio updates
                                                    ' that record instead of starting from an empty one.
                                                    Dim NumeroControl As String = SqlTable_Header.Rows(0)("FolioReferencia").ToString.Trim()
                                                    Dim strSerie As String = dtConfig.Rows(0)("Serie").ToString.Trim()
                                                    Dim SqlOperationInfo As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(NumeroControl, strSerie)
                                                    If SqlOperationInfo Is Nothing Then
                                                        SqlOperationInfo = New CLS_InterfaseGenericOperationInfo
                                                    End If
                                                    With SqlOperationInfo
                                                        ' Both dates take the moment of import, not any date
                                                        ' carried in the file.
                                                        .FechaFactura = Now
                                                        .InvoiceDate = Now
                                                        .CondicionesPago = dtConfig.Rows(0)("CondicionesPago").ToString.Trim()
                                                        .FolioSerie = strSerie
                                                        .FormaPago = dtConfig.Rows(0)("FormaPago").ToString.Trim()
                                                        ' ISH amount and rate come from the first Impuesto
                                                        ' row when that element exists; otherwise the amount
                                                        ' comes from the header's TotaldeTrasladosImpLoc and
                                                        ' the rate from the configuration row.
                                                        If SqlTable_Impuesto IsNot Nothing Then
                                                            .ISHImporte = CDec(SqlTable_Impuesto.Rows(0)("Importe"))
                                                        Else
                                                            .ISHImporte = SqlTable_Header.Rows(0)("TotaldeTrasladosImpLoc")
                                                        End If
                                                        If SqlTable_Impuesto IsNot Nothing Then
                                                            .ISHPorciento = CDec(SqlTable_Impuesto.Rows(0)("TasadeTraslado"))
                                                        Else
                                                            .ISHPorciento = dtConfig.Rows(0)("ISHPorciento")
                                                        End If
                                                        .MetodoPago = dtConfig.Rows(0)("MetodoPago")
                                                        ' Any currency other than MXN after trimming and
                                                        ' upper-casing becomes USD: " mxn " gives "MXN",
                                                        ' "EUR" or an empty value gives "USD".
                                                        .Moneda = IIf(SqlTable_Header.Rows(0)("Moneda").ToString.Trim.ToUpper() = "MXN", "MXN", "USD")
                                                        .NumeroControl = NumeroControl
                                                        .Observaciones1 = SqlTable_Header.Rows(0)("TextoLibre1").ToString.Trim()
                                                        .Observaciones2 = SqlTable_Header.Rows(0)("TextoLibre2").ToString.Trim()
                                                        .Observaciones3 = SqlTable_Header.Rows(0)("TextoLibre3").ToString.Trim()
                                                        .Observaciones4 = SqlTable_Header.Rows(0)("NombreCompleto").ToString.Trim()
                                                        ' Val reads only the leading numeric characters, so
                                                        ' an empty value gives 0 rather than an error.
                                                        .ExtraNumerico1 = CDec(Val(SqlTable_Header.Rows(0)("SubTotalExentoIVA")))
                                                        If Not IsDBNull(dtConfig.Rows(0)("Paridad")) Then
                                                            .Paridad = dtConfig.Rows(0)("Paridad")
                                                        End If
                                                        ' Thousands separators are removed before Val:
                                                        ' "1,250.00" becomes "1250.00" and then 1250.
                                                        .Subtotal = CDec(Val(SqlTable_Header.Rows(0)("SubTotal").ToString.Replace(",", "")))
                                                        .TasaIva = SqlTable_Header.Rows(0)("IVAPCT")
                                                        .TotalImporte = SqlTable_Header.Rows(0)("Total")
                                                        .TotalIva = SqlTable_Header.Rows(0)("Iva")
                                                        ' The exempt subtotal is taken out of the file
                                                        ' total: Total 1160 with SubTotalExentoIVA 100
                                                        ' leaves TotalImporte 1060.
                                                        .TotalImporte -= .ExtraNumerico1
                                                        .esEditable = dtConfig.Rows(0)("EsEditable")
                                                        Dim tcbal As New CLS_TipoComprobanteBAL
                                                        ' Descripcion is overwritten right after the lookup,
                                                        ' so a lookup that returns Nothing raises an
                                                        ' exception handled by the per-file catch.
                                                        .TipoComprobante = tcbal.GetTipoComprobanteByClave("F")
                                                        .TipoComprobante.Descripcion = "F"
                                                        Dim sbal As New CLS_SucursalBAL
                                                        ' Branch comes from the configuration row's
                                                        ' SucursalId and is reused below as the ExpedidoEn
                                                        ' location.
                                                        .Sucursal = sbal.GetSucursal(dtConfig.Rows(0)("SucursalId"))
                                                        Dim sebal As New CLS_SerieBAL
                                                        .Serie = sebal.GetSeriesBySerie(.FolioSerie)
                                                        ' Receptor and its DomicilioFical are used directly,
                                                        ' so the operation info must already hold those
                                                        ' objects, whether loaded or newly constructed.
                                                        .Receptor.Rfc = SqlTable_Receptor.Rows(0)("RFC")
                                                        .Receptor.RazonSocial = SqlTable_Receptor.Rows(0)("nombre")
                                                        .Receptor.DomicilioFical.Calle = SqlTable_Domicilio.Rows(0)("calle").ToString.Trim
                                                        .Receptor.DomicilioFical.CodigoPostal = SqlTable_Domicilio.Rows(0)("codigoPostal").ToString.Trim
                                                        .Receptor.DomicilioFical.Colonia = SqlTable_Domicilio.Rows(0)("colonia").ToString.Trim
                                                        .Receptor.DomicilioFical.Estado = SqlTable_Domicilio.Rows(0)("estado").ToString.Trim
                                                        .Receptor.DomicilioFical.Localidad = SqlTable_Domicilio.Rows(0)("localidad").ToString.Trim
                                                        .Receptor.DomicilioFical.Municipio = SqlTable_Domicilio.Rows(0)("municipio").ToString.Trim
                                                        .Receptor.DomicilioFical.noExterior = SqlTable_Domicilio.Rows(0)("noExterior").ToString.Trim
                                                        .Receptor.DomicilioFical.Pais = SqlTable_Domicilio.Rows(0)("pais").ToString.Trim
                                                        ' Taxes and lines are cleared before being rebuilt
                                                        ' from the file, so an operation loaded for the same
                                                        ' folio ends with only this file's values instead of
                                                        ' accumulating them.
                                                        .Impuestos.Clear()
                                                        Dim Impuesto As New CLS_ImpuestoInfo
                                                        ' A single IVA entry is built from the header's Iva
                                                        ' amount and IVAPCT rate.
                                                        Impuesto.Importe = CDec(SqlTable_Header.Rows(0)("Iva"))
                                                        Impuesto.Tasa = CDec(SqlTable_Header.Rows(0)("IVAPCT"))
                                                        .Impuestos.Add(Impuesto)
                                                        .ExpedidoEn = .Sucursal
                                                        .FacturakFileNameTXT = finfo.Name
                                                        .Detalle.Clear()
                                                        ' Each Cuerpo row becomes one detail line; the unit
                                                        ' of measure comes from configuration because the
                                                        ' file does not supply one.
                                                        For Each drow As DataRow In SqlTable_Detalle.Rows
                                                            Dim DetalleInfo As New CLS_OperacionDetalleInfo
                                                            DetalleInfo.Cantidad = CDec(drow("Cantidad"))
                                                            DetalleInfo.Unidades = dtConfig.Rows(0)("UnidadMedida")
                                                            DetalleInfo.Descripcion = drow("Concepto")
                                                            DetalleInfo.Importe = drow("Importe")
                                                            DetalleInfo.ValorUnitario = drow("PUnitario")
                                                            .Detalle.Add(DetalleInfo)
                                                        Next

                                                        ' Destination is the input path as returned by
                                                        ' mod_path_, then "_" with the year and month of the
                                                        ' run, then a folder named after the series, so
                                                        ' archives split by month and series.
                                                        DestinoFull = String.Format("{0}{1}\{2}",
                                                                                    mod_path_(gSystemConfig.InputDirectory),
                                                                                    Format(Now, "_yyyyMM"),
                                                                                    strSerie + "\")
                                                        ' CreateDirectory builds any missing parent folders
                                                        ' as well, so the first file of a new month creates
                                                        ' both levels.
                                                        If Not Directory.Exists(DestinoFull) Then
                                                            Directory.CreateDirectory(DestinoFull)
                                                        End If
                                                        Dim newfilename As String = Path.Combine(DestinoFull, (finfo.Name))
                                                        ' An earlier copy with the same name is deleted
                                                        ' first, since File.Move fails when the destination
                                                        ' already exists.
                                                        If File.Exists(newfilename) Then
                                                            File.Delete(newfilename)
                                                        End If
                                                        ' The file leaves the input directory before Insert
                                                        ' runs, so an Insert failure is reported after the
                                                        ' move has already happened.
                                                        File.Move(ArchivoFull, String.Format("{0}{1}",
                                                                                               mod_path_(DestinoFull),
                                                                                               finfo.Name))
                                                        ' Persists the filled operation through the base
                                                        ' class; this is the last step for a successful
                                                        ' file.
                                                        Insert(SqlOperationInfo)
                                                    End With
                                                End If
                                            Else
                                                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Builds a message with the file name and error text, passes
                                    ' the file name and last destination to CoreException's
                                    ' move-to-error and error-mail helpers, and records the
                                    ' message with SetNewMensaje; the loop then continues with the
                                    ' next file.
                                    Dim ProcessName As String = "ErrorImportacion:" & finfo.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, ProcessName)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(finfo.Name, DestinoFull)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & finfo.Name, "")
                                    SetNewMensaje(ProcessName)
                                End Try
                            Next
                        End If
                    Else
                        ' Thrown inside the outer Try, so the caller sees it rewrapped with the
                        ' method name prefixed.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                ' Only the message is carried into the new exception; the original exception type
                ' and stack trace are not kept.
                Dim MessageError As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(MessageError)
                Throw New Exception(MessageError)
            End Try
        End Sub
        ''' <summary>
        ''' Variant for files with per-charge lines: the folio comes from Domicilio, lines come from
        ''' "ReciboTF" and are classified and regrouped, payments from "Recibo" set the payment
        ''' method, and the totals are rebuilt from the kept lines.
        ''' </summary>
        Public Sub ImportDocumentsEx()
            Dim DestinoFull As String = ""
            Dim ArchivosInput As String() = Nothing
            Dim NumeroControl As String = String.Empty
            Dim strSerie As String = String.Empty
            ' Recreated for every file below, because ReadXml into a DataSet that already holds
            ' data would mix the previous file's tables into the current one.
            Dim xmlCapture As New DataSet
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ArchivosInput = Directory.GetFiles(gSystemConfig.InputDirectory)
                        If ArchivosInput IsNot Nothing AndAlso ArchivosInput.Length > 0 Then
                            For Each ArchivoFull In ArchivosInput
                                Dim finfo As New FileInfo(ArchivoFull)
                                Try
                                    If String.Compare(finfo.Extension, ".xml", True) = 0 Then
                                        xmlCapture = New DataSet
                                        xmlCapture.ReadXml(ArchivoFull)
                                        If xmlCapture IsNot Nothing AndAlso xmlCapture.Tables.Count > 0 Then
                                            Dim SqlTable_Receptor As DataTable = xmlCapture.Tables("Receptor")
                                            Dim SqlTable_Domicilio As DataTable = xmlCapture.Tables("Domicilio")
                                            Dim SqlTable_Header As DataTable = xmlCapture.Tables("Encabezado")
                                            ' "Recibo" rows are payment receipts scanned for the
                                            ' payment method, while "ReciboTF" rows are the
                                            ' charges that become detail lines.
                                            Dim SqlTable_Detalle As DataTable = xmlCapture.Tables("Recibo")
                                            Dim SqlTable_ServicioTF As DataTable = xmlCapture.Tables("ReciboTF")
                                            Dim strTable As String = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookName)
                                            If Not String.IsNullOrEmpty(strTable) Then
                                                Dim dtConfig As DataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where num_doc > 0;", strTable), CONFIG.SystemConnectionString)
                                                If dtConfig IsNot Nothing AndAlso dtConfig.Rows.Count > 0 Then
                                                    ' Unlike ImportDocuments, the folio used to find an
                                                    ' existing operation is read from the Domicilio
                                                    ' element.
                                                    NumeroControl = SqlTable_Domicilio.Rows(0)("FolioReferencia").ToString.Trim()
                                                    strSerie = dtConfig.Rows(0)("Serie").ToString.Trim()
                                                    Dim SqlOperationInfo As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(NumeroControl, strSerie)
                                                    If SqlOperationInfo Is Nothing Then
                                                        SqlOperationInfo = New CLS_InterfaseGenericOperationInfo
                                                    End If
                                                    With SqlOperationInfo
                                                        .FechaFactura = Now
                                                        .InvoiceDate = Now
                                                        .CondicionesPago = dtConfig.Rows(0)("CondicionesPago").ToString.Trim()
                                                        .FolioSerie = strSerie
                                                        .FormaPago = dtConfig.Rows(0)("FormaPago").ToString.Trim()
                                                        ' The ISH rate is only overwritten when configured;
                                                        ' otherwise the value already held by the loaded or
                                                        ' new operation stays and feeds the ISH computed per
                                                        ' line.
                                                        If Not IsDBNull(dtConfig.Rows(0)("ISHPorciento")) Then
                                                            .ISHPorciento = dtConfig.Rows(0)("ISHPorciento")
                                                        End If
                                                        ' This configured method is cleared and replaced by
                                                        ' GetMetodoPagoFromFile further down.
                                                        .MetodoPago = dtConfig.Rows(0)("MetodoPago")
                                                        .Moneda = IIf(SqlTable_Header.Rows(0)("Moneda").ToString.Trim.ToUpper() = "MXN", "MXN", "USD")
                                                        .NumeroControl = NumeroControl
                                                        ' Room, check-in, check-out and guest values from
                                                        ' Domicilio are carried in the four observation
                                                        ' fields.
                                                        .Observaciones1 = SqlTable_Domicilio.Rows(0)("Cuarto").ToString.Trim()
                                                        .Observaciones2 = SqlTable_Domicilio.Rows(0)("CheckIn").ToString.Trim()
                                                        .Observaciones3 = SqlTable_Domicilio.Rows(0)("CheckOut").ToString.Trim()
                                                        .Observaciones4 = SqlTable_Domicilio.Rows(0)("Huesped").ToString.Trim()
                                                        If Not IsDBNull(dtConfig.Rows(0)("Paridad")) Then
                                                            .Paridad = dtConfig.Rows(0)("Paridad")
                                                        End If
                                                        ' Commas are stripped before Val and the result is
                                                        ' converted to Decimal: "1,500.50" becomes 1500.5.
                                                        .ExtraNumerico1 = Decimal.Parse(Val(SqlTable_Header.Rows(0)("Exento").ToString.Replace(",", "")))
                                                        ' Totals, ISH and ExtraNumerico2 start at zero
                                                        ' because ExcluirDeCfdEx adds ISH and tips into them
                                                        ' line by line and the final total is rebuilt from
                                                        ' the kept lines, so values from an already stored
                                                        ' operation must not carry over.
                                                        .Subtotal = 0.0
                                                        ' TasaIva has to be set before the line loop, since
                                                        ' ExcluirDeCfdEx divides out and applies IVA with
                                                        ' this rate.
                                                        .TasaIva = SqlTable_Header.Rows(0)("IVAPCT")
                                                        .TotalImporte = 0.0
                                                        .TotalIva = 0.0
                                                        .ISHImporte = 0.0
                                                        .ExtraNumerico2 = 0.0
                                                        .TotalImporte -= .ExtraNumerico1
                                                        Dim tcbal As New CLS_TipoComprobanteBAL
                                                        .TipoComprobante = tcbal.GetTipoComprobanteByClave("F")
                                                        .TipoComprobante.Descripcion = "F"
                                                        Dim sbal As New CLS_SucursalBAL
                                                        .Sucursal = sbal.GetSucursal(dtConfig.Rows(0)("SucursalId"))
                                                        Dim sebal As New CLS_SerieBAL
                                                        .Serie = sebal.GetSeriesBySerie(.FolioSerie)
                                                        .Receptor.Rfc = SqlTable_Receptor.Rows(0)("RFC")
                                                        ' An empty RFC is replaced by the fixed value also
                                                        ' tested later when deciding whether to clear the
                                                        ' email.
                                                        .Receptor.Rfc = IIf(.Receptor.Rfc.Trim <> String.Empty, .Receptor.Rfc, "XAXX010101000")
                                                        .Receptor.RazonSocial = SqlTable_Receptor.Rows(0)("nombre")
                                                        ' An empty customer name becomes "Publico General".
                                                        .Receptor.RazonSocial = IIf(.Receptor.RazonSocial.Trim <> String.Empty, .Receptor.RazonSocial, "Publico General")
                                                        .Receptor.DomicilioFical.Calle = SqlTable_Domicilio.Rows(0)("calle").ToString.Trim
                                                        .Receptor.DomicilioFical.CodigoPostal = SqlTable_Domicilio.Rows(0)("codigoPostal").ToString.Trim
                                                        .Receptor.DomicilioFical.Colonia = SqlTable_Domicilio.Rows(0)("colonia").ToString.Trim
                                                        .Receptor.DomicilioFical.Estado = SqlTable_Domicilio.Rows(0)("estado").ToString.Trim
                                                        ' ProperCase changes "NUEVO LEON" to "Nuevo Leon".
                                                        .Receptor.DomicilioFical.Estado = StrConv(.Receptor.DomicilioFical.Estado, VbStrConv.ProperCase)
                                                        .Receptor.DomicilioFical.Localidad = SqlTable_Domicilio.Rows(0)("localidad").ToString.Trim()
                                                        .Receptor.DomicilioFical.Municipio = SqlTable_Domicilio.Rows(0)("ciudad").ToString.Trim()
                                                        ' The municipality field joins city and municipality
                                                        ' when the latter exists: ciudad "Centro" with
                                                        ' municipio "Norte" gives "Centro, Norte"; an empty
                                                        ' municipio leaves just "Centro".
                                                        .Receptor.DomicilioFical.Municipio += IIf(SqlTable_Domicilio.Rows(0)("municipio").ToString.Trim <> String.Empty, String.Format(", {0}", SqlTable_Domicilio.Rows(0)("municipio").ToString.Trim), "")
                                                        .Receptor.DomicilioFical.Pais = SqlTable_Domicilio.Rows(0)("pais").ToString.Trim
                                                        ' An empty country defaults to "Mexico".
                                                        .Receptor.DomicilioFical.Pais = IIf(.Receptor.DomicilioFical.Pais <> String.Empty, .Receptor.DomicilioFical.Pais, "Mexico")
                                                        .Receptor.Email = SqlTable_Domicilio.Rows(0)("MailHuesped").ToString.Trim()
                                                        ' As in ImportDocuments, one IVA entry is rebuilt
                                                        ' from the header values after clearing.
                                                        .Impuestos.Clear()
                                                        Dim Impuesto As New CLS_ImpuestoInfo
                                                        Impuesto.Importe = CDec(SqlTable_Header.Rows(0)("Iva"))
                                                        Impuesto.Tasa = CDec(SqlTable_Header.Rows(0)("IVAPCT"))
                                                        .Impuestos.Add(Impuesto)
                                                        .ExpedidoEn = .Sucursal
                                                        .FacturakFileNameTXT = finfo.Name
                                                        .Detalle.Clear()
                                                        ' Each ReciboTF row becomes a line: amounts have
                                                        ' commas stripped, Codigo fills both Identificacion
                                                        ' and Codigo, and Grupo goes to Observaciones6,
                                                        ' which drives both the classification and the later
                                                        ' description grouping.
                                                        For Each drow As DataRow In SqlTable_ServicioTF.Rows
                                                            Dim DetalleInfo As New CLS_OperacionDetalleInfo
                                                            DetalleInfo.Identificacion = drow("Codigo")
                                                            DetalleInfo.Cantidad = CDec(drow("Cantidad"))
                                                            DetalleInfo.Unidades = dtConfig.Rows(0)("UnidadMedida")
                                                            DetalleInfo.Descripcion = drow("Concepto")
                                                            DetalleInfo.Importe = Decimal.Parse(Val(drow("Importe").ToString.Replace(",", "")))
                                                            DetalleInfo.ValorUnitario = Decimal.Parse(Val(drow("PUnitario").ToString.Replace(",", "")))
                                                            DetalleInfo.Codigo = drow("Codigo")
                                                            DetalleInfo.Observaciones6 = drow("Grupo")
                                                            DetalleInfo.Observaciones7 = drow("SubGrupo")
                                                            ' Classification runs in file order and changes both
                                                            ' the line (net amount, IVA) and the operation
                                                            ' (ISHImporte, ExtraNumerico2); lines reported as
                                                            ' excluded, such as tips, are never added to
                                                            ' Detalle.
                                                            DetalleInfo.ExcluirDelCFD = ExcluirDeCfdEx(SqlOperationInfo, DetalleInfo)
                                                            If Not DetalleInfo.ExcluirDelCFD Then .Detalle.Add(DetalleInfo)
                                                        Next

                                                        ' Clears MetodoPago and NumCtaPago and then fills
                                                        ' them from the last receipt whose TrxCode starts
                                                        ' with "9".
                                                        GetMetodoPagoFromFile(SqlOperationInfo, SqlTable_Detalle)
                                                        ' An empty payment method or account becomes "NO
                                                        ' IDENTIFICADO"; that value is also what the email
                                                        ' rule below tests for.
                                                        .MetodoPago = IIf(.MetodoPago.Trim <> String.Empty,
                                                                          .MetodoPago.Trim,
                                                                          "NO IDENTIFICADO")
                                                        .NumCtaPago = IIf(.NumCtaPago.Trim <> String.Empty,
                                                                          .NumCtaPago.Trim,
                                                                          "NO IDENTIFICADO")
                                                        ' Subtotal and IVA are summed only over the lines
                                                        ' kept, after their amounts were adjusted by the
                                                        ' classification.
                                                        For Each DetalleInfo In .Detalle
                                                            .Subtotal += DetalleInfo.Importe
                                                            .TotalIva += DetalleInfo.IvaImporte
                                                        Next
                                                        ' Example: one kept line of 100 net with 16 IVA, ISH
                                                        ' 3 and no discount or withholdings gives 100 - 0 +
                                                        ' 16 + 3 - 0 - 0 = 119.
                                                        .TotalImporte = .Subtotal - .DescuentoImporte + .TotalIva + .ISHImporte - .IsrRetenido - .IvaRetenido
                                                        ' Runs after classification, because ExcluirDeCfdEx
                                                        ' checks the original descriptions for "tip" before
                                                        ' they are replaced by group labels.
                                                        SetAndGroupDescription(SqlOperationInfo)
                                                        ' The email is cleared for the generic RFC, for a
                                                        ' "city ledger" payment in any letter case, or when
                                                        ' the payment is unidentified and the total is zero.
                                                        If (.Receptor.Rfc.Trim = "XAXX010101000" Or
                                                            .MetodoPago.ToLower.Trim = "city ledger" Or
                                                            (.MetodoPago.Trim = "NO IDENTIFICADO" And .TotalImporte = 0)) Then
                                                            .Receptor.Email = String.Empty
                                                        End If
                                                        DestinoFull = String.Format("{0}{1}\{2}",
                                                                                    mod_path_(gSystemConfig.InputDirectory),
                                                                                    Format(Now, "_yyyyMM"),
                                                                                    strSerie + "\")
                                                        If Not Directory.Exists(DestinoFull) Then
                                                            Directory.CreateDirectory(DestinoFull)
                                                        End If
                                                        Dim newfilename As String = Path.Combine(DestinoFull, (finfo.Name))
                                                        If File.Exists(newfilename) Then
                                                            File.Delete(newfilename)
                                                        End If
                                                        File.Move(ArchivoFull, String.Format("{0}{1}",
                                                                                               mod_path_(DestinoFull),
                                                                                               finfo.Name))
                                                        Insert(SqlOperationInfo)
                                                    End With
                                                End If
                                            Else
                                                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    Dim ProcessName As String = "ErrorImportacion:" & finfo.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, ProcessName)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(finfo.Name, DestinoFull)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & finfo.Name, "")
                                    SetNewMensaje(ProcessName)
                                End Try
                            Next
                        End If
                    Else
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                Dim MessageError As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(MessageError)
                Throw New Exception(MessageError)
            End Try
        End Sub

        ''' <summary>
        ''' Returns num_doc from the first configuration row with num_doc &gt; 0, or 0 when there is
        ''' none, using this instance's connection string; the scalar result is converted to Integer
        ''' on return.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim strTable As String = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(strTable) Then
                    Dim sbSql As New System.Text.StringBuilder

                    ' The IF EXISTS guard makes an empty table return 0 instead of a null scalar.
                    sbSql.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", strTable))
                    sbSql.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", strTable))
                    sbSql.AppendLine("else")
                    sbSql.AppendLine("select 0;")

                    Return SqlHelper.ExecuteScalar(sbSql.ToString(), Me.ConnectionString)
                Else
                    ' Rewrapped by the catch below with the method name prefixed.
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim MessageError As String = String.Format("CLS_XMLAlleTixDAO.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(MessageError)
                Throw New Exception(MessageError)
            End Try
        End Function

        ''' <summary>
        ''' Classifies a line and returns True when it must be left out of the document; branches
        ''' are tested in order, so payment codes starting with "9", then TAX, VAT, "exento", tips,
        ''' rooms, precomputed amounts and finally the default net-from-gross case take precedence
        ''' in that sequence.
        ''' </summary>
        Private Function ExcluirDeCfd(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo, ByRef DetalleInfo As CLS_OperacionDetalleInfo) As Boolean
            Try
                ' Substring runs only after the trimmed value is known to be non-empty, so a blank
                ' code cannot fail here.
                If DetalleInfo.Observaciones.Trim <> String.Empty AndAlso
                    DetalleInfo.Observaciones.Trim.Substring(0, 1) = "9" Then
                    'Pago con Tarjeta de Credito u otra forma de pago
                    SqlOperationInfo.MetodoPago = DetalleInfo.Descripcion
                    ' Besides excluding the line, a payment line sets the operation's payment
                    ' method and account number.
                    SqlOperationInfo.NumCtaPago = DetalleInfo.Observaciones2
                    Return True
                ElseIf DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion, "TAX", CompareMethod.Text) > 0 Then
                    Return True
                ElseIf DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion, "VAT", CompareMethod.Text) > 0 Then
                    Return True
                ElseIf DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion.ToLower.Trim, "exento", CompareMethod.Text) > 0 Then
                    Return False
                ElseIf DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion.ToLower.Trim, "tip") > 0 Then
                    DetalleInfo.Importe = DetalleInfo.Importe
                    DetalleInfo.IvaPorciento = 0.0
                    DetalleInfo.IvaImporte = 0.0
                    Return True
                ElseIf DetalleInfo.Descripcion.Trim <> String.Empty AndAlso
                    (InStr(DetalleInfo.Descripcion.ToLower.Trim, "habitacion") > 0 Or
                    InStr(DetalleInfo.Descripcion.ToLower.Trim, "accommoda") > 0 Or
                    DetalleInfo.Observaciones.Trim = "01111") Then
                    ' Room price with "16%" in Observaciones3 includes both taxes: Importe 119
                    ' with TasaIva 16 and ISHPorciento 3 becomes 119 / 1.19 = 100, IVA 16, and
                    ' ISHImporte grows by 3.
                    If InStr(DetalleInfo.Observaciones3.Trim, "16%") > 0 Then
                        DetalleInfo.Importe = DetalleInfo.Importe / (1 + (SqlOperationInfo.TasaIva / 100) + (SqlOperationInfo.ISHPorciento / 100))
                        DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                        DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                        SqlOperationInfo.ISHImporte += (DetalleInfo.Importe * (SqlOperationInfo.ISHPorciento / 100))
                        Return False
                    Else
                        ' Without the marker the room amount is taken as net: 100 gives IVA 16 and
                        ' adds 3 to ISH at the same rates.
                        DetalleInfo.Importe = DetalleInfo.Importe
                        DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                        DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                        SqlOperationInfo.ISHImporte += (DetalleInfo.Importe * (SqlOperationInfo.ISHPorciento / 100))
                        Return False
                    End If
                ElseIf DetalleInfo.ExtraNumerico1 <> 0 AndAlso DetalleInfo.ExtraNumerico2 <> 0 Then
                    DetalleInfo.Importe = DetalleInfo.ExtraNumerico1
                    DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                    DetalleInfo.IvaImporte = DetalleInfo.ExtraNumerico2
                    Return False
                Else
                    ' Default case treats the amount as IVA-included: 116 at 16% becomes 100 with
                    ' IVA 16.
                    DetalleInfo.Importe = DetalleInfo.Importe / (1 + (SqlOperationInfo.TasaIva / 100))
                    DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                    DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                    Return False
                End If

            Catch ex As Exception
                ' Any exception keeps the line, with whatever values were set before the failure.
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Classifier used by ImportDocumentsEx: tips are excluded and summed, room-type codes or
        ''' group "10" are net with ISH added, code "6004" is net and flagged, and everything else
        ''' is IVA-included, reduced to net and flagged; True means exclude.
        ''' </summary>
        Private Function ExcluirDeCfdEx(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo, ByRef DetalleInfo As CLS_OperacionDetalleInfo) As Boolean
            Try
                ' A tip is added to ExtraNumerico2 and excluded; it then takes no part in
                ' Subtotal, TotalIva or TotalImporte.
                If InStr(DetalleInfo.Descripcion.Trim.ToLower(), "tip") > 0 Then
                    SqlOperationInfo.ExtraNumerico2 += DetalleInfo.Importe
                    Return True
                ElseIf InStr(",0111,0113,0115,030,700,", "," & DetalleInfo.Codigo.Trim & ",") > 0 OrElse
                    DetalleInfo.Observaciones6.Trim = "10" Then
                    DetalleInfo.Importe = DetalleInfo.Importe 'Precio con iva
                    DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                    ' Example: Importe 1000 with TasaIva 16 and ISHPorciento 3 gives IVA 160 and
                    ' adds 30 to the operation's ISHImporte.
                    DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                    SqlOperationInfo.ISHImporte += (DetalleInfo.Importe * (SqlOperationInfo.ISHPorciento / 100))
                    Return False
                ElseIf DetalleInfo.Codigo.Trim = "6004" Then
                    DetalleInfo.Importe = DetalleInfo.Importe 'Precio con iva
                    DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                    DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                    ' ExtraNumerico10 = 1 marks the lines that ApplyFacturaExentoIncluidoProrateo
                    ' includes in its exempt proration.
                    DetalleInfo.ExtraNumerico10 = 1.0
                    Return False
                Else
                    ' Example: 580 at 16% becomes 580 / 1.16 = 500 with IVA 80.
                    DetalleInfo.Importe = DetalleInfo.Importe / (1 + (SqlOperationInfo.TasaIva / 100)) 'Precio Sin Iva
                    DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                    DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                    DetalleInfo.ExtraNumerico10 = 1.0
                    Return False
                End If

            Catch ex As Exception
                ' On any exception the line is kept with the values set before the failure.
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Scans receipt rows for payment lines; each row whose TrxCode starts with "9" overwrites
        ''' the method and account, so the last such row wins, and with none or a missing table both
        ''' stay empty.
        ''' </summary>
        Private Sub GetMetodoPagoFromFile(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal Recibo As DataTable)
            Dim ReciboDesc As String, TrxCode As String, NumTarjeta As String
            Try
                SqlOperationInfo.MetodoPago = ""
                SqlOperationInfo.NumCtaPago = ""
                If Recibo IsNot Nothing AndAlso Recibo.Rows.Count > 0 Then
                    For Each drow As DataRow In Recibo.Rows
                        ReciboDesc = drow("Descripcion").ToString
                        TrxCode = drow("TrxCode").ToString
                        NumTarjeta = drow("Tarjeta").ToString
                        If TrxCode.Trim <> String.Empty AndAlso
                            TrxCode.Trim.Substring(0, 1) = "9" Then
                            'Pago con Tarjeta de Credito u otra forma de pago
                            SqlOperationInfo.MetodoPago = ReciboDesc
                            SqlOperationInfo.NumCtaPago = NumTarjeta
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Rethrows to the import loop, where the per-file handler reports the file.
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Spreads the exempt amount in ExtraNumerico1 over lines flagged with ExtraNumerico10 = 1,
        ''' in proportion to each line's amount including IVA; exceptions are swallowed and leave
        ''' the lines as they were.
        ''' </summary>
        Private Sub ApplyFacturaExentoIncluidoProrateo(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo)
            Dim ExentoProrrogado As Double = 0.0
            Try
                Dim TotalTarifaSinImpuesto As Double = 0.0
                For Each Concepto In SqlOperationInfo.Detalle
                    'CALCULAR EL TOTAL DE LOS IMPORTES EXENTOS
                    If Concepto.ExtraNumerico10 = 1 Then
                        ' The base is the flagged lines' net amount plus IVA, for example 1000 +
                        ' 160 = 1160.
                        TotalTarifaSinImpuesto += Concepto.Importe + Concepto.IvaImporte
                    End If

                Next
                ' The guard avoids dividing by zero when no line is flagged.
                If TotalTarifaSinImpuesto > 0.0 Then
                    'CALCULAR EL PORCENTAJE DE DESCUENTO PARA SER APLICADO SOBRE CADA IMPORTE
                    ExentoProrrogado = SqlOperationInfo.ExtraNumerico1 / TotalTarifaSinImpuesto
                    For Each Concepto In SqlOperationInfo.Detalle
                        'APLICAR EL PRORATEO DE DESCUENTO
                        If Concepto.ExtraNumerico10 = 1 Then
                            ' ValorUnitario is computed from Importe before Importe is reduced, so
                            ' both get the same value: 1000 with factor 0.1 gives 900, then IVA at
                            ' 16% becomes 144.
                            Concepto.ValorUnitario = Concepto.Importe - ((Concepto.Importe) * ExentoProrrogado)
                            Concepto.Importe = Concepto.Importe - ((Concepto.Importe) * ExentoProrrogado)
                            Concepto.IvaImporte = Concepto.Importe * (Concepto.IvaPorciento / 100)
                        End If
                    Next

                End If

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Replaces each line's description with a fixed label chosen from the group code in
        ''' Observaciones6; lines whose group matches no case keep their original description.
        ''' </summary>
        Private Sub SetAndGroupDescription(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo)
            Try
                'usar el campo Observaciones6 para validad contra el codigo del grupo
                For Each Concepto In SqlOperationInfo.Detalle
                    Select Case Concepto.Observaciones6.Trim
                        Case "10"
                            Concepto.Descripcion = "Renta Habitacion"
                        Case "2011", "2027", "2030", "2032", "2033", "2043"
                            ' Within the food groups, code "3026" is labelled "Bebidas" and every
                            ' other code "Alimentos".
                            Concepto.Descripcion = IIf(Concepto.Codigo <> "3026", "Alimentos", "Bebidas")
                        Case "2031"
                            Concepto.Descripcion = "Minibar"
                        Case "40"
                            Concepto.Descripcion = "Telefonos"
                        Case "53"
                            Concepto.Descripcion = "Lavanderia"
                        Case "51"
                            Concepto.Descripcion = "Otros"
                    End Select
                Next

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Reads a text file as UTF-8, rereads it with the system default encoding when UTF-8
        ''' decoding produced the replacement character, then normalises spaces before returning the
        ''' text.
        ''' </summary>
        Public Shared Function ReadTextFile(ByVal FileName As String, Optional ByVal Encoding As System.Text.Encoding = Nothing) As String
            Dim Concept As String
            Try
                ' An empty name or a missing file throws, and the message is rewrapped by the
                ' catch below.
                If Not String.IsNullOrEmpty(FileName) AndAlso IO.File.Exists(FileName) Then
                    Using Resultado As New IO.StreamReader(FileName, System.Text.Encoding.UTF8)
                        Concept = Resultado.ReadToEnd
                    End Using
                    ' InStr returns the position of the replacement character or 0, and a non-zero
                    ' position counts as True.
                    If InStr(Concept, "�") Then
                        Using Resultadotxt As New IO.StreamReader(FileName, System.Text.Encoding.Default)
                            Concept = Resultadotxt.ReadToEnd
                        End Using
                    End If
                    ' Repeats until no double space remains: four spaces in a row end up as one.
                    While (Concept.Contains("  "))
                        Concept = Concept.Replace("  ", " ")
                    End While
                    ' A space before a quote followed by a space is moved: a " b becomes a" b.
                    While Concept.Contains(" "" ")
                        Concept = Concept.Replace(" "" ", """ ")
                    End While
                    Return Concept
                Else
                    Throw New Exception("Archivo especificado incorrecto.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
