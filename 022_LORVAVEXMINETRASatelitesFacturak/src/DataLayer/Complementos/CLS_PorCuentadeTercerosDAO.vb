' Loads third-party-account complements for an operation, together with their taxes, parts and
' customs data, from four tables whose physical names are looked up at run time through
' CLS_MAESTRA. GetComplementsByOperacionId or GetComplementByConceptId query the header table and
' hand each row to GetEntityObject. GetEntityObject calls GetComplementoByOperationId2 for
' retention and transfer taxes and GetComplementoByOperationId3 for parts, using the header row's
' NUM_DOC as the key. Each part mapped by GetEntityObject4 then calls GetComplementoByOperationId4
' for its customs rows, so one header row with three parts costs six queries plus the table-name
' lookups. Every query is a formatted string run through ExecuteDatatable with this instance's
' ConnectionString.
Imports System.Data.OleDb
Imports ClosedXML.Excel
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Windows.Forms

Namespace DataLayer.Complementos
    ''' <summary>
    ''' Data access object for the complements; it keeps no per-query state, and each query method
    ''' builds its own CLS_MAESTRA carrying this instance's ConnectionString before resolving a
    ''' table name.
    ''' </summary>
    Public Class CLS_PorCuentadeTercerosDAO
        Inherits CLS_BaseDataObject

#Region " Propiedades de la Clase "

        ''' <summary>
        ''' Book key of the complement header table, passed to CLS_MAESTRA.GetHeaderTableName to
        ''' obtain the physical table name.
        ''' </summary>
        Private Const m_BookName As String = "PorCuentaTerceros"
        Public Shared ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Each read runs a fresh lookup through GetHeaderTableName, so the value is not cached and
        ''' can come back empty.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName As String
            Get
                Return Me.GetHeaderTableName()
            End Get
        End Property

        ''' <summary>
        ''' Book key of the tax table, whose rows are split into retentions and transfers by the
        ''' RetencionTraslado column.
        ''' </summary>
        Private Const m_BookName2 As String = "ImpuestosTerceros"
        Public Shared ReadOnly Property BookName2 As String
            Get
                Return m_BookName2
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName2 As String
            Get
                Return Me.GetHeaderTableName2()
            End Get
        End Property

        ''' <summary>
        ''' Book key of the parts table, whose rows point to their header through IDPagoTercero.
        ''' </summary>
        Private Const m_BookName3 As String = "ParteTerceros"
        Public Shared ReadOnly Property BookName3 As String
            Get
                Return m_BookName3
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName3 As String
            Get
                Return Me.GetHeaderTableName3()
            End Get
        End Property

        ''' <summary>
        ''' Book key of the customs table, whose rows point to their part through IdParte.
        ''' </summary>
        Private Const m_BookName4 As String = "AduanaParteTerceros"
        Public Shared ReadOnly Property BookName4 As String
            Get
                Return m_BookName4
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName4 As String
            Get
                Return Me.GetHeaderTableName4()
            End Get
        End Property

#End Region

