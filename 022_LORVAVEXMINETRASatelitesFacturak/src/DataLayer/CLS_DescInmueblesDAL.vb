' Maps database rows into CLS_DescInmuebles entities and resolves the header table name for the
' book named in m_BookName. The connection string has to be set before the header table name is
' read, because an unset string gives an empty name. Mapping a row does not use the connection.
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace DataLayer
Public Class CLS_DescInmueblesDAL
    ''' <summary>
    ''' Book key passed to CLS_MAESTRA to look up the header table name.
    ''' </summary>
    Public Const m_BookName As String = "DescInmNotarios"
    Private m_ConnectionString As String

    ''' <summary>
    ''' Recomputed on every read, so each access runs a new CLS_MAESTRA lookup.
    ''' </summary>
    Private ReadOnly Property m_HeaderTableName() As String
        Get
            Return GetHeaderTableName()
        End Get
    End Property
    Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    Private Function GetHeaderTableName() As String
        Dim l_MessageOutput As String = String.Empty

        ' Returns an empty string when the global CONFIG is Nothing or no connection string has
        ' been set, so callers must handle an empty table name.
        If (Not LORVAVEX.PROCNASA.[GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(m_ConnectionString)) Then
            Dim omaestra As New eBOOK.DataLayer.CLS_MAESTRA()
            Return omaestra.GetHeaderTableName(m_BookName)

        Else
            Return l_MessageOutput
        End If
    End Function

    Public Function GetEntityObjects(ByVal Row As DataRow) As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_DescInmuebles
        Try
            Dim l_DescInmuebles As EntityObjects.CLS_DescInmuebles = Nothing
            Dim l_NewDescInmuebles As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_DescInmuebles()
            ' Only non-null columns are copied, so a null column leaves the entity's own default
            ' in place. A column missing from the row throws, and the Catch below handles it.
            With l_NewDescInmuebles
                If Not IsDBNull(Row.Item("Calle")) Then .Calle = CStr(Row.Item("Calle"))
                If Not IsDBNull(Row.Item("CodigoPostal")) Then .CodigoPostal = CStr(Row.Item("CodigoPostal"))
                If Not IsDBNull(Row.Item("Colonia")) Then .Colonia = CStr(Row.Item("Colonia"))
                If Not IsDBNull(Row.Item("Estado")) Then .Estado = CStr(Row.Item("Estado"))
                ' Num_Doc feeds ID, which decides below whether the row yields an entity.
                If Not IsDBNull(Row.Item("Num_Doc")) Then .ID = CInt(Row.Item("Num_Doc"))
                If Not IsDBNull(Row.Item("Localidad")) Then .Localidad = CStr(Row.Item("Localidad"))
                If Not IsDBNull(Row.Item("Municipio")) Then .Municipio = CStr(Row.Item("Municipio"))
                If Not IsDBNull(Row.Item("NoExterior")) Then .NoExterior = CStr(Row.Item("NoExterior"))
                If Not IsDBNull(Row.Item("NoInterior")) Then .NoInterior = CStr(Row.Item("NoInterior"))
                If Not IsDBNull(Row.Item("Pais")) Then .Pais = CStr(Row.Item("Pais"))
                If Not IsDBNull(Row.Item("Referencia")) Then .Referencia = CStr(Row.Item("Referencia"))
                If Not IsDBNull(Row.Item("TipoInmueble")) Then .TipoInmueble = CStr(Row.Item("TipoInmueble"))
            End With

            ' A row whose ID is not positive maps to Nothing. For example, Num_Doc = 0 gives ID 0
            ' and a Nothing result.
            If (l_NewDescInmuebles.ID > 0) Then
                l_DescInmuebles = l_NewDescInmuebles
            Else
                l_DescInmuebles = Nothing
            End If

            Return l_DescInmuebles
        Catch ex As Exception
            ' Only the message text is kept, prefixed with the method label. The original
            ' exception is not attached as an inner exception.
            Throw New Exception("GetEntityObject: " + ex.Message + " ")
        End Try
    End Function

    Function Insert(ByVal DescInmuebles As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_DescInmuebles) As Integer
        Try


        Catch ex As Exception
            Throw New Exception("Insert: " + ex.Message + " ")
        End Try

        Return 0
    End Function

End Class
End Namespace
