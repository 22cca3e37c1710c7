' Reads and writes the air-transport records of a carta porte stored in an eBOOK "book". The
' header table is found by book name through CLS_MAESTRA. GetEntityObject loads one row from it by
' document number, and GetEntityHeader maps that row's columns onto a
' CLS_CartaPorteTransporteAereo_Info. Insert and Update go the other way: GetHeaderFieldValues
' flattens the entity into a typed field list, which the shared book functions then persist. Every
' method uses the instance's ConnectionString and BookName.
Imports CartaPorteCore.EntityObjects

Namespace DataLayer
''' <summary>
''' Data-access class for one book. It holds only a connection string, so separate instances do not
''' affect each other.
''' </summary>
Public Class CLS_CartaPorteTransporteAereo_DAL
    Private Const m_BookName As String = "CartaPorteTransporteAereo"
    Public Property ConnectionString As String

    ''' <summary>
    ''' Every read and write goes through Me.BookName rather than the constant. A subclass that
    ''' overrides this property therefore redirects table lookup, inserts and updates together.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property

    Public Sub New()
        ' ConnectionString stays Nothing when the global config is missing or has an empty system
        ' connection string. In that case the caller must assign it before calling any data
        ' method.
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when no header row has this document number. For Id &lt;= 0 the NUM_DOC &gt;
    ''' 0 filter excludes every row, so the result is always Nothing.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_CartaPorteTransporteAereo_Info
        Try
            Dim MaestraDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' The physical table name is not fixed here; it is resolved at run time from the book
            ' name through the master catalogue.
            Dim HeaderTableName As String = MaestraDAL.GetHeaderTableName(Me.BookName)
            If String.IsNullOrWhiteSpace(HeaderTableName) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", Me.BookName))

            ' Example: Id 42 with header table T gives "Select top 1 * from T where NUM_DOC > 0
            ' and NUM_DOC = 42". The Id is an Integer, so only digits are formatted into the text.
            Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTableName, Id), Me.ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return Me.GetEntityHeader(dt.Rows(0))
            End If
            Return Nothing
        Catch ex As Exception
            ' Any failure, including one inside GetEntityHeader, is rethrown as a plain Exception
            ' whose message gathers the method prefixes. Example: "GetEntityObject:
            ' GetEntityHeader: <original message>".
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one header row onto a new entity. A column holding DBNull leaves the matching property
    ''' at its default. Accessing a column the row does not contain makes DataRow.Item throw, so the
    ''' row must include all 21 columns read below.
    ''' </summary>
    Public Function GetEntityHeader(Row As DataRow) As CLS_CartaPorteTransporteAereo_Info
        Try
            ' A null row yields Nothing instead of an exception, matching the "not found" result
            ' of GetEntityObject.
            If Row Is Nothing Then Return Nothing

            Dim cp_transporteAereo As New CLS_CartaPorteTransporteAereo_Info
            With cp_transporteAereo
                ' NUM_DOC becomes the entity's Id. Update later uses this value as the key of the
                ' row to change.
                If Not IsDBNull(Row.Item("NUM_DOC")) Then cp_transporteAereo.Id = CType(Row.Item("NUM_DOC"), Integer)
                If Not IsDBNull(Row.Item("OperacionBookId")) Then cp_transporteAereo.OperacionBookId = CType(Row.Item("OperacionBookId"), Integer)
                If Not IsDBNull(Row.Item("OperacionId")) Then cp_transporteAereo.OperacionId = CType(Row.Item("OperacionId"), Integer)

                If Not IsDBNull(Row.Item("CartaPorteId")) Then cp_transporteAereo.CartaPorteId = CType(Row.Item("CartaPorteId"), Integer)
                ' CType on the boxed column value requires the stored data to convert to the
                ' property's type. A failed conversion is caught and rethrown with the
                ' "GetEntityHeader:" prefix.
                If Not IsDBNull(Row.Item("PermisoSCT")) Then cp_transporteAereo.PermisoSCT = CType(Row.Item("PermisoSCT"), String)
                If Not IsDBNull(Row.Item("NumPermisoSCT")) Then cp_transporteAereo.NumPermisoSCT = CType(Row.Item("NumPermisoSCT"), String)
                If Not IsDBNull(Row.Item("MatriculaAeronave")) Then cp_transporteAereo.MatriculaAeronave = CType(Row.Item("MatriculaAeronave"), String)
                If Not IsDBNull(Row.Item("NombreAseguradora")) Then cp_transporteAereo.NombreAseguradora = CType(Row.Item("NombreAseguradora"), String)
                If Not IsDBNull(Row.Item("NumPolizaSeguro")) Then cp_transporteAereo.NumPolizaSeguro = CType(Row.Item("NumPolizaSeguro"), String)
                If Not IsDBNull(Row.Item("NumeroGuia")) Then cp_transporteAereo.NumeroGuia = CType(Row.Item("NumeroGuia"), String)
                If Not IsDBNull(Row.Item("LugarContrato")) Then cp_transporteAereo.LugarContrato = CType(Row.Item("LugarContrato"), String)
                If Not IsDBNull(Row.Item("RFCTransportista")) Then cp_transporteAereo.RFCTransportista = CType(Row.Item("RFCTransportista"), String)
                If Not IsDBNull(Row.Item("NombreTransportista")) Then cp_transporteAereo.NombreTransportista = CType(Row.Item("NombreTransportista"), String)
                If Not IsDBNull(Row.Item("NumRegIdTribTransportista")) Then cp_transporteAereo.NumRegIdTribTransportista = CType(Row.Item("NumRegIdTribTransportista"), String)
                If Not IsDBNull(Row.Item("CodigoTransportista")) Then cp_transporteAereo.CodigoTransportista = CType(Row.Item("CodigoTransportista"), String)
                If Not IsDBNull(Row.Item("ResidenciaFiscalTransportista")) Then cp_transporteAereo.ResidenciaFiscalTransportista = CType(Row.Item("ResidenciaFiscalTransportista"), String)
                If Not IsDBNull(Row.Item("RFCEmbarcador")) Then cp_transporteAereo.RFCEmbarcador = CType(Row.Item("RFCEmbarcador"), String)
                If Not IsDBNull(Row.Item("NombreEmbarcador")) Then cp_transporteAereo.NombreEmbarcador = CType(Row.Item("NombreEmbarcador"), String)
                If Not IsDBNull(Row.Item("NumRegIdTribEmbarcador")) Then cp_transporteAereo.NumRegIdTribEmbarcador = CType(Row.Item("NumRegIdTribEmbarcador"), String)
                If Not IsDBNull(Row.Item("ResidenciaFiscalEmbarcador")) Then cp_transporteAereo.ResidenciaFiscalEmbarcador = CType(Row.Item("ResidenciaFiscalEmbarcador"), String)
                ' When adding a column, it must be mapped here and also added in
                ' GetHeaderFieldValues, or it will be read but never saved (or the reverse).
                If Not IsDBNull(Row.Item("ComprobanteId")) Then cp_transporteAereo.ComprobanteId = CType(Row.Item("ComprobanteId"), Integer)
            End With

            Return cp_transporteAereo
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns whatever Integer InsertinBook produces for the new row. The entity's Id is not sent,
    ''' since GetHeaderFieldValues leaves it out.
    ''' </summary>
    Public Function Insert(EntityObject As CLS_CartaPorteTransporteAereo_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                ' Nothing is passed in the slot after the header fields, so only header values are
                ' written for this book.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, Me.GetHeaderFieldValues(EntityObject), Nothing, Me.ConnectionString)
            Else
                ' This throw is inside the Try, so a null entity surfaces to callers as "Insert:
                ' No se recibió el parámetro correcto".
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Insert: {0}", ex.Message)
            ' The message is written to the console before being rethrown. Callers receive only a
            ' new System.Exception carrying the text, not the original exception type.
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as Insert, but the target row is chosen by EntityObject.Id. An entity that was
    ''' never loaded or inserted keeps the Id default it was created with.
    ''' </summary>
    Public Function Update(EntityObject As CLS_CartaPorteTransporteAereo_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                ' The full field list is sent, so every listed column is overwritten with the
                ' entity's current values, including empty ones.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Me.BookName, Me.GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, Me.ConnectionString)
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Update: {0}", ex.Message)
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Builds the ordered list of 20 header fields shared by Insert and Update. Each entry pairs a
    ''' column name, the entity's value and a FieldType tag that the book functions receive
    ''' alongside the value. NUM_DOC/Id is deliberately absent.
    ''' </summary>
    Private Function GetHeaderFieldValues(EntityObject As CLS_CartaPorteTransporteAereo_Info) As List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        Try
            Dim values As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Dim dateDefault As New Date(1900, 1, 1)
            With EntityObject
                ' The four integer identifiers (OperacionBookId, OperacionId, CartaPorteId,
                ' ComprobanteId) are tagged FK.
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionBookId", .OperacionBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FK))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FK))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CartaPorteId", .CartaPorteId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FK))
                ' String columns tagged LookUp are PermisoSCT, RFCTransportista,
                ' CodigoTransportista and both ResidenciaFiscal fields. The remaining free-text
                ' columns are tagged Alfanumerico.
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PermisoSCT", .PermisoSCT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LookUp))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumPermisoSCT", .NumPermisoSCT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MatriculaAeronave", .MatriculaAeronave, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreAseguradora", .NombreAseguradora, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumPolizaSeguro", .NumPolizaSeguro, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroGuia", .NumeroGuia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LugarContrato", .LugarContrato, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCTransportista", .RFCTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LookUp))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreTransportista", .NombreTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTribTransportista", .NumRegIdTribTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoTransportista", .CodigoTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LookUp))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscalTransportista", .ResidenciaFiscalTransportista, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LookUp))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCEmbarcador", .RFCEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LookUp))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreEmbarcador", .NombreEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTribEmbarcador", .NumRegIdTribEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscalEmbarcador", .ResidenciaFiscalEmbarcador, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LookUp))
                ' The column names here must match those read in GetEntityHeader exactly, since
                ' both sides address the same header table by name.
                values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteId", .ComprobanteId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FK))
            End With
            Return values
        Catch ex As Exception
            ' Errors are rewrapped with this method's prefix. Under Insert or Update the message
            ' reads, for example, "Insert: GetHeaderFieldValues: <original message>".
            Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
        End Try
    End Function

End Class
End Namespace
