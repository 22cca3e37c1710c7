' Reads and writes air-transport carta porte records kept in a "book" whose header table name is
' looked up at run time from the book name. GetEntityObject resolves that table through
' CLS_MAESTRA, fetches one row by document number and hands it to GetEntityHeader, which copies
' the columns into a CLS_CartaPorteTransporteAereo_Info. Insert and Update go the other way:
' GetHeaderFieldValues flattens the object into name, value and type triples, which go to the book
' functions with no detail list. ConnectionString must be usable before any call, either copied
' from the global configuration by the constructor or set by the caller. Each method catches
' errors and rethrows a new exception whose message starts with its own name.
Imports CartaPorteCore.EntityObjects

Namespace DataLayer
    Public Class CLS_CartaPorteTransporteAereo_DAL

#Region "Properties"

        ''' <summary>
        ''' Book key used both to resolve the header table name and as the target of InsertinBook
        ''' and UpdateinBook.
        ''' </summary>
        Private Const m_BookName As String = "CartaPorteTransporteAereo"

        ''' <summary>
        ''' Stays Nothing after construction unless the global configuration holds a non-empty
        ''' system connection string, so callers may need to assign it themselves.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Every method reads the book through this Overridable property rather than the constant,
        ''' so a derived class that overrides it sends the same column mapping to another book.
        ''' </summary>
        Public Overridable ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

#End Region

#Region "Constructores"

        Public Sub New()
            ' AndAlso short-circuits, so SystemConnectionString is only read once CONFIG is known
            ' not to be Nothing.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso
                Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns Nothing when no row matches; any failure, including a missing table name, comes
        ''' back as an exception prefixed "GetEntityObject: ".
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteTransporteAereo_Info
            Try
                Dim l_DAL_Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                l_DAL_Maestra.ConnectionString = Me.ConnectionString
                ' The header table is not hard-coded: each call looks it up by book name using
                ' this instance's connection string.
                Dim l_NombreTablaEncabezado As String = l_DAL_Maestra.GetHeaderTableName(BookName)

                ' A blank name means the book lookup gave nothing usable; stopping here keeps the
                ' query from being built with an empty table name.
                If String.IsNullOrWhiteSpace(l_NombreTablaEncabezado) Then
                    Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
                End If

                ' The NUM_DOC > 0 filter means an Id of zero or below never matches and yields
                ' Nothing; for Id = 15 the query ends with "NUM_DOC > 0 and NUM_DOC = 15".
                Dim l_Expresion1 As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", l_NombreTablaEncabezado, Id)

                Dim l_Datatable As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(l_Expresion1, Me.ConnectionString)

                ' A missing table or an empty result gives Nothing rather than an error; only the
                ' first row is used, and the query already limits it to one.
                If l_Datatable IsNot Nothing AndAlso l_Datatable.Rows.Count > 0 Then
                    Return GetEntityHeader(l_Datatable.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ' Only the message is carried over, so the original stack trace and inner
                ' exception are lost; nested failures read like "GetEntityObject: GetEntityHeader:
                ' ...".
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Public so a caller holding its own DataRow can reuse the mapping; every column named
        ''' below must exist in the row's table, or Row.Item throws and the error is rewrapped.
        ''' </summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_CartaPorteTransporteAereo_Info
            Try
                If Row Is Nothing Then Return Nothing

                ' Columns that hold DBNull are skipped, so those properties keep whatever initial
                ' value the Info object has.
                Dim l_EntityObject As New CLS_CartaPorteTransporteAereo_Info

                With l_EntityObject
                    ' NUM_DOC becomes Id, the same key Update later passes to UpdateinBook to pick
                    ' the record.
                    If Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = CInt(Row.Item("NUM_DOC"))
                    If Not IsDBNull(Row.Item("OperacionBookId")) Then .OperacionBookId = CInt(Row.Item("OperacionBookId"))
                    If Not IsDBNull(Row.Item("OperacionId")) Then .OperacionId = CInt(Row.Item("OperacionId"))
                    ' CInt throws when the stored value cannot be converted to an integer, and
                    ' that surfaces as a "GetEntityHeader: " error.
                    If Not IsDBNull(Row.Item("CartaPorteId")) Then .CartaPorteId = CInt(Row.Item("CartaPorteId"))
                    ' CStr also accepts non-string column values, converting them to their text
                    ' form.
                    If Not IsDBNull(Row.Item("PermisoSCT")) Then .PermisoSCT = CStr(Row.Item("PermisoSCT"))
                    If Not IsDBNull(Row.Item("NumPermisoSCT")) Then .NumPermisoSCT = CStr(Row.Item("NumPermisoSCT"))
                    If Not IsDBNull(Row.Item("MatriculaAeronave")) Then .MatriculaAeronave = CStr(Row.Item("MatriculaAeronave"))
                    If Not IsDBNull(Row.Item("NombreAseguradora")) Then .NombreAseguradora = CStr(Row.Item("NombreAseguradora"))
                    If Not IsDBNull(Row.Item("NumPolizaSeguro")) Then .NumPolizaSeguro = CStr(Row.Item("NumPolizaSeguro"))
                    If Not IsDBNull(Row.Item("NumeroGuia")) Then .NumeroGuia = CStr(Row.Item("NumeroGuia"))
                    If Not IsDBNull(Row.Item("LugarContrato")) Then .LugarContrato = CStr(Row.Item("LugarContrato"))
                    If Not IsDBNull(Row.Item("RFCTransportista")) Then .RFCTransportista = CStr(Row.Item("RFCTransportista"))
                    If Not IsDBNull(Row.Item("NombreTransportista")) Then .NombreTransportista = CStr(Row.Item("NombreTransportista"))
                    If Not IsDBNull(Row.Item("NumRegIdTribTransportista")) Then .NumRegIdTribTransportista = CStr(Row.Item("NumRegIdTribTransportista"))
                    If Not IsDBNull(Row.Item("CodigoTransportista")) Then .CodigoTransportista = CStr(Row.Item("CodigoTransportista"))
                    If Not IsDBNull(Row.Item("ResidenciaFiscalTransportista")) Then .ResidenciaFiscalTransportista = CStr(Row.Item("ResidenciaFiscalTransportista"))
                    If Not IsDBNull(Row.Item("RFCEmbarcador")) Then .RFCEmbarcador = CStr(Row.Item("RFCEmbarcador"))
                    If Not IsDBNull(Row.Item("NombreEmbarcador")) Then .NombreEmbarcador = CStr(Row.Item("NombreEmbarcador"))
                    If Not IsDBNull(Row.Item("NumRegIdTribEmbarcador")) Then .NumRegIdTribEmbarcador = CStr(Row.Item("NumRegIdTribEmbarcador"))
                    If Not IsDBNull(Row.Item("ResidenciaFiscalEmbarcador")) Then .ResidenciaFiscalEmbarcador = CStr(Row.Item("ResidenciaFiscalEmbarcador"))
                    If Not IsDBNull(Row.Item("ComprobanteId")) Then .ComprobanteId = CInt(Row.Item("ComprobanteId"))

                End With

                Return l_EntityObject
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever InsertinBook returns; a Nothing argument throws inside the Try and
        ''' comes back as "Insert: No se recibió el parámetro correcto".
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_CartaPorteTransporteAereo_Info) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    'Iniciar la lista del encabezado
                    Dim Header As List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) = GetHeaderFieldValues(EntityObject)
                    ' Nothing is passed as the detail list, so only header fields are written.
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, Header, Nothing, ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim l_ErrorMessage As String = String.Format("Insert: {0}", ex.Message)
                ' The message is written to the console before rethrowing, so it is visible even
                ' if the caller swallows the exception.
                Console.WriteLine(l_ErrorMessage)
                Throw New Exception(l_ErrorMessage)
            End Try
        End Function

        ''' <summary>
        ''' The record is chosen by EntityObject.Id; the full field list is sent, so every mapped
        ''' column gets the object's current value, including Nothing strings.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_CartaPorteTransporteAereo_Info) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    'Iniciar la lista del encabezado
                    Dim Header As List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) = GetHeaderFieldValues(EntityObject)
                    ' Id is not in the header list; it goes to UpdateinBook as a separate
                    ' argument.
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, Header, Nothing, EntityObject.Id, ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim l_ErrorMessage As String = String.Format("Update: {0}", ex.Message)
                Console.WriteLine(l_ErrorMessage)
                Throw New Exception(l_ErrorMessage)
            End Try
        End Function

