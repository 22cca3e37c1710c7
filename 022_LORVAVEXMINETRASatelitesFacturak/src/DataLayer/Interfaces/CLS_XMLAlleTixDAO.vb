' Reads every XML file in the configured input directory, turns each one into a generic interface
' operation and inserts it, then moves the file into a per-month, per-series folder beneath that
' directory. Each file is loaded with DataSet.ReadXml; its named tables supply the receiver,
' address, header and line data, and the first qualifying row of the book's temporary header table
' supplies series, branch, payment and unit values. ImportDocuments copies line amounts as given,
' while ImportDocumentsEx runs every line through ExcluirDeCfdEx, then GetMetodoPagoFromFile,
' ApplyFacturaExentoIncluidoProrateo, a detail sum and SetAndGroupDescription, in that order. A
' failure on one file is reported and the loop moves on; only configuration and directory errors
' escape, wrapped in a new exception.
Imports Minetra.Files
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text
Imports System.IO
Imports System.Xml
Namespace DataLayer.Interfaces
Partial Public Class CLS_XMLAlleTixDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Key passed to CLS_MAESTRA.GetHeaderTableName by both import methods and GetDocumentId to
    ''' find the name of the temporary header table that holds the per-book defaults.
    ''' </summary>
    Public Const BookName As String = "AlleTixCfg"

    ''' <summary>
    ''' Leaves the connection string to the base class default; set ConnectionString before
    ''' importing, because the header-table lookup copies it into CLS_MAESTRA.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Passes the given connection string to the base class, which the header-table lookup and
    ''' GetDocumentId then read through ConnectionString.
    ''' </summary>
    Public Sub New(SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    ''' <summary>
    ''' Processes the files in order, one operation per XML file, copying header and line amounts
    ''' from the file without netting out tax. State is read from gSystemConfig, and the
    ''' header-table lookup uses this instance's ConnectionString while the header query runs on
    ''' CONFIG.SystemConnectionString.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            ' With no configuration or no input directory, the throws below reach the outer catch
            ' and are rethrown with the method name prefixed, so nothing is imported.
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                    Dim FileToSendTo As String = ""

                    ' GetFiles lists only the top level of the input directory, so files already
                    ' moved into the dated subfolders below are not picked up again.
                    Dim myFiles As String() = Directory.GetFiles(gSystemConfig.InputDirectory)
                    If myFiles IsNot Nothing Then
                        If myFiles.Length > 0 Then
                            For Each oFile As String In myFiles
                                Dim xFile As New IO.FileInfo(oFile)
                                Try
                                    ' The extension test ignores case, so ".XML" qualifies; any
                                    ' other file is left in place untouched and produces no
                                    ' message.
                                    If String.Compare(xFile.Extension, ".xml", True) = 0 Then
                                        'Obtengo el documento transmitido y lo coloco en una coleccion
                                        Dim Documento As New DataSet
                                        ' ReadXml infers one DataTable per repeated element name;
                                        ' a table the file lacks comes back as Nothing from the
                                        ' lookups below, and reading a row from it then throws
                                        ' into the per-file catch.
                                        Documento.ReadXml(oFile)
                                        If Documento IsNot Nothing Then
                                            ' A file that yields no tables is skipped silently and
                                            ' stays in the input directory, so every later run
                                            ' reads it again.
                                            If Documento.Tables.Count > 0 Then
                                                'Colocar el documento en la cola
                                                Dim dtReceptor As DataTable = Documento.Tables("Receptor")
                                                Dim dtDomicilio As DataTable = Documento.Tables("Domicilio")
                                                Dim dtEncabezado As DataTable = Documento.Tables("Encabezado")
                                                Dim dtCuerpo As DataTable = Documento.Tables("Cuerpo")
                                                Dim dtImpuestoCuerpo As DataTable = Documento.Tables("Impuesto")

                                                ' A fresh CLS_MAESTRA is built per file, taking this
                                                ' instance's connection string so the book's header
                                                ' table is looked up in the same database the
                                                ' operations are written to.
                                                Dim maestra As New CLS_MAESTRA
                                                maestra.ConnectionString = Me.ConnectionString
                                                Dim headerTable As String = maestra.GetHeaderTableName(BookName)
                                                If Not String.IsNullOrEmpty(headerTable) Then

                                                    '//obtener directamente de la tabla temporal (y no de FK)........ mas facil y rápdido...
                                                    Dim strSQL As String = String.Format("select top 1 * from {0} where num_doc > 0;", headerTable)
                                                    ' The query takes a single row with num_doc above
                                                    ' zero; it supplies Serie, payment terms, ISH rate,
                                                    ' parity, unit and SucursalId for every line of the
                                                    ' file.
                                                    Dim TempHeaderTable As DataTable = SqlHelper.ExecuteDatatable(strSQL, CONFIG.SystemConnectionString)
                                                    If TempHeaderTable IsNot Nothing Then
                                                        ' With no qualifying row in the header table the
                                                        ' file is skipped silently and left in the input
                                                        ' directory, without reaching the per-file catch.
                                                        If TempHeaderTable.Rows.Count > 0 Then
                                                            ' The control number comes from the file's
                                                            ' Encabezado row and, together with the series from
                                                            ' the header table, selects an existing operation,
                                                            ' so re-importing the same folio updates that
                                                            ' operation instead of creating a second one.
                                                            Dim NumeroControl As String = dtEncabezado.Rows(0)("FolioReferencia").ToString.Trim
                                                            Dim FolioSerie As String = TempHeaderTable.Rows(0)("Serie").ToString.Trim
                                                            Dim SqlNewOperation As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(NumeroControl, FolioSerie)
                                                            'rev.31
                                                            If SqlNewOperation Is Nothing Then
                                                                SqlNewOperation = New CLS_InterfaseGenericOperationInfo
                                                            End If
                                                            ' Every field below is overwritten on a reused
                                                            ' operation, and Impuestos and Detalle are cleared
                                                            ' before refilling, so a re-import replaces the
                                                            ' earlier content instead of adding to it.
                                                            With SqlNewOperation
                                                                .FechaFactura = Now
                                                                .InvoiceDate = Now
                                                                .CondicionesPago = TempHeaderTable.Rows(0)("CondicionesPago").ToString.Trim
                                                                .FolioSerie = FolioSerie
                                                                .FormaPago = TempHeaderTable.Rows(0)("FormaPago").ToString.Trim
                                                                ' When the file has an Impuesto table its first row
                                                                ' gives the ISH amount; otherwise the Encabezado
                                                                ' local-tax total is used. A present but empty
                                                                ' Impuesto table makes Rows(0) throw, failing the
                                                                ' file.
                                                                If dtImpuestoCuerpo IsNot Nothing Then
                                                                    .ISHImporte = dtImpuestoCuerpo.Rows(0)("Importe")
                                                                Else
                                                                    .ISHImporte = dtEncabezado.Rows(0)("TotaldeTrasladosImpLoc")
                                                                End If

                                                                ' The ISH rate follows the same choice: the file's
                                                                ' Impuesto table if present, else the ISHPorciento
                                                                ' column of the header row.
                                                                If dtImpuestoCuerpo IsNot Nothing Then
                                                                    .ISHPorciento = dtImpuestoCuerpo.Rows(0)("TasadeTraslado")
                                                                Else
                                                                    .ISHPorciento = TempHeaderTable.Rows(0)("ISHPorciento")
                                                                End If

                                                                .MetodoPago = TempHeaderTable.Rows(0)("MetodoPago")
                                                                ' Any currency other than MXN, after trimming and
                                                                ' upper-casing, becomes USD; for example "mxn "
                                                                ' gives "MXN", while "EUR" or an empty value gives
                                                                ' "USD".
                                                                .Moneda = IIf(dtEncabezado.Rows(0)("Moneda").ToString.Trim.ToUpper = "MXN", "MXN", "USD")
                                                                .NumeroControl = NumeroControl
                                                                .Observaciones1 = dtEncabezado.Rows(0)("TextoLibre1").ToString.Trim
                                                                .Observaciones2 = dtEncabezado.Rows(0)("TextoLibre2").ToString.Trim
                                                                .Observaciones3 = dtEncabezado.Rows(0)("TextoLibre3").ToString.Trim
                                                                .Observaciones4 = dtEncabezado.Rows(0)("NombreCompleto").ToString.Trim
                                                                ' Val reads the leading number of the text and stops
                                                                ' at the first character it cannot parse, so a value
                                                                ' such as "1,500" yields 1 here, since no commas are
                                                                ' stripped.
                                                                .ExtraNumerico1 = Val(dtEncabezado.Rows(0)("SubTotalExentoIVA"))
                                                                If Not IsDBNull(TempHeaderTable.Rows(0)("Paridad")) Then
                                                                    .Paridad = TempHeaderTable.Rows(0)("Paridad")
                                                                End If
                                                                ' Commas are removed before Val so thousands
                                                                ' separators survive: "1,234.50" becomes "1234.50"
                                                                ' and yields 1234.5.
                                                                .Subtotal = Val(dtEncabezado.Rows(0)("SubTotal").ToString.Replace(",", ""))
                                                                .TasaIva = dtEncabezado.Rows(0)("IVAPCT")
                                                                .TotalImporte = dtEncabezado.Rows(0)("Total")
                                                                .TotalIva = dtEncabezado.Rows(0)("Iva")
                                                                ' The exempt subtotal is taken off the file's total;
                                                                ' with Total 1160 and SubTotalExentoIVA 100 the
                                                                ' stored TotalImporte is 1060.
                                                                .TotalImporte = .TotalImporte - .ExtraNumerico1
                                                                .esEditable = TempHeaderTable.Rows(0)("EsEditable")
                                                                Dim TipoCBAL As New CLS_TipoComprobanteBAL
                                                                ' The voucher type is looked up by key "F" and its
                                                                ' Descripcion is then overwritten with "F" on the
                                                                ' returned object; a lookup returning Nothing makes
                                                                ' this line throw and fails the file.
                                                                .TipoComprobante = TipoCBAL.GetTipoComprobanteByClave("F")
                                                                .TipoComprobante.Descripcion = "F"
                                                                Dim SucursalBAL As New CLS_SucursalBAL
                                                                ' The branch comes from the header row's SucursalId
                                                                ' and is reused below as ExpedidoEn, so the issuing
                                                                ' place always equals the branch.
                                                                .Sucursal = SucursalBAL.GetSucursal(TempHeaderTable.Rows(0)("SucursalId"))
                                                                Dim SerieBAL As New CLS_SerieBAL
                                                                .Serie = SerieBAL.GetSeriesBySerie(.FolioSerie)
                                                                ' Receiver fields are copied without defaults here;
                                                                ' an empty RFC or name is stored as it is.
                                                                .Receptor.Rfc = dtReceptor.Rows(0)("RFC")
                                                                .Receptor.RazonSocial = dtReceptor.Rows(0)("nombre")

                                                                .Receptor.DomicilioFical.Calle = dtDomicilio.Rows(0)("calle").ToString.Trim
                                                                .Receptor.DomicilioFical.CodigoPostal = dtDomicilio.Rows(0)("codigoPostal").ToString.Trim
                                                                .Receptor.DomicilioFical.Colonia = dtDomicilio.Rows(0)("colonia").ToString.Trim
                                                                .Receptor.DomicilioFical.Estado = dtDomicilio.Rows(0)("estado").ToString.Trim
                                                                .Receptor.DomicilioFical.Localidad = dtDomicilio.Rows(0)("localidad").ToString.Trim
                                                                .Receptor.DomicilioFical.Municipio = dtDomicilio.Rows(0)("municipio").ToString.Trim
                                                                .Receptor.DomicilioFical.noExterior = dtDomicilio.Rows(0)("noExterior").ToString.Trim
                                                                .Receptor.DomicilioFical.Pais = dtDomicilio.Rows(0)("pais").ToString.Trim

                                                                ' One tax entry is built from the Encabezado IVA
                                                                ' amount and rate, so the operation carries a single
                                                                ' IVA line whatever the detail holds.
                                                                .Impuestos.Clear()
                                                                Dim oImpuesto As New CLS_ImpuestoInfo
                                                                oImpuesto.Importe = dtEncabezado.Rows(0)("Iva")
                                                                oImpuesto.Tasa = dtEncabezado.Rows(0)("IVAPCT")
                                                                .Impuestos.Add(oImpuesto)

                                                                .ExpedidoEn = .Sucursal


                                                                ' The source file name is stored on the operation
                                                                ' before the file is moved, so the record names the
                                                                ' file now kept in the dated series folder.
                                                                .FacturakFileNameTXT = xFile.Name

                                                                '//Inserta el detalle
                                                                .Detalle.Clear()
                                                                ' Every Cuerpo row becomes a detail line with
                                                                ' quantity, concept, amount and unit price copied as
                                                                ' given; the unit of measure always comes from the
                                                                ' header row. A missing Cuerpo table throws here and
                                                                ' fails the file.
                                                                For Each rwItem As DataRow In dtCuerpo.Rows
                                                                    Dim TmpDetalleInfo As New CLS_OperacionDetalleInfo
                                                                    TmpDetalleInfo.Cantidad = rwItem("Cantidad")
                                                                    TmpDetalleInfo.Unidades = TempHeaderTable.Rows(0)("UnidadMedida")
                                                                    TmpDetalleInfo.Descripcion = rwItem("Concepto")
                                                                    TmpDetalleInfo.Importe = rwItem("Importe")
                                                                    TmpDetalleInfo.ValorUnitario = rwItem("PUnitario")
                                                                    .Detalle.Add(TmpDetalleInfo)
                                                                Next

                                                                'Genera el directorio de salida y mueve el archivo 
                                                                FileToSendTo = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), FolioSerie & "\")
                                                                ' CreateDirectory builds any missing parents too, so
                                                                ' the first file of a new month or series creates
                                                                ' its folder.
                                                                If Not System.IO.Directory.Exists(FileToSendTo) Then
                                                                    System.IO.Directory.CreateDirectory(FileToSendTo)
                                                                End If


                                                                'Borra el archivo si existe 
                                                                Dim FullName As String = System.IO.Path.Combine(FileToSendTo, xFile.Name)
                                                                ' File.Move throws when the destination already
                                                                ' exists, so an earlier copy with the same name is
                                                                ' deleted first; the newer file always replaces it.
                                                                If System.IO.File.Exists(FullName) Then
                                                                    System.IO.File.Delete(FullName)
                                                                End If
                                                                ' Inserted before the move; once moved, later runs no
                                                                ' longer see this file.
                                                                Insert(SqlNewOperation)
                                                                ' If Insert throws, this move is skipped and control
                                                                ' passes to the per-file catch, leaving the original
                                                                ' file in the input directory for that handler.
                                                                System.IO.File.Move(oFile, String.Format("{0}{1}", mod_path_(FileToSendTo), xFile.Name))
                                                            End With

                                                        End If
                                                    End If
                                                Else
                                                    Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                                                End If
                                            End If
                                        End If
                                    End If

                                Catch ex As Exception
                                    ' The per-file catch reports the failure and lets the loop
                                    ' continue with the next file; FileToSendTo is declared
                                    ' outside the loop, so it holds an empty string or the folder
                                    ' of an earlier file when the failure happens before it is
                                    ' set.
                                    Dim msgError As String = "ErrorImportacion:" & xFile.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, msgError)
                                    ' The CoreException helpers receive the file name and that
                                    ' folder, so their handling is tied to the same names the
                                    ' successful path uses.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(xFile.Name, FileToSendTo)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & xFile.Name, "")

                                    ' The message, prefixed with "ErrorImportacion:" and the file
                                    ' name, is handed to SetNewMensaje for later reporting.
                                    SetNewMensaje(msgError)
                                End Try
                            Next
                        End If
                    End If
                Else
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch ex As Exception
            ' Only errors outside the per-file try arrive here, such as missing configuration or
            ' an unreadable input directory; they are written to the console and rethrown with the
            ' method name prefixed.
            Dim strError As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub


    ''' <summary>
    ''' Variant of ImportDocuments that nets tax out of each receipt line, removes tip lines, reads
    ''' the payment method from the receipt, prorates the exempt amount and recomputes all totals
    ''' from the kept lines. The file loop, header-table lookup, folder layout and error handling
    ''' match ImportDocuments.
    ''' </summary>
    Public Sub ImportDocumentsEx()

        ' Declared outside the loop, so after a failure the catch may receive the folder computed
        ' for an earlier file, or an empty string.
        Dim FileToSendTo As String = ""
        Dim myFiles As String() = Nothing
        Dim SucursalInfo As String = String.Empty
        Dim SerieInfo As String = String.Empty
        ' A new DataSet is created for each file below, so tables from one file never carry into
        ' the next.
        Dim xDocumento As New DataSet
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    myFiles = Directory.GetFiles(gSystemConfig.InputDirectory)
                    If myFiles IsNot Nothing AndAlso myFiles.Length > 0 Then
                        For Each oFile As String In myFiles
                            Dim xFile As New IO.FileInfo(oFile)
                            Try
                                If String.Compare(xFile.Extension, ".xml", True) = 0 Then
                                    'Obtengo el documento transmitido y lo coloco en una coleccion
                                    xDocumento = New DataSet
                                    xDocumento.ReadXml(oFile)
                                    If xDocumento IsNot Nothing Then
                                        If xDocumento.Tables.Count > 0 Then
                                            'Colocar el documento en la cola
                                            Dim dtReceptor As DataTable = xDocumento.Tables("Receptor")
                                            Dim dtDomicilio As DataTable = xDocumento.Tables("Domicilio")
                                            Dim dtEncabezado As DataTable = xDocumento.Tables("Encabezado")
                                            Dim dtRecibo As DataTable = xDocumento.Tables("Recibo")
                                            Dim dtReciboTF As DataTable = xDocumento.Tables("ReciboTF")

                                            Dim TempMaestra As New CLS_MAESTRA
                                            TempMaestra.ConnectionString = Me.ConnectionString
                                            Dim headerTable As String = TempMaestra.GetHeaderTableName(BookName)
                                            If Not String.IsNullOrEmpty(headerTable) Then

                                                '//obtener directamente de la tabla temporal (y no de FK)........ mas facil y rápdido...
                                                Dim strSQL As String = String.Format("select top 1 * from {0} where num_doc > 0;", headerTable)
                                                Dim TempHeaderTable As DataTable = SqlHelper.ExecuteDatatable(strSQL, CONFIG.SystemConnectionString)
                                                If TempHeaderTable IsNot Nothing Then
                                                    If TempHeaderTable.Rows.Count > 0 Then
                                                        ' In this variant the control number is read from
                                                        ' the Domicilio row rather than from Encabezado, so
                                                        ' both lookup keys depend on that table's
                                                        ' FolioReferencia column.
                                                        Dim NumeroControl As String = dtDomicilio.Rows(0)("FolioReferencia").ToString.Trim
                                                        Dim FolioSerie As String = TempHeaderTable.Rows(0)("Serie").ToString.Trim
                                                        Dim SqlNewOperation As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(NumeroControl, FolioSerie)

                                                        'rev.31
                                                        If SqlNewOperation Is Nothing Then
                                                            SqlNewOperation = New CLS_InterfaseGenericOperationInfo
                                                        End If
                                                        With SqlNewOperation

                                                            .FechaFactura = Now
                                                            .InvoiceDate = Now
                                                            .CondicionesPago = TempHeaderTable.Rows(0)("CondicionesPago").ToString.Trim
                                                            .FolioSerie = FolioSerie
                                                            .FormaPago = TempHeaderTable.Rows(0)("FormaPago").ToString.Trim
                                                            ' A null ISH rate in the header row leaves the
                                                            ' operation's current rate in place, which for a
                                                            ' reused operation is the rate from its earlier
                                                            ' import.
                                                            If Not IsDBNull(TempHeaderTable.Rows(0)("ISHPorciento")) Then
                                                                .ISHPorciento = TempHeaderTable.Rows(0)("ISHPorciento")
                                                            End If
                                                            ' This value from the header row is replaced by
                                                            ' GetMetodoPagoFromFile further down, which first
                                                            ' clears MetodoPago and NumCtaPago.
                                                            .MetodoPago = TempHeaderTable.Rows(0)("MetodoPago")
                                                            .Moneda = IIf(dtEncabezado.Rows(0)("Moneda").ToString.Trim.ToUpper = "MXN", "MXN", "USD")
                                                            .NumeroControl = NumeroControl
                                                            ' Observation fields carry the Domicilio row's
                                                            ' Cuarto, CheckIn, CheckOut and Huesped values,
                                                            ' trimmed.
                                                            .Observaciones1 = dtDomicilio.Rows(0)("Cuarto").ToString.Trim
                                                            .Observaciones2 = dtDomicilio.Rows(0)("CheckIn").ToString.Trim
                                                            .Observaciones3 = dtDomicilio.Rows(0)("CheckOut").ToString.Trim
                                                            .Observaciones4 = dtDomicilio.Rows(0)("Huesped").ToString.Trim
                                                            If Not IsDBNull(TempHeaderTable.Rows(0)("Paridad")) Then
                                                                .Paridad = TempHeaderTable.Rows(0)("Paridad")
                                                            End If
                                                            ' Val gives a Double that is turned to text and
                                                            ' parsed as Decimal; "1,500.00" becomes "1500.00"
                                                            ' and then 1500. This exempt amount is what
                                                            ' ApplyFacturaExentoIncluidoProrateo spreads over
                                                            ' the flagged lines.
                                                            .ExtraNumerico1 = Decimal.Parse(Val(dtEncabezado.Rows(0)("Exento").ToString.Replace(",", "")))
                                                            ' Subtotal, TotalIva, ISHImporte and the tip total
                                                            ' ExtraNumerico2 start at zero because the detail
                                                            ' loop and the sum below add into them. A returned
                                                            ' existing operation would otherwise keep its
                                                            ' earlier totals.
                                                            .Subtotal = 0
                                                            ' TasaIva must be set before the detail loop,
                                                            ' because ExcluirDeCfdEx reads it to net out IVA
                                                            ' from each line.
                                                            .TasaIva = dtEncabezado.Rows(0)("IVAPCT")
                                                            .TotalImporte = 0
                                                            .TotalIva = 0
                                                            .ISHImporte = 0
                                                            .ExtraNumerico2 = 0
                                                            ' This total is replaced once the detail lines have
                                                            ' been summed; ExtraNumerico1 itself is what the
                                                            ' proration reads.
                                                            .TotalImporte = .TotalImporte - .ExtraNumerico1
                                                            Dim TipoCBAL As New CLS_TipoComprobanteBAL
                                                            .TipoComprobante = TipoCBAL.GetTipoComprobanteByClave("F")
                                                            .TipoComprobante.Descripcion = "F"
                                                            Dim SucursalBAL As New CLS_SucursalBAL
                                                            .Sucursal = SucursalBAL.GetSucursal(TempHeaderTable.Rows(0)("SucursalId"))
                                                            Dim SerieBAL As New CLS_SerieBAL
                                                            .Serie = SerieBAL.GetSeriesBySerie(.FolioSerie)
                                                            .Receptor.Rfc = dtReceptor.Rows(0)("RFC")
                                                            ' An empty or blank RFC is replaced by the fixed
                                                            ' default; that same value later causes the
                                                            ' receiver's email to be cleared.
                                                            .Receptor.Rfc = IIf(.Receptor.Rfc.Trim <> String.Empty, .Receptor.Rfc, "XAXX010101000")
                                                            .Receptor.RazonSocial = dtReceptor.Rows(0)("nombre")
                                                            ' A blank receiver name becomes "Publico General".
                                                            .Receptor.RazonSocial = IIf(.Receptor.RazonSocial.Trim <> String.Empty, .Receptor.RazonSocial, "Publico General")
                                                            .Receptor.DomicilioFical.Calle = dtDomicilio.Rows(0)("calle").ToString.Trim
                                                            .Receptor.DomicilioFical.CodigoPostal = dtDomicilio.Rows(0)("codigoPostal").ToString.Trim
                                                            .Receptor.DomicilioFical.Colonia = dtDomicilio.Rows(0)("colonia").ToString.Trim
                                                            .Receptor.DomicilioFical.Estado = dtDomicilio.Rows(0)("estado").ToString.Trim
                                                            ' ProperCase capitalizes each word, so "QUINTANA
                                                            ' ROO" becomes "Quintana Roo".
                                                            .Receptor.DomicilioFical.Estado = StrConv(.Receptor.DomicilioFical.Estado, VbStrConv.ProperCase)
                                                            .Receptor.DomicilioFical.Localidad = dtDomicilio.Rows(0)("localidad").ToString.Trim
                                                            ' Municipio is built from the city, with the
                                                            ' municipality appended after a comma when present:
                                                            ' ciudad "A" and municipio "B" give "A, B", and an
                                                            ' empty municipio leaves just "A".
                                                            .Receptor.DomicilioFical.Municipio = dtDomicilio.Rows(0)("ciudad").ToString.Trim
                                                            .Receptor.DomicilioFical.Municipio += IIf(dtDomicilio.Rows(0)("municipio").ToString.Trim <> String.Empty, String.Format(", {0}", dtDomicilio.Rows(0)("municipio").ToString.Trim), "")


                                                            .Receptor.DomicilioFical.Pais = dtDomicilio.Rows(0)("pais").ToString.Trim
                                                            ' An empty country defaults to "Mexico"; the test
                                                            ' runs on the trimmed value set just above.
                                                            .Receptor.DomicilioFical.Pais = IIf(.Receptor.DomicilioFical.Pais <> String.Empty, .Receptor.DomicilioFical.Pais, "Mexico")
                                                            .Receptor.Email = dtDomicilio.Rows(0)("MailHuesped").ToString.Trim

                                                            .Impuestos.Clear()
                                                            Dim oImpuesto As New CLS_ImpuestoInfo
                                                            ' The single tax entry keeps the Encabezado IVA
                                                            ' figures, while TotalIva is summed from the netted
                                                            ' lines, so the two can differ after proration.
                                                            oImpuesto.Importe = dtEncabezado.Rows(0)("Iva")
                                                            oImpuesto.Tasa = dtEncabezado.Rows(0)("IVAPCT")
                                                            .Impuestos.Add(oImpuesto)

                                                            .ExpedidoEn = .Sucursal

                                                            .FacturakFileNameTXT = xFile.Name

                                                            '//Inserta el detalle
                                                            .Detalle.Clear()

                                                            ' Lines come from the ReciboTF table, and Codigo,
                                                            ' Grupo and SubGrupo are copied before the call
                                                            ' below because ExcluirDeCfdEx decides by code and
                                                            ' group. Amounts are parsed like the exempt total,
                                                            ' with commas stripped.
                                                            For Each rwItemTF As DataRow In dtReciboTF.Rows
                                                                Dim TmpDetalleInfo As New CLS_OperacionDetalleInfo
                                                                TmpDetalleInfo.Identificacion = rwItemTF("Codigo")
                                                                TmpDetalleInfo.Cantidad = rwItemTF("Cantidad")
                                                                TmpDetalleInfo.Unidades = TempHeaderTable.Rows(0)("UnidadMedida")
                                                                TmpDetalleInfo.Descripcion = rwItemTF("Concepto")
                                                                TmpDetalleInfo.Importe = Decimal.Parse(Val(rwItemTF("Importe").ToString.Replace(",", "")))
                                                                TmpDetalleInfo.ValorUnitario = Decimal.Parse(Val(rwItemTF("PUnitario").ToString.Replace(",", "")))
                                                                TmpDetalleInfo.Codigo = rwItemTF("Codigo")
                                                                TmpDetalleInfo.Observaciones6 = rwItemTF("Grupo")
                                                                TmpDetalleInfo.Observaciones7 = rwItemTF("SubGrupo")
                                                                ' ExcluirDeCfdEx may net the amount, set IVA, add to
                                                                ' the operation's ISH or tip total, and flag the
                                                                ' line for proration; only lines it returns False
                                                                ' for are kept.
                                                                TmpDetalleInfo.ExcluirDelCFD = ExcluirDeCfdEx(SqlNewOperation, TmpDetalleInfo)
                                                                If Not TmpDetalleInfo.ExcluirDelCFD Then
                                                                    .Detalle.Add(TmpDetalleInfo)
                                                                End If
                                                            Next
                                                            ' Scans the Recibo table for the payment method and
                                                            ' card or account number; the operation's earlier
                                                            ' values are cleared first, so when no row qualifies
                                                            ' both end up empty.
                                                            GetMetodoPagoFromFile(SqlNewOperation, dtRecibo)

                                                            ' Blank payment method and account number become "NO
                                                            ' IDENTIFICADO", which the email check below tests.
                                                            SqlNewOperation.MetodoPago = IIf(SqlNewOperation.MetodoPago.Trim <> String.Empty, SqlNewOperation.MetodoPago.Trim, "NO IDENTIFICADO")

                                                            SqlNewOperation.NumCtaPago = IIf(SqlNewOperation.NumCtaPago.Trim <> String.Empty, SqlNewOperation.NumCtaPago.Trim, "NO IDENTIFICADO")

                                                            ' Runs after all lines are netted and before the
                                                            ' sum, so the sum sees the prorated Importe and
                                                            ' IvaImporte of each flagged line.
                                                            ApplyFacturaExentoIncluidoProrateo(SqlNewOperation)

                                                            ' Sums only the lines kept in Detalle, using the net
                                                            ' Importe and IvaImporte set by ExcluirDeCfdEx and the
                                                            ' proration. It must stay after the detail loop and
                                                            ' before the total.
                                                            For Each DetalleInfo As CLS_OperacionDetalleInfo In .Detalle
                                                                SqlNewOperation.Subtotal += DetalleInfo.Importe
                                                                SqlNewOperation.TotalIva += DetalleInfo.IvaImporte
                                                            Next

                                                            ' With no discount or retention, lines netting to
                                                            ' 1800 with IVA 288 and ISH 0 give a total of 2088.
                                                            .TotalImporte = .Subtotal - .DescuentoImporte + .TotalIva + .ISHImporte - .IsrRetenido - .IvaRetenido

                                                            ' Renaming by group runs after all amounts are
                                                            ' final, so it changes only descriptions.
                                                            SetAndGroupDescription(SqlNewOperation)
                                                            ' The email is cleared for the default RFC, for a
                                                            ' "city ledger" payment in any case, or for an
                                                            ' unidentified payment with a zero total.
                                                            If .Receptor.Rfc.Trim = "XAXX010101000" Or (SqlNewOperation.MetodoPago.ToLower.Trim = "city ledger") Or _
                                                                (SqlNewOperation.MetodoPago.Trim = "NO IDENTIFICADO" And .TotalImporte = 0) Then
                                                                .Receptor.Email = String.Empty
                                                            End If

                                                            'Genera el directorio de salida y mueve el archivo 
                                                            FileToSendTo = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), FolioSerie & "\")

                                                            If Not System.IO.Directory.Exists(FileToSendTo) Then
                                                                System.IO.Directory.CreateDirectory(FileToSendTo)
                                                            End If

                                                            'Borra el archivo si existe 
                                                            Dim FullName As String = System.IO.Path.Combine(FileToSendTo, xFile.Name)
                                                            If System.IO.File.Exists(FullName) Then
                                                                System.IO.File.Delete(FullName)
                                                            End If
                                                            ' Insert runs before the move, so a failed insert
                                                            ' leaves the file where it was and sends it to the
                                                            ' per-file catch.
                                                            Insert(SqlNewOperation)
                                                            System.IO.File.Move(oFile, String.Format("{0}{1}", mod_path_(FileToSendTo), xFile.Name))
                                                        End With
                                                    End If
                                                End If
                                            Else
                                                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                Dim msgError As String = "ErrorImportacion:" & xFile.Name & ":" & ex.Message
                                ex = New CoreException(ex.Message, msgError)
                                CoreException.CoreException_MoverArchivosImportacion_AError(xFile.Name, FileToSendTo)
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & xFile.Name, "")

                                SetNewMensaje(msgError)
                            End Try

                        Next oFile

                    End If
                Else
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

    ''' <summary>
    ''' Returns num_doc from a row of the book's header table with num_doc above zero, or 0 when
    ''' none exists, using this instance's connection string.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            Dim headerTable As String = maestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(headerTable) Then

                '//obtener directamente de la tabla temporal (y no de FK)........ mas facil y rápdido...
                Dim strSQL As New System.Text.StringBuilder
                ' The batch tests for a qualifying row first, so an empty table yields 0 through
                ' the else branch instead of a null scalar.
                strSQL.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", headerTable))
                strSQL.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", headerTable))
                strSQL.AppendLine("else")
                strSQL.AppendLine("select 0;")

                Dim nDocument As Integer = SqlHelper.ExecuteScalar(strSQL.ToString, ConnectionString)
                Return nDocument
            End If
            ' Reached only when the header table name is empty; being inside the Try, the message
            ' is rethrown with the method name prefixed.
            Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_XMLAlleTixDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    ''' <summary>
    ''' Decides whether a line is left out of the voucher and nets its amounts in place; the first
    ''' matching rule wins, and any exception returns False so the line is kept with whatever
    ''' changes were already made.
    ''' </summary>
    Private Function ExcluirDeCfd(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo, ByRef DetalleInfo As CLS_OperacionDetalleInfo) As Boolean
        Try
            ' A line whose Observaciones starts with "9" is taken as a payment: its description
            ' becomes the operation's payment method and Observaciones2 the account number, and
            ' the line is excluded.
            If DetalleInfo.Observaciones.Trim <> String.Empty AndAlso DetalleInfo.Observaciones.Trim.Substring(0, 1) = "9" Then
                SqlOperationInfo.MetodoPago = DetalleInfo.Descripcion
                SqlOperationInfo.NumCtaPago = DetalleInfo.Observaciones2
                Return True
            End If

            ' Descriptions containing "TAX" or "VAT" in any case, anywhere in the text, are
            ' excluded without touching their amounts.
            If DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion, "TAX", CompareMethod.Text) > 0 Then
                Return True
            End If

            If DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion, "VAT", CompareMethod.Text) > 0 Then
                Return True
            End If

            ' A description containing "exento" is kept with its amount and IVA fields left as
            ' they are.
            If DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion.ToLower.Trim, "exento", CompareMethod.Text) > 0 Then
                Return False
            End If

            ' InStr returns a position, and any nonzero position counts as True, so a description
            ' containing "tip" is excluded with IVA cleared.
            If DetalleInfo.Descripcion.Trim <> String.Empty AndAlso InStr(DetalleInfo.Descripcion.ToLower.Trim, "tip") Then
                DetalleInfo.Importe = DetalleInfo.Importe
                DetalleInfo.IvaPorciento = 0
                DetalleInfo.IvaImporte = 0
                Return True
            End If


            ' Lodging lines are matched by description or by Observaciones "01111"; they add to
            ' the operation's ISH amount.
            If DetalleInfo.Descripcion.Trim <> String.Empty AndAlso _
                (InStr(DetalleInfo.Descripcion.ToLower.Trim, "habitacion") > 0 Or InStr(DetalleInfo.Descripcion.ToLower.Trim, "accommoda") > 0 Or _
                DetalleInfo.Observaciones.Trim = "01111") Then
                If InStr(DetalleInfo.Observaciones3.Trim, "16%") > 0 Then
                    ' When Observaciones3 contains "16%", the amount is taken as gross of both IVA
                    ' and ISH: 1190 with TasaIva 16 and ISHPorciento 3 gives 1190 / 1.19 = 1000,
                    ' IvaImporte 160, and ISHImporte grows by 30.
                    DetalleInfo.Importe = DetalleInfo.Importe / (1 + (SqlOperationInfo.TasaIva / 100) + (SqlOperationInfo.ISHPorciento / 100))
                    DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                    DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                    SqlOperationInfo.ISHImporte += DetalleInfo.Importe * (SqlOperationInfo.ISHPorciento / 100)
                Else
                    ' Otherwise the amount is taken as net and both taxes are computed on top of
                    ' it.
                    DetalleInfo.Importe = DetalleInfo.Importe
                    DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                    DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                    SqlOperationInfo.ISHImporte += DetalleInfo.Importe * (SqlOperationInfo.ISHPorciento / 100)
                End If
                Return False
            End If

            ' When both extra numerics are set they are used directly as net amount and IVA,
            ' bypassing any division.
            If DetalleInfo.ExtraNumerico1 <> 0 AndAlso DetalleInfo.ExtraNumerico2 <> 0 Then
                DetalleInfo.Importe = DetalleInfo.ExtraNumerico1
                DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                DetalleInfo.IvaImporte = DetalleInfo.ExtraNumerico2
                Return False
            End If

            ' Default: the amount is taken as IVA-inclusive, so 116 with TasaIva 16 becomes
            ' Importe 100 and IvaImporte 16.
            DetalleInfo.Importe = DetalleInfo.Importe / (1 + (SqlOperationInfo.TasaIva / 100))
            DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
            DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Variant used by ImportDocumentsEx: tips are excluded into a running total, lodging and tax
    ''' codes are taken as net with ISH accrued, and every other kept line is flagged with
    ''' ExtraNumerico10 = 1 for the exempt proration. Any exception returns False, keeping the line
    ''' with its amounts as far as they were changed.
    ''' </summary>
    Private Function ExcluirDeCfdEx(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo, ByRef DetalleInfo As CLS_OperacionDetalleInfo) As Boolean
        Try

            '//RED TIP
            If InStr(DetalleInfo.Descripcion.Trim.ToLower, "tip") > 0 Then
                ' The description is lowercased first, so "TIP" and "Tip" match too; the amount is
                ' added to the operation's ExtraNumerico2 and the line is left out of Detalle.
                SqlOperationInfo.ExtraNumerico2 += DetalleInfo.Importe
                Return True
            End If

            '//Impuestos Hospedaje y Estatal
            '//0113 - 0115 = Impuestos Estatal y Federal
            If InStr(",0111,0113,0115,030,700,", "," & DetalleInfo.Codigo.Trim & ",") > 0 OrElse _
                DetalleInfo.Observaciones6.Trim = "10" Then
                ' Lodging and state or federal tax codes, and any line in group "10", are taken as
                ' net. IVA is added on top and the lodging tax accrues on the operation. With
                ' Importe 1,000, TasaIva 16 and ISHPorciento 3, IvaImporte is 160 and ISHImporte
                ' grows by 30. The code must equal one of the listed codes.
                DetalleInfo.Importe = DetalleInfo.Importe
                DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                SqlOperationInfo.ISHImporte += DetalleInfo.Importe * (SqlOperationInfo.ISHPorciento / 100)
                Return False
            End If

            ' Only the code "6004" takes this branch. The amount is taken as net, and the line is
            ' marked for proration like the default branch.
            If DetalleInfo.Codigo.Trim = "6004" Then
                DetalleInfo.Importe = DetalleInfo.Importe
                DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
                DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
                DetalleInfo.ExtraNumerico10 = 1
                Return False
            End If

            ' Default lines are taken as IVA-inclusive: 1160 with TasaIva 16 gives Importe 1000
            ' and IvaImporte 160, and the flag marks the line for proration.
            DetalleInfo.Importe = DetalleInfo.Importe / (1 + (SqlOperationInfo.TasaIva / 100))
            DetalleInfo.IvaPorciento = SqlOperationInfo.TasaIva
            DetalleInfo.IvaImporte = DetalleInfo.Importe * (DetalleInfo.IvaPorciento / 100)
            DetalleInfo.ExtraNumerico10 = 1
            Return False


        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Clears the operation's payment method and account number, then sets them from every receipt
    ''' row whose TrxCode starts with "9"; with several such rows the last one wins. Errors are
    ''' rethrown to the caller's per-file catch.
    ''' </summary>
    Private Sub GetMetodoPagoFromFile(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal Recibo As DataTable)
        Try

            Dim Descripcion As String
            Dim TrxCode As String
            Dim Tarjeta As String


            SqlOperationInfo.MetodoPago = ""
            SqlOperationInfo.NumCtaPago = ""

            If Recibo IsNot Nothing AndAlso Recibo.Rows.Count > 0 Then
                For Each rwItem As DataRow In Recibo.Rows
                    Descripcion = rwItem("Descripcion").ToString
                    TrxCode = rwItem("TrxCode").ToString
                    Tarjeta = rwItem("Tarjeta").ToString

                    If Not TrxCode.Trim = String.Empty AndAlso TrxCode.Trim.Substring(0, 1) = "9" Then
                        SqlOperationInfo.MetodoPago = Descripcion
                        SqlOperationInfo.NumCtaPago = Tarjeta
                    End If
                Next

            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Spreads the operation's exempt amount ExtraNumerico1 over the lines flagged ExtraNumerico10
    ''' = 1, in proportion to their gross amount. With two lines of net 1000 and IVA 160,
    ''' VatAcomulado is 2320; an exempt amount of 232 gives a ratio of 0.1, so each line becomes
    ''' Importe 900 and IvaImporte 144.
    ''' </summary>
    Private Sub ApplyFacturaExentoIncluidoProrateo(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo)

        Dim PorcItemCheck As Double = 0.0
        Dim ItemCheck As Double = 0.0
        Dim VatAcomulado As Double = 0.0

        Try


            For Each ItemCheckInfo As CLS_OperacionDetalleInfo In SqlOperationInfo.Detalle
                If ItemCheckInfo.ExtraNumerico10 = 1 Then
                    ' The base is net plus IVA of the flagged lines, so the ratio is the share of
                    ' gross that is exempt.
                    VatAcomulado += CDbl(ItemCheckInfo.Importe + ItemCheckInfo.IvaImporte)
                End If
            Next

            ' With no flagged lines or a non-positive base the lines stay unchanged, which also
            ' avoids dividing by zero.
            If VatAcomulado > 0 Then
                PorcItemCheck = (CDbl(SqlOperationInfo.ExtraNumerico1)) / VatAcomulado

                For Each ItemCheckInfo As CLS_OperacionDetalleInfo In SqlOperationInfo.Detalle
                    If ItemCheckInfo.ExtraNumerico10 = 1 Then
                        ' ValorUnitario receives the same reduced amount as Importe, whatever the
                        ' line's quantity.
                        ItemCheckInfo.ValorUnitario = CDbl(ItemCheckInfo.Importe) - (CDbl(ItemCheckInfo.Importe) * PorcItemCheck)
                        ItemCheckInfo.Importe = CDbl(ItemCheckInfo.Importe) - (CDbl(ItemCheckInfo.Importe) * PorcItemCheck)
                        ' IVA is recomputed from the reduced amount at the line's own rate.
                        ItemCheckInfo.IvaImporte = ItemCheckInfo.Importe * (ItemCheckInfo.IvaPorciento / 100)
                    End If
                Next
            End If


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Replaces descriptions according to the line's group in Observaciones6; groups not listed
    ''' keep their original description. Errors are rethrown to the caller's per-file catch.
    ''' </summary>
    Private Sub SetAndGroupDescription(ByRef SqlOperationInfo As CLS_InterfaseGenericOperationInfo)
        Try

            Dim codigo As String


            For Each detalleInfo As CLS_OperacionDetalleInfo In SqlOperationInfo.Detalle
                codigo = detalleInfo.Observaciones6.Trim
                Select Case codigo
                    Case "10"
                        detalleInfo.Descripcion = "Renta Habitacion"
                    Case "2011", "2027", "2030", "2032", "2033", "2043" 'bebidas y comidas grupo
                        ' Within the food and drink groups, only the code "3026" becomes
                        ' "Bebidas"; every other code becomes "Alimentos".
                        detalleInfo.Descripcion = IIf(detalleInfo.Codigo = "3026", "Bebidas", "Alimentos")
                    Case "2031" 'Minibar
                        detalleInfo.Descripcion = "Minibar"
                    Case "40" 'telefonos
                        detalleInfo.Descripcion = "Telefonos"
                    Case "53" 'lavanderia
                        detalleInfo.Descripcion = "Lavanderia"
                    Case "51"
                        detalleInfo.Descripcion = "Otros"
                End Select
            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reads a whole text file as UTF-8, falling back to the system default encoding, then
    ''' normalizes spacing. A null, empty or missing file name throws, and every error is rethrown
    ''' with the "CLS_FileAccess.ReadTextFile:" prefix.
    ''' </summary>
    Public Shared Function ReadTextFile(FileName As String, Optional ByVal Encoding As Encoding = Nothing) As String
        Try
            If Not String.IsNullOrEmpty(FileName) AndAlso System.IO.File.Exists(FileName) Then
                Dim strMSG As String
                Using strR As New StreamReader(FileName, System.Text.Encoding.UTF8)
                    strMSG = strR.ReadToEnd
                End Using

                ' The Unicode replacement character appears when UTF-8 decoding meets invalid
                ' bytes, so its presence triggers a second read of the file with Encoding.Default.
                If InStr(strMSG, "�") Then
                    Using strR As New StreamReader(FileName, System.Text.Encoding.Default)
                        strMSG = strR.ReadToEnd
                    End Using
                End If

                ' Replacing repeats until no double space remains, so any run of spaces collapses
                ' to one: four spaces become one after two passes.
                While strMSG.Contains("  ")
                    strMSG = strMSG.Replace("  ", " ")
                End While
                ' A space before a quote that is followed by a space is removed, so ` " ` becomes
                ' `" `; the loop repeats until no such sequence remains.
                While strMSG.Contains(" "" ")
                    strMSG = strMSG.Replace(" "" ", """ ")
                End While
                Return strMSG
            Else
                Throw New Exception("Archivo especificado incorrecto.")
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message)
            Throw New Exception(strError)
        End Try
    End Function

End Class
End Namespace
