' Reads invoice header rows from a header table whose name CLS_MAESTRA.GetHeaderTableName resolves
' from a series' BookId. Each method builds a SELECT by string formatting, doubling single quotes
' in the values it embeds as quoted literals. The two lookups copy the first matching row into a
' new CLS_OperacionInfo and return Nothing when no row matches. ValidarUUIDEnTMP only counts the
' rows that carry a given UUID. Every row filter also requires num_doc > 0.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Reportables
Imports LORVAVEX.MINETRA.CoreFoundation.Exceptions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Inventarios
Imports LORVAVEX.MINETRA.CFD.Vigente

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Finds an operation whose observaciones column equals OperacionInfo.Observaciones1 exactly.
    ''' Serie and folio play no part in the filter. SerieInfo supplies only the BookId that picks
    ''' the table and the serie that is stamped on the result.
    ''' </summary>
    Public Function GetOperacionBySerieFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim Oper As CLS_OperacionInfo = Nothing
        Try
            ' CLS_MAESTRA gets this object's connection string, so the table name is resolved
            ' against the same database that the query runs on.
            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = Me.ConnectionString
            Dim sHeader As String = Maestra.GetHeaderTableName(SerieInfo.BookId)
            ' Doubling quotes keeps the text inside the quoted literal, so O'Brien is sent as
            ' 'O''Brien'. The table name in {0} is inserted as returned, without quoting.
            Dim Params() As String = {sHeader, Replace(OperacionInfo.Observaciones1, "'", "''")}
            ' num_doc>0 leaves out rows whose document number is zero or negative, so such rows
            ' are never returned.
            Dim strSQL As String = String.Format("select * from {0} where (num_doc>0)and(observaciones='{1}')", Params)
            Dim dt As DataTable = ExecuteDatatable(strSQL, Nothing, Nothing)

            If Not dt Is Nothing Then
                ' When several rows share the same observaciones, only the first row in the
                ' returned order is used.
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    Oper = New CLS_OperacionInfo
                    ' num_doc and fha_alta are assigned without a DBNull check, unlike the amounts
                    ' further down.
                    Oper.Id = dr("num_doc")
                    Oper.FechaFactura = dr("fha_alta")
                    ' ToString turns a DBNull column into an empty string, so the text fields get
                    ' "" rather than Nothing.
                    Oper.FormaPago = dr("FormaDePago").ToString
                    Oper.CondicionesPago = dr("CondicionesPago").ToString
                    Oper.MotivoDescuento = dr("MotivoDescuento").ToString
                    Oper.MetodoPago = dr("MetodoDePago").ToString

                    Oper.ExpedidoEn.Nombre = dr("ExpedidoEn").ToString
                    Oper.ExpedidoEn.Calle = dr("ExpCalle").ToString
                    Oper.ExpedidoEn.NoExterior = dr("ExpNoExterior").ToString
                    Oper.ExpedidoEn.NoInterior = dr("ExpNoInterior").ToString
                    Oper.ExpedidoEn.Referencia = dr("ExpReferencia").ToString
                    Oper.ExpedidoEn.Colonia = dr("ExpColonia").ToString
                    Oper.ExpedidoEn.Localidad = dr("ExpLocalidad").ToString
                    Oper.ExpedidoEn.Municipio = dr("ExpMunicipio").ToString
                    Oper.ExpedidoEn.Estado = dr("ExpEstado").ToString
                    Oper.ExpedidoEn.Pais = dr("ExpPais").ToString
                    Oper.ExpedidoEn.CodigoPostal = dr("ExpCodigoPostal").ToString

                    Oper.Receptor.ClaveCliente = dr("ClaveCliente").ToString
                    Oper.Receptor.Rfc = dr("RFC").ToString
                    Oper.Receptor.NombreComercial = dr("NombreComercial").ToString
                    Oper.Receptor.RazonSocial = dr("RazonSocial").ToString
                    Oper.Receptor.DomicilioFical.Calle = dr("Calle").ToString
                    Oper.Receptor.DomicilioFical.noExterior = dr("noExterior").ToString
                    Oper.Receptor.DomicilioFical.noInterior = dr("noInterior").ToString
                    Oper.Receptor.DomicilioFical.Referencia = dr("Referencia").ToString
                    Oper.Receptor.DomicilioFical.Colonia = dr("Colonia").ToString
                    Oper.Receptor.DomicilioFical.Localidad = dr("Localidad").ToString
                    Oper.Receptor.DomicilioFical.Municipio = dr("Municipio").ToString
                    Oper.Receptor.DomicilioFical.Estado = dr("Estado").ToString
                    Oper.Receptor.DomicilioFical.Pais = dr("Pais").ToString
                    Oper.Receptor.DomicilioFical.CodigoPostal = dr("CodigoPostal").ToString
                    Oper.Receptor.Email = dr("Email").ToString.Trim

                    ' IIf evaluates both branches and returns Object, so the value is converted at
                    ' run time to the property's type. A NULL TOT_importe gives 0, and a NULL
                    ' IsGenerated gives False.
                    Oper.Subtotal = IIf(Not IsDBNull(dr("TOT_importe")), dr("TOT_importe"), 0)
                    Oper.DescuentoImporte = IIf(Not IsDBNull(dr("Descuento")), dr("Descuento"), 0)
                    Oper.TasaIva = IIf(Not IsDBNull(dr("numIVA")), dr("numIVA"), 0)
                    Oper.TotalIva = IIf(Not IsDBNull(dr("IvaCalculado")), dr("IvaCalculado"), 0)
                    Oper.TotalImporte = IIf(Not IsDBNull(dr("TotalAPagar")), dr("TotalAPagar"), 0)
                    Oper.IsGenerated = IIf(Not IsDBNull(dr("IsGenerated")), dr("IsGenerated"), False)

                    ' FolioSerie comes from the SerieInfo argument and not from any column of the
                    ' row.
                    Oper.FolioSerie = SerieInfo.Serie

                End If
            End If

            ' Nothing is returned when the query gives no DataTable or a table with no rows.
            Return Oper

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Finds an operation by the pair FolioSerie/FolioNumber taken from OperacionInfo, within the
    ''' header table for SerieInfo.BookId. It maps the first matching row field for field, the same
    ''' way as GetOperacionBySerieFolio.
    ''' </summary>
    Public Function GetOperacionBySerieFolioOper(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim Oper As CLS_OperacionInfo = Nothing
        Try
            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = Me.ConnectionString
            Dim sHeader As String = Maestra.GetHeaderTableName(SerieInfo.BookId)
            Dim Params() As String = {sHeader, OperacionInfo.Observaciones1}
            ' ISNULL(FolioSerie, '') lets an empty FolioSerie from the caller match rows where the
            ' column is NULL as well as rows where it is ''. FolioNumber is compared as a quoted
            ' literal, so a folio of 125 is sent as '125'.
            Dim strSQL As String = String.Format("select * from {0} where (num_doc>0) and (ISNULL(FolioSerie, '')='{1}') and (FolioNumber='{2}') ", sHeader, Replace(OperacionInfo.FolioSerie.ToString, "'", "''"), Replace(OperacionInfo.FolioNumber, "'", "''"))
            Dim dt As DataTable = ExecuteDatatable(strSQL, Nothing, Nothing)

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    Oper = New CLS_OperacionInfo
                    ' The mapping below repeats the one in GetOperacionBySerieFolio column for
                    ' column, so a column change has to be made in both places.
                    Oper.Id = dr("num_doc")
                    Oper.FechaFactura = dr("fha_alta")
                    Oper.FormaPago = dr("FormaDePago").ToString
                    Oper.CondicionesPago = dr("CondicionesPago").ToString
                    Oper.MotivoDescuento = dr("MotivoDescuento").ToString
                    Oper.MetodoPago = dr("MetodoDePago").ToString

                    Oper.ExpedidoEn.Nombre = dr("ExpedidoEn").ToString
                    Oper.ExpedidoEn.Calle = dr("ExpCalle").ToString
                    Oper.ExpedidoEn.NoExterior = dr("ExpNoExterior").ToString
                    Oper.ExpedidoEn.NoInterior = dr("ExpNoInterior").ToString
                    Oper.ExpedidoEn.Referencia = dr("ExpReferencia").ToString
                    Oper.ExpedidoEn.Colonia = dr("ExpColonia").ToString
                    Oper.ExpedidoEn.Localidad = dr("ExpLocalidad").ToString
                    Oper.ExpedidoEn.Municipio = dr("ExpMunicipio").ToString
                    Oper.ExpedidoEn.Estado = dr("ExpEstado").ToString
                    Oper.ExpedidoEn.Pais = dr("ExpPais").ToString
                    Oper.ExpedidoEn.CodigoPostal = dr("ExpCodigoPostal").ToString

                    Oper.Receptor.ClaveCliente = dr("ClaveCliente").ToString
                    Oper.Receptor.Rfc = dr("RFC").ToString
                    Oper.Receptor.NombreComercial = dr("NombreComercial").ToString
                    Oper.Receptor.RazonSocial = dr("RazonSocial").ToString
                    Oper.Receptor.DomicilioFical.Calle = dr("Calle").ToString
                    Oper.Receptor.DomicilioFical.noExterior = dr("noExterior").ToString
                    Oper.Receptor.DomicilioFical.noInterior = dr("noInterior").ToString
                    Oper.Receptor.DomicilioFical.Referencia = dr("Referencia").ToString
                    Oper.Receptor.DomicilioFical.Colonia = dr("Colonia").ToString
                    Oper.Receptor.DomicilioFical.Localidad = dr("Localidad").ToString
                    Oper.Receptor.DomicilioFical.Municipio = dr("Municipio").ToString
                    Oper.Receptor.DomicilioFical.Estado = dr("Estado").ToString
                    Oper.Receptor.DomicilioFical.Pais = dr("Pais").ToString
                    Oper.Receptor.DomicilioFical.CodigoPostal = dr("CodigoPostal").ToString
                    Oper.Receptor.Email = dr("Email").ToString.Trim

                    Oper.Subtotal = IIf(Not IsDBNull(dr("TOT_importe")), dr("TOT_importe"), 0)
                    Oper.DescuentoImporte = IIf(Not IsDBNull(dr("Descuento")), dr("Descuento"), 0)
                    Oper.TasaIva = IIf(Not IsDBNull(dr("numIVA")), dr("numIVA"), 0)
                    Oper.TotalIva = IIf(Not IsDBNull(dr("IvaCalculado")), dr("IvaCalculado"), 0)
                    Oper.TotalImporte = IIf(Not IsDBNull(dr("TotalAPagar")), dr("TotalAPagar"), 0)
                    Oper.IsGenerated = IIf(Not IsDBNull(dr("IsGenerated")), dr("IsGenerated"), False)

                    ' The returned FolioSerie is SerieInfo.Serie, which is not necessarily the
                    ' OperacionInfo.FolioSerie the row was matched on.
                    Oper.FolioSerie = SerieInfo.Serie

                End If
            End If

            Return Oper

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns True when no header row with num_doc &gt; 0 in SerieBookId's table has this UUID,
    ''' meaning the UUID is still unused. Returns False when at least one row has it. Errors are
    ''' passed to the caller.
    ''' </summary>
    Public Function ValidarUUIDEnTMP(uUID As String, SerieBookId As Integer) As Boolean
        Dim result As Boolean = False
        Dim sql As New Text.StringBuilder
        Try
            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = Me.ConnectionString
            Dim sTmpFacturasTable As String = Maestra.GetHeaderTableName(SerieBookId)
            Dim cFieldUUID As String = "UUID"
            ' The UUID is compared as a quoted literal with its quotes doubled, so matching
            ' follows the column's collation in the database.
            sql.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}' ", sTmpFacturasTable, cFieldUUID, Replace(uUID, "'", "''"))
            Dim dt As DataTable = ExecuteDatatable(sql.ToString, Nothing, Nothing)
            ' result only becomes True on an empty result set, so its initial False stands for
            ' "UUID found".
            If dt.Rows.Count = 0 Then result = True
        Catch ex As Exception
            Throw
        End Try
        Return result
    End Function

End Class
