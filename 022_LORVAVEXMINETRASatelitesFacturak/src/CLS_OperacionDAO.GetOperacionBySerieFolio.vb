' Looks up invoice operation rows in a header table whose name is resolved per book through
' CLS_MAESTRA.GetHeaderTableName. Each method builds SQL text and runs it with the inherited
' ExecuteDatatable, sharing the ConnectionString that this object passes on to the CLS_MAESTRA
' instance. The two lookups map the first matching row onto a new CLS_OperacionInfo and differ
' only in their WHERE filter. ValidarUUIDEnTMP reports whether a UUID is absent from the table.
' The methods keep no state between calls, so they can be called in any order.
Imports System.Data.Common
Imports LORVAVEX.MINETRA.Cryptography

Imports System.Data
Imports CFDLib.CFDV40
Imports LORVAVEX.MINETRA.Procnasa.lib
Imports System.ServiceModel
Imports CFDLibSerializer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.eFacturas.CoreFoundation

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Despite its name, this matches on OperacionInfo.Observaciones1 alone. It returns Nothing
    ''' when no row matches, and otherwise the first row returned.
    ''' </summary>
    Public Function GetOperacionBySerieFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim ODT As CLS_OperacionInfo = Nothing
        Dim sql As String
        Dim dt As DataTable
        Dim dr As DataRow
        Try

            ' The helper gets this object's connection string, so the table name is resolved
            ' against the same database the query then reads.
            Dim maestraDAO As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' The returned name is placed as an unquoted identifier in {0}, so it must already be
            ' a valid table name for the target database.
            Dim TabHead As String = maestraDAO.GetHeaderTableName(SerieInfo.BookId)

            'Armar sus querys
            Dim args As String() = New String() {TabHead, Replace(OperacionInfo.Observaciones1, "'", "''")}
            ' Doubling single quotes keeps the value inside its literal; for example O'Brien
            ' becomes O''Brien. The num_doc>0 test drops rows whose num_doc is zero, negative or
            ' NULL.
            sql = String.Format("select * from {0} where (num_doc>0)and(observaciones='{1}')", args)

            ' Both parameter arguments are Nothing because the SQL text already holds every value.
            dt = ExecuteDatatable(sql, Nothing, Nothing)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' The query has no ORDER BY, so if several rows match, which one is taken here
                    ' is up to the database.
                    dr = dt.Rows(0)
                    ODT = New CLS_OperacionInfo
                    ' num_doc cannot be NULL after the num_doc>0 filter. fha_alta is cast
                    ' directly, so a NULL there raises an InvalidCastException.
                    ODT.Id = CType(dr("num_doc"), Integer)
                    ODT.FechaFactura = CType(dr("fha_alta"), Date)
                    ' ToString on a DBNull value gives an empty string, so missing text columns
                    ' become "" rather than Nothing.
                    ODT.FormaPago = dr("FormaDePago").ToString
                    ODT.CondicionesPago = dr("CondicionesPago").ToString
                    ODT.MotivoDescuento = dr("MotivoDescuento").ToString
                    ODT.MetodoPago = dr("MetodoDePago").ToString


                    ' ExpedidoEn is written without being created here, so these lines rely on a
                    ' new CLS_OperacionInfo already holding one. The same holds for Receptor and
                    ' its DomicilioFical.
                    ODT.ExpedidoEn.Nombre = dr("ExpedidoEn").ToString
                    ODT.ExpedidoEn.Calle = dr("ExpCalle").ToString
                    ODT.ExpedidoEn.NoExterior = dr("ExpNoExterior").ToString
                    ODT.ExpedidoEn.NoInterior = dr("ExpNoInterior").ToString
                    ODT.ExpedidoEn.Referencia = dr("ExpReferencia").ToString
                    ODT.ExpedidoEn.Colonia = dr("ExpColonia").ToString
                    ODT.ExpedidoEn.Localidad = dr("ExpLocalidad").ToString
                    ODT.ExpedidoEn.Municipio = dr("ExpMunicipio").ToString
                    ODT.ExpedidoEn.Estado = dr("ExpEstado").ToString
                    ODT.ExpedidoEn.Pais = dr("ExpPais").ToString
                    ODT.ExpedidoEn.CodigoPostal = dr("ExpCodigoPostal").ToString

                    ODT.Receptor.ClaveCliente = dr("ClaveCliente").ToString
                    ODT.Receptor.Rfc = dr("RFC").ToString
                    ODT.Receptor.NombreComercial = dr("NombreComercial").ToString
                    ODT.Receptor.RazonSocial = dr("RazonSocial").ToString
                    ODT.Receptor.DomicilioFical.Calle = dr("Calle").ToString
                    ODT.Receptor.DomicilioFical.noExterior = dr("noExterior").ToString
                    ODT.Receptor.DomicilioFical.noInterior = dr("noInterior").ToString
                    ODT.Receptor.DomicilioFical.Referencia = dr("Referencia").ToString
                    ODT.Receptor.DomicilioFical.Colonia = dr("Colonia").ToString
                    ODT.Receptor.DomicilioFical.Localidad = dr("Localidad").ToString
                    ODT.Receptor.DomicilioFical.Municipio = dr("Municipio").ToString
                    ODT.Receptor.DomicilioFical.Estado = dr("Estado").ToString
                    ODT.Receptor.DomicilioFical.Pais = dr("Pais").ToString
                    ODT.Receptor.DomicilioFical.CodigoPostal = dr("CodigoPostal").ToString
                    ' Email is the only field trimmed, which drops padding stored with the
                    ' address.
                    ODT.Receptor.Email = dr("Email").ToString.Trim
                    ' NULL amounts fall back to 0; for example, a NULL TOT_importe gives a
                    ' Subtotal of 0. IIf returns Object, which is converted to the property's type
                    ' on assignment.
                    ODT.Subtotal = IIf(Not IsDBNull(dr("TOT_importe")), dr("TOT_importe"), 0)
                    ODT.DescuentoImporte = IIf(Not IsDBNull(dr("Descuento")), dr("Descuento"), 0)
                    ODT.TasaIva = IIf(Not IsDBNull(dr("numIVA")), dr("numIVA"), 0)
                    ODT.TotalIva = IIf(Not IsDBNull(dr("IvaCalculado")), dr("IvaCalculado"), 0)
                    ODT.TotalImporte = IIf(Not IsDBNull(dr("TotalAPagar")), dr("TotalAPagar"), 0)

                    ' A NULL IsGenerated is read as False.
                    ODT.IsGenerated = IIf(Not IsDBNull(dr("IsGenerated")), dr("IsGenerated"), False)
                    ' The serie comes from the SerieInfo argument, not from the row.
                    ODT.FolioSerie = SerieInfo.Serie
                End If
            End If

            Return ODT
        Catch ex As Exception

            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This method matches on serie and folio number rather than on observaciones. Its row mapping
    ''' repeats the one above, so a column change needs making in both methods.
    ''' </summary>
    Public Function GetOperacionBySerieFolioOper(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim ODT As CLS_OperacionInfo = Nothing
        Dim sql As String
        Dim dt As DataTable
        Dim dr As DataRow
        Try

            Dim maestraDAO As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TabHead As String = maestraDAO.GetHeaderTableName(SerieInfo.BookId)

            'Armar sus querys
            Dim args As String() = New String() {TabHead, OperacionInfo.Observaciones1}
            ' ISNULL makes a NULL FolioSerie compare as ''. For example, FolioSerie "" and
            ' FolioNumber "15" match rows with FolioNumber '15' whose serie is NULL or empty.
            ' FolioNumber is compared as a quoted string.
            sql = String.Format("select * from {0} where (num_doc>0) and (ISNULL(FolioSerie, '')='{1}') and (FolioNumber='{2}') ", TabHead, Replace(OperacionInfo.FolioSerie.ToString(), "'", "''"), Replace(OperacionInfo.FolioNumber, "'", "''"))

            dt = ExecuteDatatable(sql, Nothing, Nothing)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' As above, only the first returned row is used.
                    dr = dt.Rows(0)
                    ODT = New CLS_OperacionInfo
                    ODT.Id = CType(dr("num_doc"), Integer)
                    ODT.FechaFactura = CType(dr("fha_alta"), Date)
                    ODT.FormaPago = dr("FormaDePago").ToString
                    ODT.CondicionesPago = dr("CondicionesPago").ToString
                    ODT.MotivoDescuento = dr("MotivoDescuento").ToString
                    ODT.MetodoPago = dr("MetodoDePago").ToString


                    ODT.ExpedidoEn.Nombre = dr("ExpedidoEn").ToString
                    ODT.ExpedidoEn.Calle = dr("ExpCalle").ToString
                    ODT.ExpedidoEn.NoExterior = dr("ExpNoExterior").ToString
                    ODT.ExpedidoEn.NoInterior = dr("ExpNoInterior").ToString
                    ODT.ExpedidoEn.Referencia = dr("ExpReferencia").ToString
                    ODT.ExpedidoEn.Colonia = dr("ExpColonia").ToString
                    ODT.ExpedidoEn.Localidad = dr("ExpLocalidad").ToString
                    ODT.ExpedidoEn.Municipio = dr("ExpMunicipio").ToString
                    ODT.ExpedidoEn.Estado = dr("ExpEstado").ToString
                    ODT.ExpedidoEn.Pais = dr("ExpPais").ToString
                    ODT.ExpedidoEn.CodigoPostal = dr("ExpCodigoPostal").ToString

                    ODT.Receptor.ClaveCliente = dr("ClaveCliente").ToString
                    ODT.Receptor.Rfc = dr("RFC").ToString
                    ODT.Receptor.NombreComercial = dr("NombreComercial").ToString
                    ODT.Receptor.RazonSocial = dr("RazonSocial").ToString
                    ODT.Receptor.DomicilioFical.Calle = dr("Calle").ToString
                    ODT.Receptor.DomicilioFical.noExterior = dr("noExterior").ToString
                    ODT.Receptor.DomicilioFical.noInterior = dr("noInterior").ToString
                    ODT.Receptor.DomicilioFical.Referencia = dr("Referencia").ToString
                    ODT.Receptor.DomicilioFical.Colonia = dr("Colonia").ToString
                    ODT.Receptor.DomicilioFical.Localidad = dr("Localidad").ToString
                    ODT.Receptor.DomicilioFical.Municipio = dr("Municipio").ToString
                    ODT.Receptor.DomicilioFical.Estado = dr("Estado").ToString
                    ODT.Receptor.DomicilioFical.Pais = dr("Pais").ToString
                    ODT.Receptor.DomicilioFical.CodigoPostal = dr("CodigoPostal").ToString
                    ODT.Receptor.Email = dr("Email").ToString.Trim
                    ODT.Subtotal = IIf(Not IsDBNull(dr("TOT_importe")), dr("TOT_importe"), 0)
                    ODT.DescuentoImporte = IIf(Not IsDBNull(dr("Descuento")), dr("Descuento"), 0)
                    ODT.TasaIva = IIf(Not IsDBNull(dr("numIVA")), dr("numIVA"), 0)
                    ODT.TotalIva = IIf(Not IsDBNull(dr("IvaCalculado")), dr("IvaCalculado"), 0)
                    ODT.TotalImporte = IIf(Not IsDBNull(dr("TotalAPagar")), dr("TotalAPagar"), 0)

                    ODT.IsGenerated = IIf(Not IsDBNull(dr("IsGenerated")), dr("IsGenerated"), False)
                    ' FolioSerie is overwritten with the SerieInfo value even though the row was
                    ' found by the operation's own FolioSerie.
                    ODT.FolioSerie = SerieInfo.Serie
                End If
            End If

            Return ODT
        Catch ex As Exception

            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This returns True when no row with num_doc &gt; 0 carries the UUID, and False when at least
    ''' one does. Failures are raised to the caller and are never turned into a result.
    ''' </summary>
    Public Function ValidarUUIDEnTMP(ByVal uUID As String, ByVal SerieBookId As Integer) As Boolean
        Dim BResult As Boolean = False
        Dim sCommand As New System.Text.StringBuilder
        Try
            Dim dt As DataTable

            Dim maestraDAO As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TabHead As String = maestraDAO.GetHeaderTableName(SerieBookId)
            'Establecer conexión con el almacén de datos
            'Crear sql para optener registro con el uuid a cancelar
            sCommand.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}' ", TabHead, "UUID", Replace(uUID, "'", "''"))

            ' The UUID column name is fixed in the format arguments. Only the quote-doubled uUID
            ' value comes from the caller.
            dt = ExecuteDatatable(sCommand.ToString, Nothing, Nothing)
            'Verificar que la consulta haya encontrado un registro
            If dt.Rows.Count = 0 Then
                ' Any match leaves BResult False, so a UUID found once or many times gives the
                ' same answer.
                BResult = True
            End If

        Catch ex As Exception

            ' Any failure in the lookup, including the table name step, is passed on to the
            ' caller with its real cause.
            Throw

        End Try
        ' The result is reached only when no exception was raised, because the catch block
        ' rethrows.
        Return BResult
    End Function
End Class
