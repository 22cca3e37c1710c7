' Copies invoices and credit notes from the ERP database into the interface tables
' FacturaEncabezado and FacturaDetalle, and later writes the assigned folio back onto the ERP
' document. ImportDocuments runs ImportInvoices and then ImportCreditNotes. Each import first
' resolves the ERP connection string, then reads the highest imported DOCENTRY for its document
' type as a watermark. It selects the newer ERP headers in DOCENTRY order and, for each one,
' inserts a header, its detail lines and a final IvaPorcentaje update. The two connection-string
' properties are the only state the methods share.
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace DataLayer.Interfaces

    Public Class CLS_SAPB1DAO

        ''' <summary>
        ''' Connection string for the interface database that holds FacturaEncabezado and
        ''' FacturaDetalle. It defaults to "" and is set only through the one-argument constructor
        ''' or the property, so it must be filled before any import runs.
        ''' </summary>
        Public Property InterfaseConnString() As String = ""
        ''' <summary>
        ''' Connection string for the ERP database. VerifySAPConnectionString fills it on first use
        ''' if it is empty, and every later call reuses that value.
        ''' </summary>
        Public Property SAPConnectionString() As String

        ''' <summary>
        ''' Leaves InterfaseConnString as "", so the caller has to set the property before calling
        ''' an import.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal InterfaseConnectionString As String)

            Me.InterfaseConnString = InterfaseConnectionString

        End Sub

        ''' <summary>
        ''' Doubles each single quote so that a value can sit inside a '...' literal in the built
        ''' SQL, for example O'Brien becomes O''Brien. Nothing becomes "", and DBNull also ends up
        ''' as "" because its ToString is empty.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String

            If Value Is Nothing Then Return ""
            Return Value.ToString.Replace("'", "''")

        End Function

        Private Function SAPLinesByDocEntry(ByVal Sql As String, ByVal DocEntry As Object) As DataTable

            Dim Dt As New DataTable
            Using Conn As New SqlConnection(Me.SAPConnectionString), Cmd As New SqlCommand(Sql, Conn)
                Cmd.Parameters.AddWithValue("@DocEntry", DocEntry)
                Using Da As New SqlDataAdapter(Cmd)
                    Da.Fill(Dt)
                End Using
            End Using
            Return Dt

        End Function

        ''' <summary>
        ''' Looks the connection up only when the property is empty. Invoices, credit notes and
        ''' feedback all use the same "SAPB1"/"ImportInvoices" entry.
        ''' </summary>
        Private Sub VerifySAPConnectionString()

            If String.IsNullOrEmpty(SAPConnectionString) Then
                Dim ConnectionStringController As New CLS_DatabaseConnection
                Dim DatabaseConnectionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo = ConnectionStringController.GetEntityObject("SAPB1", "ImportInvoices")
                Me.SAPConnectionString = ConnectionStringController.GetConnectionString(DatabaseConnectionInfo)
            End If

        End Sub

        ''' <summary>
        ''' Invoices are imported before credit notes. Because ImportInvoices rethrows, a failure
        ''' there means ImportCreditNotes is never reached.
        ''' </summary>
        Public Function ImportDocuments() As Integer

            ImportInvoices()
            ImportCreditNotes()

        End Function

        Public Function ImportInvoices() As Integer

            Try

                Me.VerifySAPConnectionString()

                ' NoDeControl stores the ERP DOCENTRY as text, so it is converted to int to get a
                ' numeric maximum; as text, "9" would sort above "10". If no 'F' rows exist yet
                ' the result is NULL, the where clause is dropped and every invoice is read.
                Dim DocEntry = SqlHelper.ExecuteScalar($"Select max(convert(int, NoDeControl)) from FacturaEncabezado where TipoDocumento = 'F';", Me.InterfaseConnString)

                ' The left joins add the series name, payment-terms name and contact email without
                ' losing headers that have none. Ordering by docentry matters because the loop
                ' stops at the first failure: no later document is inserted past a failed one, so
                ' the next run's watermark cannot skip it. For example, a watermark of 120 gives
                ' "where Enc.docentry > 120".
                Dim DtByInv As DataTable = SqlHelper.ExecuteDatatable(
                    $"Select Enc.*, Serie.SeriesName, FormaPago.PymntGroup, Contactos.E_MailL" &
                    $" from oinv Enc" &
                    $" left outer join nnm1 Serie on (Enc.Series = Serie.Series)" &
                    $" left outer join octg FormaPago on (Enc.GroupNum = FormaPago.GroupNum)" &
                    $" left outer join ocpr Contactos on (Enc.cntctcode = Contactos.cntctcode)" &
                    $" {IIf(DocEntry IsNot Nothing AndAlso Not IsDBNull(DocEntry) AndAlso IsNumeric(DocEntry),
                    $" where Enc.docentry > {DocEntry}", "")} order by Enc.docentry",
                    Me.SAPConnectionString)

                If DtByInv IsNot Nothing AndAlso DtByInv.Rows.Count > 0 Then

                    ' Each document has its own Try. A failing document is reported through
                    ' SetNewMensaje. If its header was already inserted, the header and its lines
                    ' are removed. The loop stops, so the document is read again on the next run.
                    For Each DrInv As DataRow In DtByInv.Rows

                        ' Reset for each document so that the catch deletes only the header
                        ' inserted for this document, and nothing when the header insert itself
                        ' failed.
                        Dim ID As Integer = 0

                        Try

                            Dim Sql As New Text.StringBuilder

                            ' The values appended below must follow this column order exactly,
                            ' because the insert is positional.
                            Dim Sqlbase = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago],[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC],[ReceptorNombreComercial], [ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia],[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail],[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal],[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus],[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2],[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5],[FacturakProcesado],[FacturakFolio],[FacturakSerie],[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "
                            Sql.AppendLine(Sqlbase) 'Columnas

                            'Valores
                            Sql.AppendLine(" VALUES (")

                            ' 'F' marks invoices. The watermark query filters on it, and credit
                            ' notes use 'CR'. NoFacturaFolio starts at 0.
                            Sql.Append($"'{"F"}','{0}','{SqlText(DrInv("SERIESNAME"))}',")                                            'TipoDocumento','NoFacturaFolio','Serie',
                            ' DOCDATE is written as MM/dd/yyyy text. ClaveSucursal is fixed at 1,
                            ' and FormaDePago is the same fixed phrase for every document.
                            Sql.Append($"'{1}','{Format(DrInv("DOCDATE"), "MM/dd/yyyy")}','{"PAGO EN UNA SOLA EXHIBICIÓN"}',")  'ClaveSucursal','Fecha','FormaDePago',
                            ' COMMENTS is trimmed and cut to its first 50 characters with Mid
                            ' before it is stored as MotivoDeDescuento.
                            Sql.Append($"'{SqlText(DrInv("PYMNTGROUP").ToString.Trim)}','{SqlText(DrInv("PEYMETHOD"))}','{SqlText(Mid(DrInv("COMMENTS").ToString.Trim, 1, 50))}',") 'CondicionesDePago','MetodoDePago','MotivoDeDescuento',
                            ' Moneda is MXN only when the ERP currency is MXP; any other currency
                            ' is left blank. DOCENTRY goes into NoDeControl, which the watermark
                            ' query converts to int.
                            Sql.Append($"'{IIf(DrInv("DOCCUR").ToString.Trim = "MXP", "MXN", "")}','{DrInv("DOCRATE")}','{DrInv("DOCENTRY")}',") 'Moneda','TipoDeCambio','NoDeControl',
                            ' NoDeOrden and NoDeRemision are fixed at 0. The ERP business-partner
                            ' code becomes ReceptorClave.
                            Sql.Append($"'{0}','{0}','{SqlText(DrInv("CARDCODE"))}',") 'NoDeOrden','NoDeRemision','ReceptorClave',
                            ' The trimmed CARDNAME is used as the trade name and the untrimmed one
                            ' as the legal name.
                            Sql.Append($"'{SqlText(DrInv("LICTRADNUM"))}','{SqlText(DrInv("CARDNAME").ToString.Trim)}','{SqlText(DrInv("CARDNAME"))}',") 'ReceptorRFC','ReceptorNombreComercial','ReceptorRazonSocial',
                            Sql.Append($"'{SqlText(DrInv("ADDRESS").ToString.Trim)}',") 'ReceptorCalle
                            ' From here on, the address parts and delivery fields that the ERP row
                            ' does not supply are filled with the constants "0" or ".".
                            Sql.Append($"'{"0"}','{"0"}','{"."}',") 'ReceptorNoExterior','ReceptorNoInterior','ReceptorReferencia',
                            Sql.Append($"'{"."}','{"."}','{"."}',") 'ReceptorColonia','ReceptorLocalidad','ReceptorMunicipio',
                            Sql.Append($"'{"."}','{"."}','{"0"}',") 'ReceptorEstado','ReceptorPais','ReceptorCodigoPostal',
                            Sql.Append($"'{SqlText(DrInv("E_MailL").ToString.Trim)}','{"."}','{"."}',") 'ReceptorEmail','ReceptorEntregarANombre','ReceptorEntregarARazonSocial',
                            ' The subtotal is rebuilt as total minus tax plus discount. For
                            ' example, DOCTOTAL 116, VATSUM 16 and DISCSUM 10 give 116 - 16 + 10 =
                            ' 110.
                            Sql.Append($"'{"."}','{"."}','{DrInv("DOCTOTAL") - DrInv("VATSUM") + DrInv("DISCSUM")}',") 'ReceptorEntregarADireccion','ReceptorEntregarAEstado','Subtotal'
                            Sql.Append($"'{DrInv("DISCPRCNT")}','{DrInv("DISCSUM")}','{0}',") 'DescuentoPorcentaje','DescuentoImporte','IvaRetenido',
                            ' IvaPorcentaje is inserted as 0 and corrected by the update after the
                            ' detail lines are written.
                            Sql.Append($"'{0}','{0}','{DrInv("VATSUM")}',") 'IsrRetenido','IvaPorcentaje','IvaImporte',
                            Sql.Append($"'{DrInv("DOCTOTAL")}','{""}','{""}',") 'TotalFactura','Estatus','Observaciones1'
                            Sql.Append($"'{""}','{""}','{""}',") 'Observaciones2','Observaciones3','Observaciones4',
                            Sql.Append($"'{""}','{0}','{0}',") 'Observaciones5','ExtraNumerico1','ExtraNumerico2',
                            Sql.Append($"'{0}','{0}','{0}',") 'ExtraNumerico3','ExtraNumerico4','ExtraNumerico5',
                            ' FacturakProcesado, FacturakFolio and ERPProcesado all start at 0,
                            ' with empty series and XML fields.
                            Sql.Append($"'{0}','{0}','{""}',") 'FacturakProcesado','FacturakFolio','FacturakSerie',
                            Sql.Append($"'{""}','{""}','{0}'") 'FacturakSerieFolio','FacturakXml','ERPProcesado

                            Sql.Append(");")

                            'Envía la consulta
                            Sql.AppendLine("SELECT @@identity as Id;")

                            ' The insert and the identity select run as one batch on one
                            ' connection, so the scalar returned is the new header's id. That id
                            ' links the detail rows and drives the rollback in the catch.
                            ID = SqlHelper.ExecuteScalar(Sql.ToString, Me.InterfaseConnString)

                            ' The lines are read with a parameter, using the same DOCENTRY that
                            ' was stored in NoDeControl.
                            Dim DtByInv1 As DataTable = SAPLinesByDocEntry("select * from inv1 where DOCENTRY = @DocEntry", DrInv("DOCENTRY"))

                            ' A document without lines keeps its header with IvaPorcentaje 0 and
                            ' gets no detail rows.
                            If DtByInv1 IsNot Nothing AndAlso DtByInv1.Rows.Count > 0 Then

                                Dim TotalIva As Decimal = 0
                                Dim IvaEncabezado As Decimal = 0

                                'Detalles
                                Sql = New StringBuilder
                                Sqlbase = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"
                                ' All line inserts are appended to one builder and sent to the
                                ' database as a single batch.
                                For Each DrByLine As DataRow In DtByInv1.Rows

                                    With Sql
                                        Dim IVPrcnt As Decimal = 0
                                        Dim ImpIv As Decimal = 0
                                        Dim ImpTo As Decimal = 0

                                        ' DBNull values stay at 0. Line tax is the percentage
                                        ' times the line total, for example VATPRCNT 16 and
                                        ' LINETOTAL 250 give 16 * 250 / 100 = 40.
                                        If Not IsDBNull(DrByLine("VATPRCNT")) Then IVPrcnt = DrByLine("VATPRCNT")
                                        If Not IsDBNull(DrByLine("LINETOTAL")) Then ImpTo = DrByLine("LINETOTAL")
                                        ImpIv = (IVPrcnt * ImpTo) / 100
                                        TotalIva += ImpIv
                                        ' This is overwritten on every line, so the header ends up
                                        ' with the last line's percentage. Lines at 16 and then 0
                                        ' leave the header at 0.
                                        IvaEncabezado = IVPrcnt

                                        .AppendLine(Sqlbase)

                                        'Valores
                                        .AppendLine(" VALUES (")

                                        ' The ERP LINENUM becomes NoPartida, and each row points
                                        ' to its header through the identity ID.
                                        .Append($"'{ID}','{DrByLine("LINENUM")}','{DrByLine("QUANTITY")}',") 'IDEncabezado','NoPartida','Cantidad'
                                        ' ITEMCODE fills both NoIdentificacion and Codigo, and
                                        ' USEBASEUN is stored as Unidad.
                                        .Append($"'{SqlText(DrByLine("USEBASEUN"))}','{SqlText(DrByLine("ITEMCODE"))}','{SqlText(DrByLine("ITEMCODE"))}',") 'Unidad','NoIdentificacion','Codigo',
                                        .Append($"'{SqlText(DrByLine("DSCRIPTION"))}','{DrByLine("PRICE")}','{DrByLine("DISCPRCNT")}',") 'Descripcion','ValorUnitario','DescuentoPorcentaje',
                                        ' DescuentoImporte is always 0 on detail rows, while
                                        ' DescuentoPorcentaje carries the line's DISCPRCNT. Each
                                        ' line's IvaImporte is the computed ImpIv.
                                        .Append($"'{0}','{IVPrcnt}','{ImpIv}',") 'DescuentoImporte','IvaPorcentaje','IvaImporte'
                                        .Append($"'{ImpTo}','{""}'") 'Importe','Observacion'

                                        .Append(")")
                                    End With

                                Next

                                'Inserta el detalle
                                SqlHelper.ExecuteScalar(Sql.ToString, Me.InterfaseConnString)

                                'Update
                                SqlHelper.ExecuteScalar($"update FacturaEncabezado set IvaPorcentaje = '{IvaEncabezado}' where id = {ID};", Me.InterfaseConnString)
                            End If

                        Catch ex As Exception
                            SetNewMensaje($"Error en importación: {ex.Message}")
                            If ID > 0 Then
                                SqlHelper.ExecuteScalar($"delete from FacturaDetalle where IDEncabezado = {ID}; delete from FacturaEncabezado where id = {ID};", Me.InterfaseConnString)
                            End If
                            Exit For
                        End Try

                    Next

                End If

            Catch ex As Exception
                ' Only errors outside the per-document Try reach this point, for example a failed
                ' watermark or header query. These are prefixed with the method name, written to
                ' the console and thrown again.
                Dim mex As String = $"CLS_SAPB1DAO.ImportInvoices: {ex.Message}"
                Console.WriteLine(mex)
                Throw New System.Exception(mex)
            End Try

        End Function

        Public Function ImportCreditNotes() As Integer

            Try

                Me.VerifySAPConnectionString()

                ' Uses the same watermark logic as invoices, but restricted to credit-note rows
                ' marked 'CR'.
                Dim DocEntry = SqlHelper.ExecuteScalar($"Select max(convert(int, NoDeControl)) from FacturaEncabezado where TipoDocumento = 'CR';", Me.InterfaseConnString)

                ' Unlike the invoice query, this one has no contacts join, so there is no E_MailL
                ' column and the email is written as a constant further down.
                Dim DtByCredit As DataTable = SqlHelper.ExecuteDatatable(
                    $"Select Enc.*, Serie.SeriesName, FormaPago.PymntGroup" &
                    $" from orin Enc" &
                    $" left outer join nnm1 Serie on (Enc.Series = Serie.Series)" &
                    $" left outer join octg FormaPago on (Enc.GroupNum = FormaPago.GroupNum)" &
                    $" {IIf(DocEntry IsNot Nothing AndAlso Not IsDBNull(DocEntry) AndAlso IsNumeric(DocEntry),
                    $" where Enc.docentry > {DocEntry}", "")} order by Enc.docentry",
                    Me.SAPConnectionString)

                If DtByCredit IsNot Nothing AndAlso DtByCredit.Rows.Count > 0 Then

                    For Each DrCredit As DataRow In DtByCredit.Rows

                        ' Reset for each credit note so that the catch removes only this
                        ' document's header and lines.
                        Dim ID As Integer = 0

                        Try

                            'Encabezados
                            Dim Sql As New StringBuilder
                            Dim Sqlbase = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago],[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC],[ReceptorNombreComercial], [ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia],[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail],[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal],[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus],[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2],[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5],[FacturakProcesado],[FacturakFolio],[FacturakSerie],[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "
                            Sql.AppendLine(Sqlbase) 'Columnas

                            'Valores
                            Sql.AppendLine(" VALUES (")

                            ' 'CR' separates credit notes from invoices in the shared header table
                            ' and in the watermark query.
                            Sql.Append($"'{"CR"}','{0}','{SqlText(DrCredit("SERIESNAME"))}',")                                        'TipoDocumento','NoFacturaFolio','Serie',
                            Sql.Append($"'{1}','{Format(DrCredit("DOCDATE"), "MM/dd/yyyy")}','{"PAGO EN UNA SOLA EXHIBICIÓN"}',")  'ClaveSucursal','Fecha','FormaDePago',
                            Sql.Append($"'{SqlText(DrCredit("PYMNTGROUP").ToString.Trim)}','{SqlText(DrCredit("PEYMETHOD"))}','{SqlText(Mid(DrCredit("COMMENTS").ToString.Trim, 1, 50))}',") 'CondicionesDePago','MetodoDePago','MotivoDeDescuento',
                            Sql.Append($"'{IIf(DrCredit("DOCCUR").ToString.Trim = "MXP", "MXN", "")}','{DrCredit("DOCRATE")}','{DrCredit("DOCENTRY")}',") 'Moneda','TipoDeCambio','NoDeControl',
                            Sql.Append($"'{0}','{0}','{SqlText(DrCredit("CARDCODE"))}',") 'NoDeOrden','NoDeRemision','ReceptorClave',
                            ' Both name columns take CARDNAME untrimmed here, and ADDRESS on the
                            ' next line is not trimmed either, unlike the invoice path.
                            Sql.Append($"'{SqlText(DrCredit("LICTRADNUM"))}','{SqlText(DrCredit("CARDNAME"))}','{SqlText(DrCredit("CARDNAME"))}',") 'ReceptorRFC','ReceptorNombreComercial','ReceptorRazonSocial',
                            Sql.Append($"'{SqlText(DrCredit("ADDRESS"))}',") 'ReceptorCalle
                            Sql.Append($"'{"0"}','{"0"}','{"."}',") 'ReceptorNoExterior','ReceptorNoInterior','ReceptorReferencia',
                            Sql.Append($"'{"."}','{"."}','{"."}',") 'ReceptorColonia','ReceptorLocalidad','ReceptorMunicipio',
                            Sql.Append($"'{"."}','{"."}','{"0"}',") 'ReceptorEstado','ReceptorPais','ReceptorCodigoPostal',
                            ' A fixed receptor email is stored, because the credit-note query has
                            ' no contact email to read.
                            Sql.Append($"'{"facturacion@receptor.example"}','{"."}','{"."}',") 'ReceptorEmail','ReceptorEntregarANombre','ReceptorEntregarARazonSocial',
                            ' The subtotal uses the same total minus tax plus discount formula as
                            ' invoices.
                            Sql.Append($"'{"."}','{"."}','{DrCredit("DOCTOTAL") - DrCredit("VATSUM") + DrCredit("DISCSUM")}',") 'ReceptorEntregarADireccion','ReceptorEntregarAEstado','Subtotal'
                            Sql.Append($"'{DrCredit("DISCPRCNT")}','{DrCredit("DISCSUM")}','{0}',") 'DescuentoPorcentaje','DescuentoImporte','IvaRetenido',
                            Sql.Append($"'{0}','{0}','{DrCredit("VATSUM")}',") 'IsrRetenido','IvaPorcentaje','IvaImporte',
                            Sql.Append($"'{DrCredit("DOCTOTAL")}','{""}','{""}',") 'TotalFactura','Estatus','Observaciones1',
                            Sql.Append($"'{""}','{""}','{""}',") 'Observaciones2','Observaciones3','Observaciones4',
                            Sql.Append($"'{""}','{0}','{0}',") 'Observaciones5','ExtraNumerico1','ExtraNumerico2',
                            Sql.Append($"'{0}','{0}','{0}',") 'ExtraNumerico3','ExtraNumerico4','ExtraNumerico5',
                            Sql.Append($"'{0}','{0}','{""}',") 'FacturakProcesado','FacturakFolio','FacturakSerie',
                            Sql.Append($"'{""}','{""}','{0}'") 'FacturakSerieFolio','FacturakXml','ERPProcesado

                            Sql.Append(");")

                            'Envía la consulta
                            Sql.AppendLine("SELECT @@identity as Id;")
                            ' As with invoices, the identity select in the same batch returns the
                            ' id of the new header.
                            ID = SqlHelper.ExecuteScalar(Sql.ToString, Me.InterfaseConnString)

                            ' Credit-note lines come from rin1 and are matched on the note's
                            ' DOCENTRY.
                            Dim DtByCredit1 As DataTable = SAPLinesByDocEntry("select * from rin1 where DOCENTRY = @DocEntry", DrCredit("DOCENTRY"))

                            If DtByCredit1 IsNot Nothing AndAlso DtByCredit1.Rows.Count > 0 Then

                                Dim TotalIva As Decimal = 0
                                Dim IvaEncabezado As Decimal = 0

                                'Detalles
                                Sql = New StringBuilder
                                Sqlbase = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"
                                For Each DrByLine As DataRow In DtByCredit1.Rows

                                    With Sql
                                        Dim IVPrcnt As Decimal = 0
                                        Dim ImpIv As Decimal = 0
                                        Dim ImpTo As Decimal = 0

                                        ' The line tax is calculated as for invoices, and the
                                        ' header percentage again ends up as the last line's
                                        ' VATPRCNT.
                                        If Not IsDBNull(DrByLine("VATPRCNT")) Then IVPrcnt = DrByLine("VATPRCNT")
                                        If Not IsDBNull(DrByLine("LINETOTAL")) Then ImpTo = DrByLine("LINETOTAL")
                                        ImpIv = (IVPrcnt * ImpTo) / 100
                                        TotalIva += ImpIv
                                        IvaEncabezado = IVPrcnt

                                        .AppendLine(Sqlbase)

                                        'Valores
                                        .AppendLine(" VALUES (")

                                        ' Detail rows for credit notes go into the same
                                        ' FacturaDetalle table and point to the 'CR' header
                                        ' through ID.
                                        .Append($"'{ID}','{DrByLine("LINENUM")}','{DrByLine("QUANTITY")}',") 'IDEncabezado','NoPartida','Cantidad'
                                        .Append($"'{SqlText(DrByLine("USEBASEUN"))}','{SqlText(DrByLine("ITEMCODE"))}','{SqlText(DrByLine("ITEMCODE"))}',") 'Unidad','NoIdentificacion','Codigo',
                                        .Append($"'{SqlText(DrByLine("DSCRIPTION"))}','{DrByLine("PRICE")}','{DrByLine("DISCPRCNT")}',") 'Descripcion','ValorUnitario','DescuentoPorcentaje',
                                        .Append($"'{0}','{IVPrcnt}','{ImpIv}',") 'DescuentoImporte','IvaPorcentaje','IvaImporte'
                                        .Append($"'{ImpTo}','{""}'") 'Importe','Observacion'

                                        .Append(")")
                                    End With

                                Next

                                'Inserta el detalle
                                SqlHelper.ExecuteScalar(Sql.ToString, Me.InterfaseConnString)

                                'Update
                                SqlHelper.ExecuteScalar($"update FacturaEncabezado set IvaPorcentaje = '{IvaEncabezado}' where id = {ID};", Me.InterfaseConnString)
                            End If

                        Catch ex As Exception
                            ' On failure the credit note's rows are removed and the loop stops, so
                            ' this note and all later ones are read again on the next run.
                            SetNewMensaje($"Error en importación: {ex.Message}")
                            If ID > 0 Then
                                SqlHelper.ExecuteScalar($"delete from FacturaDetalle where IDEncabezado = {ID}; delete from FacturaEncabezado where id = {ID};", Me.InterfaseConnString)
                            End If
                            Exit For
                        End Try

                    Next

                End If

            Catch ex As Exception
                ' The error is reported and rethrown in the same way as in ImportInvoices, with
                ' this method's name as the prefix.
                Dim mex As String = $"CLS_SAPB1DAO.ImportCreditNotes: {ex.Message}"
                Console.WriteLine(mex)
                Throw New System.Exception(mex)
            End Try

        End Function

        ''' <summary>
        ''' Writes the folio series and number of a processed document back onto its ERP header. The
        ''' row is found by NumeroControl, which is used as the docEntry.
        ''' </summary>
        Public Function ExecuteFeedBackProcess(GenericSQLOperation As CLS_InterfaseGenericOperationInfo, Comprobante As CLS_ComprobanteInfo) As Integer

            Try

                Me.VerifySAPConnectionString()

                Dim Documento As String = ""

                ' Only TypeCFD.Ingreso maps to the invoice table. Every other type is treated as a
                ' credit note.
                If GenericSQLOperation.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                    Documento = "oinv"
                Else
                    Documento = "orin"
                End If

                ' Only the table name is interpolated, and it can only be one of the two fixed
                ' values above. All the data values are passed as parameters.
                Dim Sql As New StringBuilder($"update {Documento} set foliopref = @FolioPref, folionum = @FolioNum ")
                Sql.Append("where docEntry = @DocEntry")

                Using Conn As New SqlConnection(Me.SAPConnectionString), Cmd As New SqlCommand(Sql.ToString, Conn)
                    ' A Nothing FolioSeries is sent as "". CObj lets If fall back on a null
                    ' reference before ToString is called.
                    Cmd.Parameters.AddWithValue("@FolioPref", If(CObj(Comprobante.FolioSeries), "").ToString)
                    Cmd.Parameters.AddWithValue("@FolioNum", Comprobante.FolioNumber)
                    Cmd.Parameters.AddWithValue("@DocEntry", GenericSQLOperation.NumeroControl)
                    Conn.Open()
                    ' If no row matches the DocEntry, ExecuteNonQuery affects zero rows and no
                    ' error is raised.
                    Cmd.ExecuteNonQuery()
                End Using

            Catch ex As Exception

                ' The message prefix says FeedBackProcess rather than the full method name, so
                ' search for that text when tracing logs.
                Dim mex As String = $"CLS_SAPB1DAO.FeedBackProcess: {ex.Message}"

                Console.WriteLine(mex)

                Throw New System.Exception(mex)

            End Try

        End Function

    End Class

End Namespace
