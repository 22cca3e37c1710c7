' Reads foreign-trade complement records from three tables and builds a nested entity graph from
' them. The physical table names are looked up at runtime through CLS_MAESTRA, using a logical
' book name for each table. A header row becomes a CLS_ComercioExteriorInfo with emitter, owner,
' receiver and recipient parts. The header's NUM_DOC is then used as the OperacionId key to load
' its goods, and each good's NUM_DOC in turn keys its specific descriptions. Every query is built
' with String.Format and run through the inherited ExecuteDatatable, so the inherited
' ConnectionString must be set before any read. When a book has no mapped table, the readers
' return Nothing or an empty list instead of querying.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA


Namespace DataLayer.Complementos
    ''' <summary>
    ''' Data-access object that only reads. Each public method resolves a table name, runs one query
    ''' and maps the returned rows, and mapping can start further child queries.
    ''' </summary>
    Public Class CLS_ComercioExteriorDAO
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Logical book name for header rows. CLS_MAESTRA maps it to the physical table, so
        ''' changing this constant changes which table is found, not the SQL text.
        ''' </summary>
        Private Const m_BookName As String = "ComercioExterior"
        ''' <summary>
        ''' Shared, so callers can name the book without creating an instance.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Evaluated on every access, so each read creates a new CLS_MAESTRA and repeats the
        ''' lookup. The public readers declare a local variable of the same name, which shadows this
        ''' property inside them.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName() As String
            Get
                Return GetHeaderTableName()
            End Get
        End Property

        ''' <summary>
        ''' Logical book name for goods rows. A goods row is linked to its header through the
        ''' OperacionId column.
        ''' </summary>
        Private Const m_BookName2 As String = "ComercioExteriorMercancia"
        Public Shared ReadOnly Property BookName2() As String
            Get
                Return m_BookName2
            End Get
        End Property

        ''' <summary>
        ''' Same per-access lookup as m_HeaderTableName, for the goods book.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName2() As String
            Get
                Return GetHeaderTableName2()
            End Get
        End Property

        ''' <summary>
        ''' Logical book name for specific-description rows. A description row is linked to one
        ''' goods row through OperacionId.
        ''' </summary>
        Private Const m_BookName3 As String = "MercanciaDescripcionEspecifica"
        Public Shared ReadOnly Property BookName3() As String
            Get
                Return m_BookName3
            End Get
        End Property

        ''' <summary>
        ''' Same per-access lookup as m_HeaderTableName, for the description book.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName3() As String
            Get
                Return GetHeaderTableName3()
            End Get
        End Property

        ''' <summary>
        ''' Skips the lookup and returns an empty string when the global configuration is missing or
        ''' no connection string is set. Otherwise it asks CLS_MAESTRA for the table mapped to the
        ''' header book.
        ''' </summary>
        Private Function GetHeaderTableName() As String
            Dim returnValue As String = String.Empty
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim adaptador As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                returnValue = adaptador.GetHeaderTableName(m_BookName)
            Else
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Same guard and lookup as GetHeaderTableName, applied to the goods book.
        ''' </summary>
        Private Function GetHeaderTableName2() As String
            Dim returnValue As String = String.Empty
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim adaptador As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                returnValue = adaptador.GetHeaderTableName(m_BookName2)
            Else
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Same guard and lookup as GetHeaderTableName, applied to the description book.
        ''' </summary>
        Private Function GetHeaderTableName3() As String
            Dim returnValue As String = String.Empty
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim adaptador As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                returnValue = adaptador.GetHeaderTableName(m_BookName3)
            Else
            End If
            Return returnValue
        End Function


        ''' <summary>
        ''' Returns the first header whose OperacionGenericId matches, with its goods and their
        ''' descriptions loaded. Returns Nothing when the book is unmapped or no row matches. If
        ''' several rows match, only the first row the database returns is used, and with no ORDER
        ''' BY that row is not fixed.
        ''' </summary>
        Public Function GetComplementoByGenericId(GenericOperationId As Integer) As EntityObjects.Complementos.CLS_ComercioExteriorInfo
            Dim SQL As String
            Dim dt As New DataTable
            ' This local shadows the class property, so the lookup below is the one that takes
            ' effect here.
            Dim m_HeaderTableName As String
            Dim returnValue As EntityObjects.Complementos.CLS_ComercioExteriorInfo = Nothing

            Try
                Dim adaptador As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' The lookup adapter needs this object's connection string before
                ' GetHeaderTableName is called.
                adaptador.ConnectionString = ConnectionString
                m_HeaderTableName = adaptador.GetHeaderTableName(m_BookName)
                ' An empty name means the book is unmapped. Returning early avoids building SQL
                ' with an empty table name.
                If String.IsNullOrEmpty(m_HeaderTableName) Then Return returnValue

                ' Rows with num_doc of zero or less are excluded, which keeps the NUM_DOC read in
                ' GetEntityObject non-null. The id is an Integer, so only digits enter the text;
                ' for example, 42 produces OperacionGenericId=42.
                SQL = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", m_HeaderTableName, GenericOperationId)
                dt = ExecuteDatatable(SQL, Nothing, Nothing)

                ' An empty or missing table leaves returnValue as Nothing.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Mapping this single row also runs the goods query, plus one description
                    ' query per good.
                    returnValue = GetEntityObject(dt.Rows.Item(0))
                End If

                Return returnValue
            Catch ex As Exception
                ' Any failure in the lookup, the query or the mapping reaches the caller; nothing
                ' is swallowed here.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns every header for one operation within one book, each with its goods loaded. The
        ''' result is an empty list, never Nothing, when the book is unmapped or nothing matches.
        ''' </summary>
        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of EntityObjects.Complementos.CLS_ComercioExteriorInfo)
            Dim returnValue As List(Of EntityObjects.Complementos.CLS_ComercioExteriorInfo)
            Dim m_BooksMap As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim m_HeaderTableName As String
            Dim SQL As String
            Dim dt As DataTable
            Try
                ' Created before the lookup so that every path that does not throw returns a list.
                returnValue = New List(Of EntityObjects.Complementos.CLS_ComercioExteriorInfo)
                m_BooksMap = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                m_BooksMap.ConnectionString = ConnectionString
                m_HeaderTableName = m_BooksMap.GetHeaderTableName(m_BookName)


                If Not String.IsNullOrEmpty(m_HeaderTableName) Then
                    ' Both ids must match. For example, OperationId 7 and OperationBookId 3
                    ' produce OperacionId=7 and OperacionBookId=3, still limited to num_doc above
                    ' zero.
                    SQL = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1}) and (OperacionBookId={2});", m_HeaderTableName, OperationId, OperationBookId)
                    dt = ExecuteDatatable(SQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Each header row starts its own nested goods and description queries, so
                        ' n headers cost at least n further round trips.
                        For Each row As DataRow In dt.Rows
                            returnValue.Add(GetEntityObject(row))
                        Next
                    End If
                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds one header entity from a row, then loads its child goods. IIf evaluates both
        ''' branches before choosing, so every column named here must exist in the result set, even
        ''' when its value is null. A missing column raises an exception. Calling ToString on a
        ''' DBNull branch is harmless because it returns an empty string. Returns Nothing only for a
        ''' Nothing row.
        ''' </summary>
        Private Function GetEntityObject(row As DataRow) As EntityObjects.Complementos.CLS_ComercioExteriorInfo
            Dim returnValue As EntityObjects.Complementos.CLS_ComercioExteriorInfo = Nothing

            If row IsNot Nothing Then
                returnValue = New EntityObjects.Complementos.CLS_ComercioExteriorInfo

                ' Read without a null check; the callers' num_doc > 0 filter keeps this column
                ' populated.
                returnValue.Id = row.Item("NUM_DOC")

                returnValue.Version = IIf(Not IsDBNull(row.Item("Version")),
                                               row.Item("Version").ToString,
                                               "")

                returnValue.MotivoTraslado = IIf(Not IsDBNull(row.Item("MotivoTraslado")),
                                               row.Item("MotivoTraslado").ToString,
                                               "")

                returnValue.TipoOperacion = IIf(Not IsDBNull(row.Item("TipoOperacion")),
                                               row.Item("TipoOperacion").ToString,
                                               "")

                returnValue.ClaveDePedimento = IIf(Not IsDBNull(row.Item("ClaveDePedimento")),
                                               row.Item("ClaveDePedimento").ToString,
                                               "")

                ' Nullable integer columns are assigned only when present. A null leaves the
                ' entity's default value instead of making Convert.ToInt32 throw.
                If Not IsDBNull(row("CertificadoOrigen")) Then returnValue.CertificadoOrigen = Convert.ToInt32(row("CertificadoOrigen"))


                returnValue.NumCertificadoOrigen = IIf(Not IsDBNull(row.Item("NumCertificadoOrigen")),
                                               row.Item("NumCertificadoOrigen").ToString,
                                               "")

                returnValue.NumeroExportadorConfiable = IIf(Not IsDBNull(row.Item("NumeroExportadorConfiable")),
                                               row.Item("NumeroExportadorConfiable").ToString,
                                               "")

                returnValue.Incoterm = IIf(Not IsDBNull(row.Item("Incoterm")),
                                               row.Item("Incoterm").ToString,
                                               "")
                ' Same conditional assignment as CertificadoOrigen, so a null Subdivision keeps
                ' the entity default.
                If Not IsDBNull(row("Subdivision")) Then returnValue.Subdivision = Convert.ToInt32(row("Subdivision"))

                returnValue.Observaciones = IIf(Not IsDBNull(row.Item("Observaciones")),
                                               row.Item("Observaciones").ToString,
                                               "")

                ' Numeric columns fall back to 0 when null. CDec then converts either the stored
                ' value or that 0 to Decimal.
                returnValue.TipoCambioUSD = CDec(IIf(Not IsDBNull(row.Item("TipoCambioUSD")),
                                               row.Item("TipoCambioUSD"),
                                               0))

                returnValue.TotalUSD = CDec(IIf(Not IsDBNull(row.Item("TotalUSD")),
                                               row.Item("TotalUSD"),
                                               0))

                ' Each nested part is created before its fields are set. For a non-null row,
                ' Emisor, Propietario, Receptor, Destinatario and their addresses are therefore
                ' objects even when all their columns are null.
                returnValue.Emisor = New EntityObjects.Complementos.CLS_Emisor
                returnValue.Emisor.Curp = IIf(Not IsDBNull(row.Item("EmisorCurp")),
                                               row.Item("EmisorCurp").ToString,
                                               "")

                returnValue.Emisor.Domicilio = New EntityObjects.Complementos.CLS_Domicilio

                ' Emitter address columns carry the Emisor suffix and receiver columns carry
                ' Receptor. The recipient's address columns have no suffix.
                returnValue.Emisor.Domicilio.Calle = IIf(Not IsDBNull(row.Item("CalleEmisor")),
                                               row.Item("CalleEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.NumeroExterior = IIf(Not IsDBNull(row.Item("NumeroExteriorEmisor")),
                                               row.Item("NumeroExteriorEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.NumeroInterior = IIf(Not IsDBNull(row.Item("NumeroInteriorEmisor")),
                                               row.Item("NumeroInteriorEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.Colonia = IIf(Not IsDBNull(row.Item("ColoniaEmisor")),
                                               row.Item("ColoniaEmisor").ToString,
                                               "")
                returnValue.Emisor.Domicilio.Localidad = IIf(Not IsDBNull(row.Item("LocalidadEmisor")),
                                               row.Item("LocalidadEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.Referencia = IIf(Not IsDBNull(row.Item("ReferenciaEmisor")),
                                               row.Item("ReferenciaEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.Municipio = IIf(Not IsDBNull(row.Item("MunicipioEmisor")),
                                               row.Item("MunicipioEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.Estado = IIf(Not IsDBNull(row.Item("EstadoEmisor")),
                                               row.Item("EstadoEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.Pais = IIf(Not IsDBNull(row.Item("PaisEmisor")),
                                               row.Item("PaisEmisor").ToString,
                                               "")

                returnValue.Emisor.Domicilio.CodigoPostal = IIf(Not IsDBNull(row.Item("CodigoPostalEmisor")),
                                               row.Item("CodigoPostalEmisor").ToString,
                                               "")

                returnValue.Propietario = New EntityObjects.Complementos.CLS_Propietario

                ' These two values are assigned as the raw column object rather than through
                ' ToString, so any conversion to the property's type happens implicitly.
                returnValue.Propietario.NumRegIdTrib = IIf(Not IsDBNull(row.Item("PropietarioNumRegIdTrib")),
                                               row.Item("PropietarioNumRegIdTrib"),
                                               "")

                returnValue.Propietario.ResidenciaFiscal = IIf(Not IsDBNull(row.Item("ResidenciaFiscal")),
                                               row.Item("ResidenciaFiscal"),
                                               "")

                returnValue.Receptor = New EntityObjects.Complementos.CLS_Receptor
                ' Receiver identity columns carry a Receptor prefix, matching the suffix used on
                ' the receiver's address columns.
                returnValue.Receptor.Curp = IIf(Not IsDBNull(row.Item("ReceptorCurp")),
                                               row.Item("ReceptorCurp").ToString,
                                               "")

                returnValue.Receptor.NumRegIdTrib = IIf(Not IsDBNull(row.Item("ReceptorNumRegIdTrib")),
                                               row.Item("ReceptorNumRegIdTrib").ToString,
                                               "")

                returnValue.Receptor.Domicilio = New EntityObjects.Complementos.CLS_Domicilio

                returnValue.Receptor.Domicilio.Calle = IIf(Not IsDBNull(row.Item("CalleReceptor")),
                                               row.Item("CalleReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.NumeroExterior = IIf(Not IsDBNull(row.Item("NumeroExteriorReceptor")),
                                               row.Item("NumeroExteriorReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.NumeroInterior = IIf(Not IsDBNull(row.Item("NumeroInteriorReceptor")),
                                               row.Item("NumeroInteriorReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.Colonia = IIf(Not IsDBNull(row.Item("ColoniaReceptor")),
                                               row.Item("ColoniaReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.Localidad = IIf(Not IsDBNull(row.Item("LocalidadReceptor")),
                                               row.Item("LocalidadReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.Referencia = IIf(Not IsDBNull(row.Item("ReferenciaReceptor")),
                                               row.Item("ReferenciaReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.Municipio = IIf(Not IsDBNull(row.Item("MunicipioReceptor")),
                                               row.Item("MunicipioReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.Estado = IIf(Not IsDBNull(row.Item("EstadoReceptor")),
                                               row.Item("EstadoReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.Pais = IIf(Not IsDBNull(row.Item("PaisReceptor")),
                                               row.Item("PaisReceptor").ToString,
                                               "")

                returnValue.Receptor.Domicilio.CodigoPostal = IIf(Not IsDBNull(row.Item("CodigoPostalReceptor")),
                                               row.Item("CodigoPostalReceptor").ToString,
                                               "")

                returnValue.Destinatario = New EntityObjects.Complementos.CLS_Destinatario
                returnValue.Destinatario.NumRegIdTrib = IIf(Not IsDBNull(row.Item("DestinatarioNumRegIdTrib")),
                                               row.Item("DestinatarioNumRegIdTrib").ToString,
                                               "")

                ' Recipient fields come from unsuffixed columns such as Rfc, Nombre and Calle.
                ' These names are the only place the recipient appears in the header row.
                returnValue.Destinatario.Rfc = IIf(Not IsDBNull(row.Item("Rfc")),
                                               row.Item("Rfc").ToString,
                                               "")

                returnValue.Destinatario.Curp = IIf(Not IsDBNull(row.Item("DestinatarioCurp")),
                                               row.Item("DestinatarioCurp").ToString,
                                               "")

                returnValue.Destinatario.Nombre = IIf(Not IsDBNull(row.Item("Nombre")),
                                               row.Item("Nombre").ToString,
                                               "")

                returnValue.Destinatario.Domicilio = New EntityObjects.Complementos.CLS_Domicilio
                returnValue.Destinatario.Domicilio.Calle = IIf(Not IsDBNull(row.Item("Calle")),
                                               row.Item("Calle").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.NumeroExterior = IIf(Not IsDBNull(row.Item("NumeroExterior")),
                                               row.Item("NumeroExterior").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.NumeroInterior = IIf(Not IsDBNull(row.Item("NumeroInterior")),
                                               row.Item("NumeroInterior").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.Colonia = IIf(Not IsDBNull(row.Item("Colonia")),
                                               row.Item("Colonia").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.Localidad = IIf(Not IsDBNull(row.Item("Localidad")),
                                               row.Item("Localidad").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.Referencia = IIf(Not IsDBNull(row.Item("Referencia")),
                                               row.Item("Referencia").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.Municipio = IIf(Not IsDBNull(row.Item("Municipio")),
                                               row.Item("Municipio").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.Estado = IIf(Not IsDBNull(row.Item("Estado")),
                                               row.Item("Estado").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.Pais = IIf(Not IsDBNull(row.Item("Pais")),
                                               row.Item("Pais").ToString,
                                               "")

                returnValue.Destinatario.Domicilio.CodigoPostal = IIf(Not IsDBNull(row.Item("CodigoPostal")),
                                               row.Item("CodigoPostal").ToString,
                                               "")

                ' This empty list is replaced at once by the query result.
                ' GetComplementoByOperationId2 also returns a list rather than Nothing, so
                ' Mercancias is set unless that call throws.
                returnValue.Mercancias = New List(Of Entity.CLS_Mercancia)

                ' The header's NUM_DOC is the key that goods rows store in their OperacionId
                ' column. The Integer 0 becomes the string "0", which selects the unfiltered
                ' branch, so all goods of this header load regardless of NoIdentificacion.
                returnValue.Mercancias = GetComplementoByOperationId2(0, returnValue.Id)

                ' These keys default to 0 when null, so callers see 0 both for a stored zero and
                ' for a missing value.
                returnValue.OperacionId = IIf(Not IsDBNull(row.Item("OperacionId")),
                                               row.Item("OperacionId"),
                                               0)

                returnValue.OperacionBookId = IIf(Not IsDBNull(row.Item("OperacionBookId")),
                                               row.Item("OperacionBookId"),
                                               0)

                returnValue.OperacionGenericId = IIf(Not IsDBNull(row.Item("OperacionGenericId")),
                                               row.Item("OperacionGenericId"),
                                               0)


            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Loads goods rows whose OperacionId equals the given key, optionally narrowed to one
        ''' NoIdentificacion. Returns an empty list when the book is unmapped or nothing matches.
        ''' </summary>
        Public Function GetComplementoByOperationId2(NoIdent As String, OperationId As Integer) As List(Of Entity.CLS_Mercancia)
            Dim returnValue As List(Of Entity.CLS_Mercancia)
            Dim m_BooksMap As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim m_HeaderTableName As String
            Dim SQL As String
            Dim dt As DataTable
            Try
                returnValue = New List(Of Entity.CLS_Mercancia)
                m_BooksMap = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                m_BooksMap.ConnectionString = ConnectionString
                m_HeaderTableName = m_BooksMap.GetHeaderTableName(m_BookName2)


                If Not String.IsNullOrEmpty(m_HeaderTableName) Then

                    ' The literal "0" means no identification filter. Nothing compares equal to an
                    ' empty string here, so it takes the filtered branch. There If(NoIdent, "")
                    ' turns it into an empty literal that matches only an empty NoIdentificacion.
                    If NoIdent <> "0" Then
                        ' Single quotes are doubled so the value stays inside its string literal;
                        ' for example, A'1 becomes 'A''1'.
                        SQL = String.Format("select * from {0} where (OperacionId={1} AND NoIdentificacion='{2}' AND num_doc > 0);", m_HeaderTableName, OperationId, If(NoIdent, "").Replace("'", "''"))
                    Else
                        ' Without the identification filter, every goods row under the key with
                        ' num_doc above zero is returned.
                        SQL = String.Format("select * from {0} where (OperacionId={1} AND num_doc > 0);", m_HeaderTableName, OperationId)
                    End If
                    dt = ExecuteDatatable(SQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            returnValue.Add(GetEntityObject2(row))
                        Next
                    End If
                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds one goods entity, then loads its specific descriptions using this row's NUM_DOC
        ''' as their OperacionId key. As in the header mapper, IIf reads every named column, so all
        ''' of them must be present.
        ''' </summary>
        Private Function GetEntityObject2(row As DataRow) As Entity.CLS_Mercancia
            Dim returnValue As Entity.CLS_Mercancia = Nothing

            If row IsNot Nothing Then
                returnValue = New Entity.CLS_Mercancia

                returnValue.Id = row.Item("NUM_DOC")

                ' Text columns are assigned as raw column objects, with an empty string when null.
                returnValue.NoIdentificacion = IIf(Not IsDBNull(row.Item("NoIdentificacion")),
                                               row.Item("NoIdentificacion"),
                                               "")

                returnValue.FraccionArancelaria = IIf(Not IsDBNull(row.Item("FraccionArancelaria")),
                                               row.Item("FraccionArancelaria"),
                                               "")

                ' Quantity and value columns default to 0 when null, before conversion to Decimal.
                returnValue.CantidadAduana = CDec(IIf(Not IsDBNull(row.Item("CantidadAduana")),
                                               row.Item("CantidadAduana"),
                                               0))

                returnValue.UnidadAduana = IIf(Not IsDBNull(row.Item("UnidadAduana")),
                                               row.Item("UnidadAduana"),
                                               "")

                returnValue.ValorUnitarioAduana = CDec(IIf(Not IsDBNull(row.Item("ValorUnitarioAduana")),
                                               row.Item("ValorUnitarioAduana"),
                                               0))

                returnValue.ValorDolares = CDec(IIf(Not IsDBNull(row.Item("ValorDolares")),
                                               row.Item("ValorDolares"),
                                               0))

                ' This empty list is immediately replaced by the query result below.
                returnValue.DescripcionesEspecificas = New List(Of Entity.CLS_DescripcionEspecifica)

                ' The description query ignores its first argument, so this 0 has no effect; only
                ' NUM_DOC selects the rows.
                returnValue.DescripcionesEspecificas = GetComplementoByOperationId3(0, row.Item("NUM_DOC"))


            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Returns the specific descriptions whose OperacionId equals the given goods NUM_DOC, or
        ''' an empty list when the book is unmapped or nothing matches.
        ''' </summary>
        Public Function GetComplementoByOperationId3(OperationBookId As Integer, OperationId As Integer) As List(Of Entity.CLS_DescripcionEspecifica)
            Dim SQL As String
            Dim dt As New DataTable
            Dim m_HeaderTableName As String
            Dim returnValue As New List(Of Entity.CLS_DescripcionEspecifica)
            Dim m_BooksMap As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

            Try
                m_BooksMap = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                m_BooksMap.ConnectionString = ConnectionString
                m_HeaderTableName = m_BooksMap.GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(m_HeaderTableName) Then
                    ' OperationBookId is passed to String.Format, but the format string has no {2}
                    ' placeholder, so it is discarded; for example, OperationId 15 produces where
                    ' (OperacionId=15). Unlike the other queries, this one has no num_doc filter.
                    SQL = String.Format("select * from {0} where (OperacionId={1});", m_HeaderTableName, OperationId, OperationBookId)
                    dt = ExecuteDatatable(SQL, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            returnValue.Add(GetEntityObject3(row))
                        Next
                    End If
                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps only the four descriptive columns. The row's own NUM_DOC and OperacionId are not
        ''' copied, so the entity carries no key of its own. Returns Nothing only for a Nothing row.
        ''' </summary>
        Private Function GetEntityObject3(row As DataRow) As Entity.CLS_DescripcionEspecifica
            Dim returnValue As Entity.CLS_DescripcionEspecifica = Nothing

            If row IsNot Nothing Then
                returnValue = New Entity.CLS_DescripcionEspecifica

                ' Values are assigned as raw column objects, with an empty string when null.
                ' Because IIf reads both branches, each of these four columns must exist in the
                ' result set.
                returnValue.Marca = IIf(Not IsDBNull(row.Item("Marca")),
                                               row.Item("Marca"),
                                               "")

                returnValue.Modelo = IIf(Not IsDBNull(row.Item("Modelo")),
                                               row.Item("Modelo"),
                                               "")

                returnValue.SubModelo = IIf(Not IsDBNull(row.Item("SubModelo")),
                                               row.Item("SubModelo"),
                                               "")

                returnValue.NumeroSerie = IIf(Not IsDBNull(row.Item("NumeroSerie")),
                                               row.Item("NumeroSerie"),
                                               "")
            End If
            Return returnValue
        End Function
    End Class

End Namespace
