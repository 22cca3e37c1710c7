' Reads and writes location records of the "CartaPorteUbicacion" book, whose real table name is
' looked up through CLS_MAESTRA on every read. The read path builds a SQL query, runs it through
' SqlHelper.ExecuteDatatable and turns each returned row into a CLS_CartaPorteUbicacion_Info with
' GetEntityHeader, gathering the address columns into a CLS_Domicilio_Info. The write path
' flattens an entity into a list of CLS_FieldValues with GetHeaderFieldValues and hands it, with
' the book name, to InsertinBook or UpdateinBook. Every call uses the shared ConnectionString, so
' it must be set before any read or write. Each public method rethrows failures as a new Exception
' whose message is prefixed with its own name, without attaching the original exception.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports CartaPorteCore.EntityObjects

Namespace DataLayer
    Public Class CLS_CartaPorteUbicacion_DAL

        ''' <summary>
        ''' Reads and writes go through the BookName property rather than this constant, so a
        ''' subclass that overrides BookName redirects both the table lookup and the writes.
        ''' </summary>
        Private Const m_BookName As String = "CartaPorteUbicacion"


#Region "Propiedades"
        ''' <summary>
        ''' Filled by the constructor only when CONFIG exists and has a non-empty system connection
        ''' string; otherwise it stays Nothing until the caller assigns it.
        ''' </summary>
        Public Property ConnectionString As String

        Public Overridable ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property
