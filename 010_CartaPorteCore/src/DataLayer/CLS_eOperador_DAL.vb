' Maps operator records between a book named "eOperadores" and CLS_eOperador_Info entities. Reads
' go through CLS_MAESTRA to resolve the book's header table, query one row by NUM_DOC, and hand
' that row to GetEntityHeader. Writes flatten the entity with GetHeaderFieldValues, and
' Functions.InsertinBook or UpdateinBook persist the result. Every public method reads the
' ConnectionString property at call time, so it must be set, by the constructor or by the caller,
' before any call. Errors are rethrown as new exceptions whose message is prefixed with the method
' name, so nested calls produce messages such as "Insert: GetHeaderFieldValues: ...".
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace DataLayer
Public Class CLS_eOperador_DAL

    ''' <summary>
    ''' Key used both to look up the header table name and to address the book on insert and update.
    ''' </summary>
    Public Const BookName As String = "eOperadores"

    Public Property ConnectionString As String

    ''' <summary>
    ''' Copies the global system connection string only when a config exists and its string is
    ''' non-empty; otherwise ConnectionString stays Nothing until a caller assigns it.
    ''' </summary>
    Sub New()
        If Not LORVAVEX.EVRERA.[GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

#Region "Get"
    ''' <summary>
    ''' Returns Nothing when no row matches. Because the query also requires NUM_DOC &gt; 0, an Id
    ''' of 0 or less always yields Nothing, for example Id = 0 gives an empty table.
    ''' </summary>
    Public Function [GetEntityObject](ByVal Id As Integer) As CLS_eOperador_Info
        Dim MasterDAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Try
            ' The table name comes from the master data for the book rather than being fixed here,
            ' so a blank result means the book is not configured and is reported before any query
            ' runs.
            Dim HeaderTable As String = MasterDAL.GetHeaderTableName(BookName)
            If String.IsNullOrWhiteSpace(HeaderTable) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            ' Id is an Integer, so it is formatted into the SQL as a plain number. "top 1" keeps
            ' the first row if NUM_DOC is duplicated.
            Dim Tabla As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTable, Id), ConnectionString)
            If Not Tabla Is Nothing AndAlso Tabla.Rows.Count > 0 Then
                Return GetEntityHeader(Tabla.Rows(0))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Every listed column must exist in the row's table, because reading a missing column through
    ''' DataRow throws, and that is reported as "GetEntityHeader: ...". Columns holding DBNull leave
    ''' the entity's property at its default.
    ''' </summary>
    Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_eOperador_Info
        Try
            If Row Is Nothing Then Return Nothing
            Dim Entity As New CLS_eOperador_Info
            ' Address columns are collected into a separate object and attached only conditionally
            ' below.
            Dim Domicilio As New CLS_Domicilio_Info
            With Entity
                If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                If Not IsDBNull(Row("Extranjero")) Then .Extranjero = Row("Extranjero")
                If Not IsDBNull(Row("RFC")) Then .RFC = Row("RFC")
                If Not IsDBNull(Row("Nombre")) Then .Nombre = Row("Nombre")
                If Not IsDBNull(Row("NumRegIdTrib")) Then .NumRegIdTrib = Row("NumRegIdTrib")
                If Not IsDBNull(Row("ResidenciaFiscal")) Then .ResidenciaFiscal = Row("ResidenciaFiscal")
                If Not IsDBNull(Row("NumLicencia")) Then .NumLicencia = Row("NumLicencia")
                If Not IsDBNull(Row("DomicilioEspecificado")) Then .DomicilioEspecificado = Row("DomicilioEspecificado")
                'direccion
                If Not IsDBNull(Row("Calle")) Then Domicilio.Calle = Row("Calle")
                If Not IsDBNull(Row("NumeroExterior")) Then Domicilio.NumeroExterior = Row("NumeroExterior")
                If Not IsDBNull(Row("NumeroInterior")) Then Domicilio.NumeroInterior = Row("NumeroInterior")
                If Not IsDBNull(Row("Colonia")) Then Domicilio.Colonia = Row("Colonia")
                If Not IsDBNull(Row("Localidad")) Then Domicilio.Localidad = Row("Localidad")
                If Not IsDBNull(Row("Referencia")) Then Domicilio.Referencia = Row("Referencia")
                If Not IsDBNull(Row("Municipio")) Then Domicilio.Municipio = Row("Municipio")
                If Not IsDBNull(Row("Estado")) Then Domicilio.Estado = Row("Estado")
                If Not IsDBNull(Row("Pais")) Then Domicilio.Pais = Row("Pais")
                If Not IsDBNull(Row("CodigoPostal")) Then Domicilio.CodigoPostal = Row("CodigoPostal")

            End With
            'Domicilio
            If Not String.IsNullOrWhiteSpace(Domicilio.Pais) Then
                Entity.Domicilio = Domicilio
            End If

            Return Entity
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
        End Try
    End Function