#Region " Metodo GetHeaderTableName "

        ''' <summary>Obtiene el nombre de la tabla actual de Complementos Por Cuenta de Terceros ENC</summary>
        ''' <returns>Retorna el nombre de la tabla actual de Complementos Por Cuenta de Terceros ENC</returns>
        Private Function GetHeaderTableName() As String
            ' The lookup runs only when the global config exists and ConnectionString is not
            ' empty; otherwise the empty string is returned. Unlike the query methods, the
            ' CLS_MAESTRA here is created without copying ConnectionString.
            Dim TableName As String = String.Empty
            If (Not LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim m_DAO As New CLS_MAESTRA
                TableName = m_DAO.GetHeaderTableName(m_BookName)
            Else
            End If
            Return TableName
        End Function

        ''' <summary>Obtiene el nombre de la tabla actual de Impuestos de Terceros</summary>
        ''' <returns>Retorna el nombre de la tabla actual de Impuestos de Terceros</returns>
        Private Function GetHeaderTableName2() As String
            Dim TableName As String = String.Empty
            ' Same guard and empty-string result as GetHeaderTableName, for the tax book.
            If (Not LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim m_DAO As New CLS_MAESTRA
                TableName = m_DAO.GetHeaderTableName(m_BookName2)
            Else
            End If
            Return TableName
        End Function

        ''' <summary>Obtiene el nombre de la tabla actual de Partes de Terceros</summary>
        ''' <returns>Retorna el nombre de la tabla actual de Partes de Terceros</returns>
        Private Function GetHeaderTableName3() As String
            Dim TableName As String = String.Empty
            ' Same guard and empty-string result as GetHeaderTableName, for the parts book.
            If (Not LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim m_DAO As New CLS_MAESTRA
                TableName = m_DAO.GetHeaderTableName(m_BookName3)
            Else
            End If
            Return TableName
        End Function

        ''' <summary>Obtiene el nombre de la tabla actual de Informacion Aduanera de Partes de Terceros</summary>
        ''' <returns>Retorna el nombre de la tabla actual de Informacion Aduanera de Partes de Terceros</returns>
        Private Function GetHeaderTableName4() As String
            Dim TableName As String = String.Empty
            ' Same guard and empty-string result as GetHeaderTableName, for the customs book.
            If (Not LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim m_DAO As New CLS_MAESTRA
                TableName = m_DAO.GetHeaderTableName(m_BookName4)
            Else
            End If
            Return TableName
        End Function
#End Region

#Region " Metodo GetComplementsByOperacionId "

        ''' <summary>
        ''' Returns Nothing, not an empty list, both when the table name can't be resolved and when
        ''' no rows match, so callers must test for Nothing. Each row passes through
        ''' GetEntityObject, which runs its own child queries.
        ''' </summary>
        Public Function GetComplementsByOperacionId(OperacionBookId As Integer, OperacionId As Integer) As List(Of CLS_PorCuentadeTercerosInfo)
            Try
                Dim m_DT As New DataTable
                Dim m_SQLString As String
                Dim TableName As String
                Dim m_DAO As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim l_Info As New List(Of CLS_PorCuentadeTercerosInfo)
                TableName = m_DAO.GetHeaderTableName(m_BookName)
                If String.IsNullOrEmpty(TableName) Then Return Nothing
                ' Placeholder {1} takes OperacionId and {2} takes OperacionBookId, the reverse of
                ' the parameter order. For OperacionBookId=3 and OperacionId=15 this gives "where
                ' NUM_DOC>0 AND (OperacionId=15 AND OperacionBookId=3)". NUM_DOC>0 drops rows
                ' whose id is zero or negative.
                m_SQLString = String.Format("select * from {0} where NUM_DOC>0 AND (OperacionId={1} AND OperacionBookId={2});", TableName, OperacionId, OperacionBookId)
                m_DT = ExecuteDatatable(m_SQLString, Nothing, Nothing)
                If Not m_DT Is Nothing AndAlso m_DT.Rows.Count > 0 Then
                    For Each l_Row As DataRow In m_DT.Rows
                        l_Info.Add(Me.GetEntityObject(l_Row))
                    Next
                Else
                    Return Nothing
                End If
                Return l_Info
            Catch ex As Exception
                ' The exception reaches the caller with its original message, without the
                ' method-name prefix used elsewhere in this class.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same lookup as GetComplementsByOperacionId, narrowed by ConceptoId. It returns a single
        ''' object, or Nothing when the table is unresolved or nothing matches.
        ''' </summary>
        Public Function GetComplementByConceptId(OperacionBookId As Integer, OperacionId As Integer, ConceptoId As Integer) As CLS_PorCuentadeTercerosInfo
            Try
                Dim m_DT As New DataTable
                Dim m_SQLString As String
                Dim TableName As String
                Dim m_DAO As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                TableName = m_DAO.GetHeaderTableName(m_BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    m_SQLString = String.Format("select * from {0} where NUM_DOC>0 AND (OperacionId={1} AND OperacionBookId={2} AND ConceptoId={3});", TableName, OperacionId, OperacionBookId, ConceptoId)
                    m_DT = ExecuteDatatable(m_SQLString, Nothing, Nothing)
                    If Not m_DT Is Nothing AndAlso m_DT.Rows.Count > 0 Then
                        ' Only the first row is mapped; with no ORDER BY, which row comes first
                        ' when several match is left to the database.
                        Return Me.GetEntityObject(m_DT.Rows(0))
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

#End Region

#Region " Metodo GetEntityObject "

        ''' <summary>Obtiene el Entity Object del Complementos Por Cuenta de Terceros</summary>
        ''' <param name="row">DataRow con los datos del Complemento Por Cuenta de Terceros</param>
        ''' <returns>Retorna el Entity Object</returns>
        Private Function GetEntityObject(row As DataRow) As CLS_PorCuentadeTercerosInfo
            ' Maps one header row and loads its child data; a Nothing row yields Nothing without
            ' touching the database.
            Try
                Dim m_Info As CLS_PorCuentadeTercerosInfo = Nothing
                If Not row Is Nothing Then
                    m_Info = New CLS_PorCuentadeTercerosInfo
                    'Create EntityObject
                    If Not IsDBNull(row("NUM_DOC")) Then m_Info.Id = CInt(row("NUM_DOC"))
                    ' Each column is copied only when not DBNull, so a null column leaves the
                    ' property at whatever CLS_PorCuentadeTercerosInfo initialises it to.
                    If Not IsDBNull(row("Version")) Then m_Info.Version = row("Version").ToString
                    If Not IsDBNull(row("RFC")) Then m_Info.RFC = row("RFC").ToString
                    If Not IsDBNull(row("Nombre")) Then m_Info.Nombre = row("Nombre").ToString

                    ' The address object is built only when Calle holds non-blank text. If Calle
                    ' is blank, the other address columns are ignored even when they hold values.
                    If Not IsDBNull(row("Calle")) AndAlso Not String.IsNullOrEmpty(row("Calle").ToString.Trim) Then
                        m_Info.InformacionTercero = New CLS_InformacionFiscalTercero
                        If Not IsDBNull(row("Calle")) Then m_Info.InformacionTercero.Calle = row("Calle").ToString
                        If Not IsDBNull(row("CodigoPostal")) Then m_Info.InformacionTercero.CodigoPostal = row("CodigoPostal").ToString
                        If Not IsDBNull(row("Colonia")) Then m_Info.InformacionTercero.Colonia = row("Colonia").ToString
                        If Not IsDBNull(row("Estado")) Then m_Info.InformacionTercero.Estado = row("Estado").ToString
                        If Not IsDBNull(row("Localidad")) Then m_Info.InformacionTercero.Localidad = row("Localidad").ToString
                        If Not IsDBNull(row("Municipio")) Then m_Info.InformacionTercero.Municipio = row("Municipio").ToString
                        If Not IsDBNull(row("NoExterior")) Then m_Info.InformacionTercero.NoExterior = row("NoExterior").ToString
                        If Not IsDBNull(row("NoInterior")) Then m_Info.InformacionTercero.NoInterior = row("NoInterior").ToString
                        If Not IsDBNull(row("Pais")) Then m_Info.InformacionTercero.Pais = row("Pais").ToString
                        If Not IsDBNull(row("Referencia")) Then m_Info.InformacionTercero.Referencia = row("Referencia").ToString
                    End If

                    ' CuentaPredial is built only for a non-blank NumeroPredial; whitespace-only
                    ' values count as blank because of the Trim.
                    If Not IsDBNull(row("NumeroPredial")) AndAlso Not String.IsNullOrEmpty(row("NumeroPredial").ToString.Trim) Then
                        m_Info.CuentaPredial = New CLS_CuentaPredial
                        m_Info.CuentaPredial.NumeroPredial = row("NumeroPredial").ToString
                    End If

                    ' These ids go through their string form before Convert.ToInt32, so text such
                    ' as "12.0" would fail to parse. The failure is then rewrapped by the catch
                    ' below.
                    If Not IsDBNull(row("OperacionId")) Then m_Info.OperacionId = Convert.ToInt32(row("OperacionId").ToString)
                    If Not IsDBNull(row("OperacionBookId")) Then m_Info.OperacionBookId = Convert.ToInt32(row("OperacionBookId").ToString)
                    If Not IsDBNull(row("ConceptoId")) Then m_Info.ConceptoId = Convert.ToInt32(row("ConceptoId").ToString)

                    ' Customs data is attached only when Numero is non-blank. Fecha is parsed from
                    ' its string form, so it depends on the current culture's date format.
                    If Not IsDBNull(row("Numero")) AndAlso Not String.IsNullOrEmpty(row("Numero").ToString.Trim) Then
                        m_Info.Aduana = New CLS_InformacionAduanera
                        If Not IsDBNull(row("Numero")) Then m_Info.Aduana.Numero = row("Numero").ToString
                        If Not IsDBNull(row("Aduana")) Then m_Info.Aduana.Aduana = row("Aduana").ToString
                        If Not IsDBNull(row("Fecha")) Then m_Info.Aduana.Fecha = Convert.ToDateTime(row("Fecha").ToString)
                    End If

                    'ComplementoByOperacionId
                    m_Info.Impuestos = GetComplementoByOperationId2(m_Info.Id)
                    ' Impuestos and Parte are both keyed by m_Info.Id, the header's NUM_DOC. If
                    ' NUM_DOC was DBNull, Id keeps its default and the child queries run with that
                    ' value.
                    m_Info.Parte = GetComplementoByOperationId3(m_Info.Id)
                End If
                Return m_Info
            Catch ex As Exception
                ' Only the message is kept, not the original exception. Nested failures stack
                ' prefixes: a bad date in a customs row surfaces as "GetEntityObject:
                ' GetComplementoByOperationId3: GetEntityObject4: <message>".
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region " Metodo GetComplementoByOperationId 2 "

        ''' <summary>
        ''' Always returns a CLS_ImpuestosTerceros object, even when the table name is unresolved,
        ''' and reads the same table twice, once per RetencionTraslado value.
        ''' </summary>
        Public Function GetComplementoByOperationId2(OperationId As Integer) As CLS_ImpuestosTerceros
            Try
                Dim m_DT As New DataTable
                Dim m_SQLString As String
                Dim TableName As String
                Dim m_Info As New CLS_ImpuestosTerceros()
                Dim m_DAO As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                TableName = m_DAO.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' For OperationId=42 this selects rows with IDPagoTercero=42 and
                    ' RetencionTraslado='retencion'; rows with any other literal in that column
                    ' are picked up by neither query.
                    m_SQLString = String.Format("select * from {0} where NUM_DOC>0 AND (IDPagoTercero={1} AND RetencionTraslado='retencion');", TableName, OperationId)
                    m_DT = ExecuteDatatable(m_SQLString, Nothing, Nothing)
                    If Not m_DT Is Nothing AndAlso m_DT.Rows.Count > 0 Then
                        ' The list is created only when rows exist, so with no retentions
                        ' Retenciones keeps whatever CLS_ImpuestosTerceros initialises it to.
                        m_Info.Retenciones = New List(Of CLS_RetencionTerceros)
                        For Each Row As DataRow In m_DT.Rows
                            m_Info.Retenciones.Add(Me.GetEntityObject2(Row))
                        Next
                    End If
                    ' m_DT is reset before the second query so that the transfer check below only
                    ' sees the result of that query.
                    m_DT = Nothing
                    m_SQLString = String.Format("select * from {0} where NUM_DOC>0 AND (IDPagoTercero={1} AND RetencionTraslado='traslado');", TableName, OperationId)
                    m_DT = ExecuteDatatable(m_SQLString, Nothing, Nothing)
                    If Not m_DT Is Nothing AndAlso m_DT.Rows.Count > 0 Then
                        ' As with Retenciones, Traslados is assigned only when transfer rows
                        ' exist.
                        m_Info.Traslados = New List(Of CLS_TrasladoTerceros)
                        For Each Row As DataRow In m_DT.Rows
                            m_Info.Traslados.Add(Me.GetEntityObject3(Row))
                        Next
                    End If

                End If
                Return m_Info
            Catch ex As Exception
                Throw New Exception(String.Format("GetComplementoByOperationId2: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region " Metodo GetEntityObject2 "

        ''' <summary>
        ''' Maps one retention row; each field is set only when its column is not DBNull.
        ''' </summary>
        Private Function GetEntityObject2(row As DataRow) As CLS_RetencionTerceros
            Try
                Dim m_Info As CLS_RetencionTerceros = Nothing
                If Not row Is Nothing Then
                    m_Info = New CLS_RetencionTerceros
                    'Create EntityObject
                    If Not IsDBNull(row("NUM_DOC")) Then m_Info.Id = Convert.ToInt32(row("NUM_DOC"))
                    If Not IsDBNull(row("IDPagoTercero")) Then m_Info.IDPagoTercero = Convert.ToInt32(row("IDPagoTercero"))
                    If Not IsDBNull(row("Importe")) Then m_Info.Importe = Convert.ToDecimal(row("Importe"))
                    If Not IsDBNull(row("Impuesto")) Then m_Info.Impuesto = row("Impuesto").ToString
                End If
                Return m_Info
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject2: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Maps one transfer row: the retention fields plus Tasa, read as a decimal.
        ''' </summary>
        Private Function GetEntityObject3(row As DataRow) As CLS_TrasladoTerceros
            Try
                Dim m_Info As CLS_TrasladoTerceros = Nothing
                If Not row Is Nothing Then
                    m_Info = New CLS_TrasladoTerceros
                    'Create EntityObject
                    If Not IsDBNull(row("NUM_DOC")) Then m_Info.Id = Convert.ToInt32(row("NUM_DOC"))
                    If Not IsDBNull(row("IDPagoTercero")) Then m_Info.IDPagoTercero = Convert.ToInt32(row("IDPagoTercero"))
                    If Not IsDBNull(row("Importe")) Then m_Info.Importe = Convert.ToDecimal(row("Importe"))
                    If Not IsDBNull(row("Impuesto")) Then m_Info.Impuesto = row("Impuesto").ToString
                    If Not IsDBNull(row("Tasa")) Then m_Info.Tasa = Convert.ToDecimal(row("Tasa"))
                End If
                Return m_Info
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject3: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region " Metodo GetComplementoByOperationId 3 "

        ''' <summary>
        ''' Unlike GetComplementsByOperacionId, this returns an empty list rather than Nothing when
        ''' the table is unresolved or no parts match.
        ''' </summary>
        Public Function GetComplementoByOperationId3(OperationId As Integer) As List(Of CLS_Parte)
            Try
                Dim m_DT As New DataTable
                Dim m_SQLString As String
                Dim TableName As String
                Dim m_Info As New List(Of CLS_Parte)
                Dim m_DAO As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                TableName = m_DAO.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(TableName) Then
                    m_SQLString = String.Format("select * from {0} where NUM_DOC>0 AND (IDPagoTercero={1});", TableName, OperationId)
                    m_DT = ExecuteDatatable(m_SQLString, Nothing, Nothing)
                    If Not m_DT Is Nothing AndAlso m_DT.Rows.Count > 0 Then
                        For Each row As DataRow In m_DT.Rows
                            ' Each part mapped here triggers one customs query inside
                            ' GetEntityObject4.
                            m_Info.Add(Me.GetEntityObject4(row))
                        Next
                    End If
                End If
                Return m_Info
            Catch ex As Exception
                Throw New Exception(String.Format("GetComplementoByOperationId3: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region " Metodo GetEntityObject4 "

        ''' <summary>
        ''' Maps one part row and then loads its customs entries.
        ''' </summary>
        Private Function GetEntityObject4(row As DataRow) As CLS_Parte
            Try
                Dim m_Info As CLS_Parte = Nothing
                If Not row Is Nothing Then
                    m_Info = New CLS_Parte
                    'Create EntityObject
                    If Not IsDBNull(row("NUM_DOC")) Then m_Info.Id = Convert.ToInt32(Convert.ToDecimal(row("NUM_DOC")))
                    If Not IsDBNull(row("Cantidad")) Then m_Info.Cantidad = Convert.ToDecimal(row("Cantidad"))
                    If Not IsDBNull(row("Descripcion")) Then m_Info.Descripcion = row("Descripcion").ToString
                    If Not IsDBNull(row("Importe")) Then m_Info.Importe = Convert.ToDecimal(row("Importe"))
                    If Not IsDBNull(row("NoIdentificacion")) Then m_Info.NoIdentificacion = row("NoIdentificacion").ToString
                    If Not IsDBNull(row("Unidad")) Then m_Info.Unidad = row("Unidad").ToString
                    If Not IsDBNull(row("ValorUnitario")) Then m_Info.ValorUnitario = Convert.ToDecimal(row("ValorUnitario"))
                    ' After the scalar fields, the part's own Id (its NUM_DOC) is used as the
                    ' IdParte key for GetComplementoByOperationId4. A DBNull NUM_DOC therefore
                    ' makes the customs lookup use the default Id.
                    If Not IsDBNull(row("IDPagoTercero")) Then m_Info.IDPagoTercero = Convert.ToInt32(Convert.ToDecimal(row("IDPagoTercero")))

                    'InformacionAduanera collection
                    m_Info.InformacionAduanera = GetComplementoByOperationId4(m_Info.Id)
                End If
                Return m_Info
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject4: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region " Metodo GetComplementoByOperationId 4 "

        ''' <summary>
        ''' The OperationId parameter is compared against IdParte, so callers pass a part's NUM_DOC,
        ''' not an operation id.
        ''' </summary>
        Public Function GetComplementoByOperationId4(OperationId As Integer) As List(Of CLS_InformacionAduanera)
            Try
                Dim m_DT As New DataTable
                Dim m_SQLString As String
                Dim TableName As String
                Dim m_Info As New List(Of CLS_InformacionAduanera)
                Dim m_DAO As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                TableName = m_DAO.GetHeaderTableName(m_BookName4)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' For part 9 this gives "where NUM_DOC>0 AND (IdParte=9)"; an unresolved table
                    ' name skips the query and returns the empty list.
                    m_SQLString = String.Format("select * from {0} where NUM_DOC>0 AND (IdParte={1});", TableName, OperationId)
                    m_DT = ExecuteDatatable(m_SQLString, Nothing, Nothing)
                    If Not m_DT Is Nothing AndAlso m_DT.Rows.Count > 0 Then
                        For Each row As DataRow In m_DT.Rows
                            m_Info.Add(Me.GetEntityObject5(row))
                        Next
                    End If
                End If
                Return m_Info
            Catch ex As Exception
                ' Rethrown with its original message; GetEntityObject4 is the first caller that
                ' adds a prefix.
                Throw ex
            End Try
        End Function

#End Region

#Region " Metodo GetEntityObject5 "

        ''' <summary>
        ''' Has no Try block, so conversion errors pass through GetComplementoByOperationId4
        ''' unchanged and are first wrapped in GetEntityObject4.
        ''' </summary>
        Private Function GetEntityObject5(row As DataRow) As CLS_InformacionAduanera
            Dim m_Info As CLS_InformacionAduanera = Nothing
            If Not row Is Nothing Then
                m_Info = New CLS_InformacionAduanera
                'Create EntityObject
                If Not IsDBNull(row("NUM_DOC")) Then m_Info.Id = CInt(row("NUM_DOC"))
                ' IdParte goes through its string form before CInt, while NUM_DOC above is
                ' converted directly from the column value.
                If Not IsDBNull(row("IdParte")) Then m_Info.IdParte = CInt(row("IdParte").ToString)
                ' Fecha is converted from the column value itself, whereas GetEntityObject parses
                ' the same column name from its string form.
                If Not IsDBNull(row("Fecha")) Then m_Info.Fecha = Convert.ToDateTime(row("Fecha"))
                If Not IsDBNull(row("Numero")) Then m_Info.Numero = row("Numero").ToString
                If Not IsDBNull(row("Aduana")) Then m_Info.Aduana = row("Aduana").ToString
            End If
            Return m_Info
        End Function
#End Region

    End Class
End Namespace