#End Region

#Region "Metodos Privados"

        ''' <summary>
        ''' Builds the field list in the same column order GetEntityHeader reads, minus NUM_DOC;
        ''' adding a column means adding it in both places with matching names.
        ''' </summary>
        Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_CartaPorteTransporteAereo_Info) As List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Try
                Dim l_Header As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Dim l_fechaDefault As Date = New Date(1900, 1, 1)
                With EntityObject
                    ' Integer properties are sent as text, so OperacionId = 42 becomes the value
                    ' "42" tagged FieldTypeInteger, and an unset integer goes as "0".
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeInteger))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionId", CStr(.OperacionId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeInteger))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CartaPorteId", CStr(.CartaPorteId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeInteger))
                    ' String properties are passed as they are, with no trimming or null handling
                    ' here; the type tag varies by column between FieldTypeString and
                    ' FieldTypeText and should be kept as is when copying a line.
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PermisoSCT", .PermisoSCT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeString))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumPermisoSCT", .NumPermisoSCT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MatriculaAeronave", .MatriculaAeronave, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreAseguradora", .NombreAseguradora, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumPolizaSeguro", .NumPolizaSeguro, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroGuia", .NumeroGuia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LugarContrato", .LugarContrato, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCTransportista", .RFCTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeString))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreTransportista", .NombreTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTribTransportista", .NumRegIdTribTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoTransportista", .CodigoTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeString))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscalTransportista", .ResidenciaFiscalTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeString))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCEmbarcador", .RFCEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeString))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreEmbarcador", .NombreEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTribEmbarcador", .NumRegIdTribEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscalEmbarcador", .ResidenciaFiscalEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeString))
                    ' ComprobanteId follows the same CStr conversion as the other integer fields.
                    l_Header.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteId", CStr(.ComprobanteId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeInteger))

                End With

                Return l_Header
            Catch ex As Exception
                ' Any failure while building the list reaches Insert or Update with this prefix,
                ' so their messages read like "Insert: GetHeaderFieldValues: ...".
                Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
            End Try
        End Function

#End Region

    End Class
End Namespace
