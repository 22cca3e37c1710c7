' Maps one location record of a book-based data store to and from CLS_CartaPorteUbicacion_Info.
' Reads ask CLS_MAESTRA for the book's header table name, fetch a single row by NUM_DOC and
' convert it with GetEntityHeader. Writes turn the entity into a list of name, value and type
' entries with GetHeaderFieldValues and pass it to the book insert or update function. All of
' these share the ConnectionString property, which the constructor fills from the global
' configuration when it can and which callers may set before any call. Each data method catches
' failures and rethrows a new Exception whose message starts with that method's name.
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CartaPorteCore.General.CLS_Enumeradores
Imports LORVAVEX
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Namespace DataLayer
    Public Class CLS_CartaPorteUbicacion_DAL

        ''' <summary>
        ''' Constant book name; it is reached only through the BookName property below.
        ''' </summary>
        Private Const m_BookName As String = "CartaPorteUbicacion"

        ''' <summary>
        ''' Stays Nothing when the global configuration is missing or its system connection string
        ''' is empty, so in that case it must be assigned before any read or write.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Header table lookup, insert and update all use this property rather than the constant,
        ''' so a subclass that overrides it sends all of them to another book.
        ''' </summary>
        Public Overridable ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        Public Sub New()
            ' Both checks must pass before anything is copied; a missing CONFIG object or a null
            ' or empty string leaves ConnectionString untouched, with no error raised here.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing when no row matches. The query also requires NUM_DOC &gt; 0, so an Id of
        ''' zero or less always yields Nothing without raising an error. Errors from the table-name
        ''' lookup or the query come back as a new Exception with a "GetEntityObject: " prefix,
        ''' which drops the original exception type.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteUbicacion_Info
            Try
                ' A new CLS_MAESTRA is built on every call and given this instance's connection
                ' string, so both the lookup and the query go to the same database.
                Dim dalMaestra As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim HeaderTable As String = dalMaestra.GetHeaderTableName(BookName)
                ' A blank name throws here, and the Catch below wraps it, so the caller sees
                ' "GetEntityObject: " followed by this message.
                If String.IsNullOrWhiteSpace(HeaderTable) Then
                    Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
                End If
                ' Id is an Integer, so it formats as plain digits; for Id 15 the WHERE clause ends
                ' with "NUM_DOC = 15". "top 1" limits the result to one row even if several rows
                ' share the number.
                Dim SQl As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTable, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQl, ConnectionString)
                ' A Nothing result or an empty table both end in the Return Nothing below.
                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return GetEntityHeader(dt.Rows(0))
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds an entity from one row and returns Nothing for a Nothing row. Every column is
        ''' read by name, so a row that lacks any of them throws, and the error is rethrown with a
        ''' "GetEntityHeader: " prefix. A DBNull value skips its assignment and leaves the property
        ''' at its default.
        ''' </summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_CartaPorteUbicacion_Info
            Try
                If Row Is Nothing Then Return Nothing
                Dim EntityObject As New CLS_CartaPorteUbicacion_Info
                ' Address columns are gathered into this separate object, and it is attached to
                ' the entity only after the check that follows the With block.
                Dim Domicilio As New CLS_Domicilio_Info

                With EntityObject
                    If Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = CType(Row.Item("NUM_DOC"), Integer)
                    If Not IsDBNull(Row.Item("OperacionBookId")) Then .OperacionBookId = CType(Row.Item("OperacionBookId"), Integer)
                    If Not IsDBNull(Row.Item("OperacionId")) Then .OperacionId = CType(Row.Item("OperacionId"), Integer)
                    If Not IsDBNull(Row.Item("CartaPorteId")) Then .CartaPorteId = CType(Row.Item("CartaPorteId"), Integer)
                    If Not IsDBNull(Row.Item("TipoUbicacion")) Then
                        ' The text is trimmed and upper-cased before matching, so " origen "
                        ' becomes ORIGEN. Any other text, including an empty string, becomes
                        ' SIN_DEFINIR, and GetHeaderFieldValues leaves that value out of the field
                        ' list it builds.
                        Select Case Row.Item("TipoUbicacion").ToString.Trim.ToUpper
                            Case "ORIGEN"
                                .TipoUbicacion = eTipoUbicacion.ORIGEN
                            Case "DESTINO"
                                .TipoUbicacion = eTipoUbicacion.DESTINO
                            Case Else
                                .TipoUbicacion = eTipoUbicacion.SIN_DEFINIR
                        End Select
                    End If
                    ' CType to Boolean needs a value that converts to a boolean; a value that does
                    ' not convert throws and is wrapped by the Catch.
                    If Not IsDBNull(Row.Item("Intermedio")) Then .Intermedio = CType(Row.Item("Intermedio"), Boolean)
                    If Not IsDBNull(Row.Item("IDUbicacion")) Then .IDUbicacion = CType(Row.Item("IDUbicacion"), String)
                    If Not IsDBNull(Row.Item("RFC")) Then .RFC = CType(Row.Item("RFC"), String)
                    If Not IsDBNull(Row.Item("Nombre")) Then .Nombre = CType(Row.Item("Nombre"), String)
                    If Not IsDBNull(Row.Item("NumRegIdTrib")) Then .NumRegIdTrib = CType(Row.Item("NumRegIdTrib"), String)
                    If Not IsDBNull(Row.Item("ResidenciaFiscal")) Then .ResidenciaFiscal = CType(Row.Item("ResidenciaFiscal"), String)
                    If Not IsDBNull(Row.Item("NumEstacion")) Then .NumEstacion = CType(Row.Item("NumEstacion"), String)
                    If Not IsDBNull(Row.Item("NombreEstacion")) Then .NombreEstacion = CType(Row.Item("NombreEstacion"), String)
                    If Not IsDBNull(Row.Item("NavegacionTrafico")) Then
                        ' Same trim and upper-case matching as TipoUbicacion: only ALTURA and
                        ' CABOTAJE are recognised, and any other non-null text becomes
                        ' SIN_DEFINIR.
                        Select Case Row.Item("NavegacionTrafico").ToString.Trim.ToUpper
                            Case "ALTURA"
                                .NavegacionTrafico = eNavegacionTrafico.ALTURA
                            Case "CABOTAJE"
                                .NavegacionTrafico = eNavegacionTrafico.CABOTAJE
                            Case Else
                                .NavegacionTrafico = eNavegacionTrafico.SIN_DEFINIR
                        End Select
                    End If
                    ' The stored value must convert to Date. When the column is DBNull, FechaHora
                    ' keeps Date's default, which falls below the 1900 cutoff used when saving.
                    If Not IsDBNull(Row.Item("FechaHora")) Then .FechaHora = CType(Row.Item("FechaHora"), Date)
                    If Not IsDBNull(Row.Item("TipoEstacion")) Then .TipoEstacion = CType(Row.Item("TipoEstacion"), String)
                    ' Converts to Decimal; a value that does not convert throws inside the Try.
                    If Not IsDBNull(Row.Item("DistanciaRecorrida")) Then .DistanciaRecorrida = CType(Row.Item("DistanciaRecorrida"), Decimal)
                    ' From here on, the address columns fill Domicilio and not the entity itself.
                    If Not IsDBNull(Row.Item("Calle")) Then Domicilio.Calle = CType(Row.Item("Calle"), String)
                    If Not IsDBNull(Row.Item("NumeroExterior")) Then Domicilio.NumeroExterior = CType(Row.Item("NumeroExterior"), String)
                    If Not IsDBNull(Row.Item("NumeroInterior")) Then Domicilio.NumeroInterior = CType(Row.Item("NumeroInterior"), String)
                    If Not IsDBNull(Row.Item("Colonia")) Then Domicilio.Colonia = CType(Row.Item("Colonia"), String)
                    If Not IsDBNull(Row.Item("Localidad")) Then Domicilio.Localidad = CType(Row.Item("Localidad"), String)
                    If Not IsDBNull(Row.Item("Referencia")) Then Domicilio.Referencia = CType(Row.Item("Referencia"), String)
                    If Not IsDBNull(Row.Item("Municipio")) Then Domicilio.Municipio = CType(Row.Item("Municipio"), String)
                    If Not IsDBNull(Row.Item("Estado")) Then Domicilio.Estado = CType(Row.Item("Estado"), String)
                    If Not IsDBNull(Row.Item("Pais")) Then Domicilio.Pais = CType(Row.Item("Pais"), String)
                    If Not IsDBNull(Row.Item("CodigoPostal")) Then Domicilio.CodigoPostal = CType(Row.Item("CodigoPostal"), String)
                    ' Extranjero and ComprobanteId go back onto the entity directly, even though
                    ' they come after the address columns.
                    If Not IsDBNull(Row.Item("Extranjero")) Then .Extranjero = CType(Row.Item("Extranjero"), Boolean)
                    If Not IsDBNull(Row.Item("ComprobanteId")) Then .ComprobanteId = CType(Row.Item("ComprobanteId"), Integer)
                End With

                ' An address is attached only when at least one of its fields is non-blank.
                ' Otherwise a later save of this entity writes empty strings to all ten address
                ' columns.
                If (Not String.IsNullOrWhiteSpace(Domicilio.Pais)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.Calle)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.NumeroExterior)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.NumeroInterior)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.Colonia)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.Localidad)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.Referencia)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.Municipio)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.Estado)) OrElse
                    (Not String.IsNullOrWhiteSpace(Domicilio.CodigoPostal)) Then
                    ' The same instance filled above is attached, so every field read from the
                    ' row, including blank ones, stays on it.
                    EntityObject.Domicilio = Domicilio
                End If

                Return EntityObject

            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever InsertinBook returns, with Nothing as its third argument. A Nothing
        ''' entity throws inside the Try, so the caller sees "Insert: " followed by the message. The
        ''' message is also written to the console before the new Exception is thrown.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_CartaPorteUbicacion_Info) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Same flow as Insert, but the record is picked by EntityObject.Id, which the field list
        ''' never includes. An entity whose Id was never set passes Integer's default of 0.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_CartaPorteUbicacion_Info) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the ordered list of column name, value and field type for both Insert and Update.
        ''' Columns whose value is undefined (TipoUbicacion, NavegacionTrafico, FechaHora) are left
        ''' out entirely instead of being sent empty. IDUbicacion, RFC, ResidenciaFiscal,
        ''' NumEstacion, TipoEstacion, NavegacionTrafico and Pais are tagged Formula, while the
        ''' other text columns are tagged Caracter.
        ''' </summary>
        Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_CartaPorteUbicacion_Info) As List(Of CLS_FieldValues)
            Try
                Dim data As New List(Of CLS_FieldValues)
                ' Lower bound for FechaHora. An unset Date is 0001-01-01, which is below it, so
                ' such a value is left out; 1900-01-01 itself is included because the test is >=.
                Dim Fecha As New Date(1900, 1, 1)

                With EntityObject

                    data.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                    data.Add(New CLS_FieldValues("OperacionId", .OperacionId, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                    data.Add(New CLS_FieldValues("CartaPorteId", .CartaPorteId, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                    ' The enum is written as its member name, for example "ORIGEN", which is
                    ' exactly the text GetEntityHeader matches when it reads the row back.
                    If .TipoUbicacion = eTipoUbicacion.ORIGEN OrElse .TipoUbicacion = eTipoUbicacion.DESTINO Then
                        data.Add(New CLS_FieldValues("TipoUbicacion", .TipoUbicacion.ToString, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                    End If
                    data.Add(New CLS_FieldValues("Intermedio", .Intermedio, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Logico))
                    data.Add(New CLS_FieldValues("IDUbicacion", .IDUbicacion, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                    data.Add(New CLS_FieldValues("RFC", .RFC, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                    data.Add(New CLS_FieldValues("Nombre", .Nombre, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                    data.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                    data.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                    data.Add(New CLS_FieldValues("NumEstacion", .NumEstacion, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                    data.Add(New CLS_FieldValues("NombreEstacion", .NombreEstacion, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                    ' Written as "ALTURA" or "CABOTAJE" so the round trip through GetEntityHeader
                    ' gives back the same value; SIN_DEFINIR adds no entry.
                    If .NavegacionTrafico = eNavegacionTrafico.ALTURA OrElse .NavegacionTrafico = eNavegacionTrafico.CABOTAJE Then
                        data.Add(New CLS_FieldValues("NavegacionTrafico", .NavegacionTrafico.ToString, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                    End If
                    If .FechaHora >= Fecha Then
                        data.Add(New CLS_FieldValues("FechaHora", .FechaHora, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                    End If
                    data.Add(New CLS_FieldValues("TipoEstacion", .TipoEstacion, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                    data.Add(New CLS_FieldValues("DistanciaRecorrida", .DistanciaRecorrida, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                    data.Add(New CLS_FieldValues("Extranjero", .Extranjero, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Logico))
                    data.Add(New CLS_FieldValues("ComprobanteId", .ComprobanteId, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                    ' When an address is present, its fields go out as they are, including Nothing
                    ' or blank values. Pais keeps the Formula tag in both branches.
                    If (.Domicilio IsNot Nothing) Then
                        data.Add(New CLS_FieldValues("Calle", .Domicilio.Calle, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Colonia", .Domicilio.Colonia, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Localidad", .Domicilio.Localidad, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Referencia", .Domicilio.Referencia, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Municipio", .Domicilio.Municipio, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Estado", .Domicilio.Estado, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Pais", .Domicilio.Pais, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                        data.Add(New CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                    Else
                        data.Add(New CLS_FieldValues("Calle", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("NumeroExterior", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("NumeroInterior", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Colonia", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Localidad", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Referencia", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Municipio", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Estado", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                        data.Add(New CLS_FieldValues("Pais", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Formula))
                        data.Add(New CLS_FieldValues("CodigoPostal", "", MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Caracter))
                    End If
                End With

                ' Entries follow the property order above rather than the table's column order;
                ' the list is returned even when several optional columns were left out.
                Return data
            Catch ex As Exception
                Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
