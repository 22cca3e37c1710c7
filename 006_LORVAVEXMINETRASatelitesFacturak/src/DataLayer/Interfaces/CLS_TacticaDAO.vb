' Copies invoices and credit documents from a source database into a pair of header and detail
' tables in a destination database. ImportDocuments drives the process. It resolves the source
' connection string if needed and reads the highest control number already stored at the
' destination. It then fetches newer source headers with the SQL built by QueryEncabezado and
' inserts each one into FacturaEncabezado. Next it fetches that header's lines with QueryDetalle
' and inserts them into FacturaDetalle, tied to the new header id. InterfaseConnString addresses
' the destination tables, TacticaConnectionString the source, and each source invoice is imported
' on its own so one failure does not stop the rest.
Imports System.Text
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports System.Web
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.MOD_Interfase

Namespace DataLayer.Interfaces
''' <summary>
''' Holds the two connection strings between calls, so one instance can run ImportDocuments
''' repeatedly without resolving the source connection again.
''' </summary>
Public Class CLS_TacticaDAO

#Region "Propiedades"

    ''' <summary>
    ''' Destination connection. Every INSERT, DELETE and the watermark query in ImportDocuments run
    ''' against it, and it defaults to an empty string until a caller or the one-argument
    ''' constructor sets it.
    ''' </summary>
    Private m_InterfaseConnString As String = ""
    Public Property InterfaseConnString() As String
        Get
            Return Me.m_InterfaseConnString
        End Get
        Set(value As String)
            Me.m_InterfaseConnString = value
        End Set
    End Property

    ''' <summary>
    ''' Source connection used only for the SELECTs built by QueryEncabezado and QueryDetalle. When
    ''' it is left empty, VerifyTacticaConnectionString fills it in.
    ''' </summary>
    Private m_TacticaConnectionString As String
    Public Property TacticaConnectionString() As String
        Get
            Return m_TacticaConnectionString
        End Get
        Set(value As String)
            m_TacticaConnectionString = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Leaves both connection strings unset, so the caller must assign InterfaseConnString before
    ''' importing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets only the destination connection; the source connection is still resolved lazily on the
    ''' first import.
    ''' </summary>
    Public Sub New(InterfaseConnectionString As String)
        Me.m_InterfaseConnString = InterfaseConnectionString
    End Sub

    ''' <summary>
    ''' Resolves the source connection string at most once per instance. It runs at the start of
    ''' ImportDocuments, before any source query, because both source reads depend on it.
    ''' </summary>
    Private Sub VerifyTacticaConnectionString()

        ' A value the caller has already assigned takes precedence, so the lookup below only runs
        ' when the property is null or empty.
        If String.IsNullOrEmpty(Me.TacticaConnectionString) Then
            Dim connections As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
            Dim connInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo

            ' Asks the connection registry for the entry registered under the keys "Tactica" and
            ' "ImportInvoices", then turns it into a connection string on the next line.
            connInfo = connections.GetEntityObject("Tactica", "ImportInvoices")

            Me.TacticaConnectionString = connections.GetConnectionString(connInfo)
        End If

    End Sub
#End Region


#Region "Funciones"

    Public Function SQLTactica() As Integer

    End Function

#End Region

