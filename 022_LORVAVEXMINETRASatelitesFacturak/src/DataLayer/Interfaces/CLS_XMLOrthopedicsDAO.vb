' Imports sales invoices and credit notes from XML files in the configured input directory and
' stores each one as a generic interface operation through the inherited Insert. ImportDocuments
' and ImportDocuments_CFDIv33 follow the same path for each file. They list the directory and read
' each .xml file into a DataSet whose tables are taken by position. They fill a
' CLS_InterfaseGenericOperationInfo header from row 0 and one detail line per row of table 0, and
' add a freight line when freight is non-zero. Each file is then moved into an archive folder for
' its month and document type, and only after that is Insert called. The CFDI 3.3 variant also
' looks up product classification keys, formats customs references, computes discount, IVA and
' totals line by line, and writes that arithmetic through AppendToLogFile. A failure on one file
' is reported and the loop moves to the next file; only a missing configuration or input directory
' stops the whole run.
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Interfases
Imports LORVAVEX.MINETRA.Satelites.Facturak.Interfases.Configuracion
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.OperacionesComunes
Imports CoreDataLayer.Util
Imports CoreLogicLayer.Util

Namespace DataLayer.Interfaces
#Region "CLASS: CLS_XMLOrthopedicsDAO"
    Partial Public Class CLS_XMLOrthopedicsDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "Constructors"

        ''' <summary>
        ''' Defers entirely to the base CLS_GenericSQLInterfaseDAO constructor; this class declares
        ''' no fields, so nothing else is initialised here.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Passes the connection string straight to the base class. Database access below goes
        ''' through inherited members such as GetGenericSQLOperation and Insert.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

#End Region

#Region "Miembros"

#Region "ImportDocuments"

