' Reads invoice and payment records from SQL interface tables into entity objects, and also
' provides two account-code lookups. Each lookup builds a query string and escapes its text values
' through TextoSql. It runs the query with SqlHelper.ExecuteDatatable, maps the first matching
' header row with GetSQLOperationHeader or GetSQLOperationHeaderPago, and then loads child rows
' keyed by that header's Id. The header must be mapped before the detail rows, because each detail
' mapping receives the header's Moneda and Paridad. The invoice lookups differ mainly in how they
' filter on the processed, error, folio and status columns, and in whether they attach raw table
' copies and complements.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Base
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Doubles every single quote so a value can sit inside a quoted SQL literal; for example
        ''' ab'c becomes ab''c. Nothing becomes an empty string, so a missing value matches only
        ''' empty column values instead of raising an error. Other characters, including the LIKE
        ''' wildcards % and _, pass through unchanged.
        ''' </summary>
        Private Shared Function TextoSql(ByVal valor As Object) As String
            If valor Is Nothing Then Return ""
            Return valor.ToString().Replace("'", "''")
        End Function

        ''' <summary>
        ''' Finds the unprocessed invoice header matching the given control number, series and
        ''' invoice day, then loads its detail lines and, when the database has the FacturaComCCE
        ''' table, its comercio exterior complement. Returns a newly mapped object when a header is
        ''' found, otherwise the argument as it was passed in.
        ''' </summary>
        Public Function GetGenericSQLOperation(ByVal SQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo) As EntityObjects.CLS_InterfaseGenericOperationInfo
            Try
                If SQLOperation IsNot Nothing Then
                    ' The With block keeps pointing at the object passed in even after
                    ' SQLOperation is reassigned below, which is why the lines after the header
                    ' mapping name SQLOperation explicitly instead of using the dot shorthand.
                    With SQLOperation
                        Dim cmm As New System.Text.StringBuilder
                        ' For control number A1 and series F, the query starts as: select * from
                        ' FacturaEncabezado where NoDeControl = 'A1' and Serie = 'F'. Serie is
                        ' read through .Serie.Serie, so a Nothing Serie object raises an error
                        ' that the Catch block rewraps.
                        cmm.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", TextoSql(.NumeroControl)))
                        cmm.AppendLine(String.Format("and {0} = '{1}' ", "Serie", TextoSql(.Serie.Serie)))
                        ' dateadd(dd, datediff(dd, 0, Fecha), 0) cuts the stored time to midnight,
                        ' so any time on the invoice day matches. The right side is a
                        ' month/day/year literal whose interpretation depends on the SQL Server
                        ' date format settings.
                        cmm.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "Fecha", Format(.FechaFactura, "MM/dd/yyyy")))
                        ' Rows already marked as processed are skipped; a NULL flag counts as not
                        ' processed.
                        cmm.AppendLine("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL)")
                        Dim dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            ' The mapped header replaces the caller's object rather than filling
                            ' it, so fields set on the argument beyond the search keys are not
                            ' carried over.
                            SQLOperation = GetSQLOperationHeader(dtResult.Rows(0))
                            ' Copy gives the result its own DataTable with the raw header columns,
                            ' because dtResult is reassigned to other query results further down.
                            SQLOperation.dtFacturaEncabezado = dtResult.Copy

                            ' The header Id is saved as text here because dtResult is overwritten
                            ' by the detail query, and the complement queries still need this Id.
                            Dim stridenc = dtResult.Rows(0)("Id").ToString

                            'Detalle Factura
                            cmm = New System.Text.StringBuilder
                            ' Id is inserted without quotes, so the query compares it as a number
                            ' against IdEncabezado.
                            cmm.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtResult.Rows(0)("Id")))
                            dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                            If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                                SQLOperation.dtFacturaDetalle = dtResult.Copy
                                For Each rw As DataRow In dtResult.Rows
                                    ' Each detail row is mapped with the header's currency and
                                    ' exchange rate, so the header has to be mapped before this
                                    ' loop runs.
                                    SQLOperation.Detalle.Add(GetSQLOperationDetail(rw, SQLOperation.Moneda, SQLOperation.Paridad))
                                Next
                            End If

                            'Complemento de Comercio Exterior
                            If (PROCNASA.DataAccess.SqlHelper.TableExists("FacturaComCCE", Me.ConnectionString)) Then
                                ' Runs only when FacturaComCCE exists. This lets databases without
                                ' the comercio exterior tables still load plain invoices and
                                ' leaves CCE as the header mapping produced it.
                                cmm = New System.Text.StringBuilder
                                cmm.AppendLine(String.Format("select * from FacturaComCCE where IdEncabezado = {0}", stridenc))
                                dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                                ' Only the first FacturaComCCE row is used. When no row exists, no
                                ' complement is attached.
                                If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                                    Dim mercancias As New List(Of CLS_Mercancia)

                                    cmm = New System.Text.StringBuilder
                                    cmm.AppendLine(String.Format("select * from FacturaComCCEDet where IdEncabezado = {0}", stridenc))
                                    Dim dtComercioMercancias = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                                    ' FacturaComCCEDet is queried without an existence check, so
                                    ' that table must exist whenever FacturaComCCE does. If it has
                                    ' no rows, the complement gets an empty goods list.
                                    If dtComercioMercancias IsNot Nothing AndAlso dtComercioMercancias.Rows.Count > 0 Then
                                        For Each r As DataRow In dtComercioMercancias.Rows
                                            ' Each detail row produces exactly one goods entry
                                            ' carrying exactly one specific description built from
                                            ' its brand, model, submodel and serial columns.
                                            Dim desc As New Complementos.CLS_DescripcionEspecifica
                                            With desc
                                                .Marca = r("Marca").ToString().Trim()
                                                .Modelo = r("Modelo").ToString().Trim()
                                                .SubModelo = r("SubModelo").ToString().Trim()
                                                .NumeroSerie = r("NumeroSerie").ToString().Trim()
                                            End With

                                            Dim mercancia As New Complementos.CLS_Mercancia
                                            With mercancia
                                                .NoIdentificacion = r("NoIdentificacion").ToString().Trim()
                                                .FraccionArancelaria = r("FraccionArancelaria").ToString().Trim()
                                                ' A blank or NULL value (DBNull.ToString gives an
                                                ' empty string) becomes 0D. Otherwise the trimmed
                                                ' text is parsed with the current culture, so "12.5"
                                                ' gives 12.5 under a culture that uses a dot
                                                ' separator. Text that cannot be parsed raises a
                                                ' FormatException.
                                                .CantidadAduana = If(r("CantidadAduana").ToString().Trim() <> "", Convert.ToDecimal(r("CantidadAduana").ToString().Trim()), 0D)
                                                .UnidadAduana = r("UnidadAduana").ToString().Trim()
                                                .ValorUnitarioAduana = If(r("ValorUnitarioAduana").ToString().Trim() <> "", Convert.ToDecimal(r("ValorUnitarioAduana").ToString().Trim()), 0D)
                                                .ValorDolares = If(r("ValorDolares").ToString().Trim() <> "", Convert.ToDecimal(r("ValorDolares").ToString().Trim()), 0D)
                                                .DescripcionesEspecificas = New List(Of Complementos.CLS_DescripcionEspecifica)
                                                .DescripcionesEspecificas.Add(desc)
                                            End With
                                            mercancias.Add(mercancia)
                                        Next
                                    End If

                                    ' All header-level complement fields come from row 0 of the
                                    ' FacturaComCCE result, which dtResult holds at this point.
                                    Dim comercioExterior As New EntityObjects.Complementos.CLS_ComercioExteriorInfo
                                    With comercioExterior
                                        .Version = dtResult.Rows(0)("Version").ToString().Trim()
                                        .MotivoTraslado = dtResult.Rows(0)("MotivoTraslado").ToString().Trim()
                                        .TipoOperacion = dtResult.Rows(0)("TipoOperacion").ToString().Trim()
                                        .ClaveDePedimento = dtResult.Rows(0)("ClaveDePedimento").ToString().Trim()
                                        ' A blank value leaves CertificadoOrigen at whatever the
                                        ' new instance holds instead of failing Convert.ToInt32 on
                                        ' an empty string. A non-numeric value still throws.
                                        If dtResult.Rows(0)("CertificadoOrigen").ToString().Trim <> "" Then 'validacion para no prender camara de decision
                                            .CertificadoOrigen = Convert.ToInt32(dtResult.Rows(0)("CertificadoOrigen").ToString().Trim())
                                        End If
                                        .NumCertificadoOrigen = dtResult.Rows(0)("NumCertificadoOrigen").ToString().Trim()
                                        .NumeroExportadorConfiable = dtResult.Rows(0)("NumeroExportadorConfiable").ToString().Trim()
                                        .Incoterm = dtResult.Rows(0)("Incoterm").ToString().Trim()
                                        ' Same guard as CertificadoOrigen: a blank Subdivision is
                                        ' left unset, and any other text must parse as an integer.
                                        If dtResult.Rows(0)("Subdivision").ToString().Trim <> "" Then 'validacion para no prender camara de decision
                                            .Subdivision = Convert.ToInt32(dtResult.Rows(0)("Subdivision").ToString().Trim())
                                        End If
                                        .Observaciones = dtResult.Rows(0)("Observaciones").ToString().Trim()
                                        ' Blank exchange rate or total become 0D, using the same
                                        ' parse-or-zero rule as the goods amounts.
                                        .TipoCambioUSD = If(dtResult.Rows(0)("TipoCambioUSD").ToString().Trim() <> "", Convert.ToDecimal(dtResult.Rows(0)("TipoCambioUSD").ToString().Trim()), 0D)
                                        .TotalUSD = If(dtResult.Rows(0)("TotalUSD").ToString().Trim() <> "", Convert.ToDecimal(dtResult.Rows(0)("TotalUSD").ToString().Trim()), 0D)
                                        ' Emisor, Propietario, Receptor, Destinatario and their
                                        ' Domicilio objects are written to without being created
                                        ' here, so they must already exist on a new
                                        ' CLS_ComercioExteriorInfo or a NullReferenceException
                                        ' ends the call.
                                        .Emisor.Curp = dtResult.Rows(0)("EmisorCurp").ToString().Trim()
                                        .Emisor.Domicilio.Calle = dtResult.Rows(0)("CalleEmisor").ToString().Trim()
                                        .Emisor.Domicilio.NumeroExterior = dtResult.Rows(0)("NumeroExteriorEmisor").ToString().Trim()
                                        .Emisor.Domicilio.NumeroInterior = dtResult.Rows(0)("NumeroInteriorEmisor").ToString().Trim()
                                        .Emisor.Domicilio.Colonia = dtResult.Rows(0)("ColoniaEmisor").ToString().Trim()
                                        .Emisor.Domicilio.Localidad = dtResult.Rows(0)("LocalidadEmisor").ToString().Trim()
                                        .Emisor.Domicilio.Referencia = dtResult.Rows(0)("ReferenciaEmisor").ToString().Trim()
                                        .Emisor.Domicilio.Municipio = dtResult.Rows(0)("MunicipioEmisor").ToString().Trim()
                                        .Emisor.Domicilio.Estado = dtResult.Rows(0)("EstadoEmisor").ToString().Trim()
                                        .Emisor.Domicilio.Pais = dtResult.Rows(0)("PaisEmisor").ToString().Trim()
                                        .Emisor.Domicilio.CodigoPostal = dtResult.Rows(0)("CodigoPostalEmisor").ToString().Trim()
                                        ' The Propietario residence is read from the unsuffixed
                                        ' ResidenciaFiscal column.
                                        .Propietario.NumRegIdTrib = dtResult.Rows(0)("PropietarioNumRegIdTrib").ToString().Trim()
                                        .Propietario.ResidenciaFiscal = dtResult.Rows(0)("ResidenciaFiscal").ToString().Trim()
                                        .Receptor.Curp = dtResult.Rows(0)("ReceptorCurp").ToString().Trim()
                                        .Receptor.NumRegIdTrib = dtResult.Rows(0)("ReceptorNumRegIdTrib").ToString().Trim()
                                        .Receptor.Domicilio.Calle = dtResult.Rows(0)("CalleReceptor").ToString().Trim()
                                        .Receptor.Domicilio.NumeroExterior = dtResult.Rows(0)("NumeroExteriorReceptor").ToString().Trim()
                                        .Receptor.Domicilio.NumeroInterior = dtResult.Rows(0)("NumeroInteriorReceptor").ToString().Trim()
                                        .Receptor.Domicilio.Colonia = dtResult.Rows(0)("ColoniaReceptor").ToString().Trim()
                                        .Receptor.Domicilio.Localidad = dtResult.Rows(0)("LocalidadReceptor").ToString().Trim()
                                        .Receptor.Domicilio.Referencia = dtResult.Rows(0)("ReferenciaReceptor").ToString().Trim()
                                        .Receptor.Domicilio.Municipio = dtResult.Rows(0)("MunicipioReceptor").ToString().Trim()
                                        .Receptor.Domicilio.Estado = dtResult.Rows(0)("EstadoReceptor").ToString().Trim()
                                        .Receptor.Domicilio.Pais = dtResult.Rows(0)("PaisReceptor").ToString().Trim()
                                        .Receptor.Domicilio.CodigoPostal = dtResult.Rows(0)("CodigoPostalReceptor").ToString().Trim()
                                        ' The recipient's columns use unsuffixed names (Rfc,
                                        ' Nombre, Calle and so on), unlike the issuer and receiver
                                        ' columns, which carry Emisor or Receptor suffixes.
                                        .Destinatario.NumRegIdTrib = dtResult.Rows(0)("DestinatarioNumRegIdTrib").ToString().Trim()
                                        .Destinatario.Rfc = dtResult.Rows(0)("Rfc").ToString().Trim()
                                        .Destinatario.Curp = dtResult.Rows(0)("DestinatarioCurp").ToString().Trim()
                                        .Destinatario.Nombre = dtResult.Rows(0)("Nombre").ToString().Trim()
                                        .Destinatario.Domicilio.Calle = dtResult.Rows(0)("Calle").ToString().Trim()
                                        .Destinatario.Domicilio.NumeroExterior = dtResult.Rows(0)("NumeroExterior").ToString().Trim()
                                        .Destinatario.Domicilio.NumeroInterior = dtResult.Rows(0)("NumeroInterior").ToString().Trim()
                                        .Destinatario.Domicilio.Colonia = dtResult.Rows(0)("Colonia").ToString().Trim()
                                        .Destinatario.Domicilio.Localidad = dtResult.Rows(0)("Localidad").ToString().Trim()
                                        .Destinatario.Domicilio.Referencia = dtResult.Rows(0)("Referencia").ToString().Trim()
                                        .Destinatario.Domicilio.Municipio = dtResult.Rows(0)("Municipio").ToString().Trim()
                                        .Destinatario.Domicilio.Estado = dtResult.Rows(0)("Estado").ToString().Trim()
                                        .Destinatario.Domicilio.Pais = dtResult.Rows(0)("Pais").ToString().Trim()
                                        .Destinatario.Domicilio.CodigoPostal = dtResult.Rows(0)("CodigoPostal").ToString().Trim()
                                        .Mercancias = IIf(mercancias IsNot Nothing, mercancias, New List(Of Complementos.CLS_Mercancia))
                                    End With

                                    Dim lista_comercioExterior = New List(Of Complementos.CLS_ComercioExteriorInfo)
                                    lista_comercioExterior.Add(comercioExterior)
                                    ' CCE is a list, but this path always stores a list holding
                                    ' the single complement built from row 0.
                                    SQLOperation.CCE = lista_comercioExterior
                                End If
                            End If

                        End If
                        ' Reached both when a header was found and when it was not. The caller can
                        ' only tell the two cases apart by comparing the returned object with the
                        ' one it passed.
                        Return SQLOperation
                    End With
                Else
                    ' Because this is thrown inside the Try, the caller receives it rewrapped with
                    ' the method-name prefix from the Catch block.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Every failure, including SQL errors and parse errors, is written to the console
                ' and rethrown as a plain Exception whose message is the original message after a
                ' method-name prefix.
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function
        ''' <summary>
        ''' Returns the code of the deepest account in the chart table BookCuentas that shares the
        ''' first three characters of CtaPartida, at or below that account's own level up to level
        ''' 7, or Nothing when none matches. The result is typed Object.
        ''' </summary>
        Public Function GetCuentaMayor(ByVal CtaPartida As String, BookCuentas As String)
            Dim txt As New System.Text.StringBuilder
            txt.AppendLine(String.Format("select top 1 cvectacontable, descripcion, nivelsum from {0} ", BookCuentas))
            ' Remove(3, 7) keeps only the first three characters and requires CtaPartida to have
            ' at least ten characters, otherwise it throws ArgumentOutOfRangeException. For
            ' example, 1234567890 yields the pattern '123%'.
            txt.AppendLine(String.Format("where cvectacontable like '{0}%' and ", TextoSql(CtaPartida.Remove(3, 7))))
            ' BookCuentas is used as the table name exactly as given. The subquery must return one
            ' nivelsum for the exact account with num_doc > 0; no row makes the range NULL so
            ' nothing matches, and more than one row makes SQL Server raise an error.
            txt.AppendLine(String.Format("nivelsum between (select nivelsum from {0} where cvectacontable = '{1}' and num_doc > 0) and 7 ", BookCuentas, TextoSql(CtaPartida)))
            ' The empty argument array leaves the text unchanged, since it has no placeholders.
            txt.AppendLine(String.Format("order by nivelsum desc", New Object() {}))
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(txt.ToString, Me.ConnectionString)
            ' Ordering by nivelsum descending means the row with the highest level in the range
            ' wins. Ties at the same level come back in no defined order.
            If dt IsNot Nothing And dt.Rows.Count > 0 Then
                Return dt.Rows(0)("cvectacontable")
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Looks up the deepest account in ecuentacontable whose description contains the given
        ''' text and returns its code as Object, or Nothing when no description matches.
        ''' </summary>
        Public Function GetCuentaByDescripcion(ByVal Descripcion As String)
            Dim txt As New System.Text.StringBuilder
            txt.AppendLine(String.Format("select top 1 cvectacontable, descripcion, nivelsum from ecuentacontable"))
            ' Only quotes are escaped, so % or _ typed in Descripcion still act as wildcards. A
            ' Nothing description becomes an empty pattern that matches every row.
            txt.AppendLine(String.Format("where descripcion like '%{0}%'", TextoSql(Descripcion)))
            txt.AppendLine(String.Format("order by nivelsum desc", New Object() {}))
            ' This lookup runs against FacturakConnectionString, not the interface
            ' ConnectionString used by the other queries in this class.
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(txt.ToString, Me.FacturakConnectionString)
            If dt IsNot Nothing And dt.Rows.Count > 0 Then
                Return dt.Rows(0)("cvectacontable")
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Finds the unprocessed payment header whose NUM_DOC equals the payment's Id and whose
        ''' payment day equals FechaPago, and returns it mapped by GetSQLOperationHeaderPago. When
        ''' no header is found, the argument is returned unchanged. Related documents are loaded
        ''' separately through GetGenericSQLOperationPagoDetail.
        ''' </summary>
        Public Function GetGenericSQLOperationPago(ByVal SQLOperation As EntityObjects.Complementos.CLS_Pago) As EntityObjects.Complementos.CLS_Pago
            Try
                If SQLOperation IsNot Nothing Then
                    With SQLOperation
                        Dim cmm As New System.Text.StringBuilder
                        cmm.AppendLine(String.Format("select * from PagoEncabezado where {0} = '{1}' ", "NUM_DOC", TextoSql(.Id)))
                        ' FechaPago goes through Convert.ToDateTime first, so it must hold a date
                        ' or text parseable in the current culture. The day is then compared after
                        ' the stored time is removed, as in the invoice lookup.
                        cmm.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "FechaPago", Format(Convert.ToDateTime(.FechaPago), "MM/dd/yyyy")))
                        cmm.AppendLine("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL)")
                        Dim dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            ' As in the invoice lookup, the mapped header replaces the passed
                            ' object instead of filling it.
                            SQLOperation = GetSQLOperationHeaderPago(dtResult.Rows(0))
                        End If
                        Return SQLOperation
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns one related-document entry per PagoDetail row whose IdEncabezado equals idenc,
        ''' each mapped by GetSQLOperationDetailPago. Returns an empty list when there are no rows.
        ''' </summary>
        Public Function GetGenericSQLOperationPagoDetail(ByVal idenc As String) As List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
            Try
                Dim pagos_rel As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
                Dim pago_rel As New EntityObjects.Complementos.CLS_DoctoRelacionado
                If pago_rel IsNot Nothing Then
                    Dim cmm As New System.Text.StringBuilder
                    ' IdEncabezado is compared as a quoted string here, and a Nothing idenc
                    ' becomes '' through TextoSql.
                    cmm.AppendLine(String.Format("select * from PagoDetalle where IdEncabezado = '{0}'", TextoSql(idenc)))
                    Dim dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        For Each rw As DataRow In dtResult.Rows
                            ' pago_rel is replaced by a fresh mapped object on each pass, so the
                            ' instance created before the query never enters the list.
                            pago_rel = GetSQLOperationDetailPago(rw)
                            pagos_rel.Add(pago_rel)
                        Next
                    End If
                    Return pagos_rel
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Reads the PagoDetail rows of one payment header and returns the NoDeControl of the last
        ''' row read, or an empty string when there are none.
        ''' </summary>
        Public Function GetNoControlPagoDetail(ByVal Num_Control As String) As String
            Try
                Dim noControl As String = ""
                If Num_Control IsNot Nothing Then
                    Dim cmm As String = String.Format("select * from PagoDetalle where IdEncabezado = '{0}'", TextoSql(Num_Control))
                    Dim dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm, Me.ConnectionString)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        For Each rw As DataRow In dtResult.Rows
                            ' Each row overwrites the previous value, so with several rows the
                            ' result depends on the order the query returns them. A NULL
                            ' NoDeControl fails the implicit conversion to String and is rewrapped
                            ' by the Catch block.
                            noControl = rw("NoDeControl")
                        Next
                    End If
                    Return noControl
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Obtiene la información requerida según las reglas publicadas.
        ''' </summary>
        ''' <param name="NoControl">Numero de Control con el que se almacenaron los datos de la factura en las tablas de Interface SQL</param>
        ''' <param name="Serie">Serie con la que se almacenaron los datos de la factura en las tablas de Interface SQL</param>
        ''' <param name="RFC">RFC del cliente de la factura</param>
        ''' <returns>CLS_InterfaseGenericOperationInfo</returns>
        Public Function GetGenericSQLOperation(ByVal NoControl As String, ByVal Serie As String, ByVal RFC As String) As EntityObjects.CLS_InterfaseGenericOperationInfo
            Try
                ' Widens the not-processed filter so that rows marked processed still qualify when
                ' FacturakError is 0 and no folio (NULL or 0) was recorded.
                Dim sqlerror As String = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
                Dim infoOperation As EntityObjects.CLS_InterfaseGenericOperationInfo = Nothing
                Dim cmm As New System.Text.StringBuilder
                cmm.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", TextoSql(NoControl)))
                cmm.AppendLine(String.Format("and {0} = '{1}' ", "Serie", TextoSql(Serie)))
                cmm.AppendLine(String.Format("and {0} = '{1}' ", "RFC", TextoSql(RFC)))
                ' The finished condition is (FacturakProcesado = 0 OR FacturakProcesado is NULL OR
                ' (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)) and Estatus<>'C'. Under
                ' standard NULL comparison, rows with a NULL Estatus are excluded as well.
                cmm.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", sqlerror))
                Dim dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                    ' Only the first matching header row is used. The query has no ORDER BY, so
                    ' with duplicates the chosen row is not fixed.
                    infoOperation = GetSQLOperationHeader(dtResult.Rows(0))
                    infoOperation.dtFacturaEncabezado = dtResult.Copy

                    'Detalle Factura
                    cmm = New System.Text.StringBuilder
                    cmm.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtResult.Rows(0)("Id")))
                    dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        infoOperation.dtFacturaDetalle = dtResult.Copy
                        For Each rw As DataRow In dtResult.Rows
                            infoOperation.Detalle.Add(GetSQLOperationDetail(rw, infoOperation.Moneda, infoOperation.Paridad))
                        Next
                    End If
                    ' Complements are loaded only after the header and detail are in place, and
                    ' only when a header was found.
                    GetGenericSQLOperationComplementos(infoOperation)
                End If
                ' Nothing is returned when no header matches, so callers must test for Nothing
                ' before use.
                Return infoOperation
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Same lookup as the three-key overload with the same processed, error, folio and status
        ''' filter, but matching on the control number alone. If several series or customers share
        ''' that number, only the first row returned is used.
        ''' </summary>
        Public Function GetGenericSQLOperation(ByVal NoControl As String) As EntityObjects.CLS_InterfaseGenericOperationInfo
            Try
                Dim sqlerror As String = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
                Dim infoOperation As EntityObjects.CLS_InterfaseGenericOperationInfo = Nothing
                Dim cmm As New System.Text.StringBuilder
                cmm.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", TextoSql(NoControl)))
                ' The same widened processed condition and cancelled-status exclusion as in the
                ' three-key overload.
                cmm.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", sqlerror))
                Dim dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                ' No ORDER BY is given, so when several headers share the control number, which
                ' one becomes row 0 is up to the database.
                If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                    infoOperation = GetSQLOperationHeader(dtResult.Rows(0))
                    infoOperation.dtFacturaEncabezado = dtResult.Copy

                    'Detalle Factura
                    cmm = New System.Text.StringBuilder
                    cmm.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtResult.Rows(0)("Id")))
                    dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        infoOperation.dtFacturaDetalle = dtResult.Copy
                        For Each rw As DataRow In dtResult.Rows
                            infoOperation.Detalle.Add(GetSQLOperationDetail(rw, infoOperation.Moneda, infoOperation.Paridad))
                        Next
                    End If
                    ' Complements are attached only when a header was found; a Nothing result
                    ' skips this step.
                    GetGenericSQLOperationComplementos(infoOperation)
                End If
                Return infoOperation
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Obtiene la información requerida según las reglas publicadas.
        ''' </summary>
        ''' <param name="Serie">Serie con la que se almacenaron los datos de la factura en las tablas de Interface SQL</param>
        ''' <returns>CLS_InterfaseGenericOperationInfo</returns>
        Public Function GetGenericSQLOperation(ByVal NoControl As String, ByVal Serie As String) As EntityObjects.CLS_InterfaseGenericOperationInfo
            ' Loads header and detail by control number and series with no filter on processed,
            ' error, folio or status. Unlike the other overloads, it sets neither
            ' dtFacturaEncabezado nor dtFacturaDetalle and loads no complements.
            Try
                ' An empty or Nothing control number or series is rejected here, and the resulting
                ' exception reaches the caller with the method-name prefix added by the Catch
                ' block.
                If Not String.IsNullOrEmpty(NoControl) AndAlso Not String.IsNullOrEmpty(Serie) Then
                    Dim cmm As New System.Text.StringBuilder
                    cmm.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", TextoSql(NoControl)))
                    cmm.AppendLine(String.Format("and {0} = '{1}' ", "Serie", TextoSql(Serie)))
                    Dim dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        ' The header is mapped before the detail query overwrites dtResult, and
                        ' its Moneda and Paridad feed every detail mapping.
                        Dim infoOperation As EntityObjects.CLS_InterfaseGenericOperationInfo = GetSQLOperationHeader(dtResult.Rows(0))

                        'Detalle Factura
                        cmm = New System.Text.StringBuilder
                        cmm.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtResult.Rows(0)("Id")))
                        dtResult = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmm.ToString(), Me.ConnectionString)
                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            For Each rw As DataRow In dtResult.Rows
                                infoOperation.Detalle.Add(GetSQLOperationDetail(rw, infoOperation.Moneda, infoOperation.Paridad))
                            Next
                        End If
                        ' Returns as soon as a header is found; otherwise control falls through to
                        ' the final Return Nothing.
                        Return infoOperation
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            ' Reached only when both keys were given but no header matched.
            Return Nothing
        End Function

    End Class

End Namespace
