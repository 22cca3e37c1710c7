' Reads and writes a federal motor-transport carta porte record through the generic book layer. A
' record is one header row plus zero or more trailer (Remolque) rows. GetEntityObject asks
' CLS_MAESTRA for the header and detail table names registered under BookName. It loads the header
' by NUM_DOC and maps it with GetEntityHeader, then maps each detail row with GetEntityDetail.
' Insert and Update go the other way: GetHeaderFieldValues and GetDetailFieldValues turn the
' entity into name/value/type lists that InsertinBook or UpdateinBook write to the same book. Each
' database call uses the ConnectionString property.
#Region "Imports"

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports CartaPorteCore.EntityObjects

#End Region

Namespace DataLayer

    Public Class CLS_CartaPorteAutoTransporteFederal_DAL

#Region "Constantes"

        ''' <summary>
        ''' Book key that drives both the table-name lookup in GetEntityObject and the target of
        ''' InsertinBook and UpdateinBook.
        ''' </summary>
        Const m_BookName As String = "CartaPorteAutoTransporteFederal"

#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Stays Nothing when the global config has no connection string, so a caller must then set
        ''' it before any read or write.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Overridable, so a derived class that returns another name changes both the tables read
        ''' and the book written.
        ''' </summary>
        Public Overridable ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

#End Region

#Region "Constructor"

        Public Sub New()

            ' Copies the connection string only when CONFIG exists and its value is non-empty;
            ' otherwise the property keeps any value set later by the caller.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If

        End Sub

#End Region

#Region "Metodos"

#Region "GetEntityObject: Recupera un objeto de la base de datos"

        ''' <summary>
        ''' Returns Nothing when no header row matches. Remolques is filled only when detail rows
        ''' exist. Any failure, including one from the mappers, is rethrown as a plain Exception
        ''' prefixed with the method name, so the original exception type is not kept.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteAutoTransporteFederal_Info

            Try

                Dim oBook As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTable As String = oBook.GetHeaderTableName(BookName)
                Dim DetailTable As String = oBook.GetDetailTableName(BookName)

                ' Both names are checked before any SQL is built, so a book with no registered
                ' tables fails here with a clear message rather than with a malformed query.
                If String.IsNullOrWhiteSpace(HeaderTable) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
                If String.IsNullOrWhiteSpace(DetailTable) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", BookName))

                ' Because of NUM_DOC > 0, an Id of 0 or below never matches and the method returns
                ' Nothing. Example: Id 15 gives "Select top 1 * from <header> where NUM_DOC > 0
                ' and NUM_DOC = 15".
                Dim stQuery As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTable, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(stQuery, ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim oEntityOBj As CLS_CartaPorteAutoTransporteFederal_Info = GetEntityHeader(dt.Rows(0))
                    ' The detail rows are selected by the Id read back from the header row, which
                    ' equals the requested Id because the header was matched on NUM_DOC.
                    stQuery = String.Format("Select * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", DetailTable, oEntityOBj.Id)
                    dt = SqlHelper.ExecuteDatatable(stQuery, ConnectionString)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' A new list is created only here, so a record without trailers keeps the
                        ' default value of Remolques from the Info class.
                        oEntityOBj.Remolques = New List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)
                        For Each dr As DataRow In dt.Rows
                            oEntityOBj.Remolques.Add(GetEntityDetail(dr))
                        Next
                    End If
                    Return oEntityOBj
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ' Exceptions nest their prefixes, e.g. a bad cast in the header mapper surfaces as
                ' "GetEntityObject: GetEntityHeader: ...".
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try

        End Function

#End Region

#Region "GetEntityObject"

        ''' <summary>
        ''' Maps one header row column by column; a DBNull column leaves its property at its
        ''' default. A column missing from the row, or a value that CType cannot convert (for
        ''' example AnioModeloVM, which is read as Decimal), throws and is rethrown with the
        ''' "GetEntityHeader: " prefix. Returns Nothing for a Nothing row.
        ''' </summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_CartaPorteAutoTransporteFederal_Info

            Try

                If Row Is Nothing Then Return Nothing
                Dim oEntityOBj As New CLS_CartaPorteAutoTransporteFederal_Info

                With oEntityOBj
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = CType(Row("NUM_DOC"), Integer)
                    If Not IsDBNull(Row("OperacionBookId")) Then .OperacionBookId = CType(Row("OperacionBookId"), Integer)
                    If Not IsDBNull(Row("OperacionId")) Then .OperacionId = CType(Row("OperacionId"), Integer)
                    If Not IsDBNull(Row("CartaPorteId")) Then .CartaPorteId = CType(Row("CartaPorteId"), Integer)
                    If Not IsDBNull(Row("AutoTransporteFederal")) Then .AutoTransporteFederal = CType(Row("AutoTransporteFederal"), String)
                    If Not IsDBNull(Row("PermisoSCT")) Then .PermisoSCT = CType(Row("PermisoSCT"), String)
                    If Not IsDBNull(Row("NumPermisoSCT")) Then .NumPermisoSCT = CType(Row("NumPermisoSCT"), String)
                    If Not IsDBNull(Row("NombreAseguradora")) Then .NombreAseguradora = CType(Row("NombreAseguradora"), String)
                    If Not IsDBNull(Row("NumPolizaSeguro")) Then .NumPolizaSeguro = CType(Row("NumPolizaSeguro"), String)
                    If Not IsDBNull(Row("AseguraMedAmbiente")) Then .AseguraMedAmbiente = CType(Row("AseguraMedAmbiente"), String)
                    If Not IsDBNull(Row("PolizaMedAmbiente")) Then .PolizaMedAmbiente = CType(Row("PolizaMedAmbiente"), String)
                    If Not IsDBNull(Row("AseguraCarga")) Then .AseguraCarga = CType(Row("AseguraCarga"), String)
                    If Not IsDBNull(Row("PolizaCarga")) Then .PolizaCarga = CType(Row("PolizaCarga"), String)
                    If Not IsDBNull(Row("PrimaSeguro")) Then .PrimaSeguro = CType(Row("PrimaSeguro"), Decimal)
                    If Not IsDBNull(Row("ConfigVehicular")) Then .ConfigVehicular = CType(Row("ConfigVehicular"), String)
                    If Not IsDBNull(Row("PlacaVM")) Then .PlacaVM = CType(Row("PlacaVM"), String)
                    If Not IsDBNull(Row("AnioModeloVM")) Then .AnioModeloVM = CType(Row("AnioModeloVM"), Decimal)
                    If Not IsDBNull(Row("ComprobanteId")) Then .ComprobanteId = CType(Row("ComprobanteId"), Integer)

                End With

                Return oEntityOBj

            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Maps a detail row to a trailer. The detail key idDet becomes Id, and only
        ''' SubTipoRemolque and Placa are read besides it. A DBNull column leaves its property at
        ''' its default.
        ''' </summary>
        Public Function GetEntityDetail(ByVal Row As DataRow) As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info

            Try

                If Row Is Nothing Then Return Nothing
                Dim oEntityOBj As New CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info

                With oEntityOBj
                    If Not IsDBNull(Row("idDet")) Then .Id = CType(Row("idDet"), Integer)
                    If Not IsDBNull(Row("SubTipoRemolque")) Then .SubTipoRemolque = CType(Row("SubTipoRemolque"), String)
                    If Not IsDBNull(Row("Placa")) Then .Placa = CType(Row("Placa"), String)

                End With

                Return oEntityOBj

            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))
            End Try

        End Function

