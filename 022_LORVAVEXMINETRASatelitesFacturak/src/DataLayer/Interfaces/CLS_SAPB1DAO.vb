' Copies invoices and credit notes from the ERP database into the interface tables
' FacturaEncabezado and FacturaDetalle, and later writes the folio each document was given back
' onto the ERP document. Each import reads the highest NoDeControl already stored for its document
' type and pulls only ERP documents with a greater docentry, in docentry order. For each document
' it inserts a header, captures the header's new identity, inserts the lines under that id and
' then sets the header's VAT rate. Both connection strings are instance state: the interface
' string must be supplied by the caller, while the ERP string is resolved on first use by
' VerifySAPConnectionString. ImportDocuments runs invoices before credit notes.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' One instance can run imports and feedback repeatedly, because the ERP connection string is
    ''' looked up once and then reused by every later call.
    ''' </summary>
    Public Class CLS_SAPB1DAO
        ''' <summary>
        ''' Set only by the one-argument constructor or the property; no method here loads it, so it
        ''' must be set before any import or the watermark query has no target.
        ''' </summary>
        Private m_InterfaseConnString As String = ""
        ''' <summary>
        ''' Starts as Nothing; VerifySAPConnectionString fills it on first use, and a value assigned
        ''' through the property beforehand is kept as is.
        ''' </summary>
        Private m_SAPConnectionString As String

        Public Property InterfaseConnString() As String
            Get
                Return m_InterfaseConnString
            End Get
            Set(ByVal value As String)
                m_InterfaseConnString = value
            End Set
        End Property

        Public Property SAPConnectionString() As String
            Get
                Return m_SAPConnectionString
            End Get
            Set(ByVal value As String)
                m_SAPConnectionString = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets only the interface connection; the ERP connection is still resolved lazily on the
        ''' first ERP query.
        ''' </summary>
        Public Sub New(ByVal InterfaseConnectionString As String)
            m_InterfaseConnString = InterfaseConnectionString
        End Sub

        ''' <summary>
        ''' Doubles single quotes so a value can sit inside a quoted literal in the concatenated
        ''' SQL, e.g. O'Neil becomes O''Neil; Nothing gives an empty string, and a DBNull column
        ''' also ends up as an empty string through ToString.
        ''' </summary>
        Private Shared Function SqlText(ByVal value As Object) As String
            If value Is Nothing Then Return ""
            Return value.ToString.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Runs at the top of every public ERP operation; it looks up the stored connection entry
        ''' only while the string is empty, and uses the same ImportInvoices entry for credit notes
        ''' and feedback alike.
        ''' </summary>
        Private Sub VerifySAPConnectionString()
            If String.IsNullOrEmpty(SAPConnectionString) Then
                With New CLS_DatabaseConnection()
                    Dim connInfo As CLS_DatabaseConnectionInfo = .GetEntityObject("SAPB1", "ImportInvoices")
                    SAPConnectionString = .GetConnectionString(connInfo)
                End With
            End If

        End Sub

        ''' <summary>
        ''' An exception from ImportInvoices propagates out, so credit notes are not imported in
        ''' that call; no return value is assigned, so callers receive 0.
        ''' </summary>
        Public Function ImportDocuments() As Integer
            ImportInvoices()
            ImportCreditNotes()

        End Function

        ''' <summary>
        ''' Incremental import of ERP invoices as TipoDocumento F; per-document failures are handled
        ''' inside the loop, while connection or query failures before it reach the outer handler
        ''' and are rethrown.
        ''' </summary>
        Public Function ImportInvoices() As Integer
            Try
                'Verificar cadena de conexión al ERP
                VerifySAPConnectionString()

                'Consulta Marca de tiempo para saber desde que folio se jala en el ERP
                Dim selectSQLString As String = String.Format("Select max(convert(int, NoDeControl)) from FacturaEncabezado where TipoDocumento = 'F';")
                ' NoDeControl holds the ERP docentry (see the header values below), so this
                ' maximum is the last invoice already imported; e.g. 1520 yields where
                ' Enc.docentry > 1520. With no F rows MAX gives NULL, the scalar is DBNull, the
                ' filter is dropped and every ERP invoice is read.
                Dim MarcaDeTiempoFolio As Object = SqlHelper.ExecuteScalar(selectSQLString, Me.InterfaseConnString)

                'Cargar facturas del ERP.
                selectSQLString = String.Format("Select Enc.*, Serie.SeriesName, FormaPago.PymntGroup, Contactos.E_MailL from oinv Enc left outer join nnm1 Serie on (Enc.Series = Serie.Series) left outer join octg FormaPago on (Enc.GroupNum = FormaPago.GroupNum) left outer join ocpr Contactos on (Enc.cntctcode = Contactos.cntctcode) {0} order by Enc.docentry", IIf(MarcaDeTiempoFolio IsNot Nothing AndAlso Not IsDBNull(MarcaDeTiempoFolio) AndAlso IsNumeric(MarcaDeTiempoFolio), String.Format(" where Enc.docentry > {0}", MarcaDeTiempoFolio), ""))
                ' Ascending docentry order matters: since the loop stops at the first failing
                ' document, every earlier one is already stored and the next run's watermark
                ' resumes exactly at the failure.
                Dim docs = SqlHelper.ExecuteDatatable(selectSQLString, SAPConnectionString)


                'validar resultados diferentes de nothing
                If docs IsNot Nothing AndAlso docs.Rows.Count > 0 Then

                    'Ciclo para insertar cada factura en la interfase
                    For Each per As DataRow In docs.Rows
                        ' Zero means no header row has been created yet for this document; the
                        ' handler uses it to decide whether a cleanup delete is needed.
                        Dim idCFD As Integer = 0
                        Try
                            ' The header insert and SELECT @@identity go in one batch so a single
                            ' ExecuteScalar both inserts and returns the new header id in the same
                            ' session.
                            Dim SQLString As New StringBuilder("")

                            'Consulta Encabezado
                            Dim InserSQLString As String = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago],[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC],[ReceptorNombreComercial], [ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia],[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail],[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal],[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus],[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2],[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5],[FacturakProcesado],[FacturakFolio],[FacturakSerie],[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "
                            With SQLString
                                .AppendLine(InserSQLString)
                                .AppendLine(" VALUES (")
                                'Campos de FacturaEncabezado
                                .Append(String.Format("'{0}','{1}','{2}',", "F", 0, SqlText(per.Item("SERIESNAME"))))
                                ' ClaveSucursal is fixed at 1, Fecha is written month first (2
                                ' March becomes 03/02 followed by the year), and FormaDePago is a
                                ' fixed text.
                                .Append(String.Format("'{0}','{1}','{2}',", 1, Format(per.Item("DOCDATE"), "MM/dd/yyyy"), "PAGO EN UNA SOLA EXHIBICIÓN"))
                                ' CondicionesDePago takes the payment group name, MetodoDePago the
                                ' ERP payment method, and MotivoDeDescuento the first 50
                                ' characters of the trimmed comments; Mid returns shorter text
                                ' whole.
                                .Append(String.Format("'{0}','{1}','{2}',", SqlText(per.Item("PYMNTGROUP").ToString.Trim), SqlText(per.Item("PEYMETHOD")), SqlText(Mid(per.Item("COMMENTS").ToString.Trim, 1, 50))))
                                ' Only the currency code MXP is mapped, to MXN; any other currency
                                ' is stored as an empty string. DOCENTRY goes into NoDeControl,
                                ' which is the watermark read at the start.
                                .Append(String.Format("'{0}','{1}','{2}',", IIf(per.Item("DOCCUR").ToString.Trim = "MXP", "MXN", ""), per.Item("DOCRATE"), per.Item("DOCENTRY")))
                                ' NoDeOrden and NoDeRemision are 0; ReceptorClave is the ERP
                                ' customer code.
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, SqlText(per.Item("CARDCODE"))))
                                ' ReceptorRFC comes from LICTRADNUM; the customer name fills both
                                ' the trade name (trimmed) and the legal name (untrimmed).
                                .Append(String.Format("'{0}','{1}','{2}',", SqlText(per.Item("LICTRADNUM")), SqlText(per.Item("CARDNAME").ToString.Trim), SqlText(per.Item("CARDNAME"))))
                                ' This single value fills ReceptorCalle, so the whole ERP address
                                ' text lands in the street column.
                                .Append(String.Format("'{0}',", SqlText(per.Item("ADDRESS").ToString.Trim)))
                                ' The remaining address parts have no ERP source: exterior and
                                ' interior numbers get "0", the rest "." and the postal code "0"
                                ' on the next lines.
                                .Append(String.Format("'{0}','{1}','{2}',", "0", "0", "."))
                                .Append(String.Format("'{0}','{1}','{2}',", ".", ".", "."))
                                .Append(String.Format("'{0}','{1}','{2}',", ".", ".", "0"))
                                ' ReceptorEmail comes from the left-joined contact; a document
                                ' without a contact yields DBNull, which becomes an empty string
                                ' here. The delivery name and legal name are placeholders.
                                .Append(String.Format("'{0}','{1}','{2}',", SqlText(per.Item("E_MailL").ToString.Trim), ".", "."))
                                ' Subtotal is rebuilt as total minus VAT plus discount, the amount
                                ' before both; e.g. DOCTOTAL 1110, VATSUM 160, DISCSUM 50 gives
                                ' 1000.
                                .Append(String.Format("'{0}','{1}','{2}',", ".", ".", per.Item("DOCTOTAL") - per.Item("VATSUM") + per.Item("DISCSUM")))
                                .Append(String.Format("'{0}','{1}','{2}',", per.Item("DISCPRCNT"), per.Item("DISCSUM"), 0))
                                ' IsrRetenido is 0 and IvaPorcentaje starts at 0 until the update
                                ' after the lines; IvaImporte takes the document's VAT sum.
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, per.Item("VATSUM")))
                                ' After TotalFactura, Estatus and the Observaciones columns are
                                ' left empty.
                                .Append(String.Format("'{0}','{1}','{2}',", per.Item("DOCTOTAL"), "", ""))
                                .Append(String.Format("'{0}','{1}','{2}',", "", "", ""))
                                .Append(String.Format("'{0}','{1}','{2}',", "", 0, 0))
                                ' ExtraNumerico3 to 5 and, on the next lines, the Facturak result
                                ' columns and ERPProcesado start as 0 or empty.
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, 0))
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, ""))
                                .Append(String.Format("'{0}','{1}','{2}'", "", "", 0))
                                .Append(");")
                                .AppendLine("SELECT @@identity as Id;")
                            End With
                            ' Implicit conversion of the returned identity to Integer; from here
                            ' on a failure triggers deletion of this header.
                            idCFD = SqlHelper.ExecuteScalar(SQLString.ToString, InterfaseConnString)

                            'Busca los detalles de la factura
                            selectSQLString = String.Format("select * from inv1 where DOCENTRY = {0}", per.Item("DOCENTRY"))
                            ' DOCENTRY is numeric, so it is embedded unquoted; a document with no
                            ' lines keeps its header with IvaPorcentaje 0.
                            Dim detalles = SqlHelper.ExecuteDatatable(selectSQLString, SAPConnectionString)

                            'Valida que el datatable no sea nothing
                            If detalles IsNot Nothing AndAlso detalles.Rows.Count > 0 Then
                                ' tasaiva ends holding the rate of the last line read, which is
                                ' what the header receives.
                                Dim tasaiva As Decimal = 0
                                Dim TotalIva As Decimal = 0
                                ' All line inserts for the document are accumulated into one batch
                                ' and sent in a single call after the loop.
                                SQLString = New StringBuilder("")
                                InserSQLString = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"

                                'Recorre detalles de factura
                                For Each det As DataRow In detalles.Rows
                                    ' Null VAT rate or line total count as 0, so such a line gets
                                    ' zero VAT rather than failing.
                                    Dim tsiva As Decimal = 0
                                    Dim ivaimp As Decimal = 0
                                    Dim linetot As Decimal = 0
                                    If Not IsDBNull(det("VATPRCNT")) Then tsiva = det("VATPRCNT")
                                    If Not IsDBNull(det("LINETOTAL")) Then linetot = det("LINETOTAL")
                                    ' VAT amount per line is rate times line total over 100; e.g.
                                    ' 16 and 1000 give 160.
                                    ivaimp = (tsiva * linetot) / 100
                                    'Suma iva de partidas al total de iva.
                                    TotalIva = TotalIva + ivaimp
                                    ' Overwritten on every line, so with lines at 16 and then 0
                                    ' the header gets 0.
                                    tasaiva = tsiva
                                    'Se inserta el detalle de la factura
                                    With SQLString
                                        .AppendLine(InserSQLString)
                                        .AppendLine(" VALUES (")
                                        ' IDEncabezado ties each line to the header created above;
                                        ' NoPartida is the ERP line number.
                                        .Append(String.Format("'{0}','{1}','{2}',", idCFD, det("LINENUM"), det("QUANTITY")))
                                        ' Unidad takes USEBASEUN, and the item code fills both
                                        ' NoIdentificacion and Codigo.
                                        .Append(String.Format("'{0}','{1}','{2}',", SqlText(det("USEBASEUN")), SqlText(det("ITEMCODE")), SqlText(det("ITEMCODE"))))
                                        .Append(String.Format("'{0}','{1}','{2}',", SqlText(det("DSCRIPTION")), det("PRICE"), det("DISCPRCNT")))
                                        ' DescuentoImporte is 0; the rate and amount are the
                                        ' values computed above.
                                        .Append(String.Format("'{0}','{1}','{2}',", 0, tsiva, ivaimp))
                                        ' Importe is the line total after the null check;
                                        ' Observacion is empty.
                                        .Append(String.Format("'{0}','{1}'", linetot, ""))

                                        ' No semicolon is needed: the next insert starts after the
                                        ' line break added at the top of the block, which
                                        ' separates statements in the batch.
                                        .Append(")")
                                        'seguir concatanando
                                    End With
                                Next

                                'inserta lista de productos
                                SqlHelper.ExecuteScalar(SQLString.ToString, InterfaseConnString)

                                'Actualiza el encabezado con el iva por partida
                                selectSQLString = String.Format("update FacturaEncabezado set IvaPorcentaje = '{0}' where id = {1};", tasaiva, idCFD)
                                ' Sets the header's IvaPorcentaje, written as 0 when the header
                                ' was inserted.
                                SqlHelper.ExecuteScalar(selectSQLString, InterfaseConnString)
                            End If

                        Catch ex As Exception
                            ' A failing document is logged, its partial rows are removed and the
                            ' loop stops, so it is read again on the next run. Failures outside
                            ' the loop reach the outer handler.
                            MOD_Interfase.SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                            ' Lines are deleted before the header, so a document that failed after
                            ' its header insert leaves no partial rows behind.
                            If idCFD > 0 Then
                                SqlHelper.ExecuteScalar(String.Format("delete from FacturaDetalle where IDEncabezado = {0}; delete from FacturaEncabezado where id = {0};", idCFD), InterfaseConnString)
                            End If
                            Exit For
                        End Try
                    Next
                End If

            Catch ex As Exception
                ' Prefixes the method name, writes it to the console and rethrows, which also
                ' stops ImportDocuments before credit notes.
                Dim message As String = String.Format("CLS_SAPB1DAO.ImportInvoices: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New System.Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Same import as ImportInvoices for ERP credit notes, stored as TipoDocumento CR. It
        ''' differs in having no contact join, a fixed email value, and untrimmed customer name and
        ''' address.
        ''' </summary>
        Public Function ImportCreditNotes() As Integer
            Try
                'Verificar cadena de conexión al ERP
                VerifySAPConnectionString()

                'Consulta Marca de tiempo para saber desde que folio se jala en el ERP
                Dim selectSQLString As String = String.Format("Select max(convert(int, NoDeControl)) from FacturaEncabezado where TipoDocumento = 'CR';")
                ' The CR watermark is kept separately from invoices because the MAX is filtered by
                ' TipoDocumento; with no CR rows all credit notes are read.
                Dim MarcaDeTiempoFolio As Object = SqlHelper.ExecuteScalar(selectSQLString, Me.InterfaseConnString)

                'Cargar facturas del ERP.
                selectSQLString = String.Format("Select Enc.*, Serie.SeriesName, FormaPago.PymntGroup from orin Enc left outer join nnm1 Serie on (Enc.Series = Serie.Series) left outer join octg FormaPago on (Enc.GroupNum = FormaPago.GroupNum) {0} order by Enc.docentry", IIf(MarcaDeTiempoFolio IsNot Nothing AndAlso Not IsDBNull(MarcaDeTiempoFolio) AndAlso IsNumeric(MarcaDeTiempoFolio), String.Format(" where Enc.docentry > {0}", MarcaDeTiempoFolio), ""))
                ' Ascending docentry order keeps the watermark consistent with the
                ' stop-at-first-failure loop below.
                Dim docs = SqlHelper.ExecuteDatatable(selectSQLString, SAPConnectionString)


                'validar resultados diferentes de nothing
                If docs IsNot Nothing AndAlso docs.Rows.Count > 0 Then

                    'Ciclo para insertar cada factura en la interfase
                    For Each per As DataRow In docs.Rows
                        ' Same per-document handling as for invoices.
                        Dim idCFD As Integer = 0
                        ' idCFD stays 0 until the header insert returns, so only a created header
                        ' is cleaned up on failure.
                        Try
                            Dim SQLString As New StringBuilder("")

                            'Consulta Encabezado
                            Dim InserSQLString As String = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago],[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC],[ReceptorNombreComercial], [ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia],[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail],[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal],[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus],[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2],[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5],[FacturakProcesado],[FacturakFolio],[FacturakSerie],[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "
                            With SQLString
                                .AppendLine(InserSQLString)
                                .AppendLine(" VALUES (")
                                'Campos de FacturaEncabezado
                                .Append(String.Format("'{0}','{1}','{2}',", "CR", 0, SqlText(per.Item("SERIESNAME"))))
                                .Append(String.Format("'{0}','{1}','{2}',", 1, Format(per.Item("DOCDATE"), "MM/dd/yyyy"), "PAGO EN UNA SOLA EXHIBICIÓN"))
                                .Append(String.Format("'{0}','{1}','{2}',", SqlText(per.Item("PYMNTGROUP").ToString.Trim), SqlText(per.Item("PEYMETHOD")), SqlText(Mid(per.Item("COMMENTS").ToString.Trim, 1, 50))))
                                ' As for invoices, only MXP becomes MXN and DOCENTRY fills
                                ' NoDeControl, the watermark for the next run.
                                .Append(String.Format("'{0}','{1}','{2}',", IIf(per.Item("DOCCUR").ToString.Trim = "MXP", "MXN", ""), per.Item("DOCRATE"), per.Item("DOCENTRY")))
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, SqlText(per.Item("CARDCODE"))))
                                .Append(String.Format("'{0}','{1}','{2}',", SqlText(per.Item("LICTRADNUM")), SqlText(per.Item("CARDNAME")), SqlText(per.Item("CARDNAME"))))
                                ' ADDRESS is not trimmed here, unlike the invoice import.
                                .Append(String.Format("'{0}',", SqlText(per.Item("ADDRESS"))))
                                .Append(String.Format("'{0}','{1}','{2}',", "0", "0", "."))
                                .Append(String.Format("'{0}','{1}','{2}',", ".", ".", "."))
                                .Append(String.Format("'{0}','{1}','{2}',", ".", ".", "0"))
                                ' Credit notes have no contact join, so ReceptorEmail is a fixed
                                ' value for every credit note.
                                .Append(String.Format("'{0}','{1}','{2}',", "facturacion@correo.example", ".", "."))
                                ' Subtotal is again total minus VAT plus discount.
                                .Append(String.Format("'{0}','{1}','{2}',", ".", ".", per.Item("DOCTOTAL") - per.Item("VATSUM") + per.Item("DISCSUM")))
                                .Append(String.Format("'{0}','{1}','{2}',", per.Item("DISCPRCNT"), per.Item("DISCSUM"), 0))
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, per.Item("VATSUM")))
                                .Append(String.Format("'{0}','{1}','{2}',", per.Item("DOCTOTAL"), "", ""))
                                .Append(String.Format("'{0}','{1}','{2}',", "", "", ""))
                                .Append(String.Format("'{0}','{1}','{2}',", "", 0, 0))
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, 0))
                                .Append(String.Format("'{0}','{1}','{2}',", 0, 0, ""))
                                .Append(String.Format("'{0}','{1}','{2}'", "", "", 0))
                                .Append(");")
                                .AppendLine("SELECT @@identity as Id;")
                            End With
                            ' Identity of the new credit-note header, used for its lines, the rate
                            ' update and cleanup.
                            idCFD = SqlHelper.ExecuteScalar(SQLString.ToString, InterfaseConnString)

                            'Busca los detalles de la factura
                            selectSQLString = String.Format("select * from rin1 where DOCENTRY = {0}", per.Item("DOCENTRY"))
                            ' Credit-note lines come from their own line table, keyed by the same
                            ' DOCENTRY.
                            Dim detalles = SqlHelper.ExecuteDatatable(selectSQLString, SAPConnectionString)

                            'Valida que el datatable no sea nothing
                            If detalles IsNot Nothing AndAlso detalles.Rows.Count > 0 Then
                                Dim tasaiva As Decimal = 0
                                Dim TotalIva As Decimal = 0
                                SQLString = New StringBuilder("")
                                InserSQLString = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"

                                'Recorre detalles de factura
                                For Each det As DataRow In detalles.Rows
                                    Dim tsiva As Decimal = 0
                                    Dim ivaimp As Decimal = 0
                                    Dim linetot As Decimal = 0
                                    If Not IsDBNull(det("VATPRCNT")) Then tsiva = det("VATPRCNT")
                                    If Not IsDBNull(det("LINETOTAL")) Then linetot = det("LINETOTAL")
                                    ' Same per-line VAT as invoices: rate times line total over
                                    ' 100.
                                    ivaimp = (tsiva * linetot) / 100
                                    'Suma iva de partidas al total de iva.
                                    TotalIva = TotalIva + ivaimp
                                    ' The last line's rate wins for the header.
                                    tasaiva = tsiva
                                    'Se inserta el detalle de la factura
                                    With SQLString
                                        .AppendLine(InserSQLString)
                                        .AppendLine(" VALUES (")
                                        ' Each line is tied to the credit-note header through
                                        ' idCFD.
                                        .Append(String.Format("'{0}','{1}','{2}',", idCFD, det("LINENUM"), det("QUANTITY")))
                                        .Append(String.Format("'{0}','{1}','{2}',", SqlText(det("USEBASEUN")), SqlText(det("ITEMCODE")), SqlText(det("ITEMCODE"))))
                                        .Append(String.Format("'{0}','{1}','{2}',", SqlText(det("DSCRIPTION")), det("PRICE"), det("DISCPRCNT")))
                                        .Append(String.Format("'{0}','{1}','{2}',", 0, tsiva, ivaimp))
                                        .Append(String.Format("'{0}','{1}'", linetot, ""))

                                        .Append(")")
                                        'seguir concatanando
                                    End With
                                Next

                                'inserta lista de productos
                                SqlHelper.ExecuteScalar(SQLString.ToString, InterfaseConnString)

                                'Actualiza el encabezado con el iva por partida
                                selectSQLString = String.Format("update FacturaEncabezado set IvaPorcentaje = '{0}' where id = {1};", tasaiva, idCFD)
                                ' Applies the last line's rate to the credit-note header.
                                SqlHelper.ExecuteScalar(selectSQLString, InterfaseConnString)
                            End If

                        Catch ex As Exception
                            MOD_Interfase.SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                            If idCFD > 0 Then
                                ' Removes partial rows for the failing credit note, which is then
                                ' read again on the next run.
                                SqlHelper.ExecuteScalar(String.Format("delete from FacturaDetalle where IDEncabezado = {0}; delete from FacturaEncabezado where id = {0};", idCFD), InterfaseConnString)
                            End If
                            Exit For
                        End Try
                    Next
                End If

            Catch ex As Exception
                Dim message As String = String.Format("CLS_SAPB1DAO.ImportCreditNotes: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New System.Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Writes the series and number of an issued document back onto the ERP document whose
        ''' docentry is the interface control number. No value is assigned, so callers receive 0.
        ''' </summary>
        Public Function ExecuteFeedBackProcess(GenericSQLOperation As CLS_InterfaseGenericOperationInfo,
                                               Comprobante As CLS_ComprobanteInfo) As Integer
            Try
                VerifySAPConnectionString()
                Dim tablename As String = ""
                ' Ingreso documents update the invoice table; every other type updates the
                ' credit-note table.
                If GenericSQLOperation.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                    tablename = "oinv"
                Else
                    tablename = "orin"
                End If
                ' The series is quoted via SqlText and the number converted with CLng, so a
                ' non-numeric folio throws before any SQL is sent; e.g. series A, number 25,
                ' control 1520 gives update oinv set foliopref = 'A', folionum = 25 where docEntry
                ' = 1520.
                Dim SQLString As New System.Text.StringBuilder(String.Format("update {0} set foliopref = '{1}', folionum = {2} ", tablename, SqlText(Comprobante.FolioSeries), CLng(Comprobante.FolioNumber)))
                SQLString.Append(String.Format("where docEntry = {0}", CLng(GenericSQLOperation.NumeroControl)))
                ' Runs on the ERP connection, not the interface one.
                SqlHelper.ExecuteNonQuery(SQLString.ToString, SAPConnectionString)
            Catch ex As Exception
                ' Any failure is rethrown under the FeedBackProcess label after being written to
                ' the console.
                Dim message As String = String.Format("CLS_SAPB1DAO.FeedBackProcess: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New System.Exception(message)
            End Try
        End Function

    End Class
End Namespace
