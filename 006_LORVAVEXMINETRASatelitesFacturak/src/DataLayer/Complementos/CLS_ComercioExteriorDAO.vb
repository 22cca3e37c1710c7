' Loads foreign-trade complement data from three tables whose names are looked up at run time by
' book name through CLS_MAESTRA: a header book, a goods book and a specific-description book. The
' public header queries map each row with GetEntityObject, which calls
' GetComplementoByOperationId2 with the header's NUM_DOC. That maps each goods row with
' GetEntityObject2, which in turn calls GetComplementoByOperationId3 with the goods row's NUM_DOC.
' A child row is therefore linked to its parent by holding the parent's NUM_DOC in its own
' OperacionId column. Loading one header runs one extra query per goods row beneath it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Complementos
''' <summary>
''' Mapping reads the tables by fixed column names; if a column is renamed or dropped, the DataRow
''' indexer throws an ArgumentException while the entity is being built, and the whole lookup fails.
''' </summary>
Public Class CLS_ComercioExteriorDAO
    Inherits CLS_BaseDataObject

#Region "CINTA"
    ''' <summary>
    ''' Book key for the header table; CLS_MAESTRA turns it into the real table name, so the
    ''' constant must match the key that lookup knows.
    ''' </summary>
    Private Const m_BookName As String = "ComercioExterior"
    ''' <summary>
    ''' Shared, so the public query methods and outside callers can name the book without needing an
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Nothing is cached; each read of this property calls GetHeaderTableName, and with it
    ''' CLS_MAESTRA, again.
    ''' </summary>
    Private ReadOnly Property m_HeaderTableName() As String
        Get
            Return Me.GetHeaderTableName()
        End Get
    End Property
    Private Function GetHeaderTableName() As String
        Dim strTable As String = String.Empty
        ' Without the global config or this object's connection string, the lookup is skipped and
        ' the empty string is returned. The CLS_MAESTRA created here gets no ConnectionString,
        ' whereas the public methods below copy theirs into it.
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.ConnectionString) Then
            strTable = (New CLS_MAESTRA()).GetHeaderTableName(m_BookName)
        End If

        Return strTable
    End Function
#End Region

#Region "CINTA2"
    ''' <summary>
    ''' Book key for the goods table; each goods row belongs to a header through OperacionId equal
    ''' to that header's NUM_DOC.
    ''' </summary>
    Private Const m_BookName2 As String = "ComercioExteriorMercancia"
    Public Shared ReadOnly Property BookName2() As String
        Get
            Return m_BookName2
        End Get
    End Property
    Private ReadOnly Property m_HeaderTableName2() As String
        Get
            Return Me.GetHeaderTableName2()
        End Get
    End Property
    ''' <summary>
    ''' Same guard and lookup as GetHeaderTableName, applied to the goods book; it yields an empty
    ''' string under the same conditions.
    ''' </summary>
    Private Function GetHeaderTableName2() As String
        Dim strTable As String = String.Empty
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.ConnectionString) Then
            strTable = (New CLS_MAESTRA()).GetHeaderTableName(m_BookName2)
        End If

        Return strTable
    End Function
#End Region