#End Region

#Region "Insert"

        ''' <summary>
        ''' Sends the header and trailer lists to InsertinBook and returns whatever it returns. A
        ''' Nothing entity throws inside the Try, so the caller sees "Insert: No se recibió el
        ''' parámetro correcto".
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_CartaPorteAutoTransporteFederal_Info) As Integer

            Try

                If EntityObject IsNot Nothing Then
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.Remolques), ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If

            Catch ex As Exception
                ' The message goes to the console before the rethrow, so failures show up in
                ' console output even if a caller swallows the exception.
                Dim Msg As String = String.Format("Insert: {0}", ex.Message)
                System.Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

#End Region

#Region "Update"

        ''' <summary>
        ''' Same lists as Insert, plus EntityObject.Id as the document key, because the header list
        ''' never contains NUM_DOC. An entity with Id 0 still reaches UpdateinBook.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_CartaPorteAutoTransporteFederal_Info) As Integer

            Try

                If EntityObject IsNot Nothing Then
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.Remolques), EntityObject.Id, ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If

            Catch ex As Exception
                Dim Msg As String = String.Format("Update: {0}", ex.Message)
                System.Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

#End Region

#Region "Metodos Privados"

        ''' <summary>
        ''' Builds the header columns in a fixed order. NUM_DOC is left out: Insert sends none, and
        ''' Update passes it separately. Numeric properties are turned into text with CStr, and the
        ''' FieldType tag tells the book layer how each value is to be handled.
        ''' </summary>
        Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_CartaPorteAutoTransporteFederal_Info) As List(Of CLS_FieldValues)

            Try

                Dim Items As New List(Of CLS_FieldValues)
                Dim FechaNula As New Date(1753, 1, 1)

                With EntityObject

                    Items.Add(New CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsNumeric))
                    Items.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsNumeric))
                    Items.Add(New CLS_FieldValues("CartaPorteId", CStr(.CartaPorteId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsNumeric))
                    Items.Add(New CLS_FieldValues("AutoTransporteFederal", .AutoTransporteFederal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsString))
                    Items.Add(New CLS_FieldValues("PermisoSCT", .PermisoSCT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsString))
                    Items.Add(New CLS_FieldValues("NumPermisoSCT", .NumPermisoSCT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    Items.Add(New CLS_FieldValues("NombreAseguradora", .NombreAseguradora, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    Items.Add(New CLS_FieldValues("NumPolizaSeguro", .NumPolizaSeguro, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    Items.Add(New CLS_FieldValues("AseguraMedAmbiente", .AseguraMedAmbiente, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    Items.Add(New CLS_FieldValues("PolizaMedAmbiente", .PolizaMedAmbiente, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    Items.Add(New CLS_FieldValues("AseguraCarga", .AseguraCarga, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    Items.Add(New CLS_FieldValues("PolizaCarga", .PolizaCarga, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    ' CStr follows the current culture, so a PrimaSeguro of 1234.5 becomes
                    ' "1234,5" under a culture that uses a comma as the decimal separator.
                    Items.Add(New CLS_FieldValues("PrimaSeguro", CStr(.PrimaSeguro), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsNumeric))
                    Items.Add(New CLS_FieldValues("ConfigVehicular", .ConfigVehicular, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsString))
                    Items.Add(New CLS_FieldValues("PlacaVM", .PlacaVM, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))
                    Items.Add(New CLS_FieldValues("AnioModeloVM", CStr(.AnioModeloVM), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsNumeric))
                    Items.Add(New CLS_FieldValues("ComprobanteId", CStr(.ComprobanteId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsNumeric))

                End With

                Return Items

            Catch ex As Exception
                Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty list, when DetailsInfo is Nothing or empty, so
        ''' InsertinBook and UpdateinBook receive Nothing for a record without trailers.
        ''' </summary>
        Private Function GetDetailFieldValues(ByVal DetailsInfo As List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)) As List(Of List(Of CLS_FieldValues))

            Try

                If DetailsInfo IsNot Nothing AndAlso DetailsInfo.Count > 0 Then

                    Dim Row As List(Of CLS_FieldValues)
                    Dim Items As New List(Of List(Of CLS_FieldValues))
                    Dim FechaNula As New Date(1753, 1, 1)

                    For Each Det As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info In DetailsInfo
                        ' A new inner list is built for each trailer, so every detail row holds
                        ' exactly SubTipoRemolque and then Placa. The idDet key read by
                        ' GetEntityDetail is not written back.
                        Row = New List(Of CLS_FieldValues)

                        With Det
                            Row.Add(New CLS_FieldValues("SubTipoRemolque", .SubTipoRemolque, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.AsString))
                            Row.Add(New CLS_FieldValues("Placa", .Placa, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FreeText))

                        End With

                        Items.Add(Row)
                    Next

                    Return Items

                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ' Wraps any failure with the method name, like the other mappers, so a caller's
                ' message shows the full chain, such as "Insert: GetDetailFieldValues: ...".
                Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))
            End Try

        End Function

#End Region

#End Region

    End Class

End Namespace