#Region "Method: CLS_ORTHOPEDICS"

        ''' <summary>
        ''' Imports every .xml file in gSystemConfig.InputDirectory using the older table layout:
        ''' invoice number in table 15, and order number, release and ship weight in tables 12 to
        ''' 14. Header subtotal, tax rate, tax and total are copied as the XML gives them, not
        ''' recomputed; only freight is added to the subtotal afterwards. Throws only when the
        ''' configuration or the input directory is missing, because per-file errors are handled
        ''' inside the loop.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                '*************************************************************************
                'VALIDACIONES
                '*************************************************************************
                If Not (gSystemConfig Is Nothing) Then
                    ' Both checks run before any file access. When either fails, the exception
                    ' thrown below is caught by the outer handler, prefixed and rethrown, so a
                    ' caller sees one exception and no file is touched.
                    If Not (String.IsNullOrEmpty(gSystemConfig.InputDirectory)) Then

                        '*************************************************************************
                        'VARIABLES
                        '*************************************************************************
                        Dim strMoveFilePath As String = ""
                        ' GetFiles returns only files directly inside the input directory, not
                        ' files in its subfolders. It returns every extension; the .xml filter is
                        ' applied per file, so other files are left where they are.
                        Dim files() As String = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)

                        '*************************************************************************
                        'PROCESO
                        '*************************************************************************
                        'Buscando Documentos
                        If Not files Is Nothing AndAlso files.Length > 0 Then
                            ' strMoveFilePath is declared outside this loop. When a file fails
                            ' before its own archive path is built, the error handler therefore
                            ' receives either the empty initial value or the path left by the
                            ' previous file.
                            For Each FilePath As String In files
                                Dim fi As New System.IO.FileInfo(FilePath)
                                ' Each file has its own Try, so a malformed file, a missing table
                                ' or column, a bad number or a failed Insert is reported and the
                                ' loop goes on with the next file.
                                Try
                                    '*************************************************************************
                                    'Procesando Archivos
                                    '*************************************************************************
                                    If String.Compare(fi.Extension, ".xml", True) = 0 Then

                                        '*************************************************************************
                                        'Cargando Datos
                                        '*************************************************************************
                                        Dim ds As DataSet = New DataSet
                                        ' ReadXml infers one DataTable per repeated element group.
                                        ' Everything below depends on that inference giving a
                                        ' fixed table order, because tables are taken by index,
                                        ' not by name.
                                        ds.ReadXml(FilePath)

                                        ' Only an empty DataSet is skipped here. A file that
                                        ' yields fewer than 16 tables passes this test and then
                                        ' throws IndexOutOfRangeException on the first missing
                                        ' index, which the per-file handler catches.
                                        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then

                                            ' Row 0 of table 0 carries the header fields, and each
                                            ' row of table 0 is also a document line. Tables 6 to
                                            ' 11 are read with the same row index in the detail
                                            ' loop, so they need at least as many rows as table 0.
                                            Dim dt0 As DataTable = ds.Tables(0)

                                            ' In this layout the invoice text is in table 15, and
                                            ' order number, release and shipping weight are in
                                            ' tables 12, 13 and 14. The CFDI 3.3 method reads the
                                            ' same fields one table later.
                                            Dim dt15 As DataTable = ds.Tables(15)
                                            Dim dt_ordnbr_text As DataTable = ds.Tables(12)
                                            Dim dt_ordrls_text As DataTable = ds.Tables(13)
                                            Dim dt_ShpWgt_text As DataTable = ds.Tables(14)

                                            Dim dt1 As DataTable = ds.Tables(1)
                                            Dim dt2 As DataTable = ds.Tables(2)
                                            Dim dt3 As DataTable = ds.Tables(3)
                                            Dim dt4 As DataTable = ds.Tables(4)
                                            Dim dt5 As DataTable = ds.Tables(5)
                                            Dim dt6 As DataTable = ds.Tables(6)
                                            Dim dt7 As DataTable = ds.Tables(7)
                                            Dim dt8 As DataTable = ds.Tables(8)
                                            Dim dt9 As DataTable = ds.Tables(9)
                                            Dim dt10 As DataTable = ds.Tables(10)
                                            Dim dt11 As DataTable = ds.Tables(11)

                                            Dim Interfase As CLS_InterfaseGenericOperationInfo

                                            '*************************************************************************
                                            'DOCUMENTOS DE VENTA
                                            '*************************************************************************  
                                            Dim lbl_invoice_text As String = dt15.Rows(0)("Invoice_text").ToString.Trim

                                            ' A doctype of "1" is an invoice ("F"). Any other
                                            ' value, including an empty one, is treated as a
                                            ' credit note ("NC"). The same string becomes
                                            ' FolioSerie, selects the series and names the archive
                                            ' subfolder.
                                            Dim tipodocumento As String = ""
                                            If dt0.Rows(0)("doctype").ToString.Trim = "1" Then
                                                tipodocumento = "F"
                                            Else
                                                tipodocumento = "NC"
                                            End If

                                            ' Looks up an existing operation by invoice number and
                                            ' document type, so a reimported file refills that
                                            ' operation instead of creating a second one. When the
                                            ' lookup returns Nothing, a new object is used.
                                            Interfase = GetGenericSQLOperation(lbl_invoice_text, tipodocumento)

                                            If Interfase Is Nothing Then
                                                Interfase = New CLS_InterfaseGenericOperationInfo
                                            End If

                                            '-------------------------------------------------------------------------------------------------
                                            'ENCABEZADO
                                            '-------------------------------------------------------------------------------------------------

                                            With Interfase
                                                ' Both dates take the moment of import, not a date
                                                ' from the file; the XML order date is kept only as
                                                ' text in Observaciones1.
                                                .FechaFactura = Now()
                                                .InvoiceDate = Now()
                                                .FolioSerie = tipodocumento
                                                .NumeroControl = lbl_invoice_text
                                                ' Order number and release are joined with a hyphen,
                                                ' for example "12345" and "2" give "12345-2".
                                                .NumeroOrden = dt_ordnbr_text.Rows(0)("ordnbr_text").ToString.Trim & "-" & dt_ordrls_text.Rows(0)("ordrls_text").ToString.Trim
                                                ' Payment conditions, payment form and currency are
                                                ' fixed for every file in this layout; only the
                                                ' payment method comes from the XML.
                                                .CondicionesPago = "UNA SOLA EXHIBICIÓN"
                                                .FormaPago = "CONTADO"
                                                .MetodoPago = dt0.Rows(0)("pymtdesc").ToString.Trim
                                                .Moneda = "MXN"
                                                .NumCtaPago = dt0.Rows(0)("cusbank").ToString.Trim
                                                .Observaciones1 = dt0.Rows(0)("orddte").ToString.Trim
                                                .Observaciones2 = dt0.Rows(0)("baname").ToString.Trim
                                                ' Tracking number, carrier and shipping weight are
                                                ' packed into one pipe-separated field. The next
                                                ' line packs twelve bill-to and ship-to values the
                                                ' same way, and anything that reads these fields
                                                ' back depends on that order.
                                                .Observaciones3 = dt0.Rows(0)("tracknbr").ToString.Trim & "|" & dt0.Rows(0)("carrier").ToString.Trim & "|" & dt_ShpWgt_text.Rows(0)("shpwgt_text").ToString.Trim
                                                .Observaciones4 = dt0.Rows(0)("btphone").ToString.Trim & "|" & dt0.Rows(0)("billid").ToString.Trim & "|" & dt0.Rows(0)("shipid").ToString.Trim & "|" & dt0.Rows(0)("stname").ToString.Trim & "|" & dt0.Rows(0)("stadr1").ToString.Trim & "|" & dt0.Rows(0)("stadr2").ToString.Trim & "|" & dt0.Rows(0)("stadr3").ToString.Trim & "|" & dt0.Rows(0)("stcity").ToString.Trim & "|" & dt0.Rows(0)("ststate").ToString.Trim & "|" & dt0.Rows(0)("stpostal").ToString.Trim & "|" & dt0.Rows(0)("stcntryd").ToString.Trim & "|" & dt0.Rows(0)("stphone").ToString.Trim
                                                .Observaciones5 = dt0.Rows(0)("custref").ToString.Trim 'SALES PERSON
                                                .Paridad = 0
                                                ' Header amounts come straight from their own
                                                ' single-row tables: subtotal from table 2, tax rate
                                                ' from table 1, tax from table 3, total from table 4
                                                ' and freight from table 5. This method never
                                                ' recalculates them from the lines.
                                                .Subtotal = dt2.Rows(0)("subtotal_Text").ToString.Trim
                                                .TasaIva = dt1.Rows(0)("taxpct_Text").ToString.Trim
                                                .TotalIva = dt3.Rows(0)("taxamt_text").ToString.Trim
                                                .TotalImporte = dt4.Rows(0)("total_text").ToString.Trim
                                                ' Freight is first stored on the header. After the
                                                ' line loop it becomes an extra detail line when it
                                                ' is non-zero.
                                                .ExtraNumerico1 = dt5.Rows(0)("freight_text").ToString.Trim

                                                'Tipo de Comprobante
                                                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                                                ' The voucher type is looked up by the key "F" or
                                                ' "CR", and its Descripcion is then overwritten with
                                                ' that key. If the lookup returned Nothing, setting
                                                ' Descripcion would throw and the file would be
                                                ' handled as failed.
                                                If dt0.Rows(0)("doctype").ToString.Trim = "1" Then
                                                    .TipoComprobante = TipoComprobanteBAL.GetTipoComprobanteByClave("F")
                                                    .TipoComprobante.Descripcion = "F"
                                                Else
                                                    .TipoComprobante = TipoComprobanteBAL.GetTipoComprobanteByClave("CR") 'DEV DE VTAS
                                                    .TipoComprobante.Descripcion = "CR"
                                                End If

                                                'SUCURSAL
                                                Dim SucursalBAL As New CLS_SucursalBAL
                                                ' Branch 1 is used for every file, both as the
                                                ' issuing branch and as the place of issue.
                                                .Sucursal = SucursalBAL.GetSucursal(1)
                                                .ExpedidoEn = .Sucursal

                                                'SERIES
                                                Dim SerieBAL As New CLS_SerieBAL
                                                ' The series is resolved from FolioSerie, so
                                                ' invoices draw on the series named "F" and credit
                                                ' notes on "NC".
                                                .Serie = SerieBAL.GetSeriesBySerie(.FolioSerie)

                                                'CLIENTE
                                                .Receptor.ClaveCliente = dt0.Rows(0)("custnbr").ToString.Trim
                                                ' The bill-to name fills both the legal name and the
                                                ' trade name of the receiver.
                                                .Receptor.Rfc = dt0.Rows(0)("taxid").ToString.Trim
                                                .Receptor.RazonSocial = dt0.Rows(0)("btname").ToString.Trim
                                                .Receptor.NombreComercial = dt0.Rows(0)("btname").ToString.Trim

                                                'DOMICILIO FISCAL RECEPTOR
                                                .Receptor.DomicilioFical.Calle = IIf(dt0.Rows(0)("btadr1").ToString.Trim = "", ".", dt0.Rows(0)("btadr1").ToString.Trim)
                                                ' Empty street, colony, locality and postal code are
                                                ' replaced by "." and the exterior number is always
                                                ' "."; city, state and country are copied even when
                                                ' empty.
                                                .Receptor.DomicilioFical.Colonia = IIf(dt0.Rows(0)("btadr2").ToString.Trim = "", ".", dt0.Rows(0)("btadr2").ToString.Trim)
                                                .Receptor.DomicilioFical.Localidad = IIf(dt0.Rows(0)("btadr3").ToString.Trim = "", ".", dt0.Rows(0)("btadr3").ToString.Trim)
                                                .Receptor.DomicilioFical.noExterior = "."
                                                .Receptor.DomicilioFical.CodigoPostal = IIf(dt0.Rows(0)("btpostal").ToString.Trim = "", ".", dt0.Rows(0)("btpostal").ToString.Trim)
                                                .Receptor.DomicilioFical.Municipio = dt0.Rows(0)("btcity").ToString.Trim
                                                .Receptor.DomicilioFical.Estado = dt0.Rows(0)("btstate").ToString.Trim
                                                .Receptor.DomicilioFical.Pais = dt0.Rows(0)("btctryd").ToString.Trim
                                                .Receptor.Email = dt0.Rows(0)("custemail").ToString.Trim

                                                'Impuestos
                                                Dim impuesto As New CLS_ImpuestoInfo
                                                ' One tax entry is added, built from the header tax
                                                ' amount in table 3 and the rate in table 1.
                                                impuesto.Importe = dt3.Rows(0)("taxamt_text").ToString.Trim
                                                impuesto.Tasa = dt1.Rows(0)("taxpct_text").ToString.Trim
                                                .Impuestos.Add(impuesto)

                                                .FacturakFileNameTXT = fi.Name

                                                '-------------------------------------------------------------------------------------------------
                                                'DETALLE
                                                '-------------------------------------------------------------------------------------------------

                                                .Detalle.Clear()

                                                Dim idx As Integer = 0
                                                Dim destFile As String

                                                ' Lines are driven by the row count of table 0. The
                                                ' same row idx in tables 6 to 11 supplies shipped
                                                ' quantity, unit price, extended price, discount
                                                ' percent, ordered quantity and discounted price for
                                                ' that line.
                                                For idx = 0 To dt0.Rows.Count - 1

                                                    ' doctype is read from the header row, so this
                                                    ' decision applies to the whole document. For a
                                                    ' credit note, row 0 produces no line and lines
                                                    ' start at row 1; for an invoice, row 0 is also the
                                                    ' first line.
                                                    If dt0.Rows(0)("doctype").ToString.Trim <> "1" Then
                                                        If idx = 0 Then Continue For
                                                    End If

                                                    Dim Dtl As New CLS_OperacionDetalleInfo

                                                    'VENTAS
                                                    Dtl.Cantidad = dt6.Rows(idx)("shipqty_text").ToString.Trim
                                                    Dtl.Unidades = dt0.Rows(idx)("um").ToString.Trim
                                                    Dtl.Codigo = dt0.Rows(idx)("item").ToString.Trim
                                                    Dtl.Descripcion = dt0.Rows(idx)("partdesc").ToString.Trim
                                                    Dtl.ValorUnitario = dt7.Rows(idx)("unitprc_text").ToString.Trim
                                                    Dtl.Importe = dt8.Rows(idx)("extprice_text").ToString.Trim 'PRECIO FINAL (PRECIO UNIT*CANT UNIT)
                                                    ' CType to Decimal throws on an empty or non-numeric
                                                    ' discount percentage, and that fails the whole
                                                    ' file.
                                                    Dtl.DescuentoPorciento = CType(dt9.Rows(idx)("itmdiscpct_Text").ToString.Trim, Decimal)

                                                    ' A line whose extended price is zero or negative is
                                                    ' kept in Detalle but flagged: excluded from the
                                                    ' CFD, still printed.
                                                    If Dtl.Importe <= 0 Then
                                                        Dtl.ExcluirDelCFD = True
                                                        Dtl.ExcluirDeImpresion = False
                                                    End If


                                                    ' The discount amount is the extended price minus
                                                    ' the discounted price, both turned into numbers by
                                                    ' Visual Basic's implicit conversion of the text.
                                                    ' For example, 500 and 450 give 50.
                                                    Dtl.DescuentoImporte = dt8.Rows(idx)("extprice_text").ToString.Trim - dt11.Rows(idx)("discprc_Text").ToString.Trim

                                                    Dtl.ExtraNumerico1 = dt10.Rows(idx)("ordqty_text").ToString.Trim
                                                    Dtl.ExtraNumerico2 = dt11.Rows(idx)("discprc_text").ToString.Trim

                                                    ' The three customs-reference fields are joined with
                                                    ' commas even when empty, so a single value "A"
                                                    ' gives "A,,".
                                                    Dtl.Observaciones = dt0.Rows(idx)("ped1").ToString.Trim & "," & dt0.Rows(idx)("ped2").ToString.Trim & "," & dt0.Rows(idx)("ped3").ToString.Trim

                                                    Dim Dtlbkotext As String = ""
                                                    Dtlbkotext = dt0.Rows(idx)("bkotext").ToString.Trim
                                                    ' A non-empty back-order text turns the line into an
                                                    ' informational row. It is excluded from the CFD,
                                                    ' quantity, price, amounts and discounts are zeroed
                                                    ' and the unit shows "-", while the ordered quantity
                                                    ' in ExtraNumerico1 is kept.
                                                    If Dtlbkotext <> "" Then
                                                        Dtl.ExcluirDelCFD = True
                                                        Dtl.Cantidad = 0
                                                        Dtl.Unidades = "-"
                                                        Dtl.ValorUnitario = 0
                                                        Dtl.Importe = 0
                                                        Dtl.DescuentoPorciento = 0
                                                        Dtl.DescuentoImporte = 0
                                                        Dtl.ExtraNumerico1 = Dtl.ExtraNumerico1
                                                        Dtl.ExtraNumerico2 = 0
                                                    End If

                                                    .Detalle.Add(Dtl)
                                                Next

                                                '-------------------------------------------------------------------------------------------------
                                                'GASTOS DE ENVIO
                                                '-------------------------------------------------------------------------------------------------
                                                If Not .ExtraNumerico1 = 0 Then
                                                    If Not .Detalle Is Nothing Then

                                                        'Gastos de Envio
                                                        Dim DtlFreigth As New CLS_OperacionDetalleInfo
                                                        ' The freight line has quantity 1 and unit price
                                                        ' equal to the freight amount, so its amount equals
                                                        ' the freight; it has no discount and the fixed code
                                                        ' "GDE".
                                                        DtlFreigth.Cantidad = 1
                                                        DtlFreigth.Unidades = "NO APLICA"
                                                        DtlFreigth.Codigo = "GDE"
                                                        DtlFreigth.Descripcion = "GASTOS DE ENVIO"
                                                        DtlFreigth.ValorUnitario = .ExtraNumerico1
                                                        DtlFreigth.Importe = DtlFreigth.Cantidad * DtlFreigth.ValorUnitario
                                                        DtlFreigth.DescuentoPorciento = 0
                                                        ' The freight line is flagged to be left off the
                                                        ' printout, although it still adds to Subtotal
                                                        ' below.
                                                        DtlFreigth.ExcluirDeImpresion = True
                                                        .Detalle.Add(DtlFreigth)
                                                        .Subtotal += DtlFreigth.Importe
                                                    End If
                                                End If

                                                ' Archive folder: the input directory as returned by
                                                ' mod_path_, then a suffix of an underscore, the
                                                ' four-digit year and the two-digit month, then the
                                                ' document type ("F" or "NC") as a subfolder. It is
                                                ' created the first time it is needed.
                                                strMoveFilePath = String.Format("{0}{1}\{2}", _
                                                mod_path_(gSystemConfig.InputDirectory), _
                                                Format(Now, "_yyyyMM"), _
                                                tipodocumento + "\")

                                                If Not System.IO.Directory.Exists(strMoveFilePath) Then
                                                    System.IO.Directory.CreateDirectory(strMoveFilePath)
                                                End If

                                                ' destFile names the target so that an earlier file
                                                ' with the same name can be deleted first. File.Move
                                                ' throws when the destination exists, so without the
                                                ' delete a file name imported twice in one month
                                                ' would fail.
                                                destFile = System.IO.Path.Combine(strMoveFilePath, fi.Name)

                                                ' To move a file or folder to a new location:
                                                If System.IO.File.Exists(destFile) Then
                                                    System.IO.File.Delete(destFile)
                                                End If
                                                ' The file is moved before Insert runs. An exception
                                                ' from Insert therefore reaches the handler with the
                                                ' file already in the archive folder.
                                                System.IO.File.Move(FilePath, String.Format("{0}{1}", _
                                                 mod_path_(strMoveFilePath), _
                                                 fi.Name))
                                                '*************************************************************************
                                                'ACTUALIZANDO BASES DE DATOS CREANDO NUEVAS OPERACIONES
                                                '*************************************************************************
                                                Insert(Interfase)
                                            End With
                                        End If
                                    End If
                                    '*************************************************************************
                                Catch ex As Exception
                                    ' The detail text names the file and the error message, and ex
                                    ' is replaced by a CoreException built from them. The file
                                    ' name and the current strMoveFilePath go to the error-move
                                    ' routine, an error mail is sent, and the message is recorded
                                    ' through SetNewMensaje; then the loop continues.
                                    Dim DetailError As String = "ErrorImportacion:" + fi.Name + ":" + ex.Message
                                    ex = New CoreException(ex.Message, DetailError)

                                    CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, strMoveFilePath)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + fi.Name, "")

                                    SetNewMensaje(DetailError)
                                End Try
                                '*************************************************************************
                            Next 'End For : Buscando Documentos
                        End If
                        '*************************************************************************
                    Else
                        ' Raised when the configuration has no input directory; the outer handler
                        ' below catches it.
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
                '*************************************************************************
            Catch ex As Exception
                ' Outer handler: configuration errors and failures while listing the directory end
                ' up here. They are written to the console with a fixed prefix and rethrown as a
                ' plain Exception that carries only that message.
                Dim msg As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)

                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

#End Region

#Region "Method: CFD_33"
        ''' <summary>
        ''' CFDI 3.3 import. It uses the same directory scan, per-file error handling and archive
        ''' step as ImportDocuments, but reads the invoice number from table 16 and the order fields
        ''' from tables 13 to 15. Each line's amount, discount and IVA are recomputed and added into
        ''' Subtotal, DescuentoImporte and TotalIva. TotalImporte is derived from those sums instead
        ''' of being read from the XML, and each step is written to the daily log.
        ''' </summary>
        Public Sub ImportDocuments_CFDIv33()
            Try
                'Variables
                Dim strMoveFilePath As String
                '*************************************************************************
                'VALIDACIONES
                '*************************************************************************
                If Not (gSystemConfig Is Nothing) Then
                    If Not (String.IsNullOrEmpty(gSystemConfig.InputDirectory)) Then
                        strMoveFilePath = ""
                        Dim files() As String
                        files = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                        ' lmensajeadicional collects the calculation trace of one detail line; it
                        ' is written to the log and cleared at the end of each loop pass.
                        Dim lmensajeadicional As String = ""

                        If Not files Is Nothing AndAlso files.Length > 0 Then
                            For Each FilePath As String In files
                                Dim fi As New System.IO.FileInfo(FilePath)
                                Try
                                    If String.Compare(fi.Extension, ".xml", True) = 0 Then
                                        Dim ds As DataSet = New DataSet
                                        ds.ReadXml(FilePath)
                                        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
                                            Dim dt0 As DataTable = ds.Tables(0)
                                            ' In this layout the invoice text is in table 16, and
                                            ' tables 13, 14 and 15 hold order number, release and
                                            ' shipping weight.
                                            Dim dt16 As DataTable = ds.Tables(16) 'Datos Encabezado
                                            Dim dt13 As DataTable = ds.Tables(13)
                                            Dim dt14 As DataTable = ds.Tables(14)
                                            Dim dt15 As DataTable = ds.Tables(15)
                                            Dim dt1 As DataTable = ds.Tables(1)
                                            Dim dt2 As DataTable = ds.Tables(2)
                                            Dim dt3 As DataTable = ds.Tables(3)
                                            Dim dt4 As DataTable = ds.Tables(4)
                                            Dim dt5 As DataTable = ds.Tables(5)
                                            Dim dt6 As DataTable = ds.Tables(6)
                                            Dim dt7 As DataTable = ds.Tables(7)
                                            Dim dt8 As DataTable = ds.Tables(8)
                                            Dim dt9 As DataTable = ds.Tables(9)
                                            Dim dt10 As DataTable = ds.Tables(10)
                                            Dim dt11 As DataTable = ds.Tables(11)

                                            Dim Interfase As CLS_InterfaseGenericOperationInfo

                                            '*************************************************************************
                                            'DOCUMENTOS DE VENTA
                                            '*************************************************************************
                                            Dim NumeroFactura As String = dt16.Rows(0)("Invoice_text").ToString.Trim
                                            ' The invoice number is logged before any other field
                                            ' is read, so a file that fails later still leaves a
                                            ' trace of which invoice it was.
                                            AppendToLogFile(String.Format("Factura {0}", NumeroFactura))
                                            Dim TipoComprobante As String = ""
                                            If dt0.Rows(0)("doctype").ToString.Trim = "1" Then
                                                TipoComprobante = "F"
                                            Else
                                                TipoComprobante = "NC"
                                            End If

                                            Interfase = GetGenericSQLOperation(NumeroFactura, _
                                                                               TipoComprobante)

                                            ' When an existing operation is reused, its three
                                            ' totals are set to zero because this method adds to
                                            ' them line by line below. Without the reset, a
                                            ' reimport would add the new amounts on top of the
                                            ' stored ones.
                                            If Interfase Is Nothing Then
                                                Interfase = New CLS_InterfaseGenericOperationInfo
                                            Else
                                                Interfase.Subtotal = 0
                                                Interfase.DescuentoImporte = 0
                                                Interfase.TotalIva = 0
                                            End If


                                            '-------------------------------------------------------------------------------------------------
                                            'ENCABEZADO
                                            '-------------------------------------------------------------------------------------------------

                                            With Interfase
                                                .FechaFactura = Now()
                                                .InvoiceDate = Now()
                                                .FolioSerie = TipoComprobante
                                                ' Marks the operation as version 3.3. The CFDI use
                                                ' code depends on doctype: "G01" for "1", "G02" for
                                                ' anything else.
                                                .Version = "3.3"
                                                .UsoCFDI = IIf(dt0.Rows(0)("doctype").ToString.Trim = "1", "G01", "G02")
                                                .NumeroControl = NumeroFactura
                                                .NumeroOrden = dt13.Rows(0)("ordnbr_text").ToString.Trim & "-" & dt14.Rows(0)("ordrls_text").ToString.Trim
                                                ' Payment conditions and currency are fixed. Payment
                                                ' method and payment form come from two different
                                                ' columns, paymenttyp and pymtdesc, whereas the
                                                ' older method put pymtdesc into MetodoPago and a
                                                ' fixed value into FormaPago.
                                                .CondicionesPago = "CONTADO"
                                                .MetodoPago = dt0.Rows(0)("paymenttyp").ToString.Trim
                                                .FormaPago = dt0.Rows(0)("pymtdesc").ToString.Trim
                                                .Moneda = "MXN"
                                                .NumCtaPago = dt0.Rows(0)("cusbank").ToString.Trim
                                                .Observaciones1 = dt0.Rows(0)("orddte").ToString.Trim
                                                .Observaciones2 = dt0.Rows(0)("baname").ToString.Trim
                                                .Observaciones3 = dt0.Rows(0)("tracknbr").ToString.Trim & "|" & dt0.Rows(0)("carrier").ToString.Trim & "|" & dt15.Rows(0)("shpwgt_text").ToString.Trim
                                                .Observaciones4 = dt0.Rows(0)("btphone").ToString.Trim & "|" & dt0.Rows(0)("billid").ToString.Trim & "|" & dt0.Rows(0)("shipid").ToString.Trim & "|" & dt0.Rows(0)("stname").ToString.Trim & "|" & dt0.Rows(0)("stadr1").ToString.Trim & "|" & dt0.Rows(0)("stadr2").ToString.Trim & "|" & dt0.Rows(0)("stadr3").ToString.Trim & "|" & dt0.Rows(0)("stcity").ToString.Trim & "|" & dt0.Rows(0)("ststate").ToString.Trim & "|" & dt0.Rows(0)("stpostal").ToString.Trim & "|" & dt0.Rows(0)("stcntryd").ToString.Trim & "|" & dt0.Rows(0)("stphone").ToString.Trim
                                                .Observaciones5 = dt0.Rows(0)("custref").ToString.Trim
                                                .Paridad = 0
                                                ' Of the header amounts, only freight is read from
                                                ' the XML here; Subtotal, DescuentoImporte, TotalIva
                                                ' and TotalImporte are built from the lines further
                                                ' down.
                                                .ExtraNumerico1 = dt5.Rows(0)("freight_text").ToString.Trim

                                                'Tipo de Comprobante
                                                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                                                If dt0.Rows(0)("doctype").ToString.Trim = "1" Then
                                                    .TipoComprobante = TipoComprobanteBAL.GetTipoComprobanteByClave("F")
                                                    .TipoComprobante.Descripcion = "F"
                                                Else
                                                    .TipoComprobante = TipoComprobanteBAL.GetTipoComprobanteByClave("CR") 'DEV DE VTAS
                                                    .TipoComprobante.Descripcion = "CR"
                                                End If

                                                'SUCURSAL
                                                Dim SucursalBAL As New CLS_SucursalBAL
                                                .Sucursal = SucursalBAL.GetSucursal(1)
                                                .ExpedidoEn = .Sucursal
                                                ' The issuer RFC is taken from branch 1, the same
                                                ' branch used as place of issue.
                                                .RfcEmisor = .Sucursal.Rfc

                                                'SERIES
                                                Dim SerieBAL As New CLS_SerieBAL
                                                .Serie = SerieBAL.GetSeriesBySerie(.FolioSerie)

                                                'CLIENTE
                                                .Receptor.ClaveCliente = dt0.Rows(0)("custnbr").ToString.Trim
                                                .Receptor.Rfc = dt0.Rows(0)("taxid").ToString.Trim
                                                .Receptor.RazonSocial = dt0.Rows(0)("btname").ToString.Trim
                                                .Receptor.NombreComercial = dt0.Rows(0)("btname").ToString.Trim

                                                'DOMICILIO FISCAL RECEPTOR
                                                .Receptor.DomicilioFical.Calle = IIf(dt0.Rows(0)("btadr1").ToString.Trim = "", ".", dt0.Rows(0)("btadr1").ToString.Trim)
                                                .Receptor.DomicilioFical.Colonia = IIf(dt0.Rows(0)("btadr2").ToString.Trim = "", ".", dt0.Rows(0)("btadr2").ToString.Trim)
                                                .Receptor.DomicilioFical.Localidad = IIf(dt0.Rows(0)("btadr3").ToString.Trim = "", ".", dt0.Rows(0)("btadr3").ToString.Trim)
                                                .Receptor.DomicilioFical.noExterior = "."
                                                .Receptor.DomicilioFical.CodigoPostal = IIf(dt0.Rows(0)("btpostal").ToString.Trim = "", ".", dt0.Rows(0)("btpostal").ToString.Trim)
                                                .Receptor.DomicilioFical.Municipio = dt0.Rows(0)("btcity").ToString.Trim
                                                .Receptor.DomicilioFical.Estado = dt0.Rows(0)("btstate").ToString.Trim
                                                .Receptor.DomicilioFical.Pais = dt0.Rows(0)("btctryd").ToString.Trim
                                                .Receptor.Email = dt0.Rows(0)("custemail").ToString.Trim

                                                'Impuestos
                                                Dim impuesto As New CLS_ImpuestoInfo
                                                impuesto.Importe = dt3.Rows(0)("taxamt_text").ToString.Trim
                                                impuesto.Tasa = dt1.Rows(0)("taxpct_text").ToString.Trim
                                                .Impuestos.Add(impuesto)
                                                '*************************************************************************

                                                .FacturakFileNameTXT = fi.Name

                                                '-------------------------------------------------------------------------------------------------
                                                'Cfdi Relacionado
                                                '-------------------------------------------------------------------------------------------------
                                                If .TipoComprobante.Descripcion = "CR" Then
                                                    ' Related-CFDI data is copied only for credit notes,
                                                    ' and only when both the relation type and the
                                                    ' related invoice columns are non-empty. Otherwise
                                                    ' these fields keep whatever value the operation
                                                    ' already held.
                                                    If Not String.IsNullOrEmpty(dt0.Rows(0)("satrelatio").ToString()) AndAlso _
                                                         Not String.IsNullOrEmpty(dt0.Rows(0)("relatedinv").ToString()) Then
                                                        .TipoRelacionCFDIRelacionado = dt0.Rows(0)("satrelatio").ToString()
                                                        .UUIDCFDIRelacionado = dt0.Rows(0)("relatedinv").ToString()
                                                    End If
                                                End If
                                                '-------------------------------------------------------------------------------------------------
                                                'DETALLE
                                                '-------------------------------------------------------------------------------------------------
                                                .Detalle.Clear()

                                                Dim idx As Integer = 0
                                                Dim destFile As String

                                                For idx = 0 To dt0.Rows.Count - 1

                                                    ' As in the older method, doctype is read from the
                                                    ' header row, so row 0 yields no line for a credit
                                                    ' note.
                                                    If dt0.Rows(0)("doctype").ToString.Trim <> "1" Then
                                                        If idx = 0 Then Continue For
                                                    End If

                                                    Dim Dtl As New CLS_OperacionDetalleInfo
                                                    ' A product lookup object and a result table are
                                                    ' created for each line; the lookup uses the item
                                                    ' code.
                                                    Dim pbslProducto As New CLS_ProductoBAL
                                                    Dim dtProducto As New DataTable

                                                    'VENTAS
                                                    Dtl.Cantidad = dt6.Rows(idx)("shipqty_text").ToString.Trim
                                                    ' Negative shipped quantities are made positive, for
                                                    ' example -3 becomes 3, so every amount computed
                                                    ' from the quantity below is positive.
                                                    If Dtl.Cantidad < 0 Then Dtl.Cantidad = Dtl.Cantidad * (-1)

                                                    Dtl.Unidades = dt0.Rows(idx)("um").ToString.Trim
                                                    Dtl.Codigo = dt0.Rows(idx)("item").ToString.Trim
                                                    ' The item code also serves as the line's
                                                    ' identification, which is the name used for the
                                                    ' line in the log trace.
                                                    Dtl.Identificacion = Dtl.Codigo

                                                    ' Classification keys come from the product
                                                    ' catalogue, and a DBNull column gets the default
                                                    ' key. The two checks below apply the same defaults
                                                    ' when no product row was found or the lookup
                                                    ' returned Nothing.
                                                    dtProducto = pbslProducto.cxc_ObtenProductosByClave(Dtl.Codigo)
                                                    If Not dtProducto Is Nothing Then
                                                        If dtProducto.Rows.Count > 0 Then
                                                            Dtl.ClaveProdServ = IIf(IsDBNull(dtProducto.Rows(0).Item("ClaveProdServ")), "01010101", dtProducto.Rows(0).Item("ClaveProdServ"))
                                                            Dtl.ClaveUnidad = IIf(IsDBNull(dtProducto.Rows(0).Item("ClaveUnidad")), "H87", dtProducto.Rows(0).Item("ClaveUnidad"))
                                                        End If
                                                    End If

                                                    If String.IsNullOrEmpty(Dtl.ClaveProdServ) Then
                                                        Dtl.ClaveProdServ = "01010101"
                                                    End If

                                                    If String.IsNullOrEmpty(Dtl.ClaveUnidad) Then
                                                        Dtl.ClaveUnidad = "H87"
                                                    End If

                                                    Dtl.Descripcion = dt0.Rows(idx)("partdesc").ToString.Trim
                                                    Dtl.ValorUnitario = dt7.Rows(idx)("unitprc_text").ToString.Trim
                                                    ' The line amount is recomputed as quantity times
                                                    ' unit price, for example 2 x 150 = 300. The
                                                    ' extended price from the XML is kept in importeTMP
                                                    ' only for the exclusion test further down.
                                                    Dtl.Importe = Dtl.Cantidad * Dtl.ValorUnitario
                                                    Dim importeTMP As Decimal = dt8.Rows(idx)("extprice_text").ToString.Trim 'PRECIO FINAL (PRECIO UNIT*CANT UNIT)

                                                    'DESCUENTOS
                                                    Dtl.DescuentoPorciento = dt9.Rows(idx)("itmdiscpct_Text").ToString.Trim
                                                    ' The discount amount is a percentage of the gross
                                                    ' line amount: a 10 % discount on 300 gives 30.
                                                    Dtl.DescuentoImporte = Dtl.Importe * (Dtl.DescuentoPorciento / 100)

                                                    'IVAS
                                                    Dtl.IvaPorciento = dt1.Rows(idx)("taxpct_Text").ToString.Trim
                                                    ' IVA is charged on the amount after discount: (300
                                                    ' - 30) x 16 / 100 = 43.2. The rate is read from
                                                    ' table 1 at the same row index, so table 1 needs a
                                                    ' row for every line, while the header tax entry
                                                    ' uses its row 0.
                                                    Dtl.IvaImporte = (Dtl.Importe - Dtl.DescuentoImporte) * (Dtl.IvaPorciento / 100)
                                                    ' Appends the IVA calculation and its operands to
                                                    ' the line trace; placeholders 0 to 4 are amount,
                                                    ' discount, rate, item code and result.
                                                    lmensajeadicional = lmensajeadicional & String.Format("Producto {3}:    |Calcula Ivaimporte: Detalle.IvaImporte = ((Detalle.Importe[{0}] - Detalle.DescuentoImporte[{1}]) * (Detalle.IvaPorciento[{2}] / 100)) = {4}  ", Dtl.Importe, Dtl.DescuentoImporte, Dtl.IvaPorciento, Dtl.Identificacion, Dtl.IvaImporte)

                                                    Dtl.ExtraNumerico1 = dt10.Rows(idx)("ordqty_text").ToString.Trim
                                                    Dtl.ExtraNumerico2 = dt11.Rows(idx)("discprc_text").ToString.Trim
                                                    Dtl.Observaciones = dt0.Rows(idx)("ped1").ToString.Trim & "," & dt0.Rows(idx)("ped2").ToString.Trim & "," & dt0.Rows(idx)("ped3").ToString.Trim

                                                    'PEDIMENTOS
                                                    Dim lconta As Integer = 0
                                                    Dim lPed1, lPed2, lPed3 As String
                                                    lPed1 = dt0.Rows(idx)("ped1").ToString.Trim
                                                    lPed2 = dt0.Rows(idx)("ped2").ToString.Trim
                                                    lPed3 = dt0.Rows(idx)("ped3").ToString.Trim

                                                    ' Non-empty customs references are collected in the
                                                    ' order ped1, ped2, ped3 and then joined with commas
                                                    ' into Dtl.Pedimento.
                                                    Dim listaPedimentos As New List(Of String)

                                                    If Not String.IsNullOrEmpty(lPed1) Then
                                                        listaPedimentos.Add(lPed1)
                                                    End If
                                                    If Not String.IsNullOrEmpty(lPed2) Then
                                                        listaPedimentos.Add(lPed2)
                                                    End If
                                                    If Not String.IsNullOrEmpty(lPed3) Then
                                                        listaPedimentos.Add(lPed3)
                                                    End If

                                                    If Not listaPedimentos Is Nothing AndAlso _
                                                        listaPedimentos.Count > 0 Then
                                                        For Each pedimento As String In listaPedimentos
                                                            ' A reference that has no double space yet is split
                                                            ' by inserting two spaces at positions 2, 6 and 12
                                                            ' of the growing string, so "123456789012345"
                                                            ' becomes "12  34  5678  9012345". A value shorter
                                                            ' than 8 characters makes Insert throw, and the file
                                                            ' fails.
                                                            If Not pedimento.Contains("  ") Then
                                                                pedimento = pedimento.Insert(2, "  ")
                                                                pedimento = pedimento.Insert(6, "  ")
                                                                pedimento = pedimento.Insert(12, "  ")
                                                            End If
                                                            ' The first reference is appended without a
                                                            ' separator and later ones are preceded by a comma,
                                                            ' so two references give "A,B". Reassigning the loop
                                                            ' variable above changes only the local copy, not
                                                            ' the list.
                                                            If lconta = 0 Then
                                                                Dtl.Pedimento &= pedimento
                                                            Else
                                                                Dtl.Pedimento &= "," & pedimento
                                                            End If
                                                            lconta += 1
                                                        Next
                                                    End If

                                                    Dim Dtlbkotext As String = ""
                                                    Dtlbkotext = dt0.Rows(idx)("bkotext").ToString.Trim
                                                    ' Back-ordered lines are zeroed as in the older
                                                    ' method, IVA included, and get a fixed note in
                                                    ' Observaciones2. With unit price and discount both
                                                    ' 0, they add nothing to the totals whichever branch
                                                    ' below they take.
                                                    If Dtlbkotext <> "" Then
                                                        Dtl.ExcluirDelCFD = True
                                                        Dtl.Cantidad = 0
                                                        Dtl.Unidades = "-"
                                                        Dtl.ValorUnitario = 0
                                                        Dtl.Importe = 0
                                                        Dtl.DescuentoPorciento = 0
                                                        Dtl.DescuentoImporte = 0
                                                        Dtl.IvaImporte = 0
                                                        Dtl.ExtraNumerico1 = Dtl.ExtraNumerico1
                                                        Dtl.ExtraNumerico2 = 0
                                                        Dtl.Observaciones2 = "Productos pendientes por enviar"
                                                    End If
                                                    lmensajeadicional = lmensajeadicional & String.Format("| Es pendiente de enviar IvaImporte = 0   ")

                                                    ' A positive rate with no positive IVA, such as on a
                                                    ' zero-priced or back-ordered line, has its rate
                                                    ' reset to 0, so the line does not state a rate it
                                                    ' does not charge.
                                                    If Dtl.IvaPorciento > 0 AndAlso Dtl.IvaImporte <= 0 Then
                                                        Dtl.IvaPorciento = 0
                                                        lmensajeadicional = lmensajeadicional & String.Format("| Si IVAPorciento > 0 y IvaImporte <= 0 entonces IvaPorciento = 0   ")
                                                    End If

                                                    ' Three outcomes decide whether a line counts. A
                                                    ' free item (unit price 0 with a 100 % discount) is
                                                    ' excluded from the CFD, still printed and not
                                                    ' totalled. A line whose XML extended price and
                                                    ' discount are both 0 is treated the same way, with
                                                    ' its IVA cleared. Every other line adds its amount,
                                                    ' discount and IVA to the header; with the example
                                                    ' above, Subtotal grows by 300, DescuentoImporte by
                                                    ' 30 and TotalIva by 43.2.
                                                    If (Dtl.ValorUnitario = 0 AndAlso Dtl.DescuentoPorciento = 100) Then
                                                        Dtl.ExcluirDelCFD = True
                                                        Dtl.ExcluirDeImpresion = False
                                                    ElseIf (importeTMP = 0 AndAlso Dtl.DescuentoPorciento = 0) Then
                                                        Dtl.ExcluirDelCFD = True
                                                        Dtl.ExcluirDeImpresion = False
                                                        Dtl.Importe = importeTMP
                                                        Dtl.IvaPorciento = 0
                                                        Dtl.IvaImporte = 0
                                                        lmensajeadicional = lmensajeadicional & String.Format("| Si ImporteXML = 0 y DescuentoPorciento = 0 entonces se excluye del CFD y IvaImporte = 0   ")
                                                    Else
                                                        .Subtotal += Dtl.Importe
                                                        .DescuentoImporte += Dtl.DescuentoImporte
                                                        .TotalIva += Dtl.IvaImporte
                                                    End If

                                                    ' Every line is added to Detalle whether excluded or
                                                    ' not, and its trace is written to the log once per
                                                    ' line.
                                                    .Detalle.Add(Dtl)
                                                    AppendToLogFile(lmensajeadicional)
                                                    lmensajeadicional = ""
                                                Next

                                                'Gastos de Envio
                                                If Not .ExtraNumerico1 = 0 Then
                                                    If Not .Detalle Is Nothing Then

                                                        Dim DtlFreigth As New CLS_OperacionDetalleInfo

                                                        ' Freight is a fixed service line: quantity 1, its
                                                        ' own code and classification keys, unit price equal
                                                        ' to the freight amount, and no discount.
                                                        DtlFreigth.Cantidad = 1
                                                        DtlFreigth.Unidades = "NO APLICA"
                                                        DtlFreigth.Codigo = "GDE"
                                                        DtlFreigth.Identificacion = "GDE"
                                                        DtlFreigth.Descripcion = "GASTOS DE ENVIO"
                                                        DtlFreigth.ClaveProdServ = "78102203"
                                                        DtlFreigth.ClaveUnidad = "E48"
                                                        DtlFreigth.ValorUnitario = .ExtraNumerico1
                                                        DtlFreigth.Importe = DtlFreigth.Cantidad * DtlFreigth.ValorUnitario

                                                        'DESCUENTOS
                                                        DtlFreigth.DescuentoPorciento = 0
                                                        DtlFreigth.DescuentoImporte = DtlFreigth.Importe * (DtlFreigth.DescuentoPorciento / 100)
                                                        'IVAS
                                                        If Not .Receptor.Rfc = "XEXX010101000" Then
                                                            DtlFreigth.IvaPorciento = 16
                                                            DtlFreigth.IvaImporte = (DtlFreigth.Importe - DtlFreigth.DescuentoImporte) * (DtlFreigth.IvaPorciento / 100)
                                                        End If

                                                        DtlFreigth.ExcluirDeImpresion = True

                                                        ' Logs the freight IVA calculation with its operands
                                                        ' in the same form as the product lines.
                                                        AppendToLogFile(String.Format("Producto GDE:  |IVA = ((detalle.Importe[{0}] - detalle.DescuentoImporte[{1}]) * (detalle.IvaPorciento[{2}] / 100)) = {3}", DtlFreigth.Importe, DtlFreigth.DescuentoImporte, DtlFreigth.IvaPorciento, DtlFreigth.IvaImporte))
                                                        .Detalle.Add(DtlFreigth)
                                                        ' Freight is totalled like any counted line, after
                                                        ' the line loop has finished.
                                                        .Subtotal += DtlFreigth.Importe
                                                        .DescuentoImporte += DtlFreigth.DescuentoImporte
                                                        .TotalIva += DtlFreigth.IvaImporte
                                                    End If
                                                End If

                                                'Se calculan los importes totales de los impuestos del documento del documento fuente.
                                                AppendToLogFile(String.Format("TotalIva: {0}", .TotalIva))

                                                ' Total is Subtotal minus discount plus IVA, minus
                                                ' withheld IVA and withheld ISR, which this method
                                                ' does not set. For example, lines of 300 plus
                                                ' freight of 100 give 400, discount 30, IVA 43.2 +
                                                ' 16 = 59.2, so the total is 429.2 before
                                                ' withholdings.
                                                .TotalImporte = .Subtotal - .DescuentoImporte + .TotalIva - .IvaRetenido - .IsrRetenido

                                                ' The archive path is built as in ImportDocuments:
                                                ' input directory, month suffix, then the document
                                                ' type as a subfolder.
                                                strMoveFilePath = String.Format("{0}{1}\{2}", _
                                                mod_path_(gSystemConfig.InputDirectory), _
                                                Format(Now, "_yyyyMM"), _
                                                TipoComprobante + "\")

                                                If Not System.IO.Directory.Exists(strMoveFilePath) Then
                                                    System.IO.Directory.CreateDirectory(strMoveFilePath)
                                                End If

                                                destFile = System.IO.Path.Combine(strMoveFilePath, fi.Name)

                                                ' To move a file or folder to a new location:
                                                If System.IO.File.Exists(destFile) Then
                                                    ' An earlier archived file with the same name is
                                                    ' deleted so File.Move does not throw; the move
                                                    ' still happens before Insert.
                                                    System.IO.File.Delete(destFile)
                                                End If
                                                System.IO.File.Move(FilePath, String.Format("{0}{1}", _
                                                 mod_path_(strMoveFilePath), _
                                                 fi.Name))
                                                '*************************************************************************
                                                'ACTUALIZANDO BASES DE DATOS CREANDO NUEVAS OPERACIONES
                                                '*************************************************************************
                                                Insert(Interfase)
                                            End With
                                        End If
                                    End If
                                    '*************************************************************************
                                Catch ex As Exception
                                    ' Per-file handling as in the older method: wrap the error,
                                    ' move the file to the error location, send a mail, record the
                                    ' message, then continue with the next file.
                                    Dim DetailError As String = "ErrorImportacion:" + fi.Name + ":" + ex.Message
                                    ex = New CoreException(ex.Message, DetailError)

                                    CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, strMoveFilePath)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + fi.Name, "")

                                    SetNewMensaje(DetailError)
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
                ' Configuration and directory-listing failures are written to the console and
                ' rethrown with the same prefix text that the older method uses.
                Dim msg As String = String.Format("CLS_XMLAlleTixDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Writes one timestamped line to a daily log file in an eFactTMP Log folder under the
        ''' current working directory, creating the folder on first use. The file is opened, flushed
        ''' and closed on every call, so each entry is on disk as soon as the call returns.
        ''' </summary>
        Private Sub AppendToLogFile(ByVal Message As String)
            Dim LogFolder As String = System.IO.Path.Combine(Environment.CurrentDirectory, "eFactTMP\\Log\\")
            If Not System.IO.Directory.Exists(LogFolder) Then
                System.IO.Directory.CreateDirectory(LogFolder)
            End If

            ' The second argument already starts with the absolute folder path, so Path.Combine
            ' returns it unchanged. The name is Log followed by year, month and day, then .txt, so
            ' each day gets its own file.
            Dim LogFile As String = System.IO.Path.Combine(LogFolder, String.Format("{0}Log{1}.txt", LogFolder, DateTime.Now.ToString("yyyyMMdd")))
            Dim Writer As System.IO.StreamWriter
            ' The first write of the day creates the file; later calls on the same day append to
            ' it.
            If Not System.IO.File.Exists(LogFile) Then
                Writer = System.IO.File.CreateText(LogFile)
            Else
                Writer = System.IO.File.AppendText(LogFile)
            End If

            Writer.WriteLine(String.Format("{0} - {1}", DateTime.Now.ToString(), Message))
            Writer.Flush()
            Writer.Close()
        End Sub
#End Region
#End Region

    End Class
#End Region

End Namespace