#Region "Documentos"

    ''' <summary>
    ''' Runs one incremental import pass. Header rows come from the source in ascending source ID
    ''' order, and each is followed immediately by its detail lines, so an invoice's header id
    ''' exists before its lines reference it. Errors inside one invoice are reported through
    ''' SetNewMensaje and rolled back for that invoice only. Errors outside the per-invoice loop are
    ''' rethrown with a prefixed message.
    ''' </summary>
    Public Function ImportDocuments() As Integer
        Try
            ' Must come first, because the source query on the next lines needs
            ' TacticaConnectionString.
            VerifyTacticaConnectionString()

            ' Finds the watermark: the largest NoDeControl among already imported F, CR and CA
            ' documents, or 0 when none exist. NoDeControl is filled from the source facturas.ID,
            ' so the filter in QueryEncabezado picks up only newer source IDs. For example, if
            ' 1500 is the highest stored value, the next pass reads source IDs from 1501 upward.
            Dim LastFolio = SqlHelper.ExecuteScalar("Select isnull(max(convert(int, NoDeControl)),0) from FacturaEncabezado where TipoDocumento in ('F','CR','CA');", InterfaseConnString)
            ' The scalar result is handed to QueryEncabezado's Integer parameter, so the watermark
            ' becomes the lower bound in that query's WHERE clause.
            Dim dtEncabezado = SqlHelper.ExecuteDatatable(QueryEncabezado(LastFolio), TacticaConnectionString)
            ' When the source returns no new invoices, nothing is written and the method simply
            ' finishes.
            If (Not dtEncabezado Is Nothing AndAlso dtEncabezado.Rows.Count > 0) Then

                For Each row As DataRow In dtEncabezado.Rows
                    ' Reset for every source row, so the catch block below deletes only rows
                    ' created for the current invoice and never those of an earlier one.
                    Dim IdEncabezado As Integer = 0
                    Try
                        Dim strQuery As New StringBuilder
                        ' The column list is positional. Each Append below supplies values in
                        ' exactly this order, so adding or moving a column means changing both the
                        ' list and the matching Append together.
                        Dim strQueryEncabezado As String = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago],[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC],[ReceptorNombreComercial], " _
                                     & "[ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia],[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail],[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal],[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus],[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2],[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5], " _
                                     & "[EsEditable],[FacturakProcesado],[FacturakFolio],[FacturakSerie],[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "
                        With strQuery
                            .AppendLine(strQueryEncabezado)
                            .AppendLine(" VALUES (")
                            ' NoFacturaFolio is always written as 0 here; the source query has no
                            ' value for it.
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("TipoDocumento").ToString.Trim), 0, sqlEscape(row.Item("Serie").ToString.Trim)))
                            ' Fecha arrives from the source query as getdate(), so the stored date
                            ' is the day of import, formatted month first and without the time
                            ' part.
                            .Append(String.Format("'{0}','{1}','{2}',", row.Item("Sucursal"), Format(row.Item("Fecha"), "MM/dd/yyyy"), sqlEscape(row.Item("FormaDePago").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("CondicionPago").ToString.Trim), sqlEscape(row.Item("MetodoPago").ToString.Trim), sqlEscape(row.Item("MotivoDeDescuento").ToString.Trim)))
                            ' NoControl carries the source facturas.ID. That is the value the
                            ' watermark query reads back on the next pass, so changing this
                            ' mapping breaks the incremental selection.
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Moneda").ToString.Trim), row.Item("TipoCambio"), sqlEscape(row.Item("NoControl").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("NoDeOrden").ToString), row.Item("NoRemision"), sqlEscape(row.Item("ClaveCliente").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("RFC").ToString.Trim), sqlEscape(row.Item("NombreComercial").ToString.Trim), sqlEscape(row.Item("RazonSocial").ToString.Trim)))
                            .Append(String.Format("'{0}',", sqlEscape(row.Item("Calle").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("NoExterior").ToString.Trim), sqlEscape(row.Item("NoInterior").ToString.Trim), sqlEscape(row.Item("Referencia").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Colonia").ToString.Trim), sqlEscape(row.Item("Localidad").ToString.Trim), sqlEscape(row.Item("Municipio").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Estado").ToString.Trim), sqlEscape(row.Item("Pais").ToString.Trim), sqlEscape(row.Item("CodigoPostal").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Email").ToString.Trim), sqlEscape(row.Item("EntregarANombre").ToString.Trim), sqlEscape(row.Item("EntregarARazonSocial").ToString.Trim)))
                            ' Amounts are inserted as quoted text and converted by SQL Server to
                            ' the column types.
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("EntregarADireccion").ToString.Trim), sqlEscape(row.Item("EntregarAEstado").ToString.Trim), row.Item("Subtotal")))
                            .Append(String.Format("'{0}','{1}','{2}',", row.Item("DescuentoPorcentaje"), row.Item("DescuentoImporte"), row.Item("IVARetenido")))
                            .Append(String.Format("'{0}','{1}','{2}',", row.Item("ISRRetenido"), row.Item("IVAPorcentaje"), row.Item("IVAImporte")))
                            ' Estatus is either 'C' or an empty string, as decided by the CASE on
                            ' facturas.Estado in QueryEncabezado.
                            .Append(String.Format("'{0}','{1}','{2}',", row.Item("TotalFactura"), row.Item("Estatus").ToString.Trim, sqlEscape(row.Item("Observaciones1").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Observaciones2").ToString.Trim), sqlEscape(row.Item("Observaciones3").ToString.Trim), sqlEscape(row.Item("Observaciones4").ToString.Trim)))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Observaciones5").ToString.Trim), row.Item("ExtraNumerico1"), row.Item("ExtraNumerico2")))
                            .Append(String.Format("'{0}','{1}','{2}',", row.Item("ExtraNumerico3"), row.Item("ExtraNumerico4"), row.Item("ExtraNumerico5")))
                            ' EsEditable is the 1 or 0 computed by the source query from the
                            ' customer's tax number.
                            .Append(String.Format("'{0}',", row.Item("EsEditable")))
                            ' FacturakProcesado, FacturakFolio and FacturakSerie start as 0, 0 and
                            ' empty, marking the header as not yet processed downstream.
                            .Append(String.Format("'{0}','{1}','{2}',", 0, 0, ""))
                            .Append(String.Format("'{0}','{1}','{2}'", "", "", 0))
                            .Append(");")
                            ' Runs in the same batch as the INSERT, so the scalar returned is the
                            ' identity value of the header row just created.
                            .AppendLine("SELECT @@identity as Id;")
                        End With
                        ' From here on IdEncabezado is non-zero. Any later failure for this
                        ' invoice will therefore trigger deletion of its header and detail rows.
                        IdEncabezado = SqlHelper.ExecuteScalar(strQuery.ToString, InterfaseConnString)
                        ' Lines are matched by the source RECID, not by the NoControl ID used for
                        ' the watermark.
                        Dim dtDetalle = SqlHelper.ExecuteDatatable(QueryDetalle(row.Item("RECID").ToString), TacticaConnectionString)
                        If (Not dtDetalle Is Nothing AndAlso dtDetalle.Rows.Count > 0) Then

                            ' Starts a fresh builder so the header INSERT is not sent again with
                            ' the detail statements.
                            strQuery = New StringBuilder
                            Dim strQueryDetalle As String = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"

                            ' Appends one INSERT statement per source line to the same builder, so
                            ' every line of the invoice is written by the single call below.
                            For Each rowD As DataRow In dtDetalle.Rows
                                With strQuery
                                    .AppendLine(strQueryDetalle)
                                    .AppendLine(" VALUES (")
                                    ' Each line is linked to the header through the identity just
                                    ' obtained; NoPartida keeps the source item number.
                                    .Append(String.Format("'{0}','{1}','{2}',", IdEncabezado, rowD.Item("NoPartida"), rowD.Item("Cantidad")))
                                    .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(rowD.Item("Unidad").ToString.Trim), sqlEscape(rowD.Item("NoIdentificacion").ToString.Trim), sqlEscape(rowD.Item("Codigo").ToString.Trim)))
                                    .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(rowD.Item("Descripcion").ToString.Trim), rowD.Item("ValorUnitario"), rowD.Item("DescuentoPorcentaje")))
                                    .Append(String.Format("'{0}','{1}','{2}',", rowD.Item("DescuentoImporte"), rowD.Item("IVAPorcentaje"), rowD.Item("IVAImporte")))
                                    ' The last value closes the statement with no separator. The
                                    ' next iteration's INSERT keyword begins a new statement in
                                    ' the same batch.
                                    .Append(String.Format("'{0}','{1}'", rowD.Item("Importe"), sqlEscape(rowD.Item("Observacion").ToString.Trim)))
                                    .Append(")")
                                End With
                            Next
                            ' Sends all detail INSERTs in one round trip. An invoice whose source
                            ' has no lines keeps its header with no detail rows.
                            SqlHelper.ExecuteScalar(strQuery.ToString, InterfaseConnString)
                        End If

                    Catch ex As Exception
                        ' The failure is reported, and the loop continues with the next source
                        ' invoice instead of stopping the whole pass.
                        SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                        ' If the header INSERT itself failed, IdEncabezado is still 0 and there is
                        ' nothing to remove.
                        If IdEncabezado > 0 Then
                            ' Deletes the detail rows first and then the header, which removes
                            ' every row written for this invoice, including any detail lines that
                            ' did get inserted.
                            SqlHelper.ExecuteScalar(String.Format("DELETE FROM [FacturaDetalle] WHERE [IDEncabezado] = {0}; DELETE FROM [FacturaEncabezado] WHERE [Id] = {0};", IdEncabezado), InterfaseConnString)
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Catches failures in the connection lookup, the watermark query and the header query.
            ' The original exception is replaced by a new one carrying only its message.
            Dim exceptionMessage As String = String.Format("CLS_SAPB1DAO.ImportCreditNotes: {0}", ex.Message)
            Console.WriteLine(exceptionMessage)
            Throw New Exception(exceptionMessage)
        End Try
    End Function

    ''' <summary>
    ''' Builds the source SELECT that yields one row per invoice, with columns aliased to the names
    ''' ImportDocuments reads. The filter keeps only IDs above LastFolio and sorts them ascending,
    ''' so invoices arrive in ID order.
    ''' </summary>
    Public Function QueryEncabezado(LastFolio As Integer) As String
        Dim strBuilder As New StringBuilder

        ' Source Tipo 0, 1 and 2 become F, CR and CA, the same three types the watermark query
        ' counts. Any other Tipo yields NULL.
        strBuilder.AppendFormat("select facturas.RECID, case facturas.Tipo when 0 then 'F' ")
        strBuilder.AppendFormat("when 1 then 'CR' when 2 then 'CA' end as TipoDocumento, -- TipoDocumento {0}", vbCrLf)
        ' Maps each branch number to a one-letter Serie. A branch inside the 1001 to 1020 filter
        ' but missing from this list, such as 1004, gets NULL, which ends up as an empty Serie.
        strBuilder.AppendFormat("case Talonarios.NroSucursal when 1001 then 'B' when 1002 then 'H' when 1003 then 'O' ")
        strBuilder.AppendFormat("when 1005 then 'L' when 1008 then 'P' when 1009 then 'J' when 1010 then 'M' when 1011 then 'T' end as Serie, -- Serie {0}", vbCrLf)
        ' Sucursal and FormaDePago below are constants rather than source columns, so every
        ' imported header gets the same branch key 1 and payment form.
        strBuilder.AppendFormat("1 as Sucursal, -- Sucursal {0}", vbCrLf)
        strBuilder.AppendFormat("getdate() as Fecha, -- Fecha {0}", vbCrLf)
        strBuilder.AppendFormat("'Pago en una sola Exhibicion' as FormaDePago, {0}", vbCrLf)
        strBuilder.AppendFormat("comercial.CondicionesPago as CondicionPago, {0}", vbCrLf)
        strBuilder.AppendFormat("comercial.CondicionesPago as MetodoPago, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as MotivoDeDescuento, {0}", vbCrLf)
        strBuilder.AppendFormat("moneda.Moneda as Moneda, {0}", vbCrLf)
        strBuilder.AppendFormat("1 as TipoCambio, {0}", vbCrLf)
        strBuilder.AppendFormat("facturas.ID as NoControl, {0}", vbCrLf)
        strBuilder.AppendFormat("facturas.NroOrden as NoDeOrden, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as NoRemision, {0}", vbCrLf)
        strBuilder.AppendFormat("fiscalCliente.NroCliente as ClaveCliente, {0}", vbCrLf)
        strBuilder.AppendFormat("fiscalCliente.NroImpuesto1 as RFC, {0}", vbCrLf)
        strBuilder.AppendFormat("empresas.Empresa as NombreComercial, {0}", vbCrLf)
        strBuilder.AppendFormat("fiscalCliente.RazonSocial as RazonSocial, {0}", vbCrLf)
        ' Receptor
        strBuilder.AppendFormat("direcciones.Calle as Calle, {0}", vbCrLf)
        strBuilder.AppendFormat("direcciones.Numero as NoExterior, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as NoInterior, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Referencia, {0}", vbCrLf)
        strBuilder.AppendFormat("direcciones.Localidad as Colonia, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Localidad, {0}", vbCrLf)
        strBuilder.AppendFormat("direcciones.Ciudad as Municipio, {0}", vbCrLf)
        strBuilder.AppendFormat("direcciones.Provincia as Estado, {0}", vbCrLf)
        strBuilder.AppendFormat("direcciones.Pais as Pais, {0}", vbCrLf)
        strBuilder.AppendFormat("direcciones.CP as CodigoPostal, {0}", vbCrLf)
        strBuilder.AppendFormat("direccionescorreo.Direccion as Email, {0}", vbCrLf)
        strBuilder.AppendFormat("contactos.Nombre + ' ' + contactos.Apellido as EntregarANombre, {0}", vbCrLf)
        strBuilder.AppendFormat("fiscalCliente.RazonSocial as EntregarARazonSocial, {0}", vbCrLf)
        strBuilder.AppendFormat("comercial.DireccionEntrega as EntregarADireccion, {0}", vbCrLf)
        strBuilder.AppendFormat("direcciones.Provincia as EntregarAEstado, {0}", vbCrLf)
        'Importes y Totales
        strBuilder.AppendFormat("isnull(facturas.Subtotal,0) as Subtotal, {0}", vbCrLf)
        strBuilder.AppendFormat("isnull(facturas.Descuento,0) as DescuentoPorcentaje, {0}", vbCrLf)
        ' Treats facturas.Descuento as a percentage of the subtotal. For example, Subtotal 1000
        ' with Descuento 5 gives DescuentoImporte 50, and a NULL in either column gives 0.
        strBuilder.AppendFormat("isnull(facturas.subtotal,0) * isnull(facturas.descuento,0) / 100 as DescuentoImporte, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as IVARetenido, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as ISRRetenido, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as ISHPorcentaje, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as ISHImporte, {0}", vbCrLf)
        ' The VAT rate is fixed at 16, while the VAT amount comes directly from facturas.Impuesto
        ' and is not recomputed from the rate.
        strBuilder.AppendFormat("16 as IVAPorcentaje, {0}", vbCrLf)
        strBuilder.AppendFormat("isnull(facturas.Impuesto,0) as IVAImporte, {0}", vbCrLf)
        strBuilder.AppendFormat("isnull(facturas.Total,0) as TotalFactura, {0}", vbCrLf)
        ' Only source Estado 6 produces 'C'; every other state, including NULL, produces an empty
        ' Estatus.
        strBuilder.AppendFormat("case facturas.Estado when 6 then 'C' else '' end as Estatus, {0}", vbCrLf)
        strBuilder.AppendFormat("contactos2.nombre + ' ' + contactos2.apellido as Observaciones1, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Observaciones2, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Observaciones3, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Observaciones4, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Observaciones5,{0}", vbCrLf)
        strBuilder.AppendFormat("0 as ExtraNumerico1, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as ExtraNumerico2, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as ExtraNumerico3, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as ExtraNumerico4, {0}", vbCrLf)
        strBuilder.AppendFormat("0 as ExtraNumerico5, {0}", vbCrLf)
        ' EsEditable is 1 only when the customer's tax number matches one of three spellings of
        ' the same identifier: no separators, dashes, or spaces. Any other value gives 0.
        strBuilder.AppendFormat("case fiscalCliente.NroImpuesto1 when 'EMP010101AB1' then 1 ")
        strBuilder.AppendFormat("when 'EMP-010101-AB1' then 1 when 'EMP 010101 AB1' then 1 else 0 end as EsEditable from facturas Facturas {0}", vbCrLf)
        ' All joins are outer joins, so missing related rows give NULL columns instead of dropping
        ' the invoice. The exception is talonarios, because its column is tested in the WHERE
        ' clause.
        strBuilder.AppendFormat("left outer join talonarios Talonarios on (Facturas.IDTalonario = Talonarios.RecID){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join moneda on (Facturas.NroMoneda = moneda.Numero){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join comercial on (Facturas.RecID = comercial.IDRef){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join fiscal fiscalCliente on (Facturas.IDFiscal = fiscalCliente.RecID){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join contactos on (facturas.IDRef = contactos.IDContacto){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join direcciones on (fiscalCliente.IDDireccion = direcciones.RecID){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join direccionescorreo on (fiscalCliente.IDCorreo = direccionescorreo.RecID){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join pedidos on (facturas.IDPedido = pedidos.RecID){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join empresas on (contactos.IDEmpresa = empresas.idempresa){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join usuarios on (facturas.idusuariovendedor = usuarios.recid){0}", vbCrLf)
        strBuilder.AppendFormat("left outer join contactos as contactos2 on (usuarios.idcontacto = contactos2.idcontacto){0}", vbCrLf)
        ' Invoices without a talonario, or outside branches 1001 to 1020, are excluded. LastFolio
        ' is inserted as a number, so only IDs strictly greater than the watermark are returned.
        strBuilder.AppendFormat("where Talonarios.NroSucursal between 1001 and 1020 and facturas.id > {0} {1}", LastFolio, vbCrLf)
        ' Ascending ID order means a pass that stops partway has still imported a contiguous lower
        ' range, and the next watermark resumes after it.
        strBuilder.AppendFormat("order by facturas.ID {0}", vbCrLf)
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Builds the SELECT for one invoice's lines, keyed by the source RECID passed in as text.
    ''' Results come back ordered by item number, which is the order ImportDocuments inserts them.
    ''' </summary>
    Public Function QueryDetalle(RECID As String) As String
        Dim strBuilder As New StringBuilder

        strBuilder.AppendFormat("select facturasitems.NroItem as NoPartida, {0}", vbCrLf)
        strBuilder.AppendFormat("isnull(facturasitems.Cantidad,0) as Cantidad, {0}", vbCrLf)
        strBuilder.AppendFormat("facturasitems.Unidad as Unidad, {0}", vbCrLf)
        strBuilder.AppendFormat("facturasitems.Codigo as NoIdentificacion, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Codigo, {0}", vbCrLf)
        strBuilder.AppendFormat("facturasitems.Descripcion as Descripcion, {0}", vbCrLf)
        ' Chooses the unit price from one of six columns according to facturasitems.NroMoneda. A
        ' NroMoneda that is NULL or outside 1 to 6 matches no branch and yields NULL.
        strBuilder.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then isnull(facturasitems.ImporteUnitario1,0) when 2 then isnull(facturasitems.ImporteUnitario2,0) ")
        strBuilder.AppendFormat("when 3 then isnull(facturasitems.ImporteUnitario3,0) when 4 then isnull(facturasitems.ImporteUnitario4,0) ")
        strBuilder.AppendFormat("when 5 then isnull(facturasitems.ImporteUnitario5,0) when 6 then isnull(facturasitems.ImporteUnitario6,0) end as ValorUnitario, {0}", vbCrLf)
        strBuilder.AppendFormat("isnull(facturasitems.Descuento,0) as DescuentoPorcentaje, {0}", vbCrLf)
        ' Line discount is price times quantity times Descuento over 100, using the same currency
        ' slot. For example, NroMoneda 2, ImporteUnitario2 50, Cantidad 3 and Descuento 10 give
        ' 15.
        strBuilder.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then (isnull(facturasitems.ImporteUnitario1,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        strBuilder.AppendFormat("when 2 then (isnull(facturasitems.ImporteUnitario2,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        strBuilder.AppendFormat("when 3 then (isnull(facturasitems.ImporteUnitario3,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        strBuilder.AppendFormat("when 4 then (isnull(facturasitems.ImporteUnitario4,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        strBuilder.AppendFormat("when 5 then (isnull(facturasitems.ImporteUnitario5,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        strBuilder.AppendFormat("when 6 then (isnull(facturasitems.ImporteUnitario6,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 end as DescuentoImporte, {0} ", vbCrLf)
        strBuilder.AppendFormat("isnull(facturasitems.Impuesto,0) as IVAPorcentaje, {0} ", vbCrLf)
        ' Line VAT applies the line's own Impuesto rate to price times quantity before discount.
        ' With the same numbers and Impuesto 16, this gives 24.
        strBuilder.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then (isnull(facturasitems.ImporteUnitario1,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        strBuilder.AppendFormat("when 2 then (isnull(facturasitems.ImporteUnitario2,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        strBuilder.AppendFormat("when 3 then (isnull(facturasitems.ImporteUnitario3,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        strBuilder.AppendFormat("when 4 then (isnull(facturasitems.ImporteUnitario4,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        strBuilder.AppendFormat("when 5 then (isnull(facturasitems.ImporteUnitario5,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        strBuilder.AppendFormat("when 6 then (isnull(facturasitems.ImporteUnitario6,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 end as IVAImporte, {0}", vbCrLf)
        ' Importe is the gross line amount, price times quantity without discount or tax; the same
        ' example gives 150.
        strBuilder.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then (isnull(facturasitems.ImporteUnitario1,0) * isnull(facturasitems.Cantidad,0)) ")
        strBuilder.AppendFormat("when 2 then (isnull(facturasitems.ImporteUnitario2,0) * isnull(facturasitems.Cantidad,0)) ")
        strBuilder.AppendFormat("when 3 then (isnull(facturasitems.ImporteUnitario3,0) * isnull(facturasitems.Cantidad,0)) ")
        strBuilder.AppendFormat("when 4 then (isnull(facturasitems.ImporteUnitario4,0) * isnull(facturasitems.Cantidad,0)) ")
        strBuilder.AppendFormat("when 5 then (isnull(facturasitems.ImporteUnitario5,0) * isnull(facturasitems.Cantidad,0)) ")
        strBuilder.AppendFormat("when 6 then (isnull(facturasitems.ImporteUnitario6,0) * isnull(facturasitems.Cantidad,0)) end as Importe,{0}", vbCrLf)
        strBuilder.AppendFormat("'' as NoSerie, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Pedimento, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as FhaPedimento, {0}", vbCrLf)
        strBuilder.AppendFormat("'' as Aduana, {0}", vbCrLf)
        strBuilder.AppendFormat("facturasitems.Notas as Observacion {0}", vbCrLf)
        strBuilder.AppendFormat("from facturasitems {0}", vbCrLf)
        ' The RECID is escaped and quoted, so it is compared as text against IDFactura.
        strBuilder.AppendFormat("where facturasitems.IDFactura = '{0}' {1}", sqlEscape(RECID), vbCrLf)
        strBuilder.AppendFormat("order by facturasitems.IDFactura, facturasitems.NroItem {0}", vbCrLf)
        Return strBuilder.ToString

    End Function

#End Region

End Class
End Namespace
