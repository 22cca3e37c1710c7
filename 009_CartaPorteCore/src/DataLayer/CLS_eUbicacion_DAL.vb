' Reads and writes location records kept in the book named by BookName, whose header table name is
' looked up through CLS_MAESTRA on every read. Both GetEntityObject overloads run a single-row
' SELECT against that table, one by numeric NUM_DOC and one by IDUbicacion text, and pass the
' first row to GetEntityHeader, which maps its columns onto a CLS_eUbicacion_Info and an optional
' CLS_Domicilio_Info. Insert and Update work the other way: GetHeaderFieldValues flattens the
' object into name, value and type triples and hands them to the book-level InsertinBook or
' UpdateinBook routines. All methods share the ConnectionString property, which the constructor
' seeds from global configuration. Every failure is rethrown as a new exception whose message is
' prefixed with the method name, without the original exception attached.
Option Strict Off
Imports LORVAVEX.MINETRA.CoreFoundation


Namespace DataLayer
    Public Class CLS_eUbicacion_DAL
        ''' <summary>
        ''' Logical book key passed to GetHeaderTableName, InsertinBook and UpdateinBook, so
        ''' changing it points every read and write at a different book.
        ''' </summary>
        Public Const BookName As String = "eUbicaciones"
        ''' <summary>
        ''' Used by every query and write in the class; callers can assign it when the global
        ''' configuration does not supply one.
        ''' </summary>
        Public Property ConnectionString As String
        Sub New()
            ' The global value is copied only when the configuration object exists and its
            ' connection string is non-empty; otherwise ConnectionString stays Nothing until a
            ' caller sets it.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Looks up one record by NUM_DOC and returns Nothing when no row matches; because the
        ''' query also requires NUM_DOC &gt; 0, an Id of 0 or below always returns Nothing.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CartaPorteCore.EntityObjects.CLS_eUbicacion_Info
            Try

                Dim mae As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The header table name is resolved again on each call and is not cached in the
                ' class.
                Dim TableHeader As String = mae.GetHeaderTableName(BookName)

                If String.IsNullOrWhiteSpace(TableHeader) Then
                    ' This exception is caught below and rewrapped, so the caller sees the message
                    ' prefixed with "GetEntityObject: ".
                    Throw New Exception($"No se ha cargado el nombre de la tabla encabezado del book <{BookName}>")
                End If

                ' Id is an Integer, so the interpolated text can only be digits with an optional
                ' minus sign. With no ORDER BY, "top 1" leaves the choice of row to the database
                ' if several rows share the number.
                Dim Sql As String = $"Select top 1 * from {TableHeader} where NUM_DOC > 0 and NUM_DOC = {Id}"

                Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql, ConnectionString)

                ' A Nothing table and an empty table are both treated as "not found" and yield
                ' Nothing rather than an error.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return GetEntityHeader(dt.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ' Only the message is carried forward, so the inner stack trace and exception type
                ' are lost to the caller.
                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Same lookup as the Integer overload, but matched on the IDUbicacion text column; rows
        ''' with NUM_DOC of 0 or below are still excluded.
        ''' </summary>
        Public Function GetEntityObject(ByVal IDUbicacion As String) As CartaPorteCore.EntityObjects.CLS_eUbicacion_Info
            Try

                Dim mae As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableHeader As String = mae.GetHeaderTableName(BookName)

                If String.IsNullOrWhiteSpace(TableHeader) Then
                    Throw New Exception($"No se ha cargado el nombre de la tabla encabezado del book <{BookName}>")
                End If

                ' Single quotes in the value are doubled before it is placed in the quoted
                ' literal, so an input of AB'C becomes 'AB''C'. The column name is an interpolated
                ' string constant, so it is always IDUbicacion.
                Dim Sql As String = $"Select top 1 * from {TableHeader} where  NUM_DOC > 0 and {"IDUbicacion"}='{Replace(IDUbicacion, "'", "''")}'"

                Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql, ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return GetEntityHeader(dt.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Public so rows from other queries can be mapped too, but the row must contain every
        ''' column read below, because indexing a missing column throws and the error surfaces as
        ''' "GetEntityHeader: ...". A DBNull column leaves the matching property at its default
        ''' value.
        ''' </summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CartaPorteCore.EntityObjects.CLS_eUbicacion_Info
            Try
                ' A Nothing row returns Nothing without raising an error.
                If Row Is Nothing Then Return Nothing


                Dim EntityObject As New CartaPorteCore.EntityObjects.CLS_eUbicacion_Info
                Dim Domicilio As New CartaPorteCore.EntityObjects.CLS_Domicilio_Info

                With EntityObject

                    ' NUM_DOC becomes Id, which Update later uses as the key of the record to
                    ' rewrite.
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = CInt(Row("NUM_DOC"))
                    If Not IsDBNull(Row("IDUbicacion")) Then .IDUbicacion = CStr(Row("IDUbicacion"))
                    If Not IsDBNull(Row("Extranjero")) Then .Extranjero = CBool(Row("Extranjero"))
                    If Not IsDBNull(Row("RFC")) Then .RFC = CStr(Row("RFC"))
                    If Not IsDBNull(Row("Nombre")) Then .Nombre = CStr(Row("Nombre"))
                    If Not IsDBNull(Row("NumRegIdTrib")) Then .NumRegIdTrib = CStr(Row("NumRegIdTrib"))
                    If Not IsDBNull(Row("ResidenciaFiscal")) Then .ResidenciaFiscal = CStr(Row("ResidenciaFiscal"))
                    If Not IsDBNull(Row("NumEstacion")) Then .NumEstacion = CStr(Row("NumEstacion"))
                    If Not IsDBNull(Row("NombreEstacion")) Then .NombreEstacion = CStr(Row("NombreEstacion"))
                    If Not IsDBNull(Row("NavegacionTrafico")) Then
                        ' The value is trimmed and uppercased before matching, so " altura " maps
                        ' to ALTURA.
                        Dim sNavegacionTrafico As String = Row("NavegacionTrafico").ToString.Trim.ToUpper
                        Select Case sNavegacionTrafico
                            Case "ALTURA"
                                .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA

                            Case "CABOTAJE"
                                .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.CABOTAJE
                            ' Any other non-null text, for example "MIXTO", maps to SIN_DEFINIR; a
                            ' DBNull column skips the Select entirely and leaves the property at
                            ' its default.
                            Case Else
                                .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.SIN_DEFINIR
                        End Select
                    End If
                    If Not IsDBNull(Row("TipoEstacion")) Then .TipoEstacion = CStr(Row("TipoEstacion"))


                    ' Address columns fill a separate Domicilio object, which is attached to the
                    ' entity only by the check after the With block.
                    If Not IsDBNull(Row("Calle")) Then Domicilio.Calle = CStr(Row("Calle"))
                    If Not IsDBNull(Row("NumeroExterior")) Then Domicilio.NumeroExterior = CStr(Row("NumeroExterior"))
                    If Not IsDBNull(Row("NumeroInterior")) Then Domicilio.NumeroInterior = CStr(Row("NumeroInterior"))
                    If Not IsDBNull(Row("Colonia")) Then Domicilio.Colonia = CStr(Row("Colonia"))
                    If Not IsDBNull(Row("Localidad")) Then Domicilio.Localidad = CStr(Row("Localidad"))
                    If Not IsDBNull(Row("Referencia")) Then Domicilio.Referencia = CStr(Row("Referencia"))
                    If Not IsDBNull(Row("Municipio")) Then Domicilio.Municipio = CStr(Row("Municipio"))
                    If Not IsDBNull(Row("Estado")) Then Domicilio.Estado = CStr(Row("Estado"))
                    If Not IsDBNull(Row("Pais")) Then Domicilio.Pais = CStr(Row("Pais"))
                    If Not IsDBNull(Row("CodigoPostal")) Then Domicilio.CodigoPostal = CStr(Row("CodigoPostal"))


                End With

                ' The address is attached when any address column has a value. A row with every
                ' address column blank comes back with Domicilio left Nothing. Saving that object
                ' again writes empty strings to every address column.
                If Not String.IsNullOrWhiteSpace(Domicilio.Pais) OrElse Not String.IsNullOrWhiteSpace(Domicilio.Calle) OrElse
                    Not String.IsNullOrWhiteSpace(Domicilio.NumeroExterior) OrElse Not String.IsNullOrWhiteSpace(Domicilio.NumeroInterior) OrElse
                    Not String.IsNullOrWhiteSpace(Domicilio.Colonia) OrElse Not String.IsNullOrWhiteSpace(Domicilio.Localidad) OrElse
                    Not String.IsNullOrWhiteSpace(Domicilio.Referencia) OrElse Not String.IsNullOrWhiteSpace(Domicilio.Municipio) OrElse
                    Not String.IsNullOrWhiteSpace(Domicilio.Estado) OrElse Not String.IsNullOrWhiteSpace(Domicilio.CodigoPostal) Then
                    EntityObject.Domicilio = Domicilio
                End If

                Return EntityObject
            Catch ex As Exception
                Throw New Exception($"GetEntityHeader: {ex.Message}")
            End Try
        End Function


        ''' <summary>
        ''' Returns whatever InsertinBook returns for the new record. Only header fields are sent;
        ''' the Nothing argument stands in the place of any further field list.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CartaPorteCore.EntityObjects.CLS_eUbicacion_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then

                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, ConnectionString)

                Else
                    ' Thrown inside the Try, so it is caught below and reaches the caller as
                    ' "Insert: No se recibió el parámetro correcto".
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim sMsg As String = $"Insert: {ex.Message}"
                ' The message is written to the console before the rethrow, so it shows in console
                ' output even if the caller swallows the exception.
                Console.WriteLine(sMsg)
                Throw New Exception($"{sMsg}")
            End Try
        End Function

        ''' <summary>
        ''' Rewrites the record whose number is EntityObject.Id, which GetEntityHeader fills from
        ''' NUM_DOC. It sends the same full field list as Insert, so blank properties are written as
        ''' blank values rather than skipped.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CartaPorteCore.EntityObjects.CLS_eUbicacion_Info) As Integer
            Try

                If Not EntityObject Is Nothing Then

                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, ConnectionString)

                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim sMsg As String = $"Update: {ex.Message}"
                Console.WriteLine(sMsg)
                Throw New Exception($"{sMsg}")
            End Try
        End Function

