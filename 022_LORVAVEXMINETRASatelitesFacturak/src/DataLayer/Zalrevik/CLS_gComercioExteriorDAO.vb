' Reads and writes a three-level foreign-trade complement: header rows in the book named by
' m_BookName, merchandise rows in m_BookName2, and specific-description rows in m_BookName3.
' Before any query or insert, the book name is resolved to a physical table name through
' CLS_MAESTRA, and an empty name stops the operation. Reads cascade downward. GetEntityObject
' loads a header's merchandise by the header's NUM_DOC, and GetEntityObject2 loads each
' merchandise row's descriptions by that row's NUM_DOC, so a child's OperacionId column holds its
' parent's NUM_DOC. Inserts write one row of one level per call and never cascade, so callers set
' each child's OperacionId themselves.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports CLS_Mercancia = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Mercancia
Imports CLS_DescripcionEspecifica = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DescripcionEspecifica

Namespace DataLayer.Zalrevik
''' <summary>
''' Holds a connection string and ten field-name sets, and builds string-formatted SQL for reads.
''' Inserts are handed to Functions.InsertinBook as lists of column name, value and type.
''' </summary>
Public Class CLS_gComercioExteriorDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' These are logical book keys, not table names. Reads pass them to
    ''' CLS_MAESTRA.GetHeaderTableName to get the table to query, and inserts pass them straight to
    ''' Functions.InsertinBook.
    ''' </summary>
    Public Const m_BookName As String = "gComercioExterior"
    Public Const m_BookName2 As String = "gComercioExteriorMercancia"
    Public Const m_BookName3 As String = "gMercanciaDescripcionEspecifica"

    ''' <summary>
    ''' The fields are typed Object and are public. The FieldName properties DirectCast them back to
    ''' their FieldNames types, so storing an object of any other type in one of them makes the
    ''' matching property throw InvalidCastException.
    ''' </summary>
    Public m_FieldName As Object
    Public m_FieldName2 As Object
    Public m_FieldName3 As Object
    Public m_FieldName4 As Object
    Public m_FieldName5 As Object
    Public m_FieldName6 As Object
    Public m_FieldName7 As Object
    Public m_FieldName8 As Object
    Public m_FieldName9 As Object
    Public m_FieldName10 As Object

    ''' <summary>
    ''' This and the nine properties below return the instances created in the constructor, typed as
    ''' the entity's FieldNames. They are Overridable, so a subclass can supply a different set.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName As Entity.CLS_ComercioExteriorInfo.FieldNames
        Get
            Return DirectCast(m_FieldName, Entity.CLS_ComercioExteriorInfo.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName2 As Entity.CLS_Mercancia.FieldNames
        Get
            Return DirectCast(m_FieldName2, Entity.CLS_Mercancia.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName3 As Entity.CLS_DescripcionEspecifica.FieldNames
        Get
            Return DirectCast(m_FieldName3, Entity.CLS_DescripcionEspecifica.FieldNames)
        End Get
    End Property


    Public Overridable ReadOnly Property FieldName4 As Entity.CLS_Emisor.FieldNames
        Get
            Return DirectCast(m_FieldName4, Entity.CLS_Emisor.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName5 As Entity.CLS_Propietario.FieldNames
        Get
            Return DirectCast(m_FieldName5, Entity.CLS_Propietario.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName6 As Entity.CLS_Receptor.FieldNames
        Get
            Return DirectCast(m_FieldName6, Entity.CLS_Receptor.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName7 As Entity.CLS_Destinatario.FieldNames
        Get
            Return DirectCast(m_FieldName7, Entity.CLS_Destinatario.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName8 As Entity.CLS_DomicilioEmisor.FieldNames
        Get
            Return DirectCast(m_FieldName8, Entity.CLS_DomicilioEmisor.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName9 As Entity.CLS_DomicilioReceptor.FieldNames
        Get
            Return DirectCast(m_FieldName9, Entity.CLS_DomicilioReceptor.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName10 As Entity.CLS_DomicilioDestinatario.FieldNames
        Get
            Return DirectCast(m_FieldName10, Entity.CLS_DomicilioDestinatario.FieldNames)
        End Get
    End Property


    ''' <summary>
    ''' This value is copied into each CLS_MAESTRA used by the read methods and passed to
    ''' Functions.InsertinBook. The GetHeaderTableName functions also test it for emptiness before
    ''' looking anything up.
    ''' </summary>
    Private m_ConnectionString As String
    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Creates one FieldNames instance per entity kind, so every FieldName property returns a
    ''' non-null value after construction.
    ''' </summary>
    Public Sub New()
        m_FieldName = New Entity.CLS_ComercioExteriorInfo.FieldNames
        m_FieldName2 = New Entity.CLS_Mercancia.FieldNames
        m_FieldName3 = New Entity.CLS_DescripcionEspecifica.FieldNames
        m_FieldName4 = New Entity.CLS_Emisor.FieldNames
        m_FieldName5 = New Entity.CLS_Propietario.FieldNames
        m_FieldName6 = New Entity.CLS_Receptor.FieldNames
        m_FieldName7 = New Entity.CLS_Destinatario.FieldNames
        m_FieldName8 = New Entity.CLS_DomicilioEmisor.FieldNames
        m_FieldName9 = New Entity.CLS_DomicilioReceptor.FieldNames
        m_FieldName10 = New Entity.CLS_DomicilioDestinatario.FieldNames


        ' When the configured string is null or whitespace, ConnectionString stays Nothing until a
        ' caller sets it. Until then the GetHeaderTableName functions return an empty string, and
        ' the Insert methods write nothing and return 0.
        If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
            ConnectionString = CONFIG.SystemConnectionString
        End If
    End Sub

    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get

    End Property

    ''' <summary>
    ''' Each read calls GetHeaderTableName again; nothing is cached. The same holds for
    ''' m_HeaderTableName2 and m_HeaderTableName3.
    ''' </summary>
    Private ReadOnly Property m_HeaderTableName As String
        Get
            Return GetHeaderTableName()
        End Get
    End Property

    Public Overridable ReadOnly Property BookName2 As String
        Get
            Return m_BookName2
        End Get

    End Property

    Private ReadOnly Property m_HeaderTableName2 As String
        Get
            Return GetHeaderTableName2()
        End Get
    End Property

    Public Overridable ReadOnly Property BookName3 As String
        Get
            Return m_BookName3
        End Get

    End Property

    Private ReadOnly Property m_HeaderTableName3 As String
        Get
            Return GetHeaderTableName3()
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string unless CONFIG exists and ConnectionString is non-empty. The Insert
    ''' methods rely on that empty result to skip writing.
    ''' </summary>
    Public Function GetHeaderTableName() As String
        Dim _m_HeaderTableName As String = String.Empty
        If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
            ' No ConnectionString is assigned to this CLS_MAESTRA instance. The read methods, by
            ' contrast, copy this object's ConnectionString into theirs.
            Dim Maestra As New CLS_MAESTRA
            _m_HeaderTableName = Maestra.GetHeaderTableName(m_BookName)
        Else

        End If
        Return _m_HeaderTableName

    End Function

    ''' <summary>
    ''' This is the same gate and lookup as GetHeaderTableName, applied to the merchandise book
    ''' m_BookName2. Only Insert_Mercancia calls it.
    ''' </summary>
    Public Function GetHeaderTableName2() As String
        Dim _m_HeaderTableName2 As String = String.Empty
        If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
            Dim Maestra As New CLS_MAESTRA
            _m_HeaderTableName2 = Maestra.GetHeaderTableName(m_BookName2)
        Else

        End If
        Return _m_HeaderTableName2

    End Function

    ''' <summary>
    ''' This is the same gate and lookup as GetHeaderTableName, applied to the description book
    ''' m_BookName3. Only Insert_DescripcionEspecifica calls it.
    ''' </summary>
    Public Function GetHeaderTableName3() As String
        Dim _m_HeaderTableName3 As String = String.Empty
        If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
            Dim Maestra As New CLS_MAESTRA
            _m_HeaderTableName3 = Maestra.GetHeaderTableName(m_BookName3)
        Else

        End If
        Return _m_HeaderTableName3

    End Function

    ''' <summary>
    ''' Returns at most one fully loaded header, with its merchandise and descriptions, for a
    ''' generic operation id. It returns Nothing when the table name cannot be resolved or no row
    ''' matches. Any exception from the lookup, query or mapping is thrown again to the caller.
    ''' </summary>
    Public Function GetComplementoByGenericId(GenericOperationId As Integer) As CLS_ComercioExteriorInfo

        Dim m_Table As New DataTable
        Dim m_OperationHeaderTable = String.Empty

        Try
            Dim Maestra As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }

            m_OperationHeaderTable = Maestra.GetHeaderTableName(m_BookName)
            ' An unresolved table name yields Nothing here. GetComplementoByOperationId, by
            ' contrast, yields an empty list in the same case.
            If String.IsNullOrEmpty(m_OperationHeaderTable) Then Return Nothing


            ' The integer is formatted straight into the text. For example, with table T and id 57
            ' the query is "select * from T where (num_doc > 0) and (OperacionGenericId=57);". The
            ' num_doc > 0 condition leaves out rows whose NUM_DOC is zero or negative.
            Dim sqlQuery As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", m_OperationHeaderTable, GenericOperationId)

            m_Table = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            Dim ComplementoInfo As CLS_ComercioExteriorInfo = Nothing
            ' When several headers share the generic id, only the first row returned is mapped,
            ' and the rest are ignored.
            If m_Table IsNot Nothing AndAlso m_Table.Rows.Count > 0 Then
                ComplementoInfo = GetEntityObject(m_Table.Rows(0))
            End If

            Return ComplementoInfo
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns every header with NUM_DOC above zero whose OperacionId and OperacionBookId both
    ''' match, each fully loaded with its children. The result is an empty list, never Nothing, when
    ''' the table name is unresolved or no row matches.
    ''' </summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_ComercioExteriorInfo)

        Dim m_Table As New DataTable
        Dim m_OperationHeaderTable = String.Empty

        Dim ListaComplemento As New List(Of CLS_ComercioExteriorInfo)

        Try
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

            m_OperationHeaderTable = Maestra.GetHeaderTableName(m_BookName)

            If Not String.IsNullOrEmpty(m_OperationHeaderTable) Then

                Dim sqlQuery = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1}) and (OperacionBookId={2});", m_OperationHeaderTable, OperationId, OperationBookId)

                m_Table = ExecuteDatatable(sqlQuery, Nothing, Nothing)

                If m_Table IsNot Nothing AndAlso m_Table.Rows.Count > 0 Then
                    ' Each row mapped here runs one extra merchandise query, plus one description
                    ' query per merchandise row. The number of round trips therefore grows with
                    ' the size of the result.
                    For Each row As DataRow In m_Table.Rows
                        ListaComplemento.Add(GetEntityObject(row))
                    Next
                End If
            End If

            Return ListaComplemento
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Maps one header row into a CLS_ComercioExteriorInfo, fills nested Emisor, Propietario,
    ''' Receptor and Destinatario objects, and loads the merchandise list from the database. It
    ''' returns Nothing only for a Nothing row.
    ''' </summary>
    Private Function GetEntityObject(row As DataRow) As CLS_ComercioExteriorInfo

        Dim retObj As CLS_ComercioExteriorInfo = Nothing

        If row Is Nothing Then
            Return Nothing
        End If

        retObj = New CLS_ComercioExteriorInfo

        ' CType fails on DBNull, so every header row must carry a NUM_DOC. This Id is also the key
        ' used below to find the header's merchandise.
        retObj.Id = CType(row("NUM_DOC"), Integer)
        ' IIf evaluates both branches before choosing one. That causes no error here, because
        ' ToString on DBNull.Value yields an empty string, and a null column becomes "".
        retObj.Version = IIf(IsDBNull(row("Version")) = False, row("Version").ToString, "")
        retObj.MotivoTraslado = IIf(IsDBNull(row("MotivoTraslado")) = False, row("MotivoTraslado").ToString, "")
        retObj.TipoOperacion = IIf(IsDBNull(row("TipoOperacion")) = False, row("TipoOperacion").ToString, "")
        retObj.ClaveDePedimento = IIf(IsDBNull(row("ClaveDePedimento")) = False, row("ClaveDePedimento").ToString, "")
        ' CertificadoOrigen and Subdivision stay unset (no value) when the column is DBNull.
        ' Insert_ComercioExterior mirrors this by writing them only when they have a value.
        If Not IsDBNull(row("CertificadoOrigen")) Then
            retObj.CertificadoOrigen = Convert.ToInt32(row("CertificadoOrigen"))
        End If
        retObj.NumCertificadoOrigen = IIf(IsDBNull(row("NumCertificadoOrigen")) = False, row("NumCertificadoOrigen").ToString, "")
        retObj.NumeroExportadorConfiable = IIf(IsDBNull(row("NumeroExportadorConfiable")) = False, row("NumeroExportadorConfiable").ToString, "")
        retObj.Incoterm = IIf(IsDBNull(row("Incoterm")) = False, row("Incoterm").ToString, "")
        If Not IsDBNull(row("Subdivision")) Then
            retObj.Subdivision = Convert.ToInt32(row("Subdivision"))
        End If
        retObj.Observaciones = IIf(IsDBNull(row("Observaciones")) = False, row("Observaciones").ToString, "")
        ' The raw column value is assigned without ToString, so it goes through implicit
        ' conversion to the property's type. A null column becomes 0.
        retObj.TipoCambioUSD = IIf(IsDBNull(row("TipoCambioUSD")) = False, row("TipoCambioUSD"), 0)
        retObj.TotalUSD = IIf(IsDBNull(row("TotalUSD")) = False, row("TotalUSD"), 0)

        ' Emisor, Receptor and Destinatario each get a fresh CLS_Domicilio. Code that reads back a
        ' header can therefore dereference the nested addresses without checking for Nothing.
        retObj.Emisor = New CLS_Emisor
        retObj.Emisor.Curp = IIf(IsDBNull(row("EmisorCurp")) = False, row("EmisorCurp").ToString, "")

        retObj.Emisor.Domicilio = New CLS_Domicilio

        retObj.Emisor.Domicilio.Calle = IIf(IsDBNull(row("EmisorCalle")) = False, row("EmisorCalle").ToString, "")
        retObj.Emisor.Domicilio.NumeroExterior = IIf(IsDBNull(row("EmisorNumeroExterior")) = False, row("EmisorNumeroExterior").ToString, "")
        retObj.Emisor.Domicilio.NumeroInterior = IIf(IsDBNull(row("EmisorNumeroInterior")) = False, row("EmisorNumeroInterior").ToString, "")
        retObj.Emisor.Domicilio.Colonia = IIf(IsDBNull(row("EmisorColonia")) = False, row("EmisorColonia").ToString, "")
        retObj.Emisor.Domicilio.Localidad = IIf(IsDBNull(row("EmisorLocalidad")) = False, row("EmisorLocalidad").ToString, "")
        retObj.Emisor.Domicilio.Referencia = IIf(IsDBNull(row("EmisorReferencia")) = False, row("EmisorReferencia").ToString, "")
        retObj.Emisor.Domicilio.Municipio = IIf(IsDBNull(row("EmisorMunicipio")) = False, row("EmisorMunicipio").ToString, "")
        retObj.Emisor.Domicilio.Estado = IIf(IsDBNull(row("EmisorEstado")) = False, row("EmisorEstado").ToString, "")
        retObj.Emisor.Domicilio.Pais = IIf(IsDBNull(row("EmisorPais")) = False, row("EmisorPais").ToString, "")
        retObj.Emisor.Domicilio.CodigoPostal = IIf(IsDBNull(row("EmisorCodigoPostal")) = False, row("EmisorCodigoPostal").ToString, "")

        retObj.Propietario = New CLS_Propietario
        ' Unlike the other text columns, the two Propietario values are assigned as raw objects,
        ' not through ToString, and they default to "" when null.
        retObj.Propietario.NumRegIdTrib = IIf(IsDBNull(row("PropietarioNumRegIdTrib")) = False, row("PropietarioNumRegIdTrib"), "")
        retObj.Propietario.ResidenciaFiscal = IIf(IsDBNull(row("PropietarioResidenciaFiscal")) = False, row("PropietarioResidenciaFiscal"), "")

        retObj.Receptor = New CLS_Receptor
        retObj.Receptor.Curp = IIf(IsDBNull(row("ReceptorCurp")) = False, row("ReceptorCurp").ToString, "")
        retObj.Receptor.NumRegIdTrib = IIf(IsDBNull(row("ReceptorNumRegIdTrib")) = False, row("ReceptorNumRegIdTrib").ToString, "")

        retObj.Receptor.Domicilio = New CLS_Domicilio

        retObj.Receptor.Domicilio.Calle = IIf(IsDBNull(row("ReceptorCalle")) = False, row("ReceptorCalle").ToString, "")
        retObj.Receptor.Domicilio.NumeroExterior = IIf(IsDBNull(row("ReceptorNumeroExterior")) = False, row("ReceptorNumeroExterior").ToString, "")
        retObj.Receptor.Domicilio.NumeroInterior = IIf(IsDBNull(row("ReceptorNumeroInterior")) = False, row("ReceptorNumeroInterior").ToString, "")
        retObj.Receptor.Domicilio.Colonia = IIf(IsDBNull(row("ReceptorColonia")) = False, row("ReceptorColonia").ToString, "")
        retObj.Receptor.Domicilio.Localidad = IIf(IsDBNull(row("ReceptorLocalidad")) = False, row("ReceptorLocalidad").ToString, "")
        retObj.Receptor.Domicilio.Referencia = IIf(IsDBNull(row("ReceptorReferencia")) = False, row("ReceptorReferencia").ToString, "")
        retObj.Receptor.Domicilio.Municipio = IIf(IsDBNull(row("ReceptorMunicipio")) = False, row("ReceptorMunicipio").ToString, "")
        retObj.Receptor.Domicilio.Estado = IIf(IsDBNull(row("ReceptorEstado")) = False, row("ReceptorEstado").ToString, "")
        retObj.Receptor.Domicilio.Pais = IIf(IsDBNull(row("ReceptorPais")) = False, row("ReceptorPais").ToString, "")
        retObj.Receptor.Domicilio.CodigoPostal = IIf(IsDBNull(row("ReceptorCodigoPostal")) = False, row("ReceptorCodigoPostal").ToString, "")


        retObj.Destinatario = New CLS_Destinatario
        retObj.Destinatario.NumRegIdTrib = IIf(IsDBNull(row("DestinatarioNumRegIdTrib")) = False, row("DestinatarioNumRegIdTrib").ToString, "")
        retObj.Destinatario.Rfc = IIf(IsDBNull(row("DestinatarioRfc")) = False, row("DestinatarioRfc").ToString, "")
        retObj.Destinatario.Curp = IIf(IsDBNull(row("DestinatarioCurp")) = False, row("DestinatarioCurp").ToString, "")
        retObj.Destinatario.Nombre = IIf(IsDBNull(row("DestinatarioNombre")) = False, row("DestinatarioNombre").ToString, "")

        retObj.Destinatario.Domicilio = New CLS_Domicilio
        retObj.Destinatario.Domicilio.Calle = IIf(IsDBNull(row("DestinatarioCalle")) = False, row("DestinatarioCalle").ToString, "")
        retObj.Destinatario.Domicilio.NumeroExterior = IIf(IsDBNull(row("DestinatarioNumeroExterior")) = False, row("DestinatarioNumeroExterior").ToString, "")
        retObj.Destinatario.Domicilio.NumeroInterior = IIf(IsDBNull(row("DestinatarioNumeroInterior")) = False, row("DestinatarioNumeroInterior").ToString, "")
        retObj.Destinatario.Domicilio.Colonia = IIf(IsDBNull(row("DestinatarioColonia")) = False, row("DestinatarioColonia").ToString, "")
        retObj.Destinatario.Domicilio.Localidad = IIf(IsDBNull(row("DestinatarioLocalidad")) = False, row("DestinatarioLocalidad").ToString, "")
        retObj.Destinatario.Domicilio.Referencia = IIf(IsDBNull(row("DestinatarioReferencia")) = False, row("DestinatarioReferencia").ToString, "")
        retObj.Destinatario.Domicilio.Municipio = IIf(IsDBNull(row("DestinatarioMunicipio")) = False, row("DestinatarioMunicipio").ToString, "")
        retObj.Destinatario.Domicilio.Estado = IIf(IsDBNull(row("DestinatarioEstado")) = False, row("DestinatarioEstado").ToString, "")
        retObj.Destinatario.Domicilio.Pais = IIf(IsDBNull(row("DestinatarioPais")) = False, row("DestinatarioPais").ToString, "")
        retObj.Destinatario.Domicilio.CodigoPostal = IIf(IsDBNull(row("DestinatarioCodigoPostal")) = False, row("DestinatarioCodigoPostal").ToString, "")

        retObj.Mercancias = New List(Of CLS_Mercancia)
        ' The argument "0" switches off the NoIdentificacion filter in
        ' GetComplementoByOperationId2, so every merchandise row whose OperacionId equals this
        ' header's NUM_DOC is loaded. That call returns a list or throws, so Mercancias is never
        ' left Nothing after this line.
        retObj.Mercancias = GetComplementoByOperationId2(CStr(0), retObj.Id)


        ' These three ids are read after the merchandise query. A null column becomes 0 through
        ' implicit conversion.
        retObj.OperacionId = IIf(IsDBNull(row("OperacionId")) = False, row("OperacionId"), 0)
        retObj.OperacionBookId = IIf(IsDBNull(row("OperacionBookId")) = False, row("OperacionBookId"), 0)
        retObj.OperacionGenericId = IIf(IsDBNull(row("OperacionGenericId")) = False, row("OperacionGenericId"), 0)

        Return retObj
    End Function

    ''' <summary>
    ''' Writes one header row from the entity and returns whatever Functions.InsertinBook returns.
    ''' Mercancias is not written here. A Nothing argument, an unresolved table name, or any
    ''' exception all end in the default return value 0, because the Catch is empty.
    ''' </summary>
    Public Function Insert_ComercioExterior(ComercioExterior As Entity.CLS_ComercioExteriorInfo) As Integer
        Try
            If (ComercioExterior IsNot Nothing) Then
                ' Propietario, Emisor, Receptor, Destinatario and their Domicilio objects are
                ' dereferenced without checks. If any of them is Nothing, a NullReferenceException
                ' is raised, caught below, and the function returns 0.
                With ComercioExterior
                    Dim LFV As New List(Of CLS_FieldValues)
                    LFV.Add(New CLS_FieldValues("Version", .Version, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("TipoOperacion", .TipoOperacion, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ClaveDePedimento", .ClaveDePedimento, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("NumCertificadoOrigen", .NumCertificadoOrigen, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("NumeroExportadorConfiable", .NumeroExportadorConfiable, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("Incoterm", .Incoterm, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("MotivoTraslado", .MotivoTraslado, FieldType.STRING))
                    ' A nullable that has no value adds no column at all, rather than a null or
                    ' zero value.
                    If .CertificadoOrigen.HasValue Then LFV.Add(New CLS_FieldValues("CertificadoOrigen", CStr(.CertificadoOrigen.Value), FieldType.INTEGER))
                    If .Subdivision.HasValue Then LFV.Add(New CLS_FieldValues("Subdivision", CStr(.Subdivision.Value), FieldType.INTEGER))
                    ' Numeric values are sent as text from CStr and tagged FieldType.INTEGER. How
                    ' that text becomes a column value is decided inside Functions.InsertinBook.
                    LFV.Add(New CLS_FieldValues("TipoCambioUSD", CStr(.TipoCambioUSD), FieldType.INTEGER))
                    LFV.Add(New CLS_FieldValues("TotalUSD", CStr(.TotalUSD), FieldType.INTEGER))
                    LFV.Add(New CLS_FieldValues("Observaciones", .Observaciones, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("PropietarioNumRegIdTrib", .Propietario.NumRegIdTrib, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("PropietarioResidenciaFiscal", .Propietario.ResidenciaFiscal, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorCurp", .Emisor.Curp, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorCalle", .Emisor.Domicilio.Calle, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorNumeroExterior", .Emisor.Domicilio.NumeroExterior, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorNumeroInterior", .Emisor.Domicilio.NumeroInterior, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorColonia", .Emisor.Domicilio.Colonia, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorLocalidad", .Emisor.Domicilio.Localidad, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorReferencia", .Emisor.Domicilio.Referencia, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorMunicipio", .Emisor.Domicilio.Municipio, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorEstado", .Emisor.Domicilio.Estado, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorPais", .Emisor.Domicilio.Pais, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("EmisorCodigoPostal", .Emisor.Domicilio.CodigoPostal, FieldType.STRING))

                    LFV.Add(New CLS_FieldValues("ReceptorCurp", .Receptor.Curp, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorNumRegIdTrib", .Receptor.NumRegIdTrib, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorCalle", .Receptor.Domicilio.Calle, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorNumeroExterior", .Receptor.Domicilio.NumeroExterior, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorNumeroInterior", .Receptor.Domicilio.NumeroInterior, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorColonia", .Receptor.Domicilio.Colonia, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorLocalidad", .Receptor.Domicilio.Localidad, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorReferencia", .Receptor.Domicilio.Referencia, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorMunicipio", .Receptor.Domicilio.Municipio, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorEstado", .Receptor.Domicilio.Estado, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorPais", .Receptor.Domicilio.Pais, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("ReceptorCodigoPostal", .Receptor.Domicilio.CodigoPostal, FieldType.STRING))

                    LFV.Add(New CLS_FieldValues("DestinatarioCurp", .Destinatario.Curp, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioNumRegIdTrib", .Destinatario.NumRegIdTrib, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioRfc", .Destinatario.Rfc, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioNombre", .Destinatario.Nombre, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioCalle", .Destinatario.Domicilio.Calle, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioNumeroExterior", .Destinatario.Domicilio.NumeroExterior, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioNumeroInterior", .Destinatario.Domicilio.NumeroInterior, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioColonia", .Destinatario.Domicilio.Colonia, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioLocalidad", .Destinatario.Domicilio.Localidad, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioReferencia", .Destinatario.Domicilio.Referencia, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioMunicipio", .Destinatario.Domicilio.Municipio, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioEstado", .Destinatario.Domicilio.Estado, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioPais", .Destinatario.Domicilio.Pais, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("DestinatarioCodigoPostal", .Destinatario.Domicilio.CodigoPostal, FieldType.STRING))

                    ' OperacionId, OperacionBookId and OperacionGenericId are the columns that
                    ' GetComplementoByOperationId and GetComplementoByGenericId later filter on.
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.INTEGER))
                    LFV.Add(New CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), FieldType.INTEGER))
                    LFV.Add(New CLS_FieldValues("OperacionGenericId", CStr(.OperacionGenericId), FieldType.INTEGER))

                    ' The resolved name serves only as a gate. The insert itself is addressed by
                    ' m_BookName, not by TableName.
                    Dim TableName = GetHeaderTableName()

                    If Not String.IsNullOrWhiteSpace(TableName) Then

                        Return Functions.InsertinBook(m_BookName, LFV, Nothing, ConnectionString)

                    End If


                End With



            End If
        Catch ex As Exception


        End Try
    End Function

    ''' <summary>
    ''' Writes one merchandise row and returns Functions.InsertinBook's result. It returns 0 for
    ''' Nothing input, an unresolved table or any exception. On the read side a merchandise row
    ''' belongs to the header whose NUM_DOC equals this OperacionId.
    ''' </summary>
    Public Function Insert_Mercancia(Mercancia As Entity.CLS_Mercancia) As Integer
        Try
            If (Mercancia IsNot Nothing) Then
                With Mercancia
                    Dim LFV As New List(Of CLS_FieldValues)
                    LFV.Add(New CLS_FieldValues("NoIdentificacion", .NoIdentificacion, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("FraccionArancelaria", .FraccionArancelaria, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("UnidadAduana", .UnidadAduana, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("CantidadAduana", CStr(.CantidadAduana), FieldType.INTEGER))
                    LFV.Add(New CLS_FieldValues("ValorUnitarioAduana", CStr(.ValorUnitarioAduana), FieldType.INTEGER))
                    LFV.Add(New CLS_FieldValues("ValorDolares", CStr(.ValorDolares), FieldType.INTEGER))
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.INTEGER))

                    ' The gate depends on ConnectionString being non-empty, as in
                    ' Insert_ComercioExterior. DescripcionesEspecificas are not written here.
                    Dim TableName = GetHeaderTableName2()

                    If Not String.IsNullOrWhiteSpace(TableName) Then

                        Return Functions.InsertinBook(m_BookName2, LFV, Nothing, ConnectionString)

                    End If

                End With
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Writes one description row, with 0 as the result for Nothing input, an unresolved table or
    ''' any exception. On the read side a description belongs to the merchandise row whose NUM_DOC
    ''' equals this OperacionId.
    ''' </summary>
    Public Function Insert_DescripcionEspecifica(DescripcionEspecifica As Entity.CLS_DescripcionEspecifica) As Integer
        Try
            If (DescripcionEspecifica IsNot Nothing) Then
                With DescripcionEspecifica
                    Dim LFV As New List(Of CLS_FieldValues)
                    LFV.Add(New CLS_FieldValues("Marca", .Marca, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("Modelo", .Modelo, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("SubModelo", .SubModelo, FieldType.STRING))
                    LFV.Add(New CLS_FieldValues("NumeroSerie", .NumeroSerie, FieldType.STRING))

                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.INTEGER))


                    Dim TableName = GetHeaderTableName3()

                    If Not String.IsNullOrWhiteSpace(TableName) Then

                        Return Functions.InsertinBook(m_BookName3, LFV, Nothing, ConnectionString)

                    End If

                End With
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the merchandise rows for one header, each with its descriptions loaded. A NoIdent of
    ''' "0" means no NoIdentificacion filter. Unlike the header queries, no num_doc &gt; 0 condition
    ''' is applied. The result is an empty list when nothing resolves or matches.
    ''' </summary>
    Public Function GetComplementoByOperationId2(NoIdent As String, OperationId As Integer) As List(Of CLS_Mercancia)

        Dim m_Table As New DataTable
        Dim m_OperationHeaderTable = String.Empty

        Dim ListaComplemento As New List(Of CLS_Mercancia)

        Try
            Dim Maestra As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }

            m_OperationHeaderTable = Maestra.GetHeaderTableName(m_BookName2)

            If Not String.IsNullOrEmpty(m_OperationHeaderTable) Then
                Dim sqlQuery As String
                If NoIdent <> "0" Then
                    ' Single quotes in NoIdent are doubled before being embedded. For example,
                    ' NoIdent "AB'1" with OperationId 9 produces "... where (OperacionId=9 AND
                    ' NoIdentificacion='AB''1');".
                    sqlQuery = String.Format("select * from {0} where (OperacionId={1} AND NoIdentificacion='{2}');", m_OperationHeaderTable, OperationId, Replace(NoIdent, "'", "''"))
                Else
                    sqlQuery = String.Format("select * from {0} where (OperacionId={1});", m_OperationHeaderTable, OperationId)
                End If

                m_Table = ExecuteDatatable(sqlQuery, Nothing, Nothing)

                If m_Table IsNot Nothing AndAlso m_Table.Rows.Count > 0 Then
                    For Each row As DataRow In m_Table.Rows
                        ListaComplemento.Add(GetEntityObject2(row))
                    Next
                End If
            End If

            Return ListaComplemento
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Maps one merchandise row and runs a description query keyed on its NUM_DOC. The row's
    ''' OperacionId column is not copied into the entity.
    ''' </summary>
    Private Function GetEntityObject2(row As DataRow) As CLS_Mercancia

        Dim retObj As CLS_Mercancia = Nothing

        If row Is Nothing Then
            Return Nothing
        End If

        retObj = New CLS_Mercancia

        ' NUM_DOC must be non-null, because CType throws on DBNull. The value is reused below as
        ' the parent key for the descriptions.
        retObj.Id = CType(row("NUM_DOC"), Integer)
        retObj.NoIdentificacion = IIf(IsDBNull(row("NoIdentificacion")) = False, row("NoIdentificacion"), "")
        retObj.FraccionArancelaria = IIf(IsDBNull(row("FraccionArancelaria")) = False, row("FraccionArancelaria"), "")
        ' Numeric columns default to 0 and text columns to "". Values are assigned without
        ' ToString, so the property types decide the implicit conversion.
        retObj.CantidadAduana = IIf(IsDBNull(row("CantidadAduana")) = False, row("CantidadAduana"), 0)
        retObj.UnidadAduana = IIf(IsDBNull(row("UnidadAduana")) = False, row("UnidadAduana"), "")
        retObj.ValorUnitarioAduana = IIf(IsDBNull(row("ValorUnitarioAduana")) = False, row("ValorUnitarioAduana"), 0)
        retObj.ValorDolares = IIf(IsDBNull(row("ValorDolares")) = False, row("ValorDolares"), 0)

        retObj.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
        ' Passing 0 as OperationBookId has no effect, because GetComplementoByOperationId3 filters
        ' on OperacionId alone.
        retObj.DescripcionesEspecificas = GetComplementoByOperationId3(0, CType(row("NUM_DOC"), Integer))

        Return retObj
    End Function

    ''' <summary>
    ''' Returns the descriptions whose OperacionId equals the given merchandise NUM_DOC. The result
    ''' is an empty list when the table is unresolved or no row matches, and exceptions are thrown
    ''' again to the caller.
    ''' </summary>
    Public Function GetComplementoByOperationId3(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_DescripcionEspecifica)

        Dim m_Table As New DataTable
        Dim m_OperationHeaderTable = String.Empty

        Dim ListaComplemento As New List(Of CLS_DescripcionEspecifica)

        Try
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

            m_OperationHeaderTable = Maestra.GetHeaderTableName(m_BookName3)

            If Not String.IsNullOrEmpty(m_OperationHeaderTable) Then

                ' OperationBookId is passed as a third format argument, but the format string has
                ' no {2} placeholder, so the query filters on OperacionId only.
                Dim sqlQuery = String.Format("select * from {0} where (OperacionId={1});", m_OperationHeaderTable, OperationId, OperationBookId)

                m_Table = ExecuteDatatable(sqlQuery, Nothing, Nothing)

                If m_Table IsNot Nothing AndAlso m_Table.Rows.Count > 0 Then
                    For Each row As DataRow In m_Table.Rows
                        ListaComplemento.Add(GetEntityObject3(row))
                    Next
                End If
            End If

            Return ListaComplemento
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Maps only Marca, Modelo, SubModelo and NumeroSerie, each defaulting to "" when null. No Id
    ''' or OperacionId is read, so a loaded description cannot be traced back to its row or parent
    ''' from the entity alone.
    ''' </summary>
    Private Function GetEntityObject3(row As DataRow) As CLS_DescripcionEspecifica

        Dim retObj As CLS_DescripcionEspecifica = Nothing

        If row Is Nothing Then
            Return Nothing
        End If

        retObj = New CLS_DescripcionEspecifica

        retObj.Marca = IIf(IsDBNull(row("Marca")) = False, row("Marca"), "")
        retObj.Modelo = IIf(IsDBNull(row("Modelo")) = False, row("Modelo"), "")
        retObj.SubModelo = IIf(IsDBNull(row("SubModelo")) = False, row("SubModelo"), "")
        retObj.NumeroSerie = IIf(IsDBNull(row("NumeroSerie")) = False, row("NumeroSerie"), "")

        Return retObj
    End Function

End Class
End Namespace
