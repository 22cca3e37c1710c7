' Maps one "book" record between the database and a CLS_CartaPorteAutoTransporteFederal_Info
' object, whose header row carries a list of CLS_Remolque_Info detail rows. To read,
' GetEntityObject asks CLS_MAESTRA for the book's header and detail table names, loads one header
' row by NUM_DOC and converts it with GetEntityHeader. It then loads the detail rows sharing that
' NUM_DOC and converts each one with GetEntityDetail. To write, Insert and Update flatten the
' object through GetHeaderFieldValues and GetDetailFieldValues and pass the lists to the shared
' InsertinBook or UpdateinBook functions. Every call uses ConnectionString, and every method
' rethrows failures as a new Exception prefixed with its own name.
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer

    Public Class CLS_CartaPorteAutoTransporteFederal_DAL

#Region "Declaraciones"

        ''' <summary>
        ''' This book name is the key used to look up the table names in CLS_MAESTRA and is passed
        ''' to InsertinBook and UpdateinBook, so changing it points every operation at a different
        ''' book.
        ''' </summary>
        Private Const m_BookName As String = "CartaPorteAutoTransporteFederal"
        Public Property ConnectionString As String

#End Region

        ''' <summary>
        ''' Every method reads the book name through this overridable property rather than the
        ''' constant, so a subclass can point the same mapping at another book.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        Sub New()

            ' The global connection string is copied only when the config exists and the string is
            ' non-empty; otherwise ConnectionString stays Nothing and the caller must set it
            ' before any database call.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If

        End Sub

        Public Function GetEntityObject(Id As Integer) As CLS_CartaPorteAutoTransporteFederal_Info

            Try

                ' The metadata lookup gets the same connection string, so the table names come
                ' from the database that is then queried.
                Dim _dalMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim headerTable As String = _dalMaestra.GetHeaderTableName(Me.BookName)
                Dim detailTable As String = _dalMaestra.GetDetailTableName(Me.BookName)

                ' Both names are checked before any SQL is built, so a book with no tables
                ' registered fails with a message naming the book. The header check runs first, so
                ' when both names are missing only the header message appears.
                If String.IsNullOrWhiteSpace(headerTable) Then
                    Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", Me.BookName))
                ElseIf String.IsNullOrWhiteSpace(detailTable) Then
                    Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", Me.BookName))
                End If

                ' The table name and the integer Id are formatted straight into the SQL text; for
                ' Id 57 the query ends "NUM_DOC > 0 and NUM_DOC = 57". Because of the NUM_DOC > 0
                ' condition, an Id of zero or less never matches and leads to a Nothing result.
                Dim dtBD As DataTable = SqlHelper.ExecuteDatatable(
                    String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}",
                                  headerTable, Id),
                    Me.ConnectionString)

                If dtBD IsNot Nothing AndAlso dtBD.Rows.Count > 0 Then
                    Dim entityObject As CLS_CartaPorteAutoTransporteFederal_Info = GetEntityHeader(dtBD.Rows(0))

                    ' Details are fetched by the Id read back from the header row, which equals
                    ' the argument because the header query matched NUM_DOC = Id.
                    dtBD = SqlHelper.ExecuteDatatable(
                        String.Format("Select * from {0} where NUM_DOC > 0 and NUM_DOC = {1}",
                                        detailTable, entityObject.Id),
                        Me.ConnectionString)

                    ' When there are no detail rows, Remolques is not assigned here and keeps
                    ' whatever value a new entity object starts with.
                    If dtBD IsNot Nothing AndAlso dtBD.Rows.Count > 0 Then

                        entityObject.Remolques = New List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)
                        For Each Row As DataRow In dtBD.Rows

                            entityObject.Remolques.Add(GetEntityDetail(Row))

                        Next

                    End If

                    Return entityObject
                Else
                    ' A missing header row is reported as Nothing, not as an exception.
                    Return Nothing
                End If

            Catch ex As Exception

                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))

            End Try

        End Function

        ''' <summary>
        ''' Each column is copied only when it is not DBNull, so null columns leave the property at
        ''' the value a new Info object starts with. Row.Item throws if a column is absent, so the
        ''' row must contain every column named here. The Object it returns is converted to the
        ''' property's type on assignment, and a value that cannot convert throws. Either failure is
        ''' rewrapped with this method's name.
        ''' </summary>
        Public Function GetEntityHeader(Row As DataRow) As CLS_CartaPorteAutoTransporteFederal_Info

            Try

                ' A null row returns Nothing instead of throwing, so callers must check the
                ' result.
                If Row Is Nothing Then Return Nothing

                Dim entityObject As New CLS_CartaPorteAutoTransporteFederal_Info

                With entityObject

                    If Not IsDBNull(Row.Item("NUM_DOC")) Then
                        ' NUM_DOC becomes Id, the same value Update later passes to UpdateinBook
                        ' to identify the record.
                        .Id = Row.Item("NUM_DOC")
                    End If

                    If Not IsDBNull(Row.Item("OperacionBookId")) Then
                        .OperacionBookId = Row.Item("OperacionBookId")
                    End If

                    If Not IsDBNull(Row.Item("OperacionId")) Then
                        .OperacionId = Row.Item("OperacionId")
                    End If

                    If Not IsDBNull(Row.Item("CartaPorteId")) Then
                        .CartaPorteId = Row.Item("CartaPorteId")
                    End If

                    If Not IsDBNull(Row.Item("AutoTransporteFederal")) Then
                        .AutoTransporteFederal = Row.Item("AutoTransporteFederal")
                    End If

                    If Not IsDBNull(Row.Item("PermisoSCT")) Then
                        .PermisoSCT = Row.Item("PermisoSCT")
                    End If

                    If Not IsDBNull(Row.Item("NumPermisoSCT")) Then
                        .NumPermisoSCT = Row.Item("NumPermisoSCT")
                    End If

                    If Not IsDBNull(Row.Item("NombreAseguradora")) Then
                        .NombreAseguradora = Row.Item("NombreAseguradora")
                    End If

                    If Not IsDBNull(Row.Item("NumPolizaSeguro")) Then
                        .NumPolizaSeguro = Row.Item("NumPolizaSeguro")
                    End If

                    If Not IsDBNull(Row.Item("AseguraMedAmbiente")) Then
                        .AseguraMedAmbiente = Row.Item("AseguraMedAmbiente")
                    End If

                    If Not IsDBNull(Row.Item("PolizaMedAmbiente")) Then
                        .PolizaMedAmbiente = Row.Item("PolizaMedAmbiente")
                    End If

                    If Not IsDBNull(Row.Item("AseguraCarga")) Then
                        .AseguraCarga = Row.Item("AseguraCarga")
                    End If

                    If Not IsDBNull(Row.Item("PolizaCarga")) Then
                        .PolizaCarga = Row.Item("PolizaCarga")
                    End If

                    If Not IsDBNull(Row.Item("PrimaSeguro")) Then
                        .PrimaSeguro = Row.Item("PrimaSeguro")
                    End If

                    If Not IsDBNull(Row.Item("ConfigVehicular")) Then
                        .ConfigVehicular = Row.Item("ConfigVehicular")
                    End If

                    If Not IsDBNull(Row.Item("PlacaVM")) Then
                        .PlacaVM = Row.Item("PlacaVM")
                    End If

                    If Not IsDBNull(Row.Item("AnioModeloVM")) Then
                        .AnioModeloVM = Row.Item("AnioModeloVM")
                    End If

                    If Not IsDBNull(Row.Item("PesoBrutoVehicular")) Then
                        .PesoBrutoVehicular = Row.Item("PesoBrutoVehicular")
                    End If

                    If Not IsDBNull(Row.Item("ComprobanteId")) Then
                        .ComprobanteId = Row.Item("ComprobanteId")
                    End If

                End With

                Return entityObject

            Catch ex As Exception

                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))

            End Try

        End Function

        ''' <summary>
        ''' Uses the same DBNull-guarded copy as GetEntityHeader, with the same failures when a
        ''' column is missing or cannot convert. The idDet value is read into Id, but
        ''' GetDetailFieldValues never writes it back.
        ''' </summary>
        Public Function GetEntityDetail(Row As DataRow) As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info

            Try

                If Row Is Nothing Then Return Nothing

                Dim detailObject As New CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info

                With detailObject

                    If Not IsDBNull(Row.Item("idDet")) Then
                        .Id = Row.Item("idDet")
                    End If

                    If Not IsDBNull(Row.Item("SubTipoRemolque")) Then
                        .SubTipoRemolque = Row.Item("SubTipoRemolque")
                    End If

                    If Not IsDBNull(Row.Item("Placa")) Then
                        .Placa = Row.Item("Placa")
                    End If

                End With

                Return detailObject

            Catch ex As Exception

                Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))

            End Try

        End Function

        ''' <summary>
        ''' The header and detail lists are both built before InsertinBook runs, and its return
        ''' value is passed through unchanged. A null entity throws inside the Try, so the caller
        ''' sees "Insert: No se recibió el parámetro correcto", also written to the console.
        ''' </summary>
        Public Function Insert(EntityObject As CLS_CartaPorteAutoTransporteFederal_Info) As Integer

            Try

                If EntityObject IsNot Nothing Then
                    ' When Remolques is Nothing or empty, GetDetailFieldValues yields Nothing as
                    ' the detail argument.
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.Remolques), Me.ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If

            Catch ex As Exception
                Dim mensaje As String = String.Format("Insert: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try

        End Function

        ''' <summary>
        ''' Works like Insert, except that Id is passed separately because the header field list
        ''' never includes NUM_DOC. Failures are logged to the console and rethrown with an
        ''' "Update:" prefix.
        ''' </summary>
        Public Function Update(EntityObject As CLS_CartaPorteAutoTransporteFederal_Info) As Integer

            Try

                If EntityObject IsNot Nothing Then
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Me.BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.Remolques), EntityObject.Id, Me.ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If

            Catch ex As Exception
                Dim mensaje As String = String.Format("Update: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try

        End Function

        ''' <summary>
        ''' Builds one CLS_FieldValues per header column in a fixed order. Numeric properties are
        ''' turned into strings with CStr and tagged Numerico, and the other properties are tagged
        ''' Texto or Clave. NUM_DOC is left out because the book functions receive the record key
        ''' separately.
        ''' </summary>
        Private Function GetHeaderFieldValues(EntityObject As CLS_CartaPorteAutoTransporteFederal_Info) As List(Of CLS_FieldValues)

            Try

                Dim FieldValuesList As New List(Of CLS_FieldValues)
                Dim minDate As New DateTime(1753, 1, 1)

                With EntityObject
                    ' These column names must match the ones GetEntityHeader reads, or a save
                    ' followed by a load would lose that field.
                    FieldValuesList.Add(New CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), ModEnums.FieldType.Numerico))
                    FieldValuesList.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), ModEnums.FieldType.Numerico))
                    FieldValuesList.Add(New CLS_FieldValues("CartaPorteId", CStr(.CartaPorteId), ModEnums.FieldType.Numerico))
                    FieldValuesList.Add(New CLS_FieldValues("AutoTransporteFederal", .AutoTransporteFederal, ModEnums.FieldType.Clave))
                    FieldValuesList.Add(New CLS_FieldValues("PermisoSCT", .PermisoSCT, ModEnums.FieldType.Clave))
                    FieldValuesList.Add(New CLS_FieldValues("NumPermisoSCT", .NumPermisoSCT, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("NombreAseguradora", .NombreAseguradora, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("NumPolizaSeguro", .NumPolizaSeguro, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("AseguraMedAmbiente", .AseguraMedAmbiente, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("PolizaMedAmbiente", .PolizaMedAmbiente, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("AseguraCarga", .AseguraCarga, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("PolizaCarga", .PolizaCarga, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("PrimaSeguro", CStr(.PrimaSeguro), ModEnums.FieldType.Numerico))
                    FieldValuesList.Add(New CLS_FieldValues("ConfigVehicular", .ConfigVehicular, ModEnums.FieldType.Clave))
                    FieldValuesList.Add(New CLS_FieldValues("PlacaVM", .PlacaVM, ModEnums.FieldType.Texto))
                    FieldValuesList.Add(New CLS_FieldValues("AnioModeloVM", CStr(.AnioModeloVM), ModEnums.FieldType.Numerico))
                    FieldValuesList.Add(New CLS_FieldValues("PesoBrutoVehicular", CStr(.PesoBrutoVehicular), ModEnums.FieldType.Numerico))
                    FieldValuesList.Add(New CLS_FieldValues("ComprobanteId", CStr(.ComprobanteId), ModEnums.FieldType.Numerico))
                End With

                Return FieldValuesList

            Catch ex As Exception

                Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))

            End Try

        End Function

        ''' <summary>
        ''' Produces one inner list per trailer, in list order, each with SubTipoRemolque and Placa.
        ''' For example, two trailers give an outer list holding two inner lists of two entries
        ''' each. The detail Id is not included.
        ''' </summary>
        Private Function GetDetailFieldValues(DetailsInfo As List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)) As List(Of List(Of CLS_FieldValues))

            Try

                ' A null or empty list gives Nothing rather than an empty collection, and this is
                ' how InsertinBook and UpdateinBook receive "no trailers".
                If DetailsInfo Is Nothing OrElse DetailsInfo.Count <= 0 Then Return Nothing

                Dim CollectionFieldValueList As New List(Of List(Of CLS_FieldValues))
                Dim minDate As New DateTime(1753, 1, 1)

                For Each li As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info In DetailsInfo

                    Dim FieldValuesList As New List(Of CLS_FieldValues)

                    With li
                        FieldValuesList.Add(New CLS_FieldValues("SubTipoRemolque", .SubTipoRemolque, ModEnums.FieldType.Clave))
                        FieldValuesList.Add(New CLS_FieldValues("Placa", .Placa, ModEnums.FieldType.Texto))
                    End With

                    ' Each trailer gets a fresh inner list, so entries from different trailers
                    ' never mix.
                    CollectionFieldValueList.Add(FieldValuesList)

                Next

                Return CollectionFieldValueList

            Catch ex As Exception

                Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))

            End Try

        End Function

    End Class

End Namespace