#End Region

#Region "Save"
    ''' <summary>
    ''' Returns whatever Functions.InsertinBook returns. The message is written to the console and
    ''' then rethrown with an "Insert:" prefix.
    ''' </summary>
    Public Function [Insert](ByVal EntityObject As CLS_eOperador_Info) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception("No se recibió el parámetro correcto")
            ' Passed as Nothing, so only header fields are sent to the book call.
            Dim HeaderFieldsValue As List(Of List(Of CLS_FieldValues)) = Nothing
            Return Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), HeaderFieldsValue, ConnectionString)
        Catch ex As Exception
            Dim sMsg As String = String.Format("Insert: {0}", ex.Message)
            System.Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' The record is addressed by EntityObject.Id, so the entity must carry the NUM_DOC it was
    ''' loaded with.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_eOperador_Info) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception("No se recibió el parámetro correcto")
            Dim HeaderFieldsValue As List(Of List(Of CLS_FieldValues)) = Nothing
            Return Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), HeaderFieldsValue, EntityObject.Id, ConnectionString)
        Catch ex As Exception
            Dim sMsg As String = String.Format("Update: {0}", ex.Message)
            System.Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Builds the column and value list shared by Insert and Update. Id is not included, because
    ''' Update passes it separately.
    ''' </summary>
    Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_eOperador_Info) As List(Of CLS_FieldValues)
        Try
            Dim Fields As New List(Of CLS_FieldValues)
            Dim RefDate As New Date(1900, 1, 1)
            With EntityObject

                ' Flag properties are sent as text through CStr, tagged FieldType.Boolean for the
                ' book layer to interpret.
                Fields.Add(New CLS_FieldValues("Extranjero", CStr(.Extranjero), FieldType.Boolean))
                Fields.Add(New CLS_FieldValues("RFC", .RFC, FieldType.Text))
                Fields.Add(New CLS_FieldValues("Nombre", .Nombre, FieldType.String))
                Fields.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, FieldType.String))
                Fields.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, FieldType.Text))
                Fields.Add(New CLS_FieldValues("NumLicencia", .NumLicencia, FieldType.String))
                Fields.Add(New CLS_FieldValues("DomicilioEspecificado", CStr(.DomicilioEspecificado), FieldType.Boolean))
                ' All ten address columns are always sent. When Domicilio is Nothing each one is
                ' written as "", so an update clears any stored address. Combined with the Pais
                ' check in GetEntityHeader, loading a row with blank Pais and saving it again
                ' blanks that row's other address columns.
                If Not .Domicilio Is Nothing Then
                    Fields.Add(New CLS_FieldValues("Calle", .Domicilio.Calle, FieldType.String))
                    Fields.Add(New CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, FieldType.String))
                    Fields.Add(New CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, FieldType.String))
                    Fields.Add(New CLS_FieldValues("Colonia", .Domicilio.Colonia, FieldType.String))
                    Fields.Add(New CLS_FieldValues("Localidad", .Domicilio.Localidad, FieldType.String))
                    Fields.Add(New CLS_FieldValues("Referencia", .Domicilio.Referencia, FieldType.String))
                    Fields.Add(New CLS_FieldValues("Municipio", .Domicilio.Municipio, FieldType.String))
                    Fields.Add(New CLS_FieldValues("Estado", .Domicilio.Estado, FieldType.String))
                    Fields.Add(New CLS_FieldValues("Pais", .Domicilio.Pais, FieldType.Text))
                    Fields.Add(New CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, FieldType.String))
                Else
                    Fields.Add(New CLS_FieldValues("Calle", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("NumeroExterior", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("NumeroInterior", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("Colonia", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("Localidad", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("Referencia", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("Municipio", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("Estado", "", FieldType.String))
                    Fields.Add(New CLS_FieldValues("Pais", "", FieldType.Text))
                    Fields.Add(New CLS_FieldValues("CodigoPostal", "", FieldType.String))
                End If
            End With
            Return Fields
        Catch ex As Exception
            Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
        End Try
    End Function
#End Region


End Class
End Namespace
