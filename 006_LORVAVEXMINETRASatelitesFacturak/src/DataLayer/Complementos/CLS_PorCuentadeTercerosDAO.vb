' Loads complement records stored across four tables and assembles them into a nested object tree:
' top-level records tied to an operation, each carrying its retained and transferred taxes plus a
' list of parts, and each part carrying its customs entries. Each table's physical name is looked
' up at query time from a fixed book name, and a query is skipped when that lookup returns an
' empty name. A public read goes to GetEntityObject, which calls GetComplementoByOperationId2
' (rows mapped by GetEntityObject2/3) and GetComplementoByOperationId3 (rows mapped by
' GetEntityObject4, which calls GetComplementoByOperationId4 and GetEntityObject5). Every query
' goes through the ConnectionString and ExecuteDatatable inherited from the base class and
' excludes rows with NUM_DOC not above zero. Loading N records with P parts in total costs 1 + 3N
' + P queries, so 2 records with 3 parts each take 1 + 6 + 6 = 13.
Imports System.Data.OleDb
Imports MinetraCore
Imports MinetraData
Imports MinetraDataInterfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
''' <summary>
''' Every public read builds a CLS_MAESTRA with this instance's ConnectionString, so that property
''' must be set before any query method is called.
''' </summary>
Public Class CLS_PorCuentadeTercerosDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Logical key for the top-level records; the real table name is not hard-coded but resolved
    ''' through GetHeaderTableName on the book manager.
    ''' </summary>
    Const m_BookName As String = "PorCuentaTerceros"
    ''' <summary>
    ''' Resolves the name again on every read and yields an empty string when the global config or
    ''' the connection string is missing.
    ''' </summary>
    Private ReadOnly Property m_HeaderTableName As String
        Get
            Return GetHeaderTableName()
        End Get
    End Property

    ''' <summary>
    ''' Logical key for the tax table, whose rows are split into retentions and transfers by the
    ''' RetencionTraslado column.
    ''' </summary>
    Const m_BookName2 As String = "ImpuestosTerceros"
    Private ReadOnly Property m_HeaderTableName2 As String
        Get
            Return GetHeaderTableName2()
        End Get
    End Property

    ''' <summary>
    ''' Logical key for the parts table, whose rows link to a top-level record through
    ''' IDPagoTercero.
    ''' </summary>
    Const m_BookName3 As String = "ParteTerceros"
    Private ReadOnly Property m_HeaderTableName3 As String
        Get
            Return GetHeaderTableName3()
        End Get
    End Property

    ''' <summary>
    ''' Logical key for the customs table, whose rows link to a part through IdParte.
    ''' </summary>
    Const m_BookName4 As String = "AduanaParteTerceros"
    Private ReadOnly Property m_HeaderTableName4 As String
        Get
            Return GetHeaderTableName4()
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string instead of calling the lookup when the global config is Nothing or
    ''' ConnectionString is empty, so callers must treat empty as "not resolvable".
    ''' </summary>
    Private Function GetHeaderTableName() As String
        Dim _tableName As String = String.Empty

        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
            _tableName = (New CLS_MAESTRA).GetHeaderTableName(m_BookName)
        End If
        Return _tableName
    End Function

    ''' <summary>
    ''' Same guard as GetHeaderTableName, applied to the tax book name.
    ''' </summary>
    Private Function GetHeaderTableName2() As String
        Dim _tableName As String = String.Empty

        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
            _tableName = (New CLS_MAESTRA).GetHeaderTableName(m_BookName2)
        End If
        Return _tableName
    End Function

    ''' <summary>
    ''' Same guard as GetHeaderTableName, applied to the parts book name.
    ''' </summary>
    Private Function GetHeaderTableName3() As String
        Dim _tableName As String = String.Empty

        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
            _tableName = (New CLS_MAESTRA).GetHeaderTableName(m_BookName3)
        End If
        Return _tableName
    End Function

    ''' <summary>
    ''' Same guard as GetHeaderTableName, applied to the customs book name.
    ''' </summary>
    Private Function GetHeaderTableName4() As String
        Dim _tableName As String = String.Empty

        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
            _tableName = (New CLS_MAESTRA).GetHeaderTableName(m_BookName4)
        End If
        Return _tableName
    End Function

    ''' <summary>
    ''' Shared accessors expose the four book keys without an instance, so other code can name the
    ''' same books this class queries.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property

    Public Shared ReadOnly Property BookName2 As String
        Get
            Return m_BookName2
        End Get
    End Property

    Public Shared ReadOnly Property BookName3 As String
        Get
            Return m_BookName3
        End Get
    End Property

    Public Shared ReadOnly Property BookName4 As String
        Get
            Return m_BookName4
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, not an empty list, both when the table name cannot be resolved and when no
    ''' rows match, so callers must null-check. Each returned item is fully loaded, including its
    ''' nested tax, part and customs queries.
    ''' </summary>
    Public Function GetComplementsByOperacionId(OperacionBookId As Integer, OperacionId As Integer) As List(Of CLS_PorCuentadeTercerosInfo)
        Try
            Dim _sql As String = String.Empty
            Dim _dt As New DataTable
            Dim _bookManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim _PorCuentaTerceroList As New List(Of CLS_PorCuentadeTercerosInfo)
            Dim _tableName As String = _bookManager.GetHeaderTableName(m_BookName)
            If String.IsNullOrEmpty(_tableName) Then
                Return Nothing
            End If

            ' Placeholder order differs from parameter order: {1} is OperacionId and {2} is
            ' OperacionBookId. For OperacionBookId=3 and OperacionId=15 the text is "select * from
            ' T where NUM_DOC>0 AND (OperacionId=15 AND OperacionBookId=3);". Both arguments are
            ' Integer, so only digits reach the SQL.
            _sql = String.Format("select * from {0} where NUM_DOC>0 AND (OperacionId={1} AND OperacionBookId={2});", _tableName, OperacionId, OperacionBookId)
            _dt = ExecuteDatatable(_sql, Nothing, Nothing)
            If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                For Each row As DataRow In _dt.Rows
                    ' Each row mapped here triggers three more queries through GetEntityObject,
                    ' plus one per part it contains.
                    _PorCuentaTerceroList.Add(GetEntityObject(row))
                Next
            Else
                Return Nothing
            End If
            Return _PorCuentaTerceroList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps only the first returned row when several match. The SQL has no ORDER BY, so which row
    ''' comes first is up to the database. Returns Nothing when the table is unresolved or no row
    ''' matches.
    ''' </summary>
    Public Function GetComplementByConceptId(OperacionBookId As Integer, OperacionId As Integer, ConceptoId As Integer) As CLS_PorCuentadeTercerosInfo
        Try
            Dim _sql As String = String.Empty
            Dim _dt As New DataTable
            Dim _bookManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim _tableName As String = _bookManager.GetHeaderTableName(m_BookName)

            If Not String.IsNullOrEmpty(_tableName) Then
                _sql = String.Format("select * from {0} where NUM_DOC>0 AND (OperacionId={1} AND OperacionBookId={2} AND ConceptoId={3});", _tableName, OperacionId, OperacionBookId, ConceptoId)
                _dt = ExecuteDatatable(_sql, Nothing, Nothing)
                If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    Return GetEntityObject(_dt.Rows.Item(0))
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Columns that hold DBNull leave the matching property at its default. A column absent from
    ''' the result set makes row.Item throw, and the error is re-raised with a "GetEntityObject: "
    ''' prefix. Nested failures stack their prefixes, for example "GetEntityObject:
    ''' GetComplementoByOperationId3: GetEntityObject4: ...".
    ''' </summary>
    Private Function GetEntityObject(row As DataRow) As CLS_PorCuentadeTercerosInfo
        Try
            Dim PorCuentadeTercerosInfo As CLS_PorCuentadeTercerosInfo = Nothing
            If row IsNot Nothing Then
                PorCuentadeTercerosInfo = New CLS_PorCuentadeTercerosInfo()

                If Not IsDBNull(row.Item("NUM_DOC")) Then
                    PorCuentadeTercerosInfo.Id = row.Item("NUM_DOC")
                End If
                If Not IsDBNull(row.Item("Version")) Then
                    PorCuentadeTercerosInfo.Version = row.Item("Version").ToString()
                End If
                If Not IsDBNull(row.Item("RFC")) Then
                    PorCuentadeTercerosInfo.RFC = row.Item("RFC").ToString()
                End If
                If Not IsDBNull(row.Item("Nombre")) Then
                    PorCuentadeTercerosInfo.Nombre = row.Item("Nombre").ToString()
                End If
                ' Calle decides whether address data exists at all. If Calle is DBNull or only
                ' spaces, for example "   ", InformacionTercero stays Nothing even when
                ' CodigoPostal, Estado and the other address columns hold values.
                If Not IsDBNull(row.Item("Calle")) Then
                    If Not String.IsNullOrEmpty(row.Item("Calle").ToString.Trim) Then
                        PorCuentadeTercerosInfo.InformacionTercero = New CLS_InformacionFiscalTercero()
                        If Not IsDBNull(row.Item("Calle")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.Calle = row.Item("Calle").ToString()
                        End If
                        If Not IsDBNull(row.Item("CodigoPostal")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.CodigoPostal = row.Item("CodigoPostal").ToString()
                        End If
                        If Not IsDBNull(row.Item("Colonia")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.Colonia = row.Item("Colonia").ToString()
                        End If
                        If Not IsDBNull(row.Item("Estado")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.Estado = row.Item("Estado").ToString()
                        End If
                        If Not IsDBNull(row.Item("Localidad")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.Localidad = row.Item("Localidad").ToString()
                        End If
                        If Not IsDBNull(row.Item("Municipio")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.Municipio = row.Item("Municipio").ToString()
                        End If
                        If Not IsDBNull(row.Item("NoExterior")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.NoExterior = row.Item("NoExterior").ToString()
                        End If
                        If Not IsDBNull(row.Item("NoInterior")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.NoInterior = row.Item("NoInterior").ToString()
                        End If
                        If Not IsDBNull(row.Item("Pais")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.Pais = row.Item("Pais").ToString()
                        End If
                        If Not IsDBNull(row.Item("Referencia")) Then
                            PorCuentadeTercerosInfo.InformacionTercero.Referencia = row.Item("Referencia").ToString()
                        End If
                    End If
                End If
                ' The blank test trims the value, but the stored NumeroPredial is kept untrimmed;
                ' CuentaPredial stays Nothing when the column is null or blank.
                If Not IsDBNull(row.Item("NumeroPredial")) Then
                    If Not String.IsNullOrEmpty(row.Item("NumeroPredial").ToString().Trim) Then
                        PorCuentadeTercerosInfo.CuentaPredial = New CLS_CuentaPredial With {
                            .NumeroPredial = row.Item("NumeroPredial").ToString
                        }
                    End If
                End If
                If Not IsDBNull(row.Item("OperacionId")) Then
                    ' Converting through ToString means the text must parse as a whole number. A
                    ' value whose text has a decimal part, such as "15.00", makes Convert.ToInt32
                    ' throw, and the error surfaces with the GetEntityObject prefix. The same
                    ' holds for OperacionBookId and ConceptoId.
                    PorCuentadeTercerosInfo.OperacionId = Convert.ToInt32(row.Item("OperacionId").ToString())
                End If
                If Not IsDBNull(row.Item("OperacionBookId")) Then
                    PorCuentadeTercerosInfo.OperacionBookId = Convert.ToInt32(row.Item("OperacionBookId").ToString())
                End If
                If Not IsDBNull(row.Item("ConceptoId")) Then
                    PorCuentadeTercerosInfo.ConceptoId = Convert.ToInt32(row.Item("ConceptoId").ToString())
                End If
                ' Numero controls the customs sub-object the same way Calle controls the address:
                ' with Numero null or blank, Aduana stays Nothing and Aduana/Fecha are never read.
                If Not IsDBNull(row.Item("Numero")) Then
                    If Not String.IsNullOrEmpty(row.Item("Numero").ToString().Trim) Then
                        PorCuentadeTercerosInfo.Aduana = New CLS_InformacionAduanera
                        If Not IsDBNull(row.Item("Numero")) Then
                            PorCuentadeTercerosInfo.Aduana.Numero = row.Item("Numero").ToString
                        End If
                        If Not IsDBNull(row.Item("Aduana")) Then
                            PorCuentadeTercerosInfo.Aduana.Aduana = row.Item("Aduana").ToString
                        End If
                        If Not IsDBNull(row.Item("Fecha")) Then
                            ' Fecha is parsed from its text form, so the date string must be
                            ' readable by Convert.ToDateTime under the current culture, or the
                            ' mapping fails.
                            PorCuentadeTercerosInfo.Aduana.Fecha = Convert.ToDateTime(row.Item("Fecha").ToString)
                        End If
                    End If
                End If

                ' The record's NUM_DOC-derived Id is the key the child tables match in
                ' IDPagoTercero. Unlike the top-level methods, these children always come back
                ' non-null: Impuestos is an object and Parte is a list, though either may be
                ' empty.
                PorCuentadeTercerosInfo.Impuestos = GetComplementoByOperationId2(PorCuentadeTercerosInfo.Id)
                PorCuentadeTercerosInfo.Parte = GetComplementoByOperationId3(PorCuentadeTercerosInfo.Id)
            End If
            Return PorCuentadeTercerosInfo
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Runs two queries on the same table, one per RetencionTraslado value. Retenciones or
    ''' Traslados is created only when its query returns rows, so either list can be Nothing inside
    ''' a non-null CLS_ImpuestosTerceros. If the table name is unresolved, an object with both lists
    ''' unset is returned.
    ''' </summary>
    Public Function GetComplementoByOperationId2(OperationId As Integer) As CLS_ImpuestosTerceros
        Dim _sql As String = String.Empty
        Dim _dt As New DataTable
        Dim _tableName As String
        Dim ImpuestosTerceros As New CLS_ImpuestosTerceros

        Try
            Dim _bookManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            _tableName = _bookManager.GetHeaderTableName(m_BookName2)
            If Not String.IsNullOrEmpty(_tableName) Then
                ' The kind is matched by the literal 'retencion', and below by 'traslado'; a row
                ' holding any other value in RetencionTraslado ends up in neither list.
                _sql = String.Format("select * from {0} where NUM_DOC>0 AND (IDPagoTercero={1} AND RetencionTraslado='retencion');", _tableName, OperationId)
                _dt = ExecuteDatatable(_sql, Nothing, Nothing)
                If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    ImpuestosTerceros.Retenciones = New List(Of CLS_RetencionTerceros)
                    For Each row As DataRow In _dt.Rows
                        ImpuestosTerceros.Retenciones.Add(GetEntityObject2(row))
                    Next
                End If
                ' Cleared before reuse so the transfer check below cannot read the retention
                ' result if the second call returns Nothing.
                _dt = Nothing

                _sql = String.Format("select * from {0} where NUM_DOC>0 AND (IDPagoTercero={1} AND RetencionTraslado='traslado');", _tableName, OperationId)
                _dt = ExecuteDatatable(_sql, Nothing, Nothing)
                If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    ImpuestosTerceros.Traslados = New List(Of CLS_TrasladoTerceros)
                    For Each row As DataRow In _dt.Rows
                        ImpuestosTerceros.Traslados.Add(GetEntityObject3(row))
                    Next
                End If
            End If

            Return ImpuestosTerceros
        Catch ex As Exception
            Throw New Exception(String.Format("GetComplementoByOperationId2: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Convert.ToInt32 on the boxed value accepts any numeric column type. A fractional value is
    ''' rounded to the nearest integer, with ties going to the even neighbour.
    ''' </summary>
    Private Function GetEntityObject2(row As DataRow) As CLS_RetencionTerceros
        Try
            Dim RetencionTerceros As CLS_RetencionTerceros = Nothing
            If row IsNot Nothing Then
                RetencionTerceros = New CLS_RetencionTerceros()

                If Not IsDBNull(row.Item("NUM_DOC")) Then
                    RetencionTerceros.Id = Convert.ToInt32(row.Item("NUM_DOC"))
                End If
                If Not IsDBNull(row.Item("IDPagoTercero")) Then
                    RetencionTerceros.IDPagoTercero = Convert.ToInt32(row.Item("IDPagoTercero"))
                End If
                If Not IsDBNull(row.Item("Importe")) Then
                    RetencionTerceros.Importe = Convert.ToDecimal(row.Item("Importe"))
                End If
                If Not IsDBNull(row.Item("Impuesto")) Then
                    RetencionTerceros.Impuesto = row.Item("Impuesto").ToString()
                End If
            End If
            Return RetencionTerceros
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject2: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same mapping as GetEntityObject2, plus Tasa, which only transfer rows carry.
    ''' </summary>
    Private Function GetEntityObject3(row As DataRow) As CLS_TrasladoTerceros
        Try
            Dim TrasladoTerceros As CLS_TrasladoTerceros = Nothing
            If row IsNot Nothing Then
                TrasladoTerceros = New CLS_TrasladoTerceros()

                If Not IsDBNull(row.Item("NUM_DOC")) Then
                    TrasladoTerceros.Id = Convert.ToInt32(row.Item("NUM_DOC"))
                End If
                If Not IsDBNull(row.Item("IDPagoTercero")) Then
                    TrasladoTerceros.IDPagoTercero = Convert.ToInt32(row.Item("IDPagoTercero"))
                End If
                If Not IsDBNull(row.Item("Importe")) Then
                    TrasladoTerceros.Importe = Convert.ToDecimal(row.Item("Importe"))
                End If
                If Not IsDBNull(row.Item("Impuesto")) Then
                    TrasladoTerceros.Impuesto = row.Item("Impuesto").ToString()
                End If
                If Not IsDBNull(row.Item("Tasa")) Then
                    TrasladoTerceros.Tasa = Convert.ToDecimal(row.Item("Tasa"))
                End If
            End If
            Return TrasladoTerceros
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject3: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty list, never Nothing, when the table is unresolved or has no matching rows.
    ''' For OperationId=42 the filter is "IDPagoTercero=42".
    ''' </summary>
    Public Function GetComplementoByOperationId3(OperationId As Integer) As List(Of CLS_Parte)
        Dim _sql As String = String.Empty
        Dim _dt As New DataTable
        Dim _tableName As String
        Dim Parte As New List(Of CLS_Parte)

        Try
            Dim _bookManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            _tableName = _bookManager.GetHeaderTableName(m_BookName3)
            If Not String.IsNullOrEmpty(_tableName) Then
                _sql = String.Format("select * from {0} where NUM_DOC>0 AND (IDPagoTercero={1});", _tableName, OperationId)
                _dt = ExecuteDatatable(_sql, Nothing, Nothing)
                If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    For Each row As DataRow In _dt.Rows
                        Parte.Add(GetEntityObject4(row))
                    Next
                End If
            End If

            Return Parte
        Catch ex As Exception
            Throw New Exception(String.Format("GetComplementoByOperationId3: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' NUM_DOC and IDPagoTercero go through Convert.ToDecimal and then Convert.ToInt32, so
    ''' fractional storage is accepted and rounded half to even: 7.5 becomes 8 and 6.5 becomes 6.
    ''' The rounded Id is then used as the customs key.
    ''' </summary>
    Private Function GetEntityObject4(row As DataRow) As CLS_Parte
        Try
            Dim ParteTerceros As CLS_Parte = Nothing
            If row IsNot Nothing Then
                ParteTerceros = New CLS_Parte()

                If Not IsDBNull(row.Item("NUM_DOC")) Then
                    ParteTerceros.Id = Convert.ToInt32(Convert.ToDecimal(row.Item("NUM_DOC")))
                End If
                If Not IsDBNull(row.Item("Cantidad")) Then
                    ParteTerceros.Cantidad = Convert.ToDecimal(row.Item("Cantidad"))
                End If
                If Not IsDBNull(row.Item("Descripcion")) Then
                    ParteTerceros.Descripcion = row.Item("Descripcion").ToString()
                End If
                If Not IsDBNull(row.Item("Importe")) Then
                    ParteTerceros.Importe = Convert.ToDecimal(row.Item("Importe"))
                End If
                If Not IsDBNull(row.Item("NoIdentificacion")) Then
                    ParteTerceros.NoIdentificacion = row.Item("NoIdentificacion").ToString()
                End If
                If Not IsDBNull(row.Item("Unidad")) Then
                    ParteTerceros.Unidad = row.Item("Unidad").ToString()
                End If
                If Not IsDBNull(row.Item("ValorUnitario")) Then
                    ParteTerceros.ValorUnitario = Convert.ToDecimal(row.Item("ValorUnitario"))
                End If
                If Not IsDBNull(row.Item("IDPagoTercero")) Then
                    ParteTerceros.IDPagoTercero = Convert.ToInt32(Convert.ToDecimal(row.Item("IDPagoTercero")))
                End If

                ' Runs one customs query per part, matching this part's Id against IdParte.
                ParteTerceros.InformacionAduanera = GetComplementoByOperationId4(ParteTerceros.Id)
            End If
            Return ParteTerceros
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject4: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other child loaders, errors are rethrown without a prefix of their own. When
    ''' called from GetEntityObject4 they still pick up that method's prefix. An unresolved table
    ''' name or no matching rows gives an empty list.
    ''' </summary>
    Public Function GetComplementoByOperationId4(OperationId As Integer) As List(Of CLS_InformacionAduanera)
        Dim _sql As String = String.Empty
        Dim _dt As New DataTable
        Dim _tableName As String
        Dim InformacionAduanera As New List(Of CLS_InformacionAduanera)

        Try
            Dim _bookManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            _tableName = _bookManager.GetHeaderTableName(m_BookName4)
            If Not String.IsNullOrEmpty(_tableName) Then
                ' For a part with Id 9 the filter is "NUM_DOC>0 AND (IdParte=9)".
                _sql = String.Format("select * from {0} where NUM_DOC>0 AND (IdParte={1});", _tableName, OperationId)
                _dt = ExecuteDatatable(_sql, Nothing, Nothing)
                If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    For Each row As DataRow In _dt.Rows
                        InformacionAduanera.Add(GetEntityObject5(row))
                    Next
                End If
            End If

            Return InformacionAduanera
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Has no error handling of its own, so a missing column or a failed conversion propagates
    ''' straight to GetComplementoByOperationId4.
    ''' </summary>
    Private Function GetEntityObject5(row As DataRow) As CLS_InformacionAduanera
        Dim InformacionAduanera As CLS_InformacionAduanera = Nothing
        If row IsNot Nothing Then
            InformacionAduanera = New CLS_InformacionAduanera()

            If Not IsDBNull(row.Item("NUM_DOC")) Then
                ' NUM_DOC is assigned as it comes from the row, with no explicit conversion,
                ' unlike the Convert.ToInt32 used for Id in the other mappers.
                InformacionAduanera.Id = row.Item("NUM_DOC")
            End If
            If Not IsDBNull(row.Item("IdParte")) Then
                InformacionAduanera.IdParte = CInt(row.Item("IdParte").ToString())
            End If
            If Not IsDBNull(row.Item("Fecha")) Then
                ' Here Fecha is converted from the column value directly, while GetEntityObject
                ' converts the same kind of column through its text.
                InformacionAduanera.Fecha = Convert.ToDateTime(row.Item("Fecha"))
            End If
            If Not IsDBNull(row.Item("Numero")) Then
                InformacionAduanera.Numero = row.Item("Numero").ToString()
            End If
            If Not IsDBNull(row.Item("Aduana")) Then
                InformacionAduanera.Aduana = row.Item("Aduana").ToString()
            End If
        End If
        Return InformacionAduanera
    End Function
End Class
End Namespace