#Region "CINTA3"
    ''' <summary>
    ''' Book key for the specific-description table; each row belongs to a goods row through
    ''' OperacionId equal to that goods row's NUM_DOC.
    ''' </summary>
    Private Const m_BookName3 As String = "MercanciaDescripcionEspecifica"
    Public Shared ReadOnly Property BookName3() As String
        Get
            Return m_BookName3
        End Get
    End Property
    Private ReadOnly Property m_HeaderTableName3() As String
        Get
            Return Me.GetHeaderTableName3()
        End Get
    End Property
    ''' <summary>
    ''' Same guard and lookup as the other two resolvers, applied to the description book.
    ''' </summary>
    Private Function GetHeaderTableName3() As String
        Dim strTable As String = String.Empty
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.ConnectionString) Then
            strTable = (New CLS_MAESTRA()).GetHeaderTableName(m_BookName3)
        End If

        Return strTable
    End Function
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Obtener Comercio Exterior
    ''' </summary>
    ''' <param name="GenericOperationId">ID de Operación Generica</param>
    ''' <returns>Lista de Complementos Comercio Exterior Encontrados</returns>
    Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As CLS_ComercioExteriorInfo
        Try
            Dim filter As String
            Dim dt As New DataTable
            Dim headerTable As String
            Dim ce As CLS_ComercioExteriorInfo = Nothing

            'Construimos Sentencia
            headerTable = (New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(CLS_ComercioExteriorDAO.BookName)

            ' An empty name means the header book could not be resolved, and the caller receives
            ' Nothing rather than an exception. Callers must therefore check for Nothing before
            ' use.
            If String.IsNullOrEmpty(headerTable) Then
                Return ce
            End If

            ' num_doc > 0 keeps only documents that are not cancelled and guarantees that NUM_DOC
            ' is present for GetEntityObject. GenericOperationId is an Integer, so it is placed
            ' into the SQL unquoted, as a number.
            filter = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", _
                                   headerTable, GenericOperationId)

            dt = Me.ExecuteDatatable(filter)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first matching row is mapped. With no ORDER BY, the database decides
                ' which row that is when several match.
                ce = Me.GetEntityObject(dt.Rows(0))
            End If

            Return ce
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtener Comercio Exterior por operación CFDI
    ''' </summary>
    ''' <param name="OperationBookId">ID de cinta de Operación</param>
    ''' <param name="OperationId">ID de Operación</param>
    ''' <returns>Lista de Complementos Comercio Exterior Encontrados</returns>
    ''' <remarks>Criterio Búsqueda: el documento no esté cancelado (num_doc > 0)</remarks>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_ComercioExteriorInfo)
        Try
            Dim lista As New List(Of CLS_ComercioExteriorInfo)
            Dim filter As String
            Dim dt As DataTable
            Dim headerTable As String

            'Construimos Sentencia
            headerTable = (New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(CLS_ComercioExteriorDAO.BookName)

            ' Unlike GetComplementoByGenericId, an unresolved table gives an empty list here, not
            ' Nothing.
            If String.IsNullOrEmpty(headerTable) Then
                Return lista
            End If

            ' Placeholder {1} receives OperationId and {2} receives OperationBookId, the reverse
            ' of the parameter order. Both are Integers, so no quoting is needed.
            filter = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1}) and (OperacionBookId={2});", _
                                   headerTable, OperationId, OperationBookId)
            dt = Me.ExecuteDatatable(filter)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Every header row goes through GetEntityObject, which itself queries goods and
                ' then descriptions. A result of N headers therefore costs many more queries than
                ' this one.
                For Each row As DataRow In dt.Rows
                    lista.Add(Me.GetEntityObject(row))
                Next
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds one header entity with its Emisor, Propietario, Receptor and Destinatario parts and
    ''' its goods; a null row gives Nothing. Null text columns become "", null numeric columns
    ''' become 0, and the two Int32 columns keep the entity's own default.
    ''' </summary>
    Private Function GetEntityObject(ByVal row As DataRow) As CLS_ComercioExteriorInfo
        Dim entity As CLS_ComercioExteriorInfo = Nothing

        If row IsNot Nothing Then
            entity = New CLS_ComercioExteriorInfo
            ' NUM_DOC is read without a DBNull check, relying on the callers' num_doc > 0 filter.
            ' The value is later the key for loading this header's goods.
            entity.Id = row("NUM_DOC")
            ' IIf evaluates both branches whatever the condition. ToString on DBNull gives an
            ' empty string, so the true branch cannot throw on a null column. The Object result is
            ' converted implicitly on assignment.
            entity.Version = IIf(Not IsDBNull(row("Version")), row("Version").ToString, "")
            entity.MotivoTraslado = IIf(Not IsDBNull(row("MotivoTraslado")), row("MotivoTraslado").ToString, "")
            entity.TipoOperacion = IIf(Not IsDBNull(row("TipoOperacion")), row("TipoOperacion").ToString, "")
            entity.ClaveDePedimento = IIf(Not IsDBNull(row("ClaveDePedimento")), row("ClaveDePedimento").ToString, "")
            ' A real If is used here because Convert.ToInt32 on DBNull throws, and IIf would
            ' evaluate that call even for a null column.
            If Not IsDBNull(row("CertificadoOrigen")) Then
                entity.CertificadoOrigen = Convert.ToInt32(row("CertificadoOrigen"))
            End If
            entity.NumCertificadoOrigen = IIf(Not IsDBNull(row("NumCertificadoOrigen")), row("NumCertificadoOrigen").ToString, "")
            entity.NumeroExportadorConfiable = IIf(Not IsDBNull(row("NumeroExportadorConfiable")), row("NumeroExportadorConfiable").ToString, "")
            entity.Incoterm = IIf(Not IsDBNull(row("Incoterm")), row("Incoterm").ToString, "")
            If Not IsDBNull(row("Subdivision")) Then
                entity.Subdivision = Convert.ToInt32(row("Subdivision"))
            End If
            entity.Observaciones = IIf(Not IsDBNull(row("Observaciones")), row("Observaciones").ToString, "")
            ' The raw column value is assigned and converted implicitly to the property's type; a
            ' null column gives 0.
            entity.TipoCambioUSD = IIf(Not IsDBNull(row("TipoCambioUSD")), row("TipoCambioUSD"), 0)
            entity.TotalUSD = IIf(Not IsDBNull(row("TotalUSD")), row("TotalUSD"), 0)

            'Emisor 
            entity.Emisor = New CLS_Emisor
            entity.Emisor.Curp = IIf(Not IsDBNull(row("EmisorCurp")), row("EmisorCurp").ToString, "")

            'Emisor-Domicilio
            entity.Emisor.Domicilio = New CLS_Domicilio
            entity.Emisor.Domicilio.Calle = IIf(Not IsDBNull(row("CalleEmisor")), row("CalleEmisor").ToString, "")
            entity.Emisor.Domicilio.NumeroExterior = IIf(Not IsDBNull(row("NumeroExteriorEmisor")), row("NumeroExteriorEmisor").ToString, "")
            entity.Emisor.Domicilio.NumeroInterior = IIf(Not IsDBNull(row("NumeroInteriorEmisor")), row("NumeroInteriorEmisor").ToString, "")
            entity.Emisor.Domicilio.Colonia = IIf(Not IsDBNull(row("ColoniaEmisor")), row("ColoniaEmisor").ToString, "")
            entity.Emisor.Domicilio.Localidad = IIf(Not IsDBNull(row("LocalidadEmisor")), row("LocalidadEmisor").ToString, "")
            entity.Emisor.Domicilio.Referencia = IIf(Not IsDBNull(row("ReferenciaEmisor")), row("ReferenciaEmisor").ToString, "")
            entity.Emisor.Domicilio.Municipio = IIf(Not IsDBNull(row("MunicipioEmisor")), row("MunicipioEmisor").ToString, "")
            entity.Emisor.Domicilio.Estado = IIf(Not IsDBNull(row("EstadoEmisor")), row("EstadoEmisor").ToString, "")
            entity.Emisor.Domicilio.Pais = IIf(Not IsDBNull(row("PaisEmisor")), row("PaisEmisor").ToString, "")
            entity.Emisor.Domicilio.CodigoPostal = IIf(Not IsDBNull(row("CodigoPostalEmisor")), row("CodigoPostalEmisor").ToString, "")

            'Objeto Entity Propieatrio
            entity.Propietario = New CLS_Propietario
            ' These two take the raw column value instead of ToString, so a non-string column
            ' depends on implicit conversion to the property's type.
            entity.Propietario.NumRegIdTrib = IIf(Not IsDBNull(row("PropietarioNumRegIdTrib")), row("PropietarioNumRegIdTrib"), "")
            entity.Propietario.ResidenciaFiscal = IIf(Not IsDBNull(row("ResidenciaFiscal")), row("ResidenciaFiscal"), "")

            'Receptor
            entity.Receptor = New CLS_Receptor
            entity.Receptor.Curp = IIf(Not IsDBNull(row("ReceptorCurp")), row("ReceptorCurp").ToString, "")

            'Receptor
            entity.Receptor.NumRegIdTrib = IIf(Not IsDBNull(row("ReceptorNumRegIdTrib")), row("ReceptorNumRegIdTrib").ToString, "")

            'Receptor-Domicilio
            entity.Receptor.Domicilio = New CLS_Domicilio
            entity.Receptor.Domicilio.Calle = IIf(Not IsDBNull(row("CalleReceptor")), row("CalleReceptor").ToString, "")
            entity.Receptor.Domicilio.NumeroExterior = IIf(Not IsDBNull(row("NumeroExteriorReceptor")), row("NumeroExteriorReceptor").ToString, "")
            entity.Receptor.Domicilio.NumeroInterior = IIf(Not IsDBNull(row("NumeroInteriorReceptor")), row("NumeroInteriorReceptor").ToString, "")
            entity.Receptor.Domicilio.Colonia = IIf(Not IsDBNull(row("ColoniaReceptor")), row("ColoniaReceptor").ToString, "")
            entity.Receptor.Domicilio.Localidad = IIf(Not IsDBNull(row("LocalidadReceptor")), row("LocalidadReceptor").ToString, "")
            entity.Receptor.Domicilio.Referencia = IIf(Not IsDBNull(row("ReferenciaReceptor")), row("ReferenciaReceptor").ToString, "")
            entity.Receptor.Domicilio.Municipio = IIf(Not IsDBNull(row("MunicipioReceptor")), row("MunicipioReceptor").ToString, "")
            entity.Receptor.Domicilio.Estado = IIf(Not IsDBNull(row("EstadoReceptor")), row("EstadoReceptor").ToString, "")
            entity.Receptor.Domicilio.Pais = IIf(Not IsDBNull(row("PaisReceptor")), row("PaisReceptor").ToString, "")
            entity.Receptor.Domicilio.CodigoPostal = IIf(Not IsDBNull(row("CodigoPostalReceptor")), row("CodigoPostalReceptor").ToString, "")

            'Destinatario
            entity.Destinatario = New CLS_Destinatario
            ' The Destinatario columns (Rfc, Nombre and the address columns below) carry no role
            ' suffix, unlike the Emisor and Receptor ones. Schema changes must keep that naming or
            ' the mapping breaks.
            entity.Destinatario.NumRegIdTrib = IIf(Not IsDBNull(row("DestinatarioNumRegIdTrib")), row("DestinatarioNumRegIdTrib").ToString, "")
            entity.Destinatario.Rfc = IIf(Not IsDBNull(row("Rfc")), row("Rfc").ToString, "")
            entity.Destinatario.Curp = IIf(Not IsDBNull(row("DestinatarioCurp")), row("DestinatarioCurp").ToString, "")
            entity.Destinatario.Nombre = IIf(Not IsDBNull(row("Nombre")), row("Nombre").ToString, "")

            'Destinatario-Domicilio
            entity.Destinatario.Domicilio = New CLS_Domicilio
            entity.Destinatario.Domicilio.Calle = IIf(Not IsDBNull(row("Calle")), row("Calle").ToString, "")
            entity.Destinatario.Domicilio.NumeroExterior = IIf(Not IsDBNull(row("NumeroExterior")), row("NumeroExterior").ToString, "")
            entity.Destinatario.Domicilio.NumeroInterior = IIf(Not IsDBNull(row("NumeroInterior")), row("NumeroInterior").ToString, "")
            entity.Destinatario.Domicilio.Colonia = IIf(Not IsDBNull(row("Colonia")), row("Colonia").ToString, "")
            entity.Destinatario.Domicilio.Localidad = IIf(Not IsDBNull(row("Localidad")), row("Localidad").ToString, "")
            entity.Destinatario.Domicilio.Referencia = IIf(Not IsDBNull(row("Referencia")), row("Referencia").ToString, "")
            entity.Destinatario.Domicilio.Municipio = IIf(Not IsDBNull(row("Municipio")), row("Municipio").ToString, "")
            entity.Destinatario.Domicilio.Estado = IIf(Not IsDBNull(row("Estado")), row("Estado").ToString, "")
            entity.Destinatario.Domicilio.Pais = IIf(Not IsDBNull(row("Pais")), row("Pais").ToString, "")
            entity.Destinatario.Domicilio.CodigoPostal = IIf(Not IsDBNull(row("CodigoPostal")), row("CodigoPostal").ToString, "")


            'Obtenemos las mercancias
            entity.Mercancias = New List(Of CLS_Mercancia)
            ' The list created on the line above is replaced by this result. The Integer 0 becomes
            ' the string "0", which GetComplementoByOperationId2 takes as no NoIdentificacion
            ' filter. For example, a header with NUM_DOC 15 loads all goods with OperacionId=15
            ' and num_doc > 0.
            entity.Mercancias = Me.GetComplementoByOperationId2(0, entity.Id)

            ' These three are set after the goods load; their order does not matter, because the
            ' goods query uses only entity.Id.
            entity.OperacionId = IIf(Not IsDBNull(row("OperacionId")), row("OperacionId"), 0)
            entity.OperacionBookId = IIf(Not IsDBNull(row("OperacionBookId")), row("OperacionBookId"), 0)
            entity.OperacionGenericId = IIf(Not IsDBNull(row("OperacionGenericId")), row("OperacionGenericId"), 0)

        End If

        Return entity
    End Function

    ''' <summary>
    ''' Obtener Comercio Exterior por operación CFDI
    ''' </summary>
    ''' <param name="NoIdent">No Identificación de la mercancia</param>
    ''' <param name="OperationId">ID de Operación</param>
    ''' <returns>Lista de Complementos Comercio Exterior Encontrados</returns>
    ''' <remarks>Criterio Búsqueda: el documento no esté cancelado (num_doc > 0)</remarks>
    Public Function GetComplementoByOperationId2(ByVal NoIdent As String, ByVal OperationId As Integer) As List(Of CLS_Mercancia)
        Try
            Dim lista As New List(Of CLS_Mercancia)
            Dim filter As String
            Dim dt As DataTable
            Dim headerTable As String

            'Construimos Sentencia
            headerTable = (New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(CLS_ComercioExteriorDAO.BookName2)

            ' The goods table is resolved from BookName2; if that fails, an empty list comes back
            ' and the header simply has no goods.
            If String.IsNullOrEmpty(headerTable) Then
                Return lista
            End If

            ' "0" is the marker for all goods of the operation; any other value also filters on
            ' NoIdentificacion. Single quotes are doubled so the value stays inside the SQL string
            ' literal: A'1 becomes 'A''1'.
            If NoIdent <> "0" Then
                filter = String.Format("select * from {0} where (OperacionId={1} AND NoIdentificacion='{2}' AND num_doc > 0);", _
                                       headerTable, OperationId, Replace(NoIdent, "'", "''"))
            Else
                filter = String.Format("select * from {0} where (OperacionId={1} AND num_doc > 0);", _
                                       headerTable, OperationId)
            End If

            dt = Me.ExecuteDatatable(filter)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Each goods row runs its own description query through GetEntityObject2.
                For Each row As DataRow In dt.Rows
                    lista.Add(Me.GetEntityObject2(row))
                Next
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps one goods row plus its specific descriptions; a null row gives Nothing. Null text
    ''' columns become "" and null numeric columns become 0.
    ''' </summary>
    Private Function GetEntityObject2(ByVal row As DataRow) As CLS_Mercancia
        Dim entity As CLS_Mercancia = Nothing

        If row IsNot Nothing Then
            entity = New CLS_Mercancia
            ' As with the header, NUM_DOC is read unchecked because the goods query also requires
            ' num_doc > 0. It is the key for this goods row's descriptions.
            entity.Id = row("NUM_DOC")
            entity.NoIdentificacion = IIf(Not IsDBNull(row("NoIdentificacion")), row("NoIdentificacion"), "")
            entity.FraccionArancelaria = IIf(Not IsDBNull(row("FraccionArancelaria")), row("FraccionArancelaria"), "")
            entity.CantidadAduana = IIf(Not IsDBNull(row("CantidadAduana")), row("CantidadAduana"), 0)
            entity.UnidadAduana = IIf(Not IsDBNull(row("UnidadAduana")), row("UnidadAduana"), "")
            entity.ValorUnitarioAduana = IIf(Not IsDBNull(row("ValorUnitarioAduana")), row("ValorUnitarioAduana"), 0)
            entity.ValorDolares = IIf(Not IsDBNull(row("ValorDolares")), row("ValorDolares"), 0)

            'Obtenemos las descripcion especifica
            entity.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
            ' row("NUM_DOC") is passed as an Object to an Integer parameter and converted
            ' implicitly. For example, a goods row with NUM_DOC 40 loads the descriptions with
            ' OperacionId=40.
            entity.DescripcionesEspecificas = Me.GetComplementoByOperationId3(0, row("NUM_DOC"))

        End If

        Return entity
    End Function

    ''' <summary>
    ''' Loads the specific descriptions of one goods row; OperationId must be that goods row's
    ''' NUM_DOC. An unresolved table gives an empty list.
    ''' </summary>
    Public Function GetComplementoByOperationId3(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_DescripcionEspecifica)
        Try
            Dim filter As String
            Dim dt As New DataTable
            Dim headerTable As String
            Dim lsEspecifica As New List(Of CLS_DescripcionEspecifica)

            'Construimos Sentencia
            headerTable = (New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(CLS_ComercioExteriorDAO.BookName3)

            If String.IsNullOrEmpty(headerTable) Then
                Return lsEspecifica
            End If

            ' Rows are matched on OperacionId alone. Unlike the other two queries, there is no
            ' num_doc condition, so every matching description is returned.
            filter = String.Format("select * from {0} where (OperacionId={1});", _
                                   headerTable, OperationId, OperationBookId)
            dt = Me.ExecuteDatatable(filter)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    lsEspecifica.Add(Me.GetEntityObject3(row))
                Next
            End If

            Return lsEspecifica
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps one description row into four text fields. It reads no id and runs no further query, so
    ''' it ends the chain of lookups.
    ''' </summary>
    Private Function GetEntityObject3(ByVal row As DataRow) As CLS_DescripcionEspecifica
        Dim entity As CLS_DescripcionEspecifica = Nothing

        If row IsNot Nothing Then
            entity = New CLS_DescripcionEspecifica
            ' The raw column values are assigned with implicit conversion; a null column becomes
            ' "".
            entity.Marca = IIf(Not IsDBNull(row("Marca")), row("Marca"), "")
            entity.Modelo = IIf(Not IsDBNull(row("Modelo")), row("Modelo"), "")
            entity.SubModelo = IIf(Not IsDBNull(row("SubModelo")), row("SubModelo"), "")
            entity.NumeroSerie = IIf(Not IsDBNull(row("NumeroSerie")), row("NumeroSerie"), "")
        End If

        Return entity
    End Function

#End Region

End Class
End Namespace