#End Region
        Public Sub New()
            ' AndAlso stops the check when CONFIG is Nothing, so building the object never fails
            ' for lack of configuration; the failure surfaces later, at the first query.
            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then ConnectionString = CONFIG.SystemConnectionString
        End Sub

        ''' <summary>
        ''' Returns every record of one operation, or Nothing (not an empty list) when no row
        ''' matches, so callers must test for Nothing before iterating. For operacion_bookid 5 and
        ''' operacion_id 12 the filter becomes "NUM_DOC &gt; 0 and OperacionBookId = 5 and
        ''' OperacionId = 12".
        ''' </summary>
        Public Function GetEntityObjects(ByVal operacion_bookid As Integer, ByVal operacion_id As Integer) As List(Of CLS_CartaPorteUbicacion_Info)
            Try
                Dim treasuryDalManager = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The header table name is resolved on each call; a blank name is turned into an
                ' explicit error instead of producing invalid SQL.
                Dim tableName = treasuryDalManager.GetHeaderTableName(BookName)
                If String.IsNullOrWhiteSpace(tableName) Then Throw New Exception($"No se ha cargado el nombre de la tabla encabezado del book <{BookName}>")
                ' The two integers are interpolated straight into the SQL text; rows with NUM_DOC
                ' of zero or less are never returned.
                Dim data = SqlHelper.ExecuteDatatable($"Select * from {tableName} where NUM_DOC > 0 and OperacionBookId = {operacion_bookid} and OperacionId = {operacion_id};", ConnectionString)
                If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
                    Dim entityObjectList = New List(Of CLS_CartaPorteUbicacion_Info)
                    For Each row As DataRow In data.Rows
                        entityObjectList.Add(GetEntityHeader(row))
                    Next
                    Return entityObjectList
                End If
                Return Nothing
            Catch ex As Exception

                ' The original stack trace and exception type are not carried over; only the
                ' message survives, prefixed with the method name.
                Throw New Exception($"GetEntityObjects: {ex.Message}")
            End Try
        End Function


        ''' <summary>
        ''' Loads a single record by its NUM_DOC key. Because the filter also requires NUM_DOC &gt;
        ''' 0, an Id of 0 or below always yields Nothing, as does an Id with no matching row.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteUbicacion_Info
            Try
                Dim treasuryDalManager = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName = treasuryDalManager.GetHeaderTableName(BookName)
                If String.IsNullOrWhiteSpace(tableName) Then Throw New Exception($"No se ha cargado el nombre de la tabla encabezado del book <{BookName}>")
                ' "top 1" limits the result to one row, so only the first match is mapped.
                Dim data = SqlHelper.ExecuteDatatable($"Select top 1 * from {tableName} where NUM_DOC > 0 and NUM_DOC = {Id}", ConnectionString)
                If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
                    Return GetEntityHeader(data.Rows(0))
                End If
                Return Nothing
            Catch ex As Exception

                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function


        ''' <summary>
        ''' Maps one row into an entity; a Nothing row gives Nothing. Each column is checked for
        ''' DBNull, so a null column leaves that property at its default. A column name absent from
        ''' the row raises an error from the DataRow indexer, which is rethrown with this method's
        ''' prefix.
        ''' </summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_CartaPorteUbicacion_Info
            Try
                If Row Is Nothing Then Return Nothing
                Dim entityObject = New CLS_CartaPorteUbicacion_Info
                Dim domicilio = New CLS_Domicilio_Info

                With entityObject
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = CInt(Row("NUM_DOC"))
                    If Not IsDBNull(Row("OperacionBookId")) Then .OperacionBookId = CInt(Row("OperacionBookId"))
                    If Not IsDBNull(Row("OperacionId")) Then .OperacionId = CInt(Row("OperacionId"))
                    If Not IsDBNull(Row("CartaPorteId")) Then .CartaPorteId = CInt(Row("CartaPorteId"))


                    If Not IsDBNull(Row("TipoUbicacion")) Then
                        ' Text is trimmed and upper-cased before matching, so " destino " maps to
                        ' DESTINO; any other non-null text maps to SIN_DEFINIR.
                        Select Case Row("TipoUbicacion").ToString.Trim().ToUpper
                            Case "ORIGEN"
                                .TipoUbicacion = General.CLS_Enumeradores.eTipoUbicacion.ORIGEN
                            Case "DESTINO"
                                .TipoUbicacion = General.CLS_Enumeradores.eTipoUbicacion.DESTINO
                            Case Else
                                .TipoUbicacion = General.CLS_Enumeradores.eTipoUbicacion.SIN_DEFINIR
                        End Select
                    End If
                    If Not IsDBNull(Row("Intermedio")) Then .Intermedio = CBool(Row("Intermedio"))
                    If Not IsDBNull(Row("IDUbicacion")) Then .IDUbicacion = CStr(Row("IDUbicacion"))
                    If Not IsDBNull(Row("RFC")) Then .RFC = CStr(Row("RFC"))
                    If Not IsDBNull(Row("Nombre")) Then .Nombre = CStr(Row("Nombre"))
                    If Not IsDBNull(Row("NumRegIdTrib")) Then .NumRegIdTrib = CStr(Row("NumRegIdTrib"))
                    If Not IsDBNull(Row("ResidenciaFiscal")) Then .ResidenciaFiscal = CStr(Row("ResidenciaFiscal"))
                    If Not IsDBNull(Row("NumEstacion")) Then .NumEstacion = CStr(Row("NumEstacion"))
                    If Not IsDBNull(Row("NombreEstacion")) Then .NombreEstacion = CStr(Row("NombreEstacion"))

                    If Not IsDBNull(Row("NavegacionTrafico")) Then
                        ' Same matching as TipoUbicacion: " cabotaje " gives CABOTAJE, and unknown
                        ' text gives SIN_DEFINIR.
                        Select Case Row("NavegacionTrafico").ToString.Trim().ToUpper
                            Case "ALTURA"
                                .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA
                            Case "CABOTAJE"
                                .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.CABOTAJE
                            Case Else
                                .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.SIN_DEFINIR
                        End Select
                    End If

                    ' CDate, CDec and CBool convert the column values; a value that cannot be
                    ' converted fails the whole row.
                    If Not IsDBNull(Row("FechaHora")) Then .FechaHora = CDate(Row("FechaHora"))
                    If Not IsDBNull(Row("TipoEstacion")) Then .TipoEstacion = CStr(Row("TipoEstacion"))
                    If Not IsDBNull(Row("DistanciaRecorrida")) Then .DistanciaRecorrida = CDec(Row("DistanciaRecorrida"))

                    ' Address columns are collected into a separate object first, so whether to
                    ' attach it can be decided once every field has been read.
                    If Not IsDBNull(Row("Calle")) Then domicilio.Calle = CStr(Row("Calle"))
                    If Not IsDBNull(Row("NumeroExterior")) Then domicilio.NumeroExterior = CStr(Row("NumeroExterior"))
                    If Not IsDBNull(Row("NumeroInterior")) Then domicilio.NumeroInterior = CStr(Row("NumeroInterior"))
                    If Not IsDBNull(Row("Colonia")) Then domicilio.Colonia = CStr(Row("Colonia"))
                    If Not IsDBNull(Row("Localidad")) Then domicilio.Localidad = CStr(Row("Localidad"))
                    If Not IsDBNull(Row("Referencia")) Then domicilio.Referencia = CStr(Row("Referencia"))
                    If Not IsDBNull(Row("Municipio")) Then domicilio.Municipio = CStr(Row("Municipio"))
                    If Not IsDBNull(Row("Estado")) Then domicilio.Estado = CStr(Row("Estado"))
                    If Not IsDBNull(Row("Pais")) Then domicilio.Pais = CStr(Row("Pais"))
                    If Not IsDBNull(Row("CodigoPostal")) Then domicilio.CodigoPostal = CStr(Row("CodigoPostal"))

                    If Not IsDBNull(Row("Extranjero")) Then .Extranjero = CBool(Row("Extranjero"))
                    If Not IsDBNull(Row("ComprobanteId")) Then .ComprobanteId = CInt(Row("ComprobanteId"))

                    ' The address is attached when any of its columns has text. A row whose
                    ' address columns are all blank leaves Domicilio as Nothing.
                    If Array.Exists(New String() {domicilio.Calle, domicilio.NumeroExterior, domicilio.NumeroInterior, domicilio.Colonia, domicilio.Localidad, domicilio.Referencia, domicilio.Municipio, domicilio.Estado, domicilio.Pais, domicilio.CodigoPostal}, Function(s) Not String.IsNullOrWhiteSpace(s)) Then .Domicilio = domicilio
                End With
                Return entityObject
            Catch ex As Exception

                Throw New Exception($"GetEntityHeader: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Rejects a Nothing entity, then returns whatever InsertinBook returns for the flattened
        ''' field list.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_CartaPorteUbicacion_Info) As Integer
            Try
                If EntityObject Is Nothing Then Throw New Exception("No se recibió el parámetro correcto")
                Return InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, ConnectionString)
            Catch ex As Exception
                Dim message = $"Insert: {ex.Message}"
                ' The message is written to the console before it is rethrown.
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' The entity's Id, which was read from NUM_DOC, selects the record that UpdateinBook
        ''' changes; the same field list as Insert is sent.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_CartaPorteUbicacion_Info) As Integer
            Try
                If EntityObject Is Nothing Then Throw New Exception("No se recibió el parámetro correcto")
                Return UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, ConnectionString)
            Catch ex As Exception
                Dim message = $"Update: {ex.Message}"
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Converts every value to a string tagged with a field type. Booleans become
        ''' "True"/"False" through CStr, and numbers and dates are formatted by CStr in the current
        ''' culture.
        ''' </summary>
        Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_CartaPorteUbicacion_Info) As List(Of CLS_FieldValues)
            Try


                Dim fieldValueList = New List(Of CLS_FieldValues)
                ' Lower bound for writing FechaHora: a date earlier than 1 January 1900 is left
                ' out of the list, so that column is not sent at all.
                Dim fechadefault As Date = New Date(1900, 1, 1)
                With EntityObject
                    fieldValueList.Add(New CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), ModEnums.FieldType.Numeric))
                    fieldValueList.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), ModEnums.FieldType.Numeric))
                    fieldValueList.Add(New CLS_FieldValues("CartaPorteId", CStr(.CartaPorteId), ModEnums.FieldType.Numeric))
                    ' Only ORIGEN and DESTINO are written, using the enum name, which matches the
                    ' text that GetEntityHeader parses back. SIN_DEFINIR adds no TipoUbicacion
                    ' entry.
                    If .TipoUbicacion = General.CLS_Enumeradores.eTipoUbicacion.ORIGEN OrElse .TipoUbicacion = General.CLS_Enumeradores.eTipoUbicacion.DESTINO Then fieldValueList.Add(New CLS_FieldValues("TipoUbicacion", .TipoUbicacion.ToString, ModEnums.FieldType.NVarchar))
                    fieldValueList.Add(New CLS_FieldValues("Intermedio", CStr(.Intermedio), ModEnums.FieldType.Bit))
                    fieldValueList.Add(New CLS_FieldValues("IDUbicacion", .IDUbicacion, ModEnums.FieldType.Varchar))
                    fieldValueList.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.Varchar))
                    fieldValueList.Add(New CLS_FieldValues("Nombre", .Nombre, ModEnums.FieldType.NVarchar))
                    fieldValueList.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, ModEnums.FieldType.NVarchar))
                    fieldValueList.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, ModEnums.FieldType.Varchar))
                    fieldValueList.Add(New CLS_FieldValues("NumEstacion", .NumEstacion, ModEnums.FieldType.Varchar))
                    fieldValueList.Add(New CLS_FieldValues("NombreEstacion", .NombreEstacion, ModEnums.FieldType.NVarchar))
                    ' As with TipoUbicacion, only ALTURA or CABOTAJE is sent; SIN_DEFINIR leaves
                    ' NavegacionTrafico out of the list.
                    If .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA OrElse .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.CABOTAJE Then fieldValueList.Add(New CLS_FieldValues("NavegacionTrafico", .NavegacionTrafico.ToString, ModEnums.FieldType.Varchar))
                    If .FechaHora >= fechadefault Then fieldValueList.Add(New CLS_FieldValues("FechaHora", CStr(.FechaHora), ModEnums.FieldType.DateTime))
                    fieldValueList.Add(New CLS_FieldValues("TipoEstacion", .TipoEstacion, ModEnums.FieldType.Varchar))

                    ' DistanciaRecorrida is always sent, including zero, as CStr of the decimal
                    ' value.
                    fieldValueList.Add(New CLS_FieldValues("DistanciaRecorrida", CStr(.DistanciaRecorrida), ModEnums.FieldType.Numeric))

                    fieldValueList.Add(New CLS_FieldValues("Extranjero", CStr(.Extranjero), ModEnums.FieldType.Bit))
                    fieldValueList.Add(New CLS_FieldValues("ComprobanteId", CStr(.ComprobanteId), ModEnums.FieldType.Numeric))


                    ' All ten address columns are always sent. With an attached Domicilio its
                    ' values are used, even ones that are Nothing; without one, each column is
                    ' sent as an empty string. This mirrors GetEntityHeader, where an all-blank
                    ' address reads back as a Nothing Domicilio.
                    If .Domicilio IsNot Nothing Then
                        fieldValueList.Add(New CLS_FieldValues("Calle", .Domicilio.Calle, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Colonia", .Domicilio.Colonia, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Localidad", .Domicilio.Localidad, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Referencia", .Domicilio.Referencia, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Municipio", .Domicilio.Municipio, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Estado", .Domicilio.Estado, ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Pais", .Domicilio.Pais, ModEnums.FieldType.Varchar))
                        fieldValueList.Add(New CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, ModEnums.FieldType.NVarchar))
                    Else
                        fieldValueList.Add(New CLS_FieldValues("Calle", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("NumeroExterior", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("NumeroInterior", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Colonia", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Localidad", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Referencia", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Municipio", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Estado", "", ModEnums.FieldType.NVarchar))
                        fieldValueList.Add(New CLS_FieldValues("Pais", "", ModEnums.FieldType.Varchar))
                        fieldValueList.Add(New CLS_FieldValues("CodigoPostal", "", ModEnums.FieldType.NVarchar))
                    End If


                End With
                ' The list order follows the Add calls, and the optional entries are skipped
                ' entirely rather than sent as empty values.
                Return fieldValueList
            Catch ex As Exception
                Dim message = $"GetHeaderFieldValues: {ex.Message}"
                Throw New Exception(message)
            End Try
        End Function
    End Class
End Namespace