#Region "Helper Methods"


        ''' <summary>
        ''' Builds the header field list shared by Insert and Update. Each entry pairs a column name
        ''' with a string value and a FieldType that tells the book layer how to treat that value.
        ''' </summary>
        Private Function GetHeaderFieldValues(ByVal EntityObject As CartaPorteCore.EntityObjects.CLS_eUbicacion_Info) As List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

            Try
                Dim oReturn As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Dim fechavacia As New Date(1900, 1, 1)

                With EntityObject
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDUbicacion", .IDUbicacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    ' CStr of a Boolean gives "True" or "False", which is passed with type
                    ' BOOLEANO.
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Extranjero", CStr(.Extranjero), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEANO))
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Nombre", .Nombre, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumEstacion", .NumEstacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreEstacion", .NombreEstacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                    ' NavegacionTrafico is added only for ALTURA or CABOTAJE, and the enum name
                    ' written ("ALTURA" or "CABOTAJE") is exactly the text GetEntityHeader maps
                    ' back. For SIN_DEFINIR or any other value the column is absent from the list,
                    ' so the list carries no value for it.
                    If .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA OrElse .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.CABOTAJE Then oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NavegacionTrafico", .NavegacionTrafico.ToString, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoEstacion", .TipoEstacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))

                    ' A present Domicilio sends its own values, including any that are Nothing.
                    If .Domicilio IsNot Nothing Then
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Domicilio.Calle, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Domicilio.Colonia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Domicilio.Localidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Domicilio.Referencia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Domicilio.Municipio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Domicilio.Estado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Domicilio.Pais, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                    Else
                        ' With no Domicilio, each address column is still listed with an empty
                        ' string, so the list always carries the same ten address columns.
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExterior", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInterior", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                        oReturn.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                    End If
                End With
                Return oReturn
            Catch ex As Exception
                ' Errors from building the list surface to Insert or Update, which prefix their
                ' own name again, giving a message such as "Insert: GetHeaderFieldValues: ...".
                Throw New Exception($"GetHeaderFieldValues: {ex.Message}")
            End Try
        End Function

#End Region

    End Class


End Namespace
