' Imports invoice and credit-note XML files from the configured input directory and turns each one
' into a generic invoice operation that is then stored with Insert. Each routine loads a file into
' a DataSet and reads its inferred tables by fixed position. It maps row 0 of the first table onto
' the header, receiver, tax and series data, then builds one detail line per item row from
' parallel tables indexed by the same row number, plus an optional freight line. ImportDocuments
' copies the totals from the XML as given, while ImportDocuments_CFDIv33 recomputes subtotal,
' discount and VAT from the lines and traces each calculation through AppendToLogFile. For each
' successful file the order is the same: build the entity, move the file into a monthly folder for
' its series, then call Insert. Per-file failures are reported and skipped, and configuration
' failures are rethrown.
Imports System.IO
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Data-access class for the XML import; it calls GetGenericSQLOperation, Insert and
    ''' SetNewMensaje without qualification and reads the shared gSystemConfig for the input
    ''' directory.
    ''' </summary>
    Public Class CLS_XMLOrthopedicsDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Default constructor; all connection setup is left to the base class.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Passes the connection string straight to the base class, which is where the SQL access
        ''' used by GetGenericSQLOperation and Insert takes place.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Importa los documentos a facturar desde archivos XML
        ''' </summary>
        Public Sub ImportDocuments()
            ' The outer Try only sees the configuration checks and directory listing, because
            ' every file has its own inner Try; whatever reaches the outer catch is rethrown to
            ' the caller with a prefix.
            Try
                ' gSystemConfig is shared state that must be filled before this method runs; if it
                ' is Nothing the method throws rather than silently importing nothing.
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' Declared once for the whole loop, so in the per-file catch it holds the
                        ' folder computed for the current file, or the last value set by an
                        ' earlier file if the current one failed before reaching that step, or its
                        ' initial value for the first file.
                        Dim carpetaProcesados As String = ""

                        ' Top-level listing of every file in the input directory; the array is a
                        ' snapshot, so moving files out during the loop does not disturb the
                        ' iteration.
                        Dim files = Directory.GetFiles(gSystemConfig.InputDirectory)

                        ' An empty directory is not an error; the method simply returns without
                        ' importing anything.
                        If files IsNot Nothing AndAlso files.Length > 0 Then
                            For Each filePath In files
                                ' FileInfo supplies the Extension used for filtering and the Name
                                ' used for the stored file name, the destination path and the
                                ' error messages.
                                Dim archivo = (New FileInfo(filePath))

                                ' Per-file Try, so a malformed file or a failed Insert is reported
                                ' and the loop continues with the next file.
                                Try
                                    'Verificar que sea un archivo 
                                    If String.Compare(archivo.Extension, ".xml", True) = 0 Then


                                        'creo la variable de tipo dataset
                                        'leo el doc xml
                                        Dim dataset As New System.Data.DataSet
                                        'recupero los datos del xml Y los paso al dataSet
                                        dataset.ReadXml(filePath)

                                        ' ReadXml infers one table for each repeating element, so
                                        ' table positions follow the element layout of the XML;
                                        ' only Count > 0 is checked, and a file with fewer than 16
                                        ' tables throws on the index access below and is handled
                                        ' by the per-file catch.
                                        If dataset IsNot Nothing AndAlso dataset.Tables.Count > 0 Then
                                            ' orideta has one row per item; row 0 also carries
                                            ' every header field (document type, customer,
                                            ' addresses, payment data), so an item-less file fails
                                            ' on Rows(0).
                                            Dim orideta As DataTable = dataset.Tables(0)
                                            ' In this routine the invoice number comes from table
                                            ' 15, the customer order number from table 12 and the
                                            ' order release from table 13; ImportDocuments_CFDIv33
                                            ' reads the same data from different positions.
                                            Dim copyType As DataTable = dataset.Tables(15)
                                            Dim customerPO As DataTable = dataset.Tables(12)
                                            Dim ordnbr As DataTable = dataset.Tables(13)
                                            Dim backorder As DataTable = dataset.Tables(14)

                                            'Mas tablas que se necesitan para hacer todas las validaciones
                                            Dim taxDet As DataTable = dataset.Tables(1)
                                            ' Header totals come from tables 1 to 5, and the
                                            ' per-line amounts from tables 6 to 11, which the
                                            ' detail loop indexes by the same row number as
                                            ' orideta.
                                            Dim subTotal As DataTable = dataset.Tables(2)
                                            Dim taxAmt As DataTable = dataset.Tables(3)
                                            Dim total As DataTable = dataset.Tables(4)
                                            Dim freight As DataTable = dataset.Tables(5)
                                            Dim shipQty As DataTable = dataset.Tables(6)
                                            Dim unitPrice As DataTable = dataset.Tables(7)
                                            Dim extPrice As DataTable = dataset.Tables(8)
                                            Dim DiscAmtPor As DataTable = dataset.Tables(9)
                                            Dim origQty As DataTable = dataset.Tables(10)
                                            Dim DiscAmtDet As DataTable = dataset.Tables(11)

                                            ' The invoice number is taken from the first row of
                                            ' the copy-type table and later becomes NumeroControl,
                                            ' the key used to find an earlier import.
                                            Dim folioFacturak As String = copyType.Rows(0).Item("Invoice_text").ToString.Trim

                                            Dim folioFacturakSerie As String = ""
                                            ' Document type "1" is an invoice and gets series "F";
                                            ' any other value, including an empty one, is treated
                                            ' as a credit note with series "NC".
                                            If orideta.Rows(0).Item("doctype").ToString.Trim = "1" Then
                                                folioFacturakSerie = "F"
                                            Else
                                                folioFacturakSerie = "NC"
                                            End If

                                            'Recupera el folio previamente importado
                                            Dim documentoImportado As EntityObjects.CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(folioFacturak, folioFacturakSerie)

                                            ' GetGenericSQLOperation looks up a previous import by
                                            ' folio and series; when none exists a new entity is
                                            ' created, otherwise the existing one is updated in
                                            ' place, so a file sent again reuses the stored
                                            ' record.
                                            If documentoImportado Is Nothing Then
                                                documentoImportado = New EntityObjects.CLS_InterfaseGenericOperationInfo()
                                            End If

                                            ' All assignments below target documentoImportado; the
                                            ' file move and Insert also happen inside this With
                                            ' block, after the entity is fully built.
                                            With documentoImportado
                                                ' Both dates are set to the time of import, not read
                                                ' from the XML; the order date only ends up as text
                                                ' in Observaciones1.
                                                .FechaFactura = Now
                                                .InvoiceDate = Now
                                                .FolioSerie = folioFacturakSerie                   'iN
                                                .NumeroControl = folioFacturak                     'iN
                                                ' Joins the order number and its release with a
                                                ' hyphen, e.g. "4510" and "2" give "4510-2".
                                                .NumeroOrden = customerPO.Rows(0).Item("ordnbr_text").ToString.Trim + "-" + ordnbr.Rows(0).Item("ordrls_text").ToString.Trim
                                                ' Payment terms, payment form and currency are fixed
                                                ' here, and only the payment method comes from the
                                                ' XML (pymtdesc); the 3.3 routine maps these fields
                                                ' differently.
                                                .CondicionesPago = "UNA SOLA EXHIBICIÓN"
                                                .FormaPago = "CONTADO"
                                                .MetodoPago = orideta.Rows(0).Item("pymtdesc").ToString.Trim
                                                .Moneda = "MXN"                                    'IN
                                                .NumCtaPago = orideta.Rows(0).Item("cusbank").ToString.Trim
                                                ' The free-text Observaciones fields carry extra XML
                                                ' data for later use: order date, bank name,
                                                ' customer reference, and pipe-joined shipping and
                                                ' ship-to details.
                                                .Observaciones1 = orideta.Rows(0).Item("orddte").ToString.Trim
                                                .Observaciones2 = orideta.Rows(0).Item("baname").ToString.Trim
                                                ' Pipe-separated tracking number, carrier and
                                                ' shipping weight, e.g. "TRK1|CARRIER|12.5"; an
                                                ' empty value leaves two adjacent pipes.
                                                .Observaciones3 = orideta.Rows(0).Item("tracknbr").ToString.Trim + "|" + orideta.Rows(0).Item("carrier").ToString.Trim + "|" + backorder.Rows(0).Item("shpwgt_text").ToString.Trim
                                                '"btphone,billid,shipid,stname,stadr1,stadr2,stadr3,stcity,ststate,stpostal,stcntryd,stphone
                                                .Observaciones4 = orideta.Rows(0).Item("btphone").ToString.Trim + "|" + orideta.Rows(0).Item("billid").ToString.Trim + "|" + orideta.Rows(0).Item("shipid").ToString.Trim + "|" +
                                                    orideta.Rows(0).Item("stname").ToString.Trim + "|" + orideta.Rows(0).Item("stadr1").ToString.Trim + "|" + orideta.Rows(0).Item("stadr2").ToString.Trim + "|" +
                                                    orideta.Rows(0).Item("stadr3").ToString.Trim + "|" + orideta.Rows(0).Item("stcity").ToString.Trim + "|" + orideta.Rows(0).Item("ststate").ToString.Trim + "|" +
                                                    orideta.Rows(0).Item("stpostal").ToString.Trim + "|" + orideta.Rows(0).Item("stcntryd").ToString.Trim + "|" + orideta.Rows(0).Item("stphone").ToString.Trim


                                                ' Customer reference is stored as is, trimmed.
                                                .Observaciones5 = orideta.Rows(0).Item("custref").ToString.Trim
                                                ' Parity is always 0 here, which fits the fixed MXN
                                                ' currency.
                                                .Paridad = 0
                                                ' These header totals are copied from the XML text
                                                ' rather than recomputed from the lines; the only
                                                ' later change is the freight amount added to
                                                ' Subtotal.
                                                .Subtotal = subTotal.Rows(0).Item("subtotal_Text").ToString.Trim
                                                .TasaIva = taxDet.Rows(0).Item("taxpct_Text").ToString.Trim
                                                .TotalIva = taxAmt.Rows(0).Item("taxamt_text").ToString.Trim
                                                .TotalImporte = total.Rows(0).Item("total_text").ToString.Trim
                                                ' Freight amount from the XML; if it is nonzero, the
                                                ' block after the detail loop turns it into an extra
                                                ' line.
                                                .ExtraNumerico1 = freight.Rows(0).Item("freight_text").ToString.Trim


                                                ' The voucher type is loaded by key "F" for invoices
                                                ' or "CR" for anything else, and Descripcion is then
                                                ' overwritten with that same key, which the 3.3
                                                ' routine later tests to recognise credit notes.
                                                Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                                                If orideta.Rows(0).Item("doctype").ToString.Trim = "1" Then
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave("F")
                                                    .TipoComprobante.Descripcion = "F"
                                                Else
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave("CR")
                                                    .TipoComprobante.Descripcion = "CR"
                                                End If

                                                Dim oSucursalBAL As New BusinessLayer.CLS_SucursalBAL
                                                ' Branch 1 is always used as both the issuing branch
                                                ' and the place of issue, no matter what the XML
                                                ' contains.
                                                .Sucursal = oSucursalBAL.GetSucursal(1)

                                                .ExpedidoEn = .Sucursal

                                                'traer las series de facturacion
                                                Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
                                                ' The billing series is looked up by the folio
                                                ' series set above ("F" or "NC").
                                                .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                ' Receptor and its DomicilioFical are used directly,
                                                ' so the entity must come with these objects already
                                                ' created.
                                                .Receptor.ClaveCliente = orideta.Rows(0).Item("custnbr").ToString.Trim
                                                .Receptor.Rfc = orideta.Rows(0).Item("taxid").ToString.Trim
                                                .Receptor.RazonSocial = orideta.Rows(0).Item("btname").ToString.Trim
                                                .Receptor.NombreComercial = orideta.Rows(0).Item("btname").ToString.Trim
                                                ' Empty bill-to address parts are replaced by "."
                                                ' (IIf evaluates both branches, which is harmless
                                                ' here); e.g. an empty btadr2 stores Colonia as ".",
                                                ' while city, state and country are copied even when
                                                ' empty.
                                                .Receptor.DomicilioFical.Calle = IIf(orideta.Rows(0).Item("btadr1").ToString.Trim = "", ".", orideta.Rows(0).Item("btadr1").ToString.Trim)
                                                .Receptor.DomicilioFical.Colonia = IIf(orideta.Rows(0).Item("btadr2").ToString.Trim = "", ".", orideta.Rows(0).Item("btadr2").ToString.Trim)
                                                .Receptor.DomicilioFical.Localidad = IIf(orideta.Rows(0).Item("btadr3").ToString.Trim = "", ".", orideta.Rows(0).Item("btadr3").ToString.Trim)
                                                .Receptor.DomicilioFical.noExterior = "."
                                                .Receptor.DomicilioFical.CodigoPostal = IIf(orideta.Rows(0).Item("btpostal").ToString.Trim = "", ".", orideta.Rows(0).Item("btpostal").ToString.Trim)
                                                .Receptor.DomicilioFical.Municipio = orideta.Rows(0).Item("btcity").ToString.Trim
                                                .Receptor.DomicilioFical.Estado = orideta.Rows(0).Item("btstate").ToString.Trim
                                                .Receptor.DomicilioFical.Pais = orideta.Rows(0).Item("btctryd").ToString.Trim
                                                .Receptor.Email = orideta.Rows(0).Item("custemail").ToString.Trim

                                                'Impuestos
                                                Dim oImpuestoInfo As New CLS_ImpuestoInfo

                                                ' A single tax entry built from the header tax
                                                ' amount and rate as given in the XML.
                                                oImpuestoInfo.Importe = taxAmt.Rows(0).Item("taxamt_text").ToString.Trim
                                                oImpuestoInfo.Tasa = taxDet.Rows(0).Item("taxpct_text").ToString.Trim
                                                .Impuestos.Add(oImpuestoInfo)

                                                '======================================================
                                                '    Se establece el nombre del archivo
                                                '======================================================

                                                .FacturakFileNameTXT = archivo.Name

                                                '======================================================
                                                '    Se asocian los Detalles 
                                                '======================================================

                                                .Detalle.Clear()

                                                ' i is also the row index into every parallel table,
                                                ' so each of those tables needs at least as many
                                                ' rows as orideta, or an IndexOutOfRangeException
                                                ' aborts this file.
                                                Dim i As Integer = 0

                                                ' Walks every item row of orideta.
                                                For i = 0 To (orideta.Rows.Count() - 1)

                                                    ' The type test always uses row 0: invoices keep
                                                    ' every row, while for credit notes row 0 is
                                                    ' skipped, e.g. three rows give lines from rows 1
                                                    ' and 2 only.
                                                    If orideta.Rows(0).Item("doctype").ToString.Trim = "1" OrElse i <> 0 Then

                                                        ' A fresh detail object is built for each kept row
                                                        ' and appended to Detalle, which was cleared above
                                                        ' so a reused entity does not keep earlier lines.
                                                        Dim oOperacionDetalleInfo As New CLS_OperacionDetalleInfo

                                                        'Datos generales de la partida
                                                        oOperacionDetalleInfo.Cantidad = shipQty.Rows(i).Item("shipqty_text").ToString.Trim
                                                        ' Unit, item code and description come from the item
                                                        ' row itself; quantity, prices and discounts come
                                                        ' from the parallel tables at the same index.
                                                        oOperacionDetalleInfo.Unidades = orideta.Rows(i).Item("um").ToString.Trim
                                                        oOperacionDetalleInfo.Codigo = orideta.Rows(i).Item("item").ToString.Trim


                                                        ' Description is copied trimmed, with no fallback
                                                        ' for an empty value.
                                                        oOperacionDetalleInfo.Descripcion = orideta.Rows(i).Item("partdesc").ToString.Trim
                                                        ' In this routine the unit value is the list price
                                                        ' (unitprc) and Importe is the extended price as
                                                        ' given, not quantity times price.
                                                        oOperacionDetalleInfo.ValorUnitario = unitPrice.Rows(i).Item("unitprc_text").ToString.Trim
                                                        oOperacionDetalleInfo.Importe = extPrice.Rows(i).Item("extprice_text").ToString.Trim

                                                        ' Line discount percentage is taken from table 9 as
                                                        ' given.
                                                        oOperacionDetalleInfo.DescuentoPorciento = DiscAmtPor.Rows(i).Item("itmdiscpct_Text").ToString.Trim

                                                        ' Lines with zero or negative amount are kept out of
                                                        ' the CFD but still printed.
                                                        If oOperacionDetalleInfo.Importe <= 0 Then
                                                            oOperacionDetalleInfo.ExcluirDelCFD = True
                                                            oOperacionDetalleInfo.ExcluirDeImpresion = False
                                                        End If

                                                        ' The discount amount is the extended price minus
                                                        ' the discounted price, both converted from text,
                                                        ' e.g. "100.00" - "90.00" gives 10.
                                                        oOperacionDetalleInfo.DescuentoImporte = extPrice.Rows(i).Item("extprice_text").ToString.Trim - DiscAmtDet.Rows(i).Item("discprc_Text").ToString.Trim

                                                        ' ExtraNumerico1 keeps the ordered quantity and
                                                        ' ExtraNumerico2 the discounted price, next to the
                                                        ' shipped quantity in Cantidad.
                                                        oOperacionDetalleInfo.ExtraNumerico1 = origQty.Rows(i).Item("ordqty_text").ToString.Trim
                                                        oOperacionDetalleInfo.ExtraNumerico2 = DiscAmtDet.Rows(i).Item("discprc_text").ToString.Trim

                                                        ' The three pedimento fields joined with commas;
                                                        ' empty fields leave adjacent commas, e.g. "A,,".
                                                        oOperacionDetalleInfo.Observaciones = orideta.Rows(i).Item("ped1").ToString.Trim + "," +
                                                        orideta.Rows(i).Item("ped2").ToString.Trim + "," +
                                                        orideta.Rows(i).Item("ped3").ToString.Trim

                                                        'agregado para validad pendientes
                                                        If orideta.Rows(i).Item("bkotext").ToString.Trim <> "" Then
                                                            ' A non-empty backorder text marks a pending line:
                                                            ' it is kept out of the CFD, every amount and the
                                                            ' quantity are zeroed and the unit shows "-", but
                                                            ' the ordered quantity in ExtraNumerico1 stays and
                                                            ' the print flag is left unchanged.
                                                            oOperacionDetalleInfo.ExcluirDelCFD = True
                                                            oOperacionDetalleInfo.Cantidad = 0
                                                            oOperacionDetalleInfo.Unidades = "-"
                                                            oOperacionDetalleInfo.ValorUnitario = 0
                                                            oOperacionDetalleInfo.Importe = 0
                                                            oOperacionDetalleInfo.DescuentoPorciento = 0
                                                            oOperacionDetalleInfo.DescuentoImporte = 0

                                                            oOperacionDetalleInfo.ExtraNumerico1 = oOperacionDetalleInfo.ExtraNumerico1
                                                            oOperacionDetalleInfo.ExtraNumerico2 = 0

                                                        End If

                                                        ' Every kept row is added, including excluded and
                                                        ' backordered ones, so the printed document can show
                                                        ' them.
                                                        .Detalle.Add(oOperacionDetalleInfo)

                                                    End If
                                                Next

                                                ' A nonzero freight amount becomes an extra line
                                                ' with quantity 1, e.g. freight 150 gives Importe
                                                ' 150 and raises Subtotal by 150 on top of the XML
                                                ' subtotal; it is hidden from printing but is not
                                                ' excluded from the CFD.
                                                If documentoImportado.ExtraNumerico1 <> 0 AndAlso documentoImportado.Detalle IsNot Nothing Then
                                                    Dim oOperacionDetalleInfo As New CLS_OperacionDetalleInfo
                                                    oOperacionDetalleInfo.Cantidad = 1
                                                    oOperacionDetalleInfo.Unidades = "NO APLICA"
                                                    oOperacionDetalleInfo.Codigo = "GDE"
                                                    oOperacionDetalleInfo.Descripcion = "GASTOS DE ENVIO"
                                                    oOperacionDetalleInfo.ValorUnitario = documentoImportado.ExtraNumerico1
                                                    oOperacionDetalleInfo.Importe = oOperacionDetalleInfo.Cantidad * oOperacionDetalleInfo.ValorUnitario
                                                    oOperacionDetalleInfo.DescuentoPorciento = 0

                                                    oOperacionDetalleInfo.ExcluirDeImpresion = True
                                                    documentoImportado.Detalle.Add(oOperacionDetalleInfo)
                                                    documentoImportado.Subtotal += oOperacionDetalleInfo.Importe
                                                End If


                                                ' Builds the processed folder as the normalised
                                                ' input path, then "_" plus the four-digit year and
                                                ' two-digit month, then the series and a trailing
                                                ' backslash, so files are grouped by month and by F
                                                ' or NC.
                                                carpetaProcesados = String.Format("{0}{1}\{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), folioFacturakSerie + "\")

                                                ' CreateDirectory also creates any missing parent
                                                ' folders.
                                                If Not Directory.Exists(carpetaProcesados) Then
                                                    Directory.CreateDirectory(carpetaProcesados)
                                                End If


                                                ' Destination used only for the existence check; the
                                                ' move below builds the same name through mod_path_.
                                                Dim filePathProcesados = Path.Combine(carpetaProcesados, archivo.Name)

                                                ' File.Move throws if the destination exists, so a
                                                ' file with the same name processed earlier in the
                                                ' month is deleted first and the newer copy wins.
                                                If File.Exists(filePathProcesados) Then
                                                    File.Delete(filePathProcesados)
                                                End If

                                                'Mover el archivo a procesados
                                                File.Move(filePath, String.Format("{0}{1}", Funciones.mod_path_(carpetaProcesados), archivo.Name))

                                                ' Insert runs only after the file has been moved, so
                                                ' if it fails the catch runs with the file already
                                                ' in the processed folder and carpetaProcesados set
                                                ' for it.
                                                Insert(documentoImportado)



                                            End With

                                        End If
                                    End If

                                Catch ex As Exception
                                    Dim errorMessage As String = "ErrorImportacion:" + archivo.Name + ":" + ex.Message
                                    ' The wrapped CoreException is not rethrown; after the three
                                    ' reporting calls below the loop moves on to the next file.
                                    ex = New CoreException(ex.Message, errorMessage)

                                    ' Receives the file name and the processed folder as it stands
                                    ' at the point of failure, which may belong to an earlier file
                                    ' or still hold its initial value.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(archivo.Name, carpetaProcesados)
                                    ' Sends an error mail with just the file name in the subject
                                    ' and an empty body.
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + archivo.Name, "")
                                    ' SetNewMensaje records the detailed error text with the file
                                    ' name and the exception message.
                                    SetNewMensaje(errorMessage)

                                End Try

                            Next
                        End If
                    Else
                        ' Raised when the configuration exists but has no input directory; the
                        ' outer catch wraps it with the method prefix.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    ' Raised when gSystemConfig has not been loaded.
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

            Catch ex As Exception
                ' Only the message survives: it is prefixed, written to the console and rethrown
                ' as a plain Exception, so callers lose the original type and stack trace.
                Dim msg As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Sub


        'NUEVA VERSION PARA IMPORTAR
        Public Sub ImportDocuments_CFDIv33()
            ' Same overall flow as ImportDocuments, but the header totals are rebuilt from the
            ' detail lines and each step of the VAT calculation is written to the daily log.
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim carpetaProcesados As String = ""

                        Dim files = Directory.GetFiles(gSystemConfig.InputDirectory)
                        ' buffer collects the log text for one detail line and is written and
                        ' emptied at the end of each kept row.
                        Dim buffer As String = ""

                        If files IsNot Nothing AndAlso files.Length > 0 Then

                            For Each filePath In files
                                Dim archivo = (New FileInfo(filePath))

                                Try
                                    'Verificar que sea un archivo 
                                    If String.Compare(archivo.Extension, ".xml", True) = 0 Then

                                        Dim dataset As New System.Data.DataSet
                                        dataset.ReadXml(filePath)

                                        If dataset IsNot Nothing AndAlso dataset.Tables.Count > 0 Then

                                            Dim orideta As DataTable = dataset.Tables(0)
                                            ' Table positions differ from ImportDocuments: the
                                            ' invoice number is in table 16, the order number in
                                            ' 13, the release in 14 and the shipping weight in 15.
                                            Dim copyType As DataTable = dataset.Tables(16)
                                            Dim ordnbr As DataTable = dataset.Tables(13)
                                            Dim backorder As DataTable = dataset.Tables(14)
                                            Dim shipInstr As DataTable = dataset.Tables(15)

                                            Dim taxDet As DataTable = dataset.Tables(1)
                                            Dim subTotal As DataTable = dataset.Tables(2)
                                            Dim taxAmt As DataTable = dataset.Tables(3)
                                            Dim total As DataTable = dataset.Tables(4)
                                            Dim freight As DataTable = dataset.Tables(5)
                                            Dim shipQty As DataTable = dataset.Tables(6)
                                            Dim DiscAmtDet As DataTable = dataset.Tables(11)
                                            Dim extPrice As DataTable = dataset.Tables(8)
                                            Dim DiscAmtPor As DataTable = dataset.Tables(9)
                                            Dim origQty As DataTable = dataset.Tables(10)
                                            Dim unitPrice As DataTable = dataset.Tables(7)

                                            Dim folioFacturak As String = copyType.Rows(0).Item("Invoice_text").ToString.Trim

                                            ' Each file's log entries start with its invoice
                                            ' number, which ties the line traces below to a
                                            ' document.
                                            AppendToLogFile(String.Format("Factura {0}", folioFacturak))
                                            Dim folioFacturakSerie As String = ""

                                            If orideta.Rows(0).Item("doctype").ToString.Trim = "1" Then
                                                folioFacturakSerie = "F"
                                            Else
                                                folioFacturakSerie = "NC"
                                            End If

                                            'Recupera el folio previamente importado
                                            Dim documentoImportado As EntityObjects.CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(folioFacturak, folioFacturakSerie)
                                            ' A reused entity has its subtotal, discount and VAT
                                            ' reset to zero, because this routine adds them up
                                            ' line by line and would otherwise double them on a
                                            ' re-import.
                                            If documentoImportado Is Nothing Then
                                                documentoImportado = New EntityObjects.CLS_InterfaseGenericOperationInfo()
                                            Else
                                                documentoImportado.Subtotal = 0
                                                documentoImportado.DescuentoImporte = 0
                                                documentoImportado.TotalIva = 0


                                            End If

                                            With documentoImportado
                                                .FechaFactura = Now
                                                .InvoiceDate = Now
                                                .FolioSerie = folioFacturakSerie  'N
                                                ' Marks the document as a version 3.3 CFDI.
                                                .Version = "3.3"


                                                ' The CFDI use code depends only on the document
                                                ' type: "1" gives "G01", any other value gives
                                                ' "G02".
                                                .UsoCFDI = IIf(orideta.Rows(0).Item("doctype").ToString.Trim = "1", "G01", "G02") 'N

                                                .NumeroControl = folioFacturak    'N
                                                ' Order number and release joined with a hyphen,
                                                ' taken here from tables 13 and 14.
                                                .NumeroOrden = ordnbr.Rows(0).Item("ordnbr_text").ToString.Trim + "-" + backorder.Rows(0).Item("ordrls_text").ToString.Trim
                                                ' Payment terms are fixed to "CONTADO"; the payment
                                                ' method comes from paymenttyp and the payment form
                                                ' from pymtdesc, unlike the older routine.
                                                .CondicionesPago = "CONTADO"
                                                .MetodoPago = orideta.Rows(0).Item("paymenttyp").ToString.Trim 'N

                                                .FormaPago = orideta.Rows(0).Item("pymtdesc").ToString.Trim 'N

                                                .Moneda = "MXN"
                                                .NumCtaPago = orideta.Rows(0).Item("cusbank").ToString.Trim
                                                .Observaciones1 = orideta.Rows(0).Item("orddte").ToString.Trim
                                                .Observaciones2 = orideta.Rows(0).Item("baname").ToString.Trim
                                                ' Tracking number, carrier and shipping weight
                                                ' joined by pipes, with the weight taken from the
                                                ' shipping-instruction table.
                                                .Observaciones3 = orideta.Rows(0).Item("tracknbr").ToString.Trim + "|" + orideta.Rows(0).Item("carrier").ToString.Trim + "|" + shipInstr.Rows(0).Item("shpwgt_text").ToString.Trim
                                                '"btphone,billid,shipid,stname,stadr1,stadr2,stadr3,stcity,ststate,stpostal,stcntryd,stphone
                                                .Observaciones4 = orideta.Rows(0).Item("btphone").ToString.Trim + "|" + orideta.Rows(0).Item("billid").ToString.Trim + "|" + orideta.Rows(0).Item("shipid").ToString.Trim + "|" +
                                                    orideta.Rows(0).Item("stname").ToString.Trim + "|" + orideta.Rows(0).Item("stadr1").ToString.Trim + "|" + orideta.Rows(0).Item("stadr2").ToString.Trim + "|" +
                                                    orideta.Rows(0).Item("stadr3").ToString.Trim + "|" + orideta.Rows(0).Item("stcity").ToString.Trim + "|" + orideta.Rows(0).Item("ststate").ToString.Trim + "|" +
                                                    orideta.Rows(0).Item("stpostal").ToString.Trim + "|" + orideta.Rows(0).Item("stcntryd").ToString.Trim + "|" + orideta.Rows(0).Item("stphone").ToString.Trim


                                                .Observaciones5 = orideta.Rows(0).Item("custref").ToString.Trim
                                                .Paridad = 0
                                                ' The freight amount is read here and turned into a
                                                ' detail line after the loop when it is nonzero.
                                                .ExtraNumerico1 = freight.Rows(0).Item("freight_text").ToString.Trim

                                                Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL

                                                If orideta.Rows(0).Item("doctype").ToString.Trim = "1" Then
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave("F")
                                                    .TipoComprobante.Descripcion = "F"
                                                Else
                                                    .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave("CR")
                                                    .TipoComprobante.Descripcion = "CR"
                                                End If

                                                Dim oSucursalBAL As New BusinessLayer.CLS_SucursalBAL
                                                .Sucursal = oSucursalBAL.GetSucursal(1)
                                                .ExpedidoEn = .Sucursal
                                                ' The issuer RFC is copied from branch 1, which also
                                                ' serves as issuing branch and place of issue.
                                                .RfcEmisor = .Sucursal.Rfc

                                                Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
                                                .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                .Receptor.ClaveCliente = orideta.Rows(0).Item("custnbr").ToString.Trim
                                                .Receptor.Rfc = orideta.Rows(0).Item("taxid").ToString.Trim
                                                '-----------------------------CORREGIDO----------------------
                                                .Receptor.RazonSocial = orideta.Rows(0).Item("btname").ToString.Trim
                                                .Receptor.NombreComercial = orideta.Rows(0).Item("btname").ToString.Trim
                                                '-----------------------------CORREGIDO----------------------
                                                .Receptor.DomicilioFical.Calle = IIf(orideta.Rows(0).Item("btadr1").ToString.Trim = "", ".", orideta.Rows(0).Item("btadr1").ToString.Trim)
                                                .Receptor.DomicilioFical.Colonia = IIf(orideta.Rows(0).Item("btadr2").ToString.Trim = "", ".", orideta.Rows(0).Item("btadr2").ToString.Trim)
                                                .Receptor.DomicilioFical.Localidad = IIf(orideta.Rows(0).Item("btadr3").ToString.Trim = "", ".", orideta.Rows(0).Item("btadr3").ToString.Trim)
                                                .Receptor.DomicilioFical.noExterior = "."
                                                .Receptor.DomicilioFical.CodigoPostal = IIf(orideta.Rows(0).Item("btpostal").ToString.Trim = "", ".", orideta.Rows(0).Item("btpostal").ToString.Trim)
                                                '-----------------------------CORREGIDO----------------------
                                                .Receptor.DomicilioFical.Municipio = orideta.Rows(0).Item("btcity").ToString.Trim
                                                .Receptor.DomicilioFical.Estado = orideta.Rows(0).Item("btstate").ToString.Trim
                                                .Receptor.DomicilioFical.Pais = orideta.Rows(0).Item("btctryd").ToString.Trim
                                                .Receptor.Email = orideta.Rows(0).Item("custemail").ToString.Trim

                                                'Impuestos   --------------CORREGIDO---------------
                                                Dim oImpuestoInfo As New CLS_ImpuestoInfo
                                                oImpuestoInfo.Importe = taxAmt.Rows(0).Item("taxamt_text").ToString.Trim
                                                oImpuestoInfo.Tasa = taxDet.Rows(0).Item("taxpct_text").ToString.Trim
                                                .Impuestos.Add(oImpuestoInfo)

                                                '======================================================
                                                '    Se establece el nombre del archivo
                                                '======================================================

                                                .FacturakFileNameTXT = archivo.Name
                                                '-------------------------------- Se verifica si la factura es una nota de credito para agregarle el UUID factrela
                                                If .TipoComprobante.Descripcion = "CR" AndAlso Not String.IsNullOrEmpty(orideta.Rows(0).Item("satrelatio").ToString) AndAlso Not String.IsNullOrEmpty(orideta.Rows(0).Item("relatedinv").ToString) Then
                                                    ' Filled only for credit notes whose satrelatio and
                                                    ' relatedinv are both non-empty; the values are
                                                    ' stored untrimmed, and an invoice or a credit note
                                                    ' missing either keeps whatever the entity already
                                                    ' held.
                                                    .TipoRelacionCFDIRelacionado = orideta.Rows(0).Item("satrelatio").ToString
                                                    .UUIDCFDIRelacionado = orideta.Rows(0).Item("relatedinv").ToString
                                                End If
                                                '--------------------------------- Se asocian los Detalles  --- CORREGIDO
                                                .Detalle.Clear()
                                                Dim i As Integer = 0
                                                ' Same row walk as ImportDocuments, with i indexing
                                                ' orideta and every parallel table.
                                                For i = 0 To (orideta.Rows.Count() - 1)
                                                    ' Row 0 is skipped for credit notes and kept for
                                                    ' invoices, based on the type in row 0.
                                                    If orideta.Rows(0).Item("doctype").ToString.Trim = "1" OrElse i <> 0 Then
                                                        Dim oOperacionDetalleInfo As New CLS_OperacionDetalleInfo
                                                        ' A product lookup object and result table are
                                                        ' created for every line; the lookup supplies the
                                                        ' product and unit codes.
                                                        Dim oProductoBAL As New CLS_ProductoBAL
                                                        Dim dtProductos As New DataTable
                                                        oOperacionDetalleInfo.Cantidad = shipQty.Rows(i).Item("shipqty_text").ToString.Trim
                                                        ' Negative shipped quantities are made positive,
                                                        ' e.g. "-3" becomes 3, so credit-note lines carry
                                                        ' positive quantities.
                                                        If oOperacionDetalleInfo.Cantidad < 0 Then
                                                            oOperacionDetalleInfo.Cantidad *= -1
                                                        End If
                                                        oOperacionDetalleInfo.Unidades = orideta.Rows(i).Item("um").ToString.Trim
                                                        oOperacionDetalleInfo.Codigo = orideta.Rows(i).Item("item").ToString.Trim
                                                        ' Identificacion repeats the item code and is the
                                                        ' product label used in the log text.
                                                        oOperacionDetalleInfo.Identificacion = oOperacionDetalleInfo.Codigo
                                                        dtProductos = oProductoBAL.cxc_ObtenProductosByClave(oOperacionDetalleInfo.Codigo)
                                                        ' When the product is found, NULL codes fall back to
                                                        ' "01010101" and "H87"; when it is not found the
                                                        ' codes stay empty until the checks below.
                                                        If dtProductos IsNot Nothing AndAlso dtProductos.Rows.Count > 0 Then
                                                            oOperacionDetalleInfo.ClaveProdServ = IIf(IsDBNull(dtProductos.Rows(0).Item("ClaveProdServ")), "01010101", dtProductos.Rows(0).Item("ClaveProdServ"))
                                                            oOperacionDetalleInfo.ClaveUnidad = IIf(IsDBNull(dtProductos.Rows(0).Item("ClaveUnidad")), "H87", dtProductos.Rows(0).Item("ClaveUnidad"))
                                                        End If
                                                        ' Fallback for products missing from the catalogue
                                                        ' or stored with an empty code, so every line ends
                                                        ' up with a product code and a unit code.
                                                        If String.IsNullOrEmpty(oOperacionDetalleInfo.ClaveProdServ) Then
                                                            oOperacionDetalleInfo.ClaveProdServ = "01010101"
                                                        End If
                                                        If String.IsNullOrEmpty(oOperacionDetalleInfo.ClaveUnidad) Then
                                                            oOperacionDetalleInfo.ClaveUnidad = "H87"
                                                        End If
                                                        oOperacionDetalleInfo.Descripcion = orideta.Rows(i).Item("partdesc").ToString.Trim
                                                        '----------------------------- CAMBIADO ----------------------------------'
                                                        oOperacionDetalleInfo.ValorUnitario = DiscAmtDet.Rows(i).Item("discprc_text").ToString.Trim
                                                        ' The unit value here is the discounted price
                                                        ' (discprc) and Importe is recomputed as quantity
                                                        ' times that price, e.g. 2 x 45.50 = 91.00.
                                                        oOperacionDetalleInfo.Importe = oOperacionDetalleInfo.Cantidad * oOperacionDetalleInfo.ValorUnitario
                                                        ' The extended price from the XML is kept only for
                                                        ' the zero-amount test further down; it is not used
                                                        ' as the line amount.
                                                        Dim ImporteXML As Decimal = extPrice.Rows(i).Item("extprice_text").ToString.Trim
                                                        ' The discount percentage is forced to 0, so
                                                        ' DescuentoImporte always comes out as 0 and the
                                                        ' discount is already built into the unit value.
                                                        oOperacionDetalleInfo.DescuentoPorciento = 0
                                                        oOperacionDetalleInfo.DescuentoImporte = oOperacionDetalleInfo.Importe * (oOperacionDetalleInfo.DescuentoPorciento / 100)
                                                        ' The VAT rate is read per line from taxDet at the
                                                        ' same row index, unlike the header tax entry, which
                                                        ' always uses row 0.
                                                        oOperacionDetalleInfo.IvaPorciento = taxDet.Rows(i).Item("taxpct_Text").ToString.Trim
                                                        ' VAT is (Importe - DescuentoImporte) x rate / 100,
                                                        ' e.g. (91.00 - 0) x 16 / 100 = 14.56.
                                                        oOperacionDetalleInfo.IvaImporte = (oOperacionDetalleInfo.Importe - oOperacionDetalleInfo.DescuentoImporte) * (oOperacionDetalleInfo.IvaPorciento / 100)
                                                        ' Records the inputs and result of the VAT formula
                                                        ' for this product in the per-line log buffer.
                                                        buffer += String.Format("Producto {3}:    |Calcula Ivaimporte: Detalle.IvaImporte = ((Detalle.Importe[{0}] - Detalle.DescuentoImporte[{1}]) * (Detalle.IvaPorciento[{2}] / 100)) = {4}  ", oOperacionDetalleInfo.Importe, oOperacionDetalleInfo.DescuentoImporte, oOperacionDetalleInfo.IvaPorciento, oOperacionDetalleInfo.Identificacion, oOperacionDetalleInfo.IvaImporte)
                                                        ' ExtraNumerico1 keeps the ordered quantity and
                                                        ' ExtraNumerico2 the undiscounted list price, next
                                                        ' to the discounted unit value.
                                                        oOperacionDetalleInfo.ExtraNumerico1 = origQty.Rows(i).Item("ordqty_text").ToString.Trim
                                                        oOperacionDetalleInfo.ExtraNumerico2 = unitPrice.Rows(i).Item("unitprc_text").ToString.Trim
                                                        ' The raw pedimento fields joined with commas,
                                                        ' including empty ones; the formatted version goes
                                                        ' to Pedimento below.
                                                        oOperacionDetalleInfo.Observaciones = orideta.Rows(i).Item("ped1").ToString.Trim + "," + orideta.Rows(i).Item("ped2").ToString.Trim + "," + orideta.Rows(i).Item("ped3").ToString.Trim

                                                        '-----------------------CAMBIADO-----------------------'
                                                        Dim index As Integer = 0
                                                        ' Pedimento values are collected from the three
                                                        ' fields, formatted and joined into Pedimento
                                                        ' without the empty ones.
                                                        Dim toWrite As String = orideta.Rows(i).Item("ped1").ToString.Trim
                                                        Dim toWrite2 As String = orideta.Rows(i).Item("ped2").ToString.Trim
                                                        Dim toWrite3 As String = orideta.Rows(i).Item("ped3").ToString.Trim
                                                        ' Only non-empty fields are added, so Pedimento
                                                        ' never has empty entries between commas.
                                                        Dim pedimentos As New System.Collections.Generic.List(Of String)
                                                        If Not String.IsNullOrEmpty(toWrite) Then
                                                            pedimentos.Add(toWrite)
                                                        End If
                                                        If Not String.IsNullOrEmpty(toWrite2) Then
                                                            pedimentos.Add(toWrite2)
                                                        End If
                                                        If Not String.IsNullOrEmpty(toWrite3) Then
                                                            pedimentos.Add(toWrite3)
                                                        End If
                                                        If pedimentos IsNot Nothing AndAlso pedimentos.Count > 0 Then
                                                            For Each ped In pedimentos
                                                                ' A value with no double space gets double spaces
                                                                ' inserted at positions 2, 6 and 12 of the growing
                                                                ' string, e.g. "123456789012345" becomes "12  34
                                                                ' 5678  9012345"; a value of fewer than 12
                                                                ' characters makes Insert throw and aborts the file.
                                                                If Not ped.Contains("  ") Then
                                                                    ped = ped.Insert(2, "  ")
                                                                    ped = ped.Insert(6, "  ")
                                                                    ped = ped.Insert(12, "  ")
                                                                End If
                                                                ' The first value is appended without a leading
                                                                ' comma and the rest with one; in Visual Basic,
                                                                ' appending to a Nothing string yields just the
                                                                ' appended text.
                                                                If index = 0 Then
                                                                    oOperacionDetalleInfo.Pedimento += ped
                                                                Else
                                                                    oOperacionDetalleInfo.Pedimento += "," + ped

                                                                End If
                                                                index += 1

                                                            Next
                                                        End If
                                                        ' Backordered lines are kept out of the CFD with
                                                        ' every amount, the VAT and the quantity zeroed and
                                                        ' the note "Productos pendientes por enviar", while
                                                        ' the ordered quantity in ExtraNumerico1 stays.
                                                        If orideta.Rows(i).Item("bkotext").ToString.Trim <> "" Then
                                                            oOperacionDetalleInfo.ExcluirDelCFD = True
                                                            oOperacionDetalleInfo.Cantidad = 0
                                                            oOperacionDetalleInfo.Unidades = "-"
                                                            oOperacionDetalleInfo.ValorUnitario = 0
                                                            oOperacionDetalleInfo.Importe = 0
                                                            oOperacionDetalleInfo.DescuentoPorciento = 0
                                                            oOperacionDetalleInfo.DescuentoImporte = 0
                                                            oOperacionDetalleInfo.IvaImporte = 0
                                                            oOperacionDetalleInfo.ExtraNumerico1 = oOperacionDetalleInfo.ExtraNumerico1
                                                            oOperacionDetalleInfo.ExtraNumerico2 = 0
                                                            oOperacionDetalleInfo.Observaciones2 = "Productos pendientes por enviar"
                                                        End If
                                                        ' This note goes into the log for every line,
                                                        ' whether or not it was backordered.
                                                        buffer += String.Format("| Es pendiente de enviar IvaImporte = 0   ")
                                                        ' A positive rate with no positive VAT, e.g. a
                                                        ' zero-amount or backordered line, has its rate
                                                        ' reset to 0, so the line does not declare a rate
                                                        ' without tax.
                                                        If oOperacionDetalleInfo.IvaPorciento > 0 AndAlso oOperacionDetalleInfo.IvaImporte <= 0 Then
                                                            oOperacionDetalleInfo.IvaPorciento = 0
                                                            buffer += String.Format("| Si IVAPorciento > 0 y IvaImporte <= 0 entonces IvaPorciento = 0   ")
                                                        End If

                                                        ' Three-way choice that decides whether a line
                                                        ' counts toward the header: the first two branches
                                                        ' keep the line out of the CFD but printed and leave
                                                        ' the totals untouched, and only the last adds the
                                                        ' line's amounts.
                                                        If oOperacionDetalleInfo.ValorUnitario = 0 AndAlso oOperacionDetalleInfo.DescuentoPorciento = 100 Then
                                                            oOperacionDetalleInfo.ExcluirDelCFD = True
                                                            oOperacionDetalleInfo.ExcluirDeImpresion = False

                                                        ElseIf ImporteXML = 0 AndAlso oOperacionDetalleInfo.DescuentoPorciento = 0 Then
                                                            ' When the XML extended price is 0, the computed
                                                            ' amount is replaced by 0 and VAT cleared, e.g. 2 x
                                                            ' 10 = 20 becomes 0, so a line charged at nothing
                                                            ' adds nothing.
                                                            oOperacionDetalleInfo.ExcluirDelCFD = True
                                                            oOperacionDetalleInfo.ExcluirDeImpresion = False
                                                            oOperacionDetalleInfo.Importe = ImporteXML
                                                            oOperacionDetalleInfo.IvaPorciento = 0
                                                            oOperacionDetalleInfo.IvaImporte = 0
                                                            buffer += String.Format("| Si ImporteXML = 0 y DescuentoPorciento = 0 entonces se excluye del CFD y IvaImporte = 0   ")
                                                        Else
                                                            ' Only lines that reach this branch feed Subtotal,
                                                            ' DescuentoImporte and TotalIva, which were reset or
                                                            ' freshly created before the loop.
                                                            documentoImportado.Subtotal += oOperacionDetalleInfo.Importe
                                                            documentoImportado.DescuentoImporte += oOperacionDetalleInfo.DescuentoImporte
                                                            documentoImportado.TotalIva += oOperacionDetalleInfo.IvaImporte
                                                        End If
                                                        ' Excluded lines are still added to Detalle; only
                                                        ' the header totals skip them.
                                                        .Detalle.Add(oOperacionDetalleInfo)



                                                        ' Writes this line's trace to the log and empties
                                                        ' the buffer for the next row.
                                                        AppendToLogFile(buffer)
                                                        buffer = ""
                                                    End If
                                                Next

                                                ' A nonzero freight amount becomes a hidden line
                                                ' with fixed code "GDE" and fixed product and unit
                                                ' keys, and it adds its amount, discount and VAT to
                                                ' the header.
                                                If documentoImportado.ExtraNumerico1 <> 0 AndAlso documentoImportado.Detalle IsNot Nothing Then
                                                    Dim oOperacionDetalleInfo As New CLS_OperacionDetalleInfo
                                                    oOperacionDetalleInfo.Cantidad = 1
                                                    oOperacionDetalleInfo.Unidades = "NO APLICA"
                                                    oOperacionDetalleInfo.Codigo = "GDE"
                                                    oOperacionDetalleInfo.Identificacion = "GDE"
                                                    oOperacionDetalleInfo.Descripcion = "GASTOS DE ENVIO"
                                                    oOperacionDetalleInfo.ClaveProdServ = "78102203"
                                                    oOperacionDetalleInfo.ClaveUnidad = "E48"
                                                    oOperacionDetalleInfo.ValorUnitario = documentoImportado.ExtraNumerico1
                                                    oOperacionDetalleInfo.Importe = oOperacionDetalleInfo.Cantidad * oOperacionDetalleInfo.ValorUnitario
                                                    oOperacionDetalleInfo.DescuentoPorciento = 0
                                                    ' Freight discount is always 0 because its
                                                    ' percentage is set to 0 just above.
                                                    oOperacionDetalleInfo.DescuentoImporte = oOperacionDetalleInfo.Importe * (oOperacionDetalleInfo.DescuentoPorciento / 100)

                                                    ' Freight gets 16% VAT unless the receiver RFC
                                                    ' equals "XEXX010101000"; e.g. freight 200 gives IVA
                                                    ' 32 and raises Subtotal by 200 and TotalIva by 32.
                                                    If documentoImportado.Receptor.Rfc <> "XEXX010101000" Then
                                                        oOperacionDetalleInfo.IvaPorciento = 16
                                                        oOperacionDetalleInfo.IvaImporte = (oOperacionDetalleInfo.Importe - oOperacionDetalleInfo.DescuentoImporte) * (oOperacionDetalleInfo.IvaPorciento / 100)
                                                    End If

                                                    ' The freight line is hidden from printing but still
                                                    ' goes into the CFD and the totals.
                                                    oOperacionDetalleInfo.ExcluirDeImpresion = True

                                                    AppendToLogFile(String.Format("Producto GDE:  |IVA = ((detalle.Importe[{0}] - detalle.DescuentoImporte[{1}]) * (detalle.IvaPorciento[{2}] / 100)) = {3}",
                                                                                  oOperacionDetalleInfo.Importe, oOperacionDetalleInfo.DescuentoImporte, oOperacionDetalleInfo.IvaPorciento, oOperacionDetalleInfo.IvaImporte))

                                                    documentoImportado.Detalle.Add(oOperacionDetalleInfo)
                                                    documentoImportado.Subtotal += oOperacionDetalleInfo.Importe
                                                    documentoImportado.DescuentoImporte += oOperacionDetalleInfo.DescuentoImporte
                                                    documentoImportado.TotalIva += oOperacionDetalleInfo.IvaImporte
                                                End If

                                                ' Logs the VAT total after every line and the
                                                ' freight have been added.
                                                AppendToLogFile(String.Format("TotalIva: {0}", .TotalIva))


                                                ' The grand total is derived, not read from the XML:
                                                ' Subtotal - Descuento + IVA - IVA retained - ISR
                                                ' retained, e.g. 291.00 - 0 + 46.56 - 0 - 0 =
                                                ' 337.56.
                                                .TotalImporte = .Subtotal - .DescuentoImporte + .TotalIva - .IvaRetenido - .IsrRetenido


                                                ' Same monthly per-series processed folder as
                                                ' ImportDocuments, built from the input directory,
                                                ' "_" plus year and month, and the series.
                                                carpetaProcesados = String.Format("{0}{1}\{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), folioFacturakSerie + "\")

                                                ' Creates the monthly series folder, with any
                                                ' missing parents, the first time it is needed.
                                                If Not Directory.Exists(carpetaProcesados) Then
                                                    Directory.CreateDirectory(carpetaProcesados)
                                                End If


                                                ' Used only to check for and delete an earlier copy
                                                ' with the same name before the move.
                                                Dim filePathProcesados = Path.Combine(carpetaProcesados, archivo.Name)

                                                ' File.Move throws when the destination exists, so
                                                ' an earlier file with the same name in this month's
                                                ' folder is deleted and replaced.
                                                If File.Exists(filePathProcesados) Then
                                                    File.Delete(filePathProcesados)
                                                End If

                                                'Mover el archivo a procesados
                                                File.Move(filePath, String.Format("{0}{1}", Funciones.mod_path_(carpetaProcesados), archivo.Name))


                                                ' Stores the entity after the file has been moved;
                                                ' if Insert fails, the catch runs with the file
                                                ' already in the processed folder.
                                                Insert(documentoImportado)

                                            End With

                                        End If
                                    End If


                                Catch ex As Exception
                                    Dim errorMessage As String = "ErrorImportacion:" + archivo.Name + ":" + ex.Message
                                    ex = New CoreException(ex.Message, errorMessage)

                                    ' Receives the file name and the current value of
                                    ' carpetaProcesados, which may still belong to an earlier file
                                    ' if this one failed before the folder was computed.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(archivo.Name, carpetaProcesados)
                                    ' Sends an error mail with the file name in the subject and an
                                    ' empty body, and the loop then goes on with the next file.
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + archivo.Name, "")
                                    ' Records the detailed error text; the wrapped exception
                                    ' itself is not rethrown.
                                    SetNewMensaje(errorMessage)

                                End Try

                            Next
                        End If
                    Else
                        ' Raised when the configuration has no input directory; the outer catch
                        ' prefixes and rethrows it.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    ' Raised when the shared configuration has not been loaded.
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If

            Catch ex As Exception
                ' Rethrown as a plain Exception with only the prefixed message, after writing it
                ' to the console.
                Dim msg As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Sub

        ''' <summary>
        ''' Appends one timestamped line to a daily log file under the process's current directory,
        ''' creating the folder and file when missing; it opens and closes the file on every call.
        ''' </summary>
        Private Sub AppendToLogFile(Message As String)
            ' The folder lives under Environment.CurrentDirectory, so where logs land depends on
            ' the working directory of the process.
            Dim directroOut As String = IO.Path.Combine(Environment.CurrentDirectory, "eFactTMP\\Log\\")
            If Not IO.Directory.Exists(directroOut) Then
                IO.Directory.CreateDirectory(directroOut)
            End If

            ' The formatted name already begins with the absolute folder path, so Path.Combine
            ' returns it unchanged and the result is one file per day, "Log" plus year, month and
            ' day plus ".txt".
            Dim logFile As String = IO.Path.Combine(directroOut, String.Format("{0}Log{1}.txt", directroOut, Date.Now.ToString("yyyyMMdd")))

            Dim w As IO.StreamWriter
            ' CreateText starts a new file and AppendText continues an existing one, so each day's
            ' entries accumulate in one file.
            If (Not IO.File.Exists(logFile)) Then
                w = IO.File.CreateText(logFile)
            Else
                w = IO.File.AppendText(logFile)
            End If

            ' Each entry is the current date and time in the default format, " - " and the
            ' message.
            w.WriteLine(String.Format("{0} - {1}", Date.Now.ToString, Message))

            ' Flush and Close run on every call, so each entry is on disk before the import goes
            ' on.
            w.Flush()
            w.Close()

        End Sub
    End Class


End Namespace
