' Reads invoice and payment records from SQL Server tables into the operation objects the rest of
' the class works with. The invoice readers pick one FacturaEncabezado row by control number (plus
' series, date or RFC, depending on the overload) and turn it into an operation with
' GetSQLOperationHeader. They then add one detail per FacturaDetalle row through
' GetSQLOperationDetail, passing the header's currency and exchange rate. The object-argument
' overload also builds foreign-trade data from FacturaComCCE and FacturaComCCEDet when that table
' exists, while two string overloads hand their result to GetGenericSQLOperationComplementos.
' Payment readers do the same for PagoEncabezado and PagoDetalle, and the two account lookups
' return one account key from a chart-of-accounts table.
Imports CLS_Mercancia = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Mercancia
Imports CLS_DescripcionEspecifica = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DescripcionEspecifica
Imports System.Text
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Sistema.DataAccess
Imports LORVAVEX.PROCNASA.DataAccess


Namespace DataLayer
Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Function returns"
    ''' <summary>
    ''' The incoming object only supplies the filter values (NumeroControl, Serie.Serie,
    ''' FechaFactura); when a header row matches, the caller gets a new object built from that row.
    ''' When nothing matches, the same instance is returned untouched. Passing Nothing raises the
    ''' "No recibí" error, which the Catch below wraps.
    ''' </summary>
    Public Function GetGenericSQLOperation(ByVal SQLOperation As CLS_InterfaseGenericOperationInfo) As CLS_InterfaseGenericOperationInfo
        Try
            If Not SQLOperation Is Nothing Then
                Dim SQLOp As CLS_InterfaseGenericOperationInfo = SQLOperation
                Dim stbQuery As New StringBuilder
                ' Single quotes are doubled before the values are placed inside quoted SQL
                ' literals, so a control number such as O'Neil is sent as 'O''Neil'.
                stbQuery.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(SQLOp.NumeroControl, "'", "''")))
                stbQuery.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(SQLOp.Serie.Serie, "'", "''")))
                ' Both sides are cut to midnight, so any time of day on the stored Fecha still
                ' matches. The literal is written yyyyMMdd, for example 20240307 for 7 March.
                stbQuery.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "Fecha", Format(SQLOp.FechaFactura, "yyyyMMdd")))
                ' Only rows not yet marked as processed are eligible; a NULL flag counts as
                ' unprocessed.
                stbQuery.AppendLine("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL)")
                ' There is no ORDER BY, so if several rows match, which one is "first" is up to
                ' the database.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Only the first matching row is used, and SQLOperation now points to the
                    ' mapped header instead of the argument.
                    SQLOperation = Me.GetSQLOperationHeader(dt.Rows(0))
                    ' DataTable.Copy gives the result its own table with data, so reusing the
                    ' local dt for later queries does not affect what the result holds.
                    SQLOperation.dtFacturaEncabezado = dt.Copy()
                    ' The header Id is kept as text here because dt is reassigned to the detail
                    ' table below, and the two CCE queries still need the header key.
                    Dim IdFacXcc As String = dt.Rows(0).Item("Id").ToString
                    stbQuery = New StringBuilder
                    ' The Id is inserted unquoted, so the statement relies on it being numeric.
                    stbQuery.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dt.Rows(0).Item("Id")))
                    dt = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        SQLOperation.dtFacturaDetalle = dt.Copy()
                        For Each row As DataRow In dt.Rows
                            ' Each detail is mapped with the Moneda and Paridad already read from
                            ' the header, so the header must be mapped before the details.
                            SQLOperation.Detalle.Add(Me.GetSQLOperationDetail(row, SQLOperation.Moneda, SQLOperation.Paridad))
                        Next
                    End If

                    ' The foreign-trade step is optional: databases without a FacturaComCCE table
                    ' skip it and SQLOperation.CCE is left as the header mapper set it.
                    Dim ConsultaFacturaComCCE As Boolean = SqlHelper.TableExists("FacturaComCCE", Me.ConnectionString)

                    If ConsultaFacturaComCCE Then
                        stbQuery = New StringBuilder
                        stbQuery.AppendLine(String.Format("select * from FacturaComCCE where IdEncabezado = {0}", IdFacXcc))
                        dt = SqlHelper.ExecuteDatatable(stbQuery.ToString, Me.ConnectionString)
                        ' The CCE object is built only when a FacturaComCCE header row exists for
                        ' this invoice; its merchandise rows are read afterwards and may be empty.
                        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim ListMercanciaCCE As New List(Of CLS_Mercancia)
                            stbQuery = New StringBuilder
                            stbQuery.AppendLine(String.Format("select * from FacturaComCCEDet where IdEncabezado = {0}", IdFacXcc))
                            ' A separate variable is used so that dt still holds the FacturaComCCE
                            ' header, which the With block below reads from row 0.
                            Dim dtMerca As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString, Me.ConnectionString)
                            If dtMerca IsNot Nothing AndAlso dtMerca.Rows.Count > 0 Then
                                For Each row As DataRow In dtMerca.Rows
                                    ' Every merchandise row yields exactly one specific
                                    ' description, built from its Marca, Modelo, SubModelo and
                                    ' NumeroSerie columns.
                                    Dim DescripEspecifica As New CLS_DescripcionEspecifica With {
                                    .Marca = row.Item("Marca").ToString.Trim,
                                    .Modelo = row.Item("Modelo").ToString.Trim,
                                    .SubModelo = row.Item("SubModelo").ToString.Trim,
                                    .NumeroSerie = row.Item("NumeroSerie").ToString.Trim
                                    }
                                    ' Blank or NULL numeric cells become 0D; non-blank text that
                                    ' Convert.ToDecimal cannot parse under the current culture
                                    ' throws, and the outer Catch reports it.
                                    Dim NewMercan As New CLS_Mercancia With {
                                    .NoIdentificacion = row.Item("NoIdentificacion").ToString.Trim,
                                    .FraccionArancelaria = row.Item("FraccionArancelaria").ToString.Trim,
                                    .CantidadAduana = If(row.Item("CantidadAduana").ToString.Trim <> "", Convert.ToDecimal((row.Item("CantidadAduana").ToString.Trim)), 0D),
                                    .UnidadAduana = row.Item("UnidadAduana").ToString.Trim,
                                    .ValorUnitarioAduana = If(row.Item("ValorUnitarioAduana").ToString.Trim <> "", Convert.ToDecimal(row.Item("ValorUnitarioAduana").ToString.Trim), 0D),
                                    .ValorDolares = If(row.Item("ValorDolares").ToString.Trim <> "", Convert.ToDecimal(row.Item("ValorDolares").ToString.Trim), 0D),
                                    .DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)()
                                    }
                                    ' The list is created empty in the initializer, so each
                                    ' merchandise entry ends up with one description.
                                    NewMercan.DescripcionesEspecificas.Add(DescripEspecifica)
                                    ListMercanciaCCE.Add(NewMercan)
                                Next
                            End If

                            ' All fields come from the first FacturaComCCE row; any further rows
                            ' for the same header are ignored.
                            Dim ComExteriorInfo = New CLS_ComercioExteriorInfo
                            With ComExteriorInfo
                                .Version = dt.Rows(0).Item("Version").ToString.Trim
                                .MotivoTraslado = dt.Rows(0).Item("MotivoTraslado").ToString.Trim
                                .TipoOperacion = dt.Rows(0).Item("TipoOperacion").ToString.Trim
                                .ClaveDePedimento = dt.Rows(0).Item("ClaveDePedimento").ToString.Trim
                                ' CertificadoOrigen and Subdivision are assigned only when the
                                ' cell is not blank, so they keep whatever default
                                ' CLS_ComercioExteriorInfo gives them when the column is empty or
                                ' NULL.
                                If dt.Rows(0).Item("CertificadoOrigen").ToString.Trim <> "" Then .CertificadoOrigen = Convert.ToInt32(dt.Rows(0).Item("CertificadoOrigen").ToString.Trim)
                                .NumCertificadoOrigen = dt.Rows(0).Item("NumCertificadoOrigen").ToString.Trim
                                .NumeroExportadorConfiable = dt.Rows(0).Item("NumeroExportadorConfiable").ToString.Trim
                                .Incoterm = dt.Rows(0).Item("Incoterm").ToString.Trim
                                If dt.Rows(0).Item("Subdivision").ToString.Trim <> "" Then .Subdivision = Convert.ToInt32(dt.Rows(0).Item("Subdivision").ToString.Trim)
                                .Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                                ' TipoCambioUSD and TotalUSD fall back to 0D when blank, unlike
                                ' the two integer fields above.
                                .TipoCambioUSD = If(dt.Rows(0).Item("TipoCambioUSD").ToString.Trim <> "", Convert.ToDecimal(dt.Rows(0).Item("TipoCambioUSD").ToString.Trim), 0D)
                                .TotalUSD = If(dt.Rows(0).Item("TotalUSD").ToString.Trim <> "", Convert.ToDecimal(dt.Rows(0).Item("TotalUSD").ToString.Trim), 0D)

                                ' These nested assignments write into Emisor, Propietario,
                                ' Receptor and Destinatario members directly, so the object must
                                ' create those sub-objects and their Domicilio when constructed.
                                .Emisor.Curp = dt.Rows(0).Item("EmisorCurp").ToString.Trim

                                .Emisor.Domicilio.Calle = dt.Rows(0).Item("CalleEmisor").ToString.Trim
                                .Emisor.Domicilio.NumeroExterior = dt.Rows(0).Item("NumeroExteriorEmisor").ToString.Trim
                                .Emisor.Domicilio.NumeroInterior = dt.Rows(0).Item("NumeroInteriorEmisor").ToString.Trim
                                .Emisor.Domicilio.Colonia = dt.Rows(0).Item("ColoniaEmisor").ToString.Trim
                                .Emisor.Domicilio.Localidad = dt.Rows(0).Item("LocalidadEmisor").ToString.Trim
                                .Emisor.Domicilio.Referencia = dt.Rows(0).Item("ReferenciaEmisor").ToString.Trim
                                .Emisor.Domicilio.Municipio = dt.Rows(0).Item("MunicipioEmisor").ToString.Trim
                                .Emisor.Domicilio.Estado = dt.Rows(0).Item("EstadoEmisor").ToString.Trim
                                .Emisor.Domicilio.Pais = dt.Rows(0).Item("PaisEmisor").ToString.Trim
                                .Emisor.Domicilio.CodigoPostal = dt.Rows(0).Item("CodigoPostalEmisor").ToString.Trim

                                .Propietario.NumRegIdTrib = dt.Rows(0).Item("PropietarioNumRegIdTrib").ToString.Trim
                                .Propietario.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim

                                .Receptor.Curp = dt.Rows(0).Item("ReceptorCurp").ToString.Trim
                                .Receptor.NumRegIdTrib = dt.Rows(0).Item("ReceptorNumRegIdTrib").ToString.Trim

                                .Receptor.Domicilio.Calle = dt.Rows(0).Item("CalleReceptor").ToString.Trim
                                .Receptor.Domicilio.NumeroExterior = dt.Rows(0).Item("NumeroExteriorReceptor").ToString.Trim
                                .Receptor.Domicilio.NumeroInterior = dt.Rows(0).Item("NumeroInteriorReceptor").ToString.Trim
                                .Receptor.Domicilio.Colonia = dt.Rows(0).Item("ColoniaReceptor").ToString.Trim
                                .Receptor.Domicilio.Localidad = dt.Rows(0).Item("LocalidadReceptor").ToString.Trim
                                .Receptor.Domicilio.Referencia = dt.Rows(0).Item("ReferenciaReceptor").ToString.Trim
                                .Receptor.Domicilio.Municipio = dt.Rows(0).Item("MunicipioReceptor").ToString.Trim
                                .Receptor.Domicilio.Estado = dt.Rows(0).Item("EstadoReceptor").ToString.Trim
                                .Receptor.Domicilio.Pais = dt.Rows(0).Item("PaisReceptor").ToString.Trim
                                .Receptor.Domicilio.CodigoPostal = dt.Rows(0).Item("CodigoPostalReceptor").ToString.Trim

                                ' Destinatario columns carry no suffix (Rfc, Nombre, Calle and so
                                ' on), while Emisor and Receptor columns end in Emisor or
                                ' Receptor.
                                .Destinatario.NumRegIdTrib = dt.Rows(0).Item("DestinatarioNumRegIdTrib").ToString.Trim
                                .Destinatario.Rfc = dt.Rows(0).Item("Rfc").ToString.Trim
                                .Destinatario.Curp = dt.Rows(0).Item("DestinatarioCurp").ToString.Trim
                                .Destinatario.Nombre = dt.Rows(0).Item("Nombre").ToString.Trim

                                .Destinatario.Domicilio.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                                .Destinatario.Domicilio.NumeroExterior = dt.Rows(0).Item("NumeroExterior").ToString.Trim
                                .Destinatario.Domicilio.NumeroInterior = dt.Rows(0).Item("NumeroInterior").ToString.Trim
                                .Destinatario.Domicilio.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                                .Destinatario.Domicilio.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                                .Destinatario.Domicilio.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                                .Destinatario.Domicilio.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                                .Destinatario.Domicilio.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                                .Destinatario.Domicilio.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                                .Destinatario.Domicilio.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                                .Mercancias = IIf(ListMercanciaCCE IsNot Nothing, ListMercanciaCCE, New List(Of CLS_Mercancia))
                            End With
                            ' The operation holds CCE as a list, and this path always fills it
                            ' with a single entry.
                            Dim listaCCE = New List(Of CLS_ComercioExteriorInfo)
                            listaCCE.Add(ComExteriorInfo)
                            SQLOperation.CCE = listaCCE
                        End If
                    End If
                End If
                ' Either the header-based object or, when no header matched, the argument as
                ' passed in.
                Return SQLOperation
            Else
                Throw (New System.Exception("No recibí los parámetros necesarios para ejecutar esta función."))
            End If
        Catch ex As Exception
            ' Every failure, including the parameter check above, is rethrown as a new Exception
            ' that carries only this prefixed text and is also written to the console.
            Dim msg = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw (New System.Exception(msg))
        End Try
    End Function
    ''' <summary>
    ''' There is no As clause, so the raw cvectacontable cell value (Object) is returned, or Nothing
    ''' when no row matches; errors are not wrapped by this method.
    ''' </summary>
    Public Function GetCuentaMayor(ByVal CtaPartida As String, ByVal BookCuentas As String)
        Dim sqlQuery As StringBuilder = New StringBuilder()
        ' BookCuentas is placed directly into the FROM clause as the table name.
        sqlQuery.AppendLine(String.Format("select top 1 cvectacontable, descripcion, nivelsum from {0} ", BookCuentas))
        ' Remove(3, 7) keeps the first three characters and drops the next seven, so CtaPartida
        ' must be at least 10 characters long or ArgumentOutOfRangeException is thrown. For
        ' example "1101000001" becomes "110" and the filter is like '110%'; a 12-character
        ' "110100000123" becomes "11023".
        sqlQuery.AppendLine(String.Format("where cvectacontable like '{0}%' and ", Replace(CtaPartida.Remove(3, 7), "'", "''")))
        ' The lower bound is the nivelsum of the exact account with num_doc > 0. If that subquery
        ' finds no row it yields NULL, BETWEEN matches nothing and the method returns Nothing; if
        ' it finds more than one row SQL Server raises an error.
        sqlQuery.AppendLine(String.Format("nivelsum between (select nivelsum from {0} where cvectacontable = '{1}' and num_doc > 0) and 7 ", BookCuentas, Replace(CtaPartida, "'", "''")))
        ' Descending nivelsum with TOP 1 returns the deepest-level account under the
        ' three-character prefix, within the range up to 7.
        sqlQuery.AppendLine(String.Format("order by nivelsum desc"))
        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlQuery.ToString(), Me.ConnectionString)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Return dt.Rows(0).Item("cvectacontable")
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Like GetCuentaMayor, this returns the raw cell value as Object or Nothing, without wrapping
    ''' errors.
    ''' </summary>
    Public Function GetCuentaByDescripcion(ByVal Descripcion As String)
        Dim sqlQuery As StringBuilder = New StringBuilder()
        sqlQuery.AppendLine(String.Format("select top 1 cvectacontable, descripcion, nivelsum from ecuentacontable"))
        ' The description is matched anywhere in the text. Only quotes are escaped, so % or _
        ' inside Descripcion act as LIKE wildcards.
        sqlQuery.AppendLine(String.Format("where descripcion like '%{0}%'", Replace(Descripcion, "'", "''")))
        sqlQuery.AppendLine(String.Format("order by nivelsum desc"))
        ' This lookup runs against FacturakConnectionString and the fixed table ecuentacontable,
        ' not Me.ConnectionString.
        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlQuery.ToString(), FacturakConnectionString)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Return dt.Rows(0).Item("cvectacontable")
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The header is matched by NUM_DOC equal to the payment Id as text, and by the calendar day of
    ''' FechaPago. When nothing matches, the argument is returned unchanged.
    ''' </summary>
    Public Function GetGenericSQLOperationPago(ByVal SQLOperation As CLS_Pago) As CLS_Pago
        Try
            If Not SQLOperation Is Nothing Then
                Dim stbQuery As New StringBuilder
                stbQuery.AppendLine(String.Format("select * from PagoEncabezado where {0} = '{1}' ", "NUM_DOC", Replace(Convert.ToString(SQLOperation.Id), "'", "''")))
                ' Convert.ToDateTime accepts FechaPago as a date or a parsable string; a value it
                ' cannot convert throws and is reported by the Catch.
                stbQuery.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "FechaPago", Format(Convert.ToDateTime(SQLOperation.FechaPago), "yyyyMMdd")))
                stbQuery.AppendLine("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL)")
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Only the first matching row is mapped, and the result replaces the argument.
                    SQLOperation = Me.GetSQLOperationHeaderPago(dt.Rows(0))
                End If
                Return SQLOperation
            Else
                Throw (New System.Exception("No recibí los parámetros necesarios para ejecutar esta función."))
            End If
        Catch ex As Exception
            ' The prefix names GetGenericSQLOperation even here, so console messages from the
            ' payment methods read as if they came from the invoice reader.
            Dim msg = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw (New System.Exception(msg))
        End Try
    End Function

    ''' <summary>
    ''' Returns one related document per PagoDetalle row whose IdEncabezado equals idenc, or an
    ''' empty list when there are none.
    ''' </summary>
    Public Function GetGenericSQLOperationPagoDetail(ByVal idenc As String) As List(Of CLS_DoctoRelacionado)
        Try
            Dim LisRela As New List(Of CLS_DoctoRelacionado)
            Dim DoctoRelacionado As New CLS_DoctoRelacionado
            If Not DoctoRelacionado Is Nothing Then
                Dim stbQuery As New StringBuilder
                ' IdEncabezado is compared with a quoted literal, so idenc is sent as text even if
                ' the column is numeric.
                stbQuery.AppendLine(String.Format("select * from PagoDetalle where IdEncabezado = '{0}'", Replace(idenc, "'", "''")))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        ' Each row gets its own object from GetSQLOperationDetailPago; the
                        ' instance created above before the loop is not the one added to the list.
                        DoctoRelacionado = Me.GetSQLOperationDetailPago(row)
                        LisRela.Add(DoctoRelacionado)
                    Next
                End If
                Return LisRela
            Else
                Throw (New System.Exception("No recibí los parámetros necesarios para ejecutar esta función."))
            End If
        Catch ex As Exception
            Dim msg = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw (New System.Exception(msg))
        End Try
    End Function
    ''' <summary>
    ''' Returns the NoDeControl of a payment's detail rows, or an empty string when the payment has
    ''' none.
    ''' </summary>
    Public Function GetNoControlPagoDetail(ByVal Num_Control As String) As String
        Try
            Dim NumControlCorF As String = ""
            If Not Num_Control Is Nothing Then
                Dim stbQuery As String
                stbQuery = String.Format("select * from PagoDetalle where IdEncabezado = '{0}'", Replace(Num_Control, "'", "''"))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        ' Each row overwrites the previous value, so with several detail rows only
                        ' the last one's NoDeControl is returned.
                        NumControlCorF = row("NoDeControl")
                    Next
                End If
                Return NumControlCorF
            Else
                ' A Nothing argument raises this error, which the Catch rewraps with the method
                ' prefix.
                Throw (New System.Exception("No recibí los parámetros necesarios para ejecutar esta función."))
            End If
        Catch ex As Exception
            Dim msg = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw (New System.Exception(msg))
        End Try
    End Function

    ''' <summary>
    ''' Looks up an invoice by control number, series and RFC; returns Nothing when no header
    ''' matches rather than throwing.
    ''' </summary>
    Public Function GetGenericSQLOperation(ByVal NoControl As String, ByVal Serie As String, ByVal RFC As String) As CLS_InterfaseGenericOperationInfo
        Try
            ' This extra OR clause also admits rows already flagged as processed if FacturakError
            ' is 0 and FacturakFolio is 0 or NULL.
            Dim XFacturas As String = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
            Dim SQLOp As CLS_InterfaseGenericOperationInfo = Nothing
            Dim stbQuery As New StringBuilder
            stbQuery.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(NoControl, "'", "''")))
            stbQuery.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(Serie, "'", "''")))
            stbQuery.AppendLine(String.Format("and {0} = '{1}' ", "RFC", Replace(RFC, "'", "''")))
            ' The closing parenthesis keeps the OR inside the processed test, so Estatus<>'C'
            ' applies to every candidate row.
            stbQuery.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", XFacturas))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first matching header is used, and the query has no ORDER BY to decide
                ' which that is.
                SQLOp = Me.GetSQLOperationHeader(dt.Rows(0))
                SQLOp.dtFacturaEncabezado = dt.Copy()
                stbQuery = New StringBuilder
                stbQuery.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dt.Rows(0).Item("Id")))
                dt = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    SQLOp.dtFacturaDetalle = dt.Copy()
                    For Each row As DataRow In dt.Rows
                        SQLOp.Detalle.Add(Me.GetSQLOperationDetail(row, SQLOp.Moneda, SQLOp.Paridad))
                    Next
                End If
                ' Called only after the details are loaded, and only when a header was found, so
                ' it always receives a non-null operation.
                GetGenericSQLOperationComplementos(SQLOp)
            End If
            ' Nothing when no header matched.
            Return SQLOp
        Catch ex As Exception
            Dim msg = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw (New System.Exception(msg))
        End Try
    End Function
    ''' <summary>
    ''' Same filters as the three-argument overload but without Serie and RFC, so the first matching
    ''' row may belong to any series or issuer.
    ''' </summary>
    Public Function GetGenericSQLOperation(ByVal NoControl As String) As CLS_InterfaseGenericOperationInfo
        Try
            Dim XFacturas As String = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"

            Dim SQLOp As CLS_InterfaseGenericOperationInfo = Nothing
            Dim stbQuery As New StringBuilder
            stbQuery.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(NoControl, "'", "''")))
            ' Same processed/error/status condition as above: unprocessed rows, or unfinished rows
            ' with no error, excluding Estatus 'C'.
            stbQuery.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", XFacturas))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Header and detail are mapped exactly as in the other overloads, including the
                ' copies of both tables.
                SQLOp = Me.GetSQLOperationHeader(dt.Rows(0))
                SQLOp.dtFacturaEncabezado = dt.Copy()
                stbQuery = New StringBuilder
                stbQuery.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dt.Rows(0).Item("Id")))
                dt = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    SQLOp.dtFacturaDetalle = dt.Copy()
                    For Each row As DataRow In dt.Rows
                        SQLOp.Detalle.Add(Me.GetSQLOperationDetail(row, SQLOp.Moneda, SQLOp.Paridad))
                    Next
                End If
                GetGenericSQLOperationComplementos(SQLOp)
            End If
            Return SQLOp
        Catch ex As Exception
            Dim msg = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw (New System.Exception(msg))
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other overloads there is no processed or status filter, the raw tables are not
    ''' stored on the result, and GetGenericSQLOperationComplementos is not called.
    ''' </summary>
    Public Function GetGenericSQLOperation(ByVal NoControl As String, ByVal Serie As String) As CLS_InterfaseGenericOperationInfo
        Try
            ' An empty or Nothing argument raises the "No recibí" error, which the Catch rewraps.
            If Not String.IsNullOrEmpty(NoControl) AndAlso Not String.IsNullOrEmpty(Serie) Then
                Dim stbQuery As New StringBuilder
                stbQuery.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(NoControl, "'", "''")))
                stbQuery.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(Serie, "'", "''")))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                ' When no header matches, control falls through to the Return Nothing after the
                ' Try block.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim SQLOp As CLS_InterfaseGenericOperationInfo = Me.GetSQLOperationHeader(dt.Rows(0))
                    stbQuery = New StringBuilder
                    stbQuery.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dt.Rows(0).Item("Id")))
                    dt = SqlHelper.ExecuteDatatable(stbQuery.ToString(), Me.ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            SQLOp.Detalle.Add(Me.GetSQLOperationDetail(row, SQLOp.Moneda, SQLOp.Paridad))
                        Next
                    End If

                    ' The operation is returned even when no detail rows exist, with Detail left
                    ' as GetSQLOperationHeader created it.
                    Return SQLOp
                End If
            Else
                Throw (New System.Exception("No recibí los parámetros necesarios para ejecutar esta función."))
            End If
        Catch ex As Exception
            Dim msg = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw (New System.Exception(msg))
        End Try
        ' Reached only when both arguments were given but no FacturaEncabezado row matched.
        Return Nothing
    End Function
#End Region

End Class
End Namespace
