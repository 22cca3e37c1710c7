' Reads invoice and payment records from the interface tables (FacturaEncabezado, FacturaDetalle,
' PagoEncabezado, PagoDetalle) into operation objects, and stamps a few CFDI fields on pending
' invoice headers. Each lookup first finds one header row, turns it into an object with
' GetSQLOperationHeader or GetSQLOperationHeaderPago, then adds detail rows and, where present,
' foreign-trade complement rows. Every query is built as text with single quotes doubled in each
' string value. Most methods catch failures and rethrow a new Exception whose message starts with
' a method name. The three update methods instead return False.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Extensiones
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Catalogos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Enums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Grupos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Pagos
Imports LORVAVEX.PROCNASA.BKBusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "INTERFACE"

        ''' <summary>
        ''' Loads one unprocessed invoice matching the caller's control number, series and invoice
        ''' day, with its details and an optional foreign-trade complement. When no header matches,
        ''' the object passed in is returned unchanged. When one matches, a new object built from
        ''' the first header row is returned.
        ''' </summary>
        Public Function GetGenericSQLOperation(SQLOperation As CLS_InterfaseGenericOperationInfo) As CLS_InterfaseGenericOperationInfo
            Try
                If Not SQLOperation Is Nothing Then
                    With SQLOperation
                        Dim strSQL = New Text.StringBuilder
                        ' The filter values are read from the caller's object here, before
                        ' SQLOperation is replaced by the header built from the database row.
                        strSQL.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(.NumeroControl, "'", "''")))
                        strSQL.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(.Serie.Serie, "'", "''")))
                        ' The time part of Fecha is cut off on the server so that only the day is
                        ' compared; a FechaFactura of 5 March 2021 14:07 matches any Fecha on
                        ' '20210305'.
                        strSQL.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "Fecha", Format(.FechaFactura, "yyyyMMdd")))
                        ' A header whose FacturakProcesado is NULL counts as pending, the same as
                        ' 0.
                        strSQL.AppendLine("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL)")
                        Dim dt = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                            ' From here on, SQLOperation refers to the new object, so the rest of
                            ' the load fills that object and not the caller's.
                            SQLOperation = GetSQLOperationHeader(dt.Rows(0))
                            SQLOperation.dtFacturaEncabezado = dt.Copy
                            ' The header Id is kept as text before dt is reused for the detail
                            ' query, because later steps and the error message still need it.
                            Dim IdEncabezado = dt.Rows(0)("Id").ToString
                            strSQL = New Text.StringBuilder
                            strSQL.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dt.Rows(0)("Id")))
                            ' Tries the detail query up to four times (j = 0 to 3) and sleeps 10
                            ' seconds after each empty or Nothing result except the last. This
                            ' gives rows written just after the header up to 30 seconds to appear.
                            For j As Integer = 0 To 3
                                dt = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                                If dt Is Nothing Then
                                    If j = 3 Then
                                        Exit For
                                    Else
                                        Threading.Thread.Sleep(10000)
                                    End If
                                ElseIf dt.Rows.Count = 0 Then
                                    If j = 3 Then
                                        Exit For
                                    Else
                                        Threading.Thread.Sleep(10000)
                                    End If
                                Else
                                    Exit For
                                End If
                            Next
                            ' After the retries, a header without any detail rows is an error that
                            ' names the header Id, so an invoice is never returned without lines.
                            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                                Throw New Exception(String.Format("No Existe el Detalle de la factura {0}", IdEncabezado))
                            End If
                            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                SQLOperation.dtFacturaDetalle = dt.Copy
                                For Each row As DataRow In dt.Rows
                                    ' Each detail line is converted with the header's currency and
                                    ' exchange rate; Paridad is turned into a Double first.
                                    SQLOperation.Detalle.Add(GetSQLOperationDetail(row, SQLOperation.Moneda, Convert.ToDouble(SQLOperation.Paridad)))
                                Next
                            End If

                            ' The complement is read only when the FacturaComCCE table exists on
                            ' this connection, so databases without it skip this part without
                            ' error.
                            If SqlHelper.TableExists("FacturaComCCE", ConnectionString) = True Then
                                strSQL = New Text.StringBuilder
                                strSQL.AppendLine(String.Format("select * from FacturaComCCE where IdEncabezado = {0}", IdEncabezado))
                                dt = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                                ' Only the first FacturaComCCE row for the header is used; further
                                ' rows are ignored.
                                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                    Dim merca As New List(Of CLS_Mercancia)
                                    strSQL = New Text.StringBuilder
                                    strSQL.AppendLine(String.Format("select * from FacturaComCCEDet where IdEncabezado = {0}", IdEncabezado))
                                    Dim dtd = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                                    If Not dtd Is Nothing AndAlso dtd.Rows.Count > 0 Then
                                        ' Each FacturaComCCEDet row becomes one CLS_Mercancia
                                        ' holding exactly one CLS_DescripcionEspecifica built from
                                        ' the same row's Marca, Modelo, SubModelo and NumeroSerie.
                                        For Each row As DataRow In dtd.Rows
                                            Dim des As New CLS_DescripcionEspecifica
                                            des.Marca = row("Marca").ToString.Trim
                                            des.Modelo = row("Modelo").ToString.Trim
                                            des.SubModelo = row("SubModelo").ToString.Trim
                                            des.NumeroSerie = row("NumeroSerie").ToString.Trim
                                            Dim mer As New CLS_Mercancia
                                            mer.NoIdentificacion = row("NoIdentificacion").ToString.Trim
                                            mer.FraccionArancelaria = row("FraccionArancelaria").ToString.Trim
                                            ' Blank numeric columns become 0D instead of failing;
                                            ' text such as "12.5" converts to 12.5.
                                            mer.CantidadAduana = If(row("CantidadAduana").ToString.Trim <> "", Convert.ToDecimal(row("CantidadAduana").ToString.Trim), 0D)
                                            mer.UnidadAduana = row("UnidadAduana").ToString.Trim
                                            mer.ValorUnitarioAduana = If(row("ValorUnitarioAduana").ToString.Trim <> "", Convert.ToDecimal(row("ValorUnitarioAduana").ToString.Trim), 0D)
                                            mer.ValorDolares = If(row("ValorDolares").ToString.Trim <> "", Convert.ToDecimal(row("ValorDolares").ToString.Trim), 0D)
                                            mer.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
                                            mer.DescripcionesEspecificas.Add(des)
                                            merca.Add(mer)
                                        Next
                                    End If
                                    Dim obj As New CLS_ComercioExteriorInfo
                                    With obj
                                        .Version = dt.Rows(0)("Version").ToString.Trim
                                        .MotivoTraslado = dt.Rows(0)("MotivoTraslado").ToString.Trim
                                        .TipoOperacion = dt.Rows(0)("TipoOperacion").ToString.Trim
                                        .ClaveDePedimento = dt.Rows(0)("ClaveDePedimento").ToString.Trim
                                        ' CertificadoOrigen and Subdivision are assigned only when
                                        ' the column has text, so a blank value leaves the
                                        ' property at whatever CLS_ComercioExteriorInfo starts
                                        ' with.
                                        If dt.Rows(0)("CertificadoOrigen").ToString.Trim <> "" Then .CertificadoOrigen = Convert.ToInt32(dt.Rows(0)("CertificadoOrigen").ToString.Trim)
                                        .NumCertificadoOrigen = dt.Rows(0)("NumCertificadoOrigen").ToString.Trim
                                        .NumeroExportadorConfiable = dt.Rows(0)("NumeroExportadorConfiable").ToString.Trim
                                        .Incoterm = dt.Rows(0)("Incoterm").ToString.Trim
                                        If dt.Rows(0)("Subdivision").ToString.Trim <> "" Then .Subdivision = Convert.ToInt32(dt.Rows(0)("Subdivision").ToString.Trim)
                                        .Observaciones = dt.Rows(0)("Observaciones").ToString.Trim
                                        ' TipoCambioUSD and TotalUSD follow the same rule as the
                                        ' merchandise amounts: blank text gives 0D.
                                        .TipoCambioUSD = If(dt.Rows(0)("TipoCambioUSD").ToString.Trim <> "", Convert.ToDecimal(dt.Rows(0)("TipoCambioUSD").ToString.Trim), 0D)
                                        .TotalUSD = If(dt.Rows(0)("TotalUSD").ToString.Trim <> "", Convert.ToDecimal(dt.Rows(0)("TotalUSD").ToString.Trim), 0D)
                                        .Emisor.Curp = dt.Rows(0)("EmisorCurp").ToString.Trim
                                        .Emisor.Domicilio.Calle = dt.Rows(0)("CalleEmisor").ToString.Trim
                                        .Emisor.Domicilio.NumeroExterior = dt.Rows(0)("NumeroExteriorEmisor").ToString.Trim
                                        .Emisor.Domicilio.NumeroInterior = dt.Rows(0)("NumeroInteriorEmisor").ToString.Trim
                                        .Emisor.Domicilio.Colonia = dt.Rows(0)("ColoniaEmisor").ToString.Trim
                                        .Emisor.Domicilio.Localidad = dt.Rows(0)("LocalidadEmisor").ToString.Trim
                                        .Emisor.Domicilio.Referencia = dt.Rows(0)("ReferenciaEmisor").ToString.Trim
                                        .Emisor.Domicilio.Municipio = dt.Rows(0)("MunicipioEmisor").ToString.Trim
                                        .Emisor.Domicilio.Estado = dt.Rows(0)("EstadoEmisor").ToString.Trim
                                        .Emisor.Domicilio.Pais = dt.Rows(0)("PaisEmisor").ToString.Trim
                                        .Emisor.Domicilio.CodigoPostal = dt.Rows(0)("CodigoPostalEmisor").ToString.Trim
                                        .Propietario.NumRegIdTrib = dt.Rows(0)("PropietarioNumRegIdTrib").ToString.Trim
                                        .Propietario.ResidenciaFiscal = dt.Rows(0)("ResidenciaFiscal").ToString.Trim
                                        .Receptor.Curp = dt.Rows(0)("ReceptorCurp").ToString.Trim
                                        .Receptor.NumRegIdTrib = dt.Rows(0)("ReceptorNumRegIdTrib").ToString.Trim
                                        .Receptor.Domicilio.Calle = dt.Rows(0)("CalleReceptor").ToString.Trim
                                        .Receptor.Domicilio.NumeroExterior = dt.Rows(0)("NumeroExteriorReceptor").ToString.Trim
                                        .Receptor.Domicilio.NumeroInterior = dt.Rows(0)("NumeroInteriorReceptor").ToString.Trim
                                        .Receptor.Domicilio.Colonia = dt.Rows(0)("ColoniaReceptor").ToString.Trim
                                        .Receptor.Domicilio.Localidad = dt.Rows(0)("LocalidadReceptor").ToString.Trim
                                        .Receptor.Domicilio.Referencia = dt.Rows(0)("ReferenciaReceptor").ToString.Trim
                                        .Receptor.Domicilio.Municipio = dt.Rows(0)("MunicipioReceptor").ToString.Trim
                                        .Receptor.Domicilio.Estado = dt.Rows(0)("EstadoReceptor").ToString.Trim
                                        .Receptor.Domicilio.Pais = dt.Rows(0)("PaisReceptor").ToString.Trim
                                        .Receptor.Domicilio.CodigoPostal = dt.Rows(0)("CodigoPostalReceptor").ToString.Trim
                                        ' The destination party uses the table's unprefixed
                                        ' columns (Rfc, Nombre, Calle and so on), while the issuer
                                        ' and receiver columns carry an Emisor or Receptor suffix
                                        ' or prefix.
                                        .Destinatario.NumRegIdTrib = dt.Rows(0)("DestinatarioNumRegIdTrib").ToString.Trim
                                        .Destinatario.Rfc = dt.Rows(0)("Rfc").ToString.Trim
                                        .Destinatario.Curp = dt.Rows(0)("DestinatarioCurp").ToString.Trim
                                        .Destinatario.Nombre = dt.Rows(0)("Nombre").ToString.Trim
                                        .Destinatario.Domicilio.Calle = dt.Rows(0)("Calle").ToString.Trim
                                        .Destinatario.Domicilio.NumeroExterior = dt.Rows(0)("NumeroExterior").ToString.Trim
                                        .Destinatario.Domicilio.NumeroInterior = dt.Rows(0)("NumeroInterior").ToString.Trim
                                        .Destinatario.Domicilio.Colonia = dt.Rows(0)("Colonia").ToString.Trim
                                        .Destinatario.Domicilio.Localidad = dt.Rows(0)("Localidad").ToString.Trim
                                        .Destinatario.Domicilio.Referencia = dt.Rows(0)("Referencia").ToString.Trim
                                        .Destinatario.Domicilio.Municipio = dt.Rows(0)("Municipio").ToString.Trim
                                        .Destinatario.Domicilio.Estado = dt.Rows(0)("Estado").ToString.Trim
                                        .Destinatario.Domicilio.Pais = dt.Rows(0)("Pais").ToString.Trim
                                        .Destinatario.Domicilio.CodigoPostal = dt.Rows(0)("CodigoPostal").ToString.Trim
                                        ' merca is created above and so is never Nothing here;
                                        ' when no detail rows exist it is an empty list.
                                        .Mercancias = IIf(Not merca Is Nothing, merca, New List(Of CLS_Mercancia))
                                    End With
                                    ' Any CCE list already on the object is replaced by a new list
                                    ' holding this single complement.
                                    Dim CCE As New List(Of CLS_ComercioExteriorInfo)
                                    CCE.Add(obj)
                                    SQLOperation.CCE = CCE
                                End If
                            End If

                        End If
                    End With
                    Return SQLOperation
                Else
                    ' A Nothing argument is turned into an exception, which the Catch below
                    ' rewraps with the method name.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Returns the CveCtaContable of the deepest account in BookCuentas that shares the first
        ''' three characters of CtaPartida and whose nivelsum lies between CtaPartida's own nivelsum
        ''' and 7. The result is typed Object and is Nothing when no row matches.
        ''' </summary>
        Function GetCuentaMayor(CtaPartida As String, BookCuentas As String)
            Dim strSQL = New Text.StringBuilder()
            strSQL.AppendLine(String.Format("select top 1 CveCtaContable, descripcion, nivelsum from {0} ", BookCuentas))
            ' Remove(3, 7) drops the seven characters after the first three, so CtaPartida must be
            ' at least 10 characters long; "1234567890" yields the prefix "123".
            strSQL.AppendLine(String.Format("where CveCtaContable like '{0}%' and ", Replace(CtaPartida.Remove(3, 7), "'", "''")))
            ' BookCuentas is placed into the query as a table name. When CtaPartida has no row
            ' with num_doc > 0, the subquery is NULL, the BETWEEN matches nothing and the function
            ' returns Nothing.
            strSQL.AppendLine(String.Format("nivelsum between (select nivelsum from {0} where CveCtaContable = '{1}' and num_doc > 0) and 7 ", BookCuentas, Replace(CtaPartida, "'", "''")))
            ' Sorting by nivelsum descending makes TOP 1 pick the highest level in range; with
            ' levels 4, 5 and 7 available, the level-7 account wins.
            strSQL.AppendLine(String.Format("order by nivelsum desc", ""))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(strSQL.ToString(), ConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Return dt.Rows(0)("CveCtaContable")
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Looks up the highest-level account whose descripcion contains the given text anywhere.
        ''' It runs on FacturakConnectionString, not on the interface connection used by the other
        ''' queries, and returns Nothing when no row matches.
        ''' </summary>
        Function GetCuentaByDescripcion(Descripcion As String)
            Dim strSQL = New Text.StringBuilder()
            strSQL.AppendLine(String.Format("select top 1 cvectacontable, descripcion, nivelsum from ecuentacontable", ""))
            strSQL.AppendLine(String.Format("where descripcion like '%{0}%'", Replace(Descripcion, "'", "''")))
            strSQL.AppendLine(String.Format("order by nivelsum desc", ""))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(strSQL.ToString(), FacturakConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Return dt.Rows(0)("cvectacontable")
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Loads one unprocessed payment header by document number and payment day. When no row
        ''' matches, the object passed in is returned as is; otherwise a new CLS_Pago built from the
        ''' first row is returned. Details are not loaded here; GetGenericSQLOperationPagoDetail
        ''' does that.
        ''' </summary>
        Public Function GetGenericSQLOperationPago(SQLOperation As CLS_Pago) As CLS_Pago
            Try
                If Not SQLOperation Is Nothing Then
                    Dim strSQL = New Text.StringBuilder
                    strSQL.AppendLine(String.Format("select * from PagoEncabezado where {0} = '{1}' ", "NUM_DOC", Replace(SQLOperation.Id, "'", "''")))
                    ' FechaPago is converted to a date and compared by day only, in the same way
                    ' as the invoice lookup; a payment at 09:30 on 2 May 2022 matches '20220502'.
                    strSQL.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "FechaPago", Format(Convert.ToDateTime(SQLOperation.FechaPago), "yyyyMMdd")))
                    ' As with invoices, both 0 and NULL in FacturakProcesado mark a payment as
                    ' still pending.
                    strSQL.AppendLine("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL)")
                    Dim dt = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        SQLOperation = GetSQLOperationHeaderPago(dt.Rows(0))
                    End If
                    Return SQLOperation
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Returns one CLS_DoctoRelacionado per PagoDetalle row whose IdEncabezado equals idenc.
        ''' The list is empty, not Nothing, when there are no rows.
        ''' </summary>
        Public Function GetGenericSQLOperationPagoDetail(idenc As String) As List(Of CLS_DoctoRelacionado)
            Try
                Dim pagos As New List(Of CLS_DoctoRelacionado)
                Dim SQLOperationDetail As New CLS_DoctoRelacionado
                If Not SQLOperationDetail Is Nothing Then
                    Dim strSQL = New Text.StringBuilder
                    ' idenc is compared as a quoted string, so the server converts it when
                    ' IdEncabezado is numeric.
                    strSQL.AppendLine(String.Format("select * from PagoDetalle where IdEncabezado = '{0}'", Replace(idenc, "'", "''")))
                    Dim dt = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            SQLOperationDetail = GetSQLOperationDetailPago(row)
                            pagos.Add(SQLOperationDetail)
                        Next
                    End If
                    Return pagos
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Returns the NoDeControl of a PagoDetalle row for the payment header, or "" when there
        ''' are none; a Nothing argument raises an error.
        ''' </summary>
        Public Function GetNoControlPagoDetail(Num_Control As String) As String
            Try
                Dim res As String = ""
                If Not Num_Control Is Nothing Then
                    Dim dt = SqlHelper.ExecuteDatatable(String.Format("select * from PagoDetalle where IdEncabezado = '{0}'", Replace(Num_Control, "'", "''")), ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Each row overwrites res, so with several rows the last one returned
                        ' wins. The query has no ORDER BY, so the server decides which row that
                        ' is.
                        For Each row As DataRow In dt.Rows
                            res = row("NoDeControl")
                        Next
                    End If
                    Return res
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Loads an invoice by control number, series and RFC, and returns Nothing when no header
        ''' qualifies. Unlike the date-based overload above, it neither retries nor requires detail
        ''' rows, and it also loads the used-vehicle and foreign-trade complements by operation Id.
        ''' </summary>
        Public Function GetGenericSQLOperation(NoControl As String, Serie As String, RFC As String) As CLS_InterfaseGenericOperationInfo
            Try
                ' Extends the pending test: a header already flagged as processed is still
                ' selected when FacturakError is 0 and FacturakFolio is NULL or 0. A row with
                ' FacturakProcesado = 1, FacturakError = 0 and no folio is therefore picked up
                ' again.
                Dim condicion = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
                Dim _SQLOperation As CLS_InterfaseGenericOperationInfo = Nothing
                Dim strSQL = New Text.StringBuilder
                strSQL.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(NoControl, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(Serie, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "RFC", Replace(RFC, "'", "''")))
                ' Rows with Estatus 'C' are excluded. Under SQL comparison rules, a NULL Estatus
                ' is excluded as well.
                strSQL.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", condicion))
                ' The generated queries are written to the event log file before they run.
                CLS_EventLog.AppendToLogFile(strSQL.ToString)
                Dim dt = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    _SQLOperation = GetSQLOperationHeader(dt.Rows(0))
                    _SQLOperation.dtFacturaEncabezado = dt.Copy
                    strSQL = New Text.StringBuilder
                    strSQL.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dt.Rows(0)("Id")))
                    CLS_EventLog.AppendToLogFile(strSQL.ToString)
                    dt = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                    ' When the header has no detail rows, dtFacturaDetalle and Detalle are left as
                    ' GetSQLOperationHeader created them.
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        _SQLOperation.dtFacturaDetalle = dt.Copy
                        For Each row As DataRow In dt.Rows
                            _SQLOperation.Detalle.Add(GetSQLOperationDetail(row, _SQLOperation.Moneda, Convert.ToDouble(_SQLOperation.Paridad)))
                        Next
                    End If
                    ' Any failure while loading complements is discarded, so the invoice is still
                    ' returned, with whatever complement values were set before the failure.
                    Try
                        GetGenericSQLOperationComplementos(_SQLOperation)
                    Catch ex As Exception

                    End Try
                End If
                Return _SQLOperation
            Catch ex As Exception
                Dim strMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function
#End Region

#Region "ACTUALIZACION DE ARTICULOS"

        ''' <summary>
        ''' Writes VersionCFDI into the Version column of the headers that
        ''' GetGenericSQLOperation(NoControl, Serie, RFC) would select, because it uses the same key
        ''' and pending filter. Returns True when at least one row changed.
        ''' </summary>
        Public Function SetVersionToTicket(NoControl As String, Serie As String, RFC As String, VersionCFDI As String) As Boolean
            Try
                Dim condicion = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
                Dim strSQL = New Text.StringBuilder
                strSQL.AppendLine(String.Format("UPDATE FacturaEncabezado SET {0} = '{1}' where {2} = '{3}' ", "Version", Replace(VersionCFDI, "'", "''"), "NoDeControl", Replace(NoControl, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(Serie, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "RFC", Replace(RFC, "'", "''")))
                strSQL.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", condicion))
                ' ExecuteNonQuery returns the affected row count; 0 means no pending header
                ' matched, for example one already folioed or cancelled.
                Dim dt As Integer = SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
                If dt > 0 Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                ' Any error, including a failed connection, returns False, the same result as a
                ' missed match.
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Same key, filter and return rule as SetVersionToTicket, but it writes UsoCFDI into the
        ''' UsoCFDI column.
        ''' </summary>
        Public Function SeUsoCFDIToTicket(NoControl As String, Serie As String, RFC As String, UsoCFDI As String) As Boolean
            Try
                Dim condicion = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
                Dim strSQL = New Text.StringBuilder
                strSQL.AppendLine(String.Format("UPDATE FacturaEncabezado SET {0} = '{1}' where {2} = '{3}' ", "UsoCFDI", Replace(UsoCFDI, "'", "''"), "NoDeControl", Replace(NoControl, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(Serie, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "RFC", Replace(RFC, "'", "''")))
                strSQL.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", condicion))
                Dim dt As Integer = SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
                If dt > 0 Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Same key, filter and return rule as SetVersionToTicket, but it writes RegimenFiscal into
        ''' the RegimenFiscal column. A header stops matching here once it gets a folio or error, or
        ''' is cancelled.
        ''' </summary>
        Public Function SeUsoRegFiscalToTicket(NoControl As String, Serie As String, RFC As String, RegimenFiscal As String) As Boolean
            Try
                Dim condicion = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
                Dim strSQL = New Text.StringBuilder
                strSQL.AppendLine(String.Format("UPDATE FacturaEncabezado SET {0} = '{1}' where {2} = '{3}' ", "RegimenFiscal", Replace(RegimenFiscal, "'", "''"), "NoDeControl", Replace(NoControl, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(Serie, "'", "''")))
                strSQL.AppendLine(String.Format("and {0} = '{1}' ", "RFC", Replace(RFC, "'", "''")))
                strSQL.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", condicion))
                Dim dt As Integer = SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
                If dt > 0 Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region


    End Class

End Namespace
