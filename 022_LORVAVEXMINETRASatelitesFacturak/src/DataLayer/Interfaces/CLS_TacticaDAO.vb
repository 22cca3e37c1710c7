' Copies invoices from a source database into an interface database's FacturaEncabezado and
' FacturaDetalle tables, resuming after the highest invoice ID already copied. ImportDocuments
' drives each pass. It resolves the source connection through VerifyTacticaConnectionString and
' reads the resume point from the interface database. It then runs the SQL from QueryEncabezado
' against the source, and for each header row inserts it, captures its new identity, runs the SQL
' from QueryDetalle and inserts that invoice's lines under that identity. InterfaseConnString must
' be assigned before ImportDocuments runs. Rows are handled in ascending source ID, and the loop
' stops at the first failing invoice.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Funciones

Namespace DataLayer.Interfaces
Public Class CLS_TacticaDAO

#Region "Variables Privadas"

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Connection to the destination database, which also holds the resume point; it is empty by
    ''' default, so the parameterless constructor leaves it blank until assigned.
    ''' </summary>
    Public Property InterfaseConnString As String = ""
    ''' <summary>
    ''' Source connection string; a value assigned beforehand is used as is, otherwise
    ''' VerifyTacticaConnectionString fills it on first use and later calls reuse it as long as the
    ''' lookup gave a non-empty string.
    ''' </summary>
    Public Property TacticaConnectionString As String
#End Region

#Region "Metodos Publicos"
    ''' <summary>
    ''' Leaves InterfaseConnString empty; it has to be set through the property before
    ''' ImportDocuments.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(InterfaseConnectionString As String)
        Me.InterfaseConnString = InterfaseConnectionString
    End Sub
    ''' <summary>
    ''' Looks up the connection registered for the entity "Tactica" / "ImportInvoices" only when no
    ''' string is held yet, and stores the result in TacticaConnectionString for the rest of the
    ''' instance's life.
    ''' </summary>
    Private Sub VerifyTacticaConnectionString()
        If String.IsNullOrEmpty(TacticaConnectionString) Then
            Dim mydbc As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection()
            Dim dbcInfo = mydbc.GetEntityObject("Tactica", "ImportInvoices")
            TacticaConnectionString = mydbc.GetConnectionString(dbcInfo)
        End If
    End Sub
    Public Function SQLTactica() As Integer
    End Function

    ''' <summary>
    ''' Builds the header SELECT for invoices whose facturas.ID exceeds LastFolio, one row per
    ''' invoice, with aliases that ImportDocuments reads by name; LastFolio is an Integer, so it is
    ''' formatted straight into the text.
    ''' </summary>
    Public Function QueryEncabezado(LastFolio As Integer) As String
        Dim OSql As New StringBuilder()

        ' Tipo 0, 1 and 2 map to 'F', 'CR' and 'CA'. Any other value gives NULL, stored as an
        ' empty TipoDocumento. Rows of all four stored types count toward the resume point.
        OSql.AppendFormat("select facturas.RECID, case facturas.Tipo when 0 then 'F' ")
        OSql.AppendFormat("when 1 then 'CR' when 2 then 'CA' end as TipoDocumento, -- TipoDocumento {0}", vbCrLf)
        ' Serie comes from the branch number of the invoice's talonario; a branch inside the
        ' 1001–1020 filter but not listed here, such as 1004 or 1012, gives NULL, which
        ' ImportDocuments stores as an empty string.
        OSql.AppendFormat("case Talonarios.NroSucursal when 1001 then 'B' when 1002 then 'H' when 1003 then 'O' ")
        OSql.AppendFormat("when 1005 then 'L' when 1008 then 'P' when 1009 then 'J' when 1010 then 'M' when 1011 then 'T' end as Serie, -- Serie {0}", vbCrLf)
        OSql.AppendFormat("1 as Sucursal, -- Sucursal {0}", vbCrLf)
        ' Fecha is the source server's current time when the query runs, not a date stored with
        ' the invoice.
        OSql.AppendFormat("getdate() as Fecha, -- Fecha {0}", vbCrLf)
        OSql.AppendFormat("'Pago en una sola Exhibicion' as FormaDePago, {0}", vbCrLf)
        OSql.AppendFormat("comercial.CondicionesPago as CondicionPago, {0}", vbCrLf)
        OSql.AppendFormat("comercial.CondicionesPago as MetodoPago, {0}", vbCrLf)
        OSql.AppendFormat("'' as MotivoDeDescuento, {0}", vbCrLf)
        OSql.AppendFormat("moneda.Moneda as Moneda, {0}", vbCrLf)
        OSql.AppendFormat("1 as TipoCambio, {0}", vbCrLf)
        ' NoControl carries facturas.ID and is stored as NoDeControl, the column ImportDocuments
        ' takes the maximum of, which ties the resume point to the id filter below.
        OSql.AppendFormat("facturas.ID as NoControl, {0}", vbCrLf)
        OSql.AppendFormat("facturas.NroOrden as NoDeOrden, {0}", vbCrLf)
        OSql.AppendFormat("0 as NoRemision, {0}", vbCrLf)
        OSql.AppendFormat("fiscalCliente.NroCliente as ClaveCliente, {0}", vbCrLf)
        OSql.AppendFormat("fiscalCliente.NroImpuesto1 as RFC, {0}", vbCrLf)
        OSql.AppendFormat("empresas.Empresa as NombreComercial, {0}", vbCrLf)
        OSql.AppendFormat("fiscalCliente.RazonSocial as RazonSocial, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.Calle as Calle, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.Numero as NoExterior, {0}", vbCrLf)
        OSql.AppendFormat("'' as NoInterior, {0}", vbCrLf)
        OSql.AppendFormat("'' as Referencia, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.Localidad as Colonia, {0}", vbCrLf)
        OSql.AppendFormat("'' as Localidad, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.Ciudad as Municipio, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.Provincia as Estado, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.Pais as Pais, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.CP as CodigoPostal, {0}", vbCrLf)
        OSql.AppendFormat("direccionescorreo.Direccion as Email, {0}", vbCrLf)
        ' Under SQL Server's default concatenation, a NULL first or last name, or no matching
        ' contact, makes the whole name NULL, stored as an empty string.
        OSql.AppendFormat("contactos.Nombre + ' ' + contactos.Apellido as EntregarANombre, {0}", vbCrLf)
        OSql.AppendFormat("fiscalCliente.RazonSocial as EntregarARazonSocial, {0}", vbCrLf)
        OSql.AppendFormat("comercial.DireccionEntrega as EntregarADireccion, {0}", vbCrLf)
        OSql.AppendFormat("direcciones.Provincia as EntregarAEstado, {0}", vbCrLf)
        OSql.AppendFormat("isnull(facturas.Subtotal,0) as Subtotal, {0}", vbCrLf)
        OSql.AppendFormat("isnull(facturas.Descuento,0) as DescuentoPorcentaje, {0}", vbCrLf)
        ' Subtotal times the percent in Descuento over 100, NULLs read as 0; Subtotal 1000 with
        ' Descuento 10 gives 1000 × 10 / 100 = 100.
        OSql.AppendFormat("isnull(facturas.subtotal,0) * isnull(facturas.descuento,0) / 100 as DescuentoImporte, {0}", vbCrLf)
        OSql.AppendFormat("0 as IVARetenido, {0}", vbCrLf)
        OSql.AppendFormat("0 as ISRRetenido, {0}", vbCrLf)
        OSql.AppendFormat("0 as ISHPorcentaje, {0}", vbCrLf)
        OSql.AppendFormat("0 as ISHImporte, {0}", vbCrLf)
        ' IVAPorcentaje is fixed at 16 for every header, while IVAImporte is taken as stored in
        ' facturas.Impuesto, so neither is derived from the other.
        OSql.AppendFormat("16 as IVAPorcentaje, {0}", vbCrLf)
        OSql.AppendFormat("isnull(facturas.Impuesto,0) as IVAImporte, {0}", vbCrLf)
        OSql.AppendFormat("isnull(facturas.Total,0) as TotalFactura, {0}", vbCrLf)
        ' Only Estado 6 gives 'C'; every other state, NULL included, gives an empty Estatus.
        OSql.AppendFormat("case facturas.Estado when 6 then 'C' else '' end as Estatus, {0}", vbCrLf)
        ' Observaciones1 holds the name of the contact linked to the user in
        ' facturas.idusuariovendedor, reached through usuarios and a second alias of contactos.
        OSql.AppendFormat("contactos2.nombre + ' ' + contactos2.apellido as Observaciones1, {0}", vbCrLf)
        OSql.AppendFormat("'' as Observaciones2, {0}", vbCrLf)
        OSql.AppendFormat("'' as Observaciones3, {0}", vbCrLf)
        OSql.AppendFormat("'' as Observaciones4, {0}", vbCrLf)
        OSql.AppendFormat("'' as Observaciones5,{0}", vbCrLf)
        OSql.AppendFormat("0 as ExtraNumerico1, {0}", vbCrLf)
        OSql.AppendFormat("0 as ExtraNumerico2, {0}", vbCrLf)
        OSql.AppendFormat("0 as ExtraNumerico3, {0}", vbCrLf)
        OSql.AppendFormat("0 as ExtraNumerico4, {0}", vbCrLf)
        OSql.AppendFormat("0 as ExtraNumerico5, {0}", vbCrLf)
        ' EsEditable is 1 only when the RFC equals one fixed value written without separators,
        ' with hyphens or with spaces; any other RFC, or a NULL one, gives 0.
        OSql.AppendFormat("case fiscalCliente.NroImpuesto1 when 'TSO991022PB6' then 1 ")
        OSql.AppendFormat("when 'TSO-991022-PB6' then 1 when 'TSO 991022 PB6' then 1 else 0 end as EsEditable from facturas Facturas {0}", vbCrLf)
        ' The joins are outer, so missing reference data yields NULL columns rather than dropping
        ' the invoice, except for the talonario, which the WHERE clause below effectively
        ' requires.
        OSql.AppendFormat("left outer join talonarios Talonarios on (Facturas.IDTalonario = Talonarios.RecID){0}", vbCrLf)
        OSql.AppendFormat("left outer join moneda on (Facturas.NroMoneda = moneda.Numero){0}", vbCrLf)
        OSql.AppendFormat("left outer join comercial on (Facturas.RecID = comercial.IDRef){0}", vbCrLf)
        OSql.AppendFormat("left outer join fiscal fiscalCliente on (Facturas.IDFiscal = fiscalCliente.RecID){0}", vbCrLf)
        OSql.AppendFormat("left outer join contactos on (facturas.IDRef = contactos.IDContacto){0}", vbCrLf)
        OSql.AppendFormat("left outer join direcciones on (fiscalCliente.IDDireccion = direcciones.RecID){0}", vbCrLf)
        OSql.AppendFormat("left outer join direccionescorreo on (fiscalCliente.IDCorreo = direccionescorreo.RecID){0}", vbCrLf)
        OSql.AppendFormat("left outer join pedidos on (facturas.IDPedido = pedidos.RecID){0}", vbCrLf)
        OSql.AppendFormat("left outer join empresas on (contactos.IDEmpresa = empresas.idempresa){0}", vbCrLf)
        OSql.AppendFormat("left outer join usuarios on (facturas.idusuariovendedor = usuarios.recid){0}", vbCrLf)
        OSql.AppendFormat("left outer join contactos as contactos2 on (usuarios.idcontacto = contactos2.idcontacto){0}", vbCrLf)
        ' A NULL NroSucursal fails the BETWEEN test, so invoices without a matching talonario are
        ' excluded along with branches outside 1001–1020; with LastFolio 0 every remaining invoice
        ' qualifies.
        OSql.AppendFormat("where Talonarios.NroSucursal between 1001 and 1020 and facturas.id > {0} {1}", LastFolio, vbCrLf)
        ' Ascending ID order means that when ImportDocuments stops at a failed invoice, every
        ' copied invoice has a lower ID, so the next run's maximum stays below the failed one and
        ' picks it up again.
        OSql.AppendFormat("order by facturas.ID {0}", vbCrLf)

        Return OSql.ToString()
    End Function

    ''' <summary>
    ''' Builds the line SELECT for one source invoice, matching facturasitems.IDFactura against the
    ''' header's RECID, which is passed through sqlEscape and written as a quoted literal; lines
    ''' come ordered by NroItem.
    ''' </summary>
    Public Function QueryDetalle(RECID As String) As String
        Dim OSql As New StringBuilder()

        OSql.AppendFormat("select facturasitems.NroItem as NoPartida, {0}", vbCrLf)
        OSql.AppendFormat("isnull(facturasitems.Cantidad,0) as Cantidad, {0}", vbCrLf)
        OSql.AppendFormat("facturasitems.Unidad as Unidad, {0}", vbCrLf)
        OSql.AppendFormat("facturasitems.Codigo as NoIdentificacion, {0}", vbCrLf)
        OSql.AppendFormat("'' as Codigo, {0}", vbCrLf)
        OSql.AppendFormat("facturasitems.Descripcion as Descripcion, {0}", vbCrLf)
        ' The unit price is read from one of six price columns chosen by the line's NroMoneda; a
        ' NULL NroMoneda becomes 0, and 0 or any value outside 1–6 leaves ValorUnitario NULL, as
        ' it does the three amounts below.
        OSql.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then isnull(facturasitems.ImporteUnitario1,0) when 2 then isnull(facturasitems.ImporteUnitario2,0) ")
        OSql.AppendFormat("when 3 then isnull(facturasitems.ImporteUnitario3,0) when 4 then isnull(facturasitems.ImporteUnitario4,0) ")
        OSql.AppendFormat("when 5 then isnull(facturasitems.ImporteUnitario5,0) when 6 then isnull(facturasitems.ImporteUnitario6,0) end as ValorUnitario, {0}", vbCrLf)
        OSql.AppendFormat("isnull(facturasitems.Descuento,0) as DescuentoPorcentaje, {0}", vbCrLf)
        ' Price times quantity times the percent in Descuento over 100; with NroMoneda 2,
        ' ImporteUnitario2 50, Cantidad 3 and Descuento 10 this is 150 × 10 / 100 = 15.
        OSql.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then (isnull(facturasitems.ImporteUnitario1,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        OSql.AppendFormat("when 2 then (isnull(facturasitems.ImporteUnitario2,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        OSql.AppendFormat("when 3 then (isnull(facturasitems.ImporteUnitario3,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        OSql.AppendFormat("when 4 then (isnull(facturasitems.ImporteUnitario4,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        OSql.AppendFormat("when 5 then (isnull(facturasitems.ImporteUnitario5,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 ")
        OSql.AppendFormat("when 6 then (isnull(facturasitems.ImporteUnitario6,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Descuento,0) / 100 end as DescuentoImporte, {0} ", vbCrLf)
        OSql.AppendFormat("isnull(facturasitems.Impuesto,0) as IVAPorcentaje, {0} ", vbCrLf)
        ' Uses the same price times quantity before any discount, times Impuesto over 100; the
        ' example above with Impuesto 16 gives 150 × 16 / 100 = 24.
        OSql.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then (isnull(facturasitems.ImporteUnitario1,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        OSql.AppendFormat("when 2 then (isnull(facturasitems.ImporteUnitario2,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        OSql.AppendFormat("when 3 then (isnull(facturasitems.ImporteUnitario3,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        OSql.AppendFormat("when 4 then (isnull(facturasitems.ImporteUnitario4,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        OSql.AppendFormat("when 5 then (isnull(facturasitems.ImporteUnitario5,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 ")
        OSql.AppendFormat("when 6 then (isnull(facturasitems.ImporteUnitario6,0) * isnull(facturasitems.Cantidad,0)) * isnull(facturasitems.Impuesto,0) / 100 end as IVAImporte, {0}", vbCrLf)
        ' Importe is the undiscounted price times quantity, 150 in the example above.
        OSql.AppendFormat("case isnull(facturasitems.NroMoneda,0) when 1 then (isnull(facturasitems.ImporteUnitario1,0) * isnull(facturasitems.Cantidad,0)) ")
        OSql.AppendFormat("when 2 then (isnull(facturasitems.ImporteUnitario2,0) * isnull(facturasitems.Cantidad,0)) ")
        OSql.AppendFormat("when 3 then (isnull(facturasitems.ImporteUnitario3,0) * isnull(facturasitems.Cantidad,0)) ")
        OSql.AppendFormat("when 4 then (isnull(facturasitems.ImporteUnitario4,0) * isnull(facturasitems.Cantidad,0)) ")
        OSql.AppendFormat("when 5 then (isnull(facturasitems.ImporteUnitario5,0) * isnull(facturasitems.Cantidad,0)) ")
        OSql.AppendFormat("when 6 then (isnull(facturasitems.ImporteUnitario6,0) * isnull(facturasitems.Cantidad,0)) end as Importe,{0}", vbCrLf)
        OSql.AppendFormat("'' as NoSerie, {0}", vbCrLf)
        OSql.AppendFormat("'' as Pedimento, {0}", vbCrLf)
        OSql.AppendFormat("'' as FhaPedimento, {0}", vbCrLf)
        OSql.AppendFormat("'' as Aduana, {0}", vbCrLf)
        OSql.AppendFormat("facturasitems.Notas as Observacion {0}", vbCrLf)
        OSql.AppendFormat("from facturasitems {0}", vbCrLf)
        OSql.AppendFormat("where facturasitems.IDFactura = '{0}' {1}", sqlEscape(RECID), vbCrLf)
        OSql.AppendFormat("order by facturasitems.IDFactura, facturasitems.NroItem {0}", vbCrLf)

        Return OSql.ToString()
    End Function

    ''' <summary>
    ''' Runs one import pass and returns 0 whenever it ends without throwing, whether or not
    ''' anything was copied. Each invoice is written as a header insert followed by one batch of
    ''' line inserts, so it stays partly written until its own catch removes it.
    ''' </summary>
    Public Function ImportDocuments() As Integer
        Try
            VerifyTacticaConnectionString()

            ' The resume point is the highest NoDeControl among 'F', 'CR', 'CA' and empty rows, the
            ' types QueryEncabezado yields, as they share one ID sequence. isnull yields 0 on an empty
            ' table, so the first run takes every invoice. Every such row must hold an
            ' integer-convertible NoDeControl, or this query fails and the whole import throws.
            Dim sSql As String = "Select isnull(max(convert(int, NoDeControl)),0) from FacturaEncabezado where TipoDocumento in ('F','CR','CA','');"
            ' ExecuteScalar returns an object; the CInt below turns it into the id threshold
            ' passed to QueryEncabezado.
            Dim LastFolio = SqlHelper.ExecuteScalar(sSql, Me.InterfaseConnString)

            sSql = Me.QueryEncabezado(CInt(LastFolio))
            ' Source rows are read through TacticaConnectionString, while every write in the loop
            ' goes to InterfaseConnString.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.TacticaConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                For Each dr As DataRow In dt.Rows
                    ' Reset for each invoice so the catch deletes only a header inserted for this
                    ' row; it stays 0 when the header insert itself fails.
                    Dim LastID As Integer = 0
                    Try
                        Dim OSql As New StringBuilder

                        ' Columns and the values appended below match by position, three per
                        ' Append in the same order, so adding or moving a column means changing
                        ' both lists together.
                        sSql = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago]," &
                                "[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC]," &
                                "[ReceptorNombreComercial], [ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia]," &
                                "[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail]," &
                                "[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal]," &
                                "[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus]," &
                                "[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2]," &
                                "[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5], [EsEditable],[FacturakProcesado],[FacturakFolio],[FacturakSerie]," &
                                "[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "

                        With OSql
                            .AppendLine(sSql)
                            .AppendLine(" VALUES (")

                            ' NoFacturaFolio is written as 0 for every imported header.
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("TipoDocumento").ToString().Trim()), 0, sqlEscape(dr.Item("Serie").ToString().Trim())))
                            ' Fecha is written as month/day/year without its time part, inside
                            ' quotes, leaving the conversion to the server.
                            .Append(String.Format("'{0}','{1}','{2}',", dr.Item("Sucursal"), Format(dr.Item("Fecha"), "MM/dd/yyyy"), sqlEscape(dr.Item("FormaDePago").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("CondicionPago").ToString().Trim()), sqlEscape(dr.Item("MetodoPago").ToString().Trim()), sqlEscape(dr.Item("MotivoDeDescuento").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("Moneda").ToString().Trim()), dr.Item("TipoCambio"), sqlEscape(dr.Item("NoControl").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", dr.Item("NoDeOrden"), dr.Item("NoRemision"), sqlEscape(dr.Item("ClaveCliente").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("RFC").ToString().Trim()), sqlEscape(dr.Item("NombreComercial").ToString().Trim()), sqlEscape(dr.Item("RazonSocial").ToString().Trim())))
                            .Append(String.Format("'{0}',", sqlEscape(dr.Item("Calle").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("NoExterior").ToString().Trim()), sqlEscape(dr.Item("NoInterior").ToString().Trim()), sqlEscape(dr.Item("Referencia").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("Colonia").ToString().Trim()), sqlEscape(dr.Item("Localidad").ToString().Trim()), sqlEscape(dr.Item("Municipio").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("Estado").ToString().Trim()), sqlEscape(dr.Item("Pais").ToString().Trim()), sqlEscape(dr.Item("CodigoPostal").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("Email").ToString().Trim()), sqlEscape(dr.Item("EntregarANombre").ToString().Trim()), sqlEscape(dr.Item("EntregarARazonSocial").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("EntregarADireccion").ToString().Trim()), sqlEscape(dr.Item("EntregarAEstado").ToString().Trim()), dr.Item("Subtotal")))
                            .Append(String.Format("'{0}','{1}','{2}',", dr.Item("DescuentoPorcentaje"), dr.Item("DescuentoImporte"), dr.Item("IVARetenido")))
                            .Append(String.Format("'{0}','{1}','{2}',", dr.Item("ISRRetenido"), dr.Item("IVAPorcentaje"), dr.Item("IVAImporte")))
                            .Append(String.Format("'{0}','{1}','{2}',", dr.Item("TotalFactura"), dr.Item("Estatus").ToString().Trim(), sqlEscape(dr.Item("Observaciones1").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("Observaciones2").ToString().Trim()), sqlEscape(dr.Item("Observaciones3").ToString().Trim()), sqlEscape(dr.Item("Observaciones4").ToString().Trim())))
                            .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(dr.Item("Observaciones5").ToString().Trim()), dr.Item("ExtraNumerico1"), dr.Item("ExtraNumerico2")))
                            .Append(String.Format("'{0}','{1}','{2}',", dr.Item("ExtraNumerico3"), dr.Item("ExtraNumerico4"), dr.Item("ExtraNumerico5")))
                            .Append(String.Format("'{0}',", dr.Item("EsEditable")))
                            ' The last six columns, FacturakProcesado through ERPProcesado, start
                            ' as 0 or an empty string for every imported header.
                            .Append(String.Format("'{0}','{1}','{2}',", 0, 0, ""))
                            .Append(String.Format("'{0}','{1}','{2}'", "", "", 0))
                            .Append(");")
                            ' Running SELECT @@identity in the same batch as the INSERT returns
                            ' the Id just generated for this header on that connection, which
                            ' ExecuteScalar hands back as LastID.
                            .AppendLine("SELECT @@identity as Id;")
                        End With

                        LastID = CInt(SqlHelper.ExecuteScalar(OSql.ToString(), Me.InterfaseConnString))

                        'Detalle...
                        sSql = Me.QueryDetalle(dr.Item("RECID").ToString())
                        ' A source invoice with no lines leaves its header in place with no detail
                        ' rows.
                        Dim ds As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.TacticaConnectionString)

                        If (ds IsNot Nothing AndAlso ds.Rows.Count > 0) Then
                            OSql = New StringBuilder()
                            sSql = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"

                            ' Each line becomes its own INSERT appended to one batch, separated
                            ' only by line breaks, which T-SQL accepts; each carries LastID as
                            ' IDEncabezado so the lines attach to the header just inserted.
                            For Each row As DataRow In ds.Rows
                                With OSql
                                    .AppendLine(sSql)
                                    .AppendLine(" VALUES (")

                                    .Append(String.Format("'{0}','{1}','{2}',", LastID, row.Item("NoPartida"), row.Item("Cantidad")))
                                    .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Unidad").ToString().Trim()), sqlEscape(row.Item("NoIdentificacion").ToString().Trim()), sqlEscape(row.Item("Codigo").ToString().Trim())))
                                    .Append(String.Format("'{0}','{1}','{2}',", sqlEscape(row.Item("Descripcion").ToString().Trim()), row.Item("ValorUnitario"), row.Item("DescuentoPorcentaje")))
                                    .Append(String.Format("'{0}','{1}','{2}',", row.Item("DescuentoImporte"), row.Item("IVAPorcentaje"), row.Item("IVAImporte")))
                                    .Append(String.Format("'{0}','{1}'", row.Item("Importe"), sqlEscape(row.Item("Observacion").ToString().Trim())))
                                    .Append(")")
                                End With
                            Next

                            ' The whole line batch runs in one call; if it throws, the catch
                            ' removes the header together with any lines this batch had already
                            ' written.
                            SqlHelper.ExecuteScalar(OSql.ToString(), Me.InterfaseConnString)
                        End If

                    Catch ex As Exception
                        ' A failing invoice is reported, a header inserted before the failure is
                        ' deleted with any of its lines, and the loop stops so the next run starts
                        ' again from the failed one.
                        SetNewMensaje($"Error en importación: {ex.Message}")
                        ' A positive LastID means the header row exists; its lines are deleted
                        ' first, then the header.
                        If LastID > 0 Then
                            SqlHelper.ExecuteScalar(String.Format("DELETE FROM [FacturaDetalle] WHERE [IDEncabezado] = {0}; DELETE FROM [FacturaEncabezado] WHERE [Id] = {0};", LastID), Me.InterfaseConnString)
                        End If
                        Exit For
                    End Try
                Next
            End If
        Catch ex As Exception
            ' A failure outside the per-invoice catch, such as in the connection lookup, the
            ' resume query or the header query, is written to the console and rethrown as a new
            ' Exception carrying only this prefixed message text.
            Dim sMsg As String = String.Format("CLS_SAPB1DAO.ImportCreditNotes: {0}", ex.Message)
            System.Console.WriteLine(sMsg)
            Throw New System.Exception(sMsg)
        End Try

        Return 0
    End Function

#End Region

#Region "Metodos Privados"

#End Region

End Class
End Namespace
