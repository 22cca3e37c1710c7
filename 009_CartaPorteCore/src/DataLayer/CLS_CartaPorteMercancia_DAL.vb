' Loads and saves one "CartaPorteMercancia" book record, made of one header row plus any number of
' detail rows. On the read side, GetEntityObject asks CLS_MAESTRA for the book's header and detail
' table names. It then reads the header row by NUM_DOC and maps it with GetEntityHeader, then
' reads every detail row with the same NUM_DOC and maps each one with GetEntityDetail. On the
' write side, Insert and Update flatten the entity with GetHeaderFieldValues and
' GetDetailFieldValues into name/value/type lists and hand them, with BookName and
' ConnectionString, to eBOOK.DataLayer.Functions. ConnectionString is the shared state every call
' depends on, so it must be set before any method is used.
Imports LORVAVEX
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace DataLayer
Public Class CLS_CartaPorteMercancia_DAL
    ''' <summary>
    ''' Book key used both to look up the table names and to address the book on insert and update.
    ''' </summary>
    Private Const m_BookName As String = "CartaPorteMercancia"
    Public Property ConnectionString As String
    ''' <summary>
    ''' Every lookup and write reads this property rather than the constant, so a subclass that
    ''' overrides it redirects all reads and writes of this class to another book.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property

    ''' <summary>
    ''' The system connection string is copied only when the global config exists and the string is
    ''' non-empty. Otherwise ConnectionString stays Nothing and the caller must assign it before
    ''' calling anything else.
    ''' </summary>
    Public Sub New()
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso
            Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

#Region " Helpers "

    ''' <summary>
    ''' Returns Nothing when no header row matches Id. When the header exists but has no detail
    ''' rows, this method never assigns CantidadesTransportadas, so it keeps whatever the entity
    ''' class gives it by default.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_CartaPorteMercancia_Info
        Try
            Dim dalMaestra_ As eBOOK.DataLayer.CLS_MAESTRA
            Dim sTableHead_ As String
            Dim sTableDetail_ As String
            dalMaestra_ = New eBOOK.DataLayer.CLS_MAESTRA
            dalMaestra_.ConnectionString = ConnectionString
            ' Table names are resolved again on every call instead of being cached, so a change in
            ' the master definition is picked up the next time this runs.
            sTableHead_ = dalMaestra_.GetHeaderTableName(BookName)
            sTableDetail_ = dalMaestra_.GetDetailTableName(BookName)

            'Validamos TableName
            If String.IsNullOrWhiteSpace(sTableHead_) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            ' Both names are required before any query runs, so a book without a detail table
            ' fails here even though the header alone could have been read.
            If String.IsNullOrWhiteSpace(sTableDetail_) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", BookName))

            Dim sSql As String
            Dim tb As DataTable
            ' Because NUM_DOC > 0 is part of the filter, an Id of 0 or below never matches and the
            ' method returns Nothing. For example, Id = 0 fails the first condition. "top 1" keeps
            ' only the first row if NUM_DOC is duplicated.
            sSql = $"Select top 1 * from {sTableHead_} where NUM_DOC > 0 and NUM_DOC = {Id}"
            tb = EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sSql, ConnectionString)
            If tb IsNot Nothing AndAlso tb.Rows.Count > 0 Then

                Dim rb As EntityObjects.CLS_CartaPorteMercancia_Info
                rb = GetEntityHeader(tb.Rows(0))

                ' The key comes from rb.Id, the NUM_DOC read back from the header row. It equals
                ' the Id argument because the header query matched on it.
                sSql = $"Select * from {sTableDetail_} where NUM_DOC > 0 and NUM_DOC = {rb.Id}"
                tb = EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sSql, ConnectionString)
                If tb IsNot Nothing AndAlso tb.Rows.Count > 0 Then
                    ' The list is created only when at least one detail row exists. Callers must
                    ' therefore handle CantidadesTransportadas not having been set by this method.
                    rb.CantidadesTransportadas = New List(Of EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)

                    Dim dr As DataRow
                    ' Rows are appended in whatever order the query returns them, since the SELECT
                    ' has no ORDER BY.
                    For Each dr In tb.Rows
                        rb.CantidadesTransportadas.Add(GetEntityDetail(dr))
                    Next
                End If

                Return rb
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' Only the message is carried forward, with the method name as a prefix, so nested
            ' failures read as a chain. For example, a bad header column gives "GetEntityObject:
            ' GetEntityHeader: <original message>". The original exception object is not attached.
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Each column is read by name, so a column missing from the row throws inside DataRow.Item and
    ''' is rewrapped below. A DBNull column leaves the property at the value the entity had after
    ''' construction. DetalleMercancia is always created first so the Det* columns have somewhere to
    ''' go.
    ''' </summary>
    Public Function GetEntityHeader(Row As DataRow) As EntityObjects.CLS_CartaPorteMercancia_Info
        Try
            If Row Is Nothing Then Return Nothing

            Dim EntityObject_ As New EntityObjects.CLS_CartaPorteMercancia_Info
            EntityObject_.DetalleMercancia = New EntityObjects.CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info

            With EntityObject_
                ' NUM_DOC becomes the entity's Id. Update later sends this same Id as the document
                ' key.
                If Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = CType(Row.Item("NUM_DOC"), Integer)
                If Not IsDBNull(Row.Item("OperacionBookId")) Then .OperacionBookId = CType(Row.Item("OperacionBookId"), Integer)
                If Not IsDBNull(Row.Item("OperacionId")) Then .OperacionId = CType(Row.Item("OperacionId"), Integer)
                If Not IsDBNull(Row.Item("CartaPorteId")) Then .CartaPorteId = CType(Row.Item("CartaPorteId"), Integer)
                If Not IsDBNull(Row.Item("Clave")) Then .Clave = CType(Row.Item("Clave"), String)
                If Not IsDBNull(Row.Item("BienesTransportados")) Then .BienesTransportados = CType(Row.Item("BienesTransportados"), String)
                If Not IsDBNull(Row.Item("ClaveSTCC")) Then .ClaveSTCC = CType(Row.Item("ClaveSTCC"), String)
                If Not IsDBNull(Row.Item("Descripcion")) Then .Descripcion = CType(Row.Item("Descripcion"), String)
                If Not IsDBNull(Row.Item("Cantidad")) Then .Cantidad = CType(Row.Item("Cantidad"), Decimal)
                If Not IsDBNull(Row.Item("ClaveUnidad")) Then .ClaveUnidad = CType(Row.Item("ClaveUnidad"), String)
                If Not IsDBNull(Row.Item("Unidad")) Then .Unidad = CType(Row.Item("Unidad"), String)
                If Not IsDBNull(Row.Item("Dimensiones")) Then .Dimensiones = CType(Row.Item("Dimensiones"), String)
                ' A non-null MaterialPeligroso value is converted with CType to Boolean.
                If Not IsDBNull(Row.Item("MaterialPeligroso")) Then .MaterialPeligroso = CType(Row.Item("MaterialPeligroso"), Boolean)
                If Not IsDBNull(Row.Item("CveMaterialPeligroso")) Then .CveMaterialPeligroso = CType(Row.Item("CveMaterialPeligroso"), String)
                If Not IsDBNull(Row.Item("Embalaje")) Then .Embalaje = CType(Row.Item("Embalaje"), String)
                If Not IsDBNull(Row.Item("DescripcionEmbalaje")) Then .DescripcionEmbalaje = CType(Row.Item("DescripcionEmbalaje"), String)
                If Not IsDBNull(Row.Item("PesoEnKg")) Then .PesoEnKg = CType(Row.Item("PesoEnKg"), Decimal)
                If Not IsDBNull(Row.Item("ValorMercancia")) Then .ValorMercancia = CType(Row.Item("ValorMercancia"), Decimal)
                If Not IsDBNull(Row.Item("Moneda")) Then .Moneda = CType(Row.Item("Moneda"), String)
                If Not IsDBNull(Row.Item("FraccionArancelaria")) Then .FraccionArancelaria = CType(Row.Item("FraccionArancelaria"), String)
                If Not IsDBNull(Row.Item("UUIDComercioExterior")) Then .UUIDComercioExterior = CType(Row.Item("UUIDComercioExterior"), String)
                ' The Det* columns live flat in the header table but map onto the nested
                ' DetalleMercancia object. GetHeaderFieldValues writes them back under the same
                ' column names.
                If Not IsDBNull(Row.Item("DetUnidadPeso")) Then .DetalleMercancia.UnidadPeso = CType(Row.Item("DetUnidadPeso"), String)
                If Not IsDBNull(Row.Item("DetPesoBruto")) Then .DetalleMercancia.PesoBruto = CType(Row.Item("DetPesoBruto"), Decimal)
                If Not IsDBNull(Row.Item("DetPesoNeto")) Then .DetalleMercancia.PesoNeto = CType(Row.Item("DetPesoNeto"), Decimal)
                If Not IsDBNull(Row.Item("DetPesoTara")) Then .DetalleMercancia.PesoTara = CType(Row.Item("DetPesoTara"), Decimal)
                ' DetNumPiezas is read as Decimal, not Integer, which matches the CStr conversion
                ' used when writing it.
                If Not IsDBNull(Row.Item("DetNumPiezas")) Then .DetalleMercancia.NumPiezas = CType(Row.Item("DetNumPiezas"), Decimal)
                If Not IsDBNull(Row.Item("PedimentosId")) Then .PedimentosId = CType(Row.Item("PedimentosId"), Integer)
                If Not IsDBNull(Row.Item("GuiasIdentificacionId")) Then .GuiasIdentificacionId = CType(Row.Item("GuiasIdentificacionId"), Integer)
                If Not IsDBNull(Row.Item("ComprobanteId")) Then .ComprobanteId = CType(Row.Item("ComprobanteId"), Integer)
            End With
            Return EntityObject_
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one detail row. idDet becomes Id, but NUM_DOC is not copied, so the link to the header
    ''' exists only through the list that holds the item.
    ''' </summary>
    Public Function GetEntityDetail(Row As DataRow) As EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
        Try
            If Row Is Nothing Then Return Nothing

            Dim EntityObject_ As New EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
            With EntityObject_
                ' Id is filled from idDet, yet GetDetailFieldValues does not send it back. Detail
                ' identity is not part of what Insert or Update pass on.
                If Not IsDBNull(Row.Item("idDet")) Then .Id = CType(Row.Item("idDet"), Integer)
                If Not IsDBNull(Row.Item("CantidadTransporta")) Then .CantidadTransporta = CType(Row.Item("CantidadTransporta"), Decimal)
                If Not IsDBNull(Row.Item("IDOrigen")) Then .IDOrigen = CType(Row.Item("IDOrigen"), String)
                If Not IsDBNull(Row.Item("IDDestino")) Then .IDDestino = CType(Row.Item("IDDestino"), String)
                If Not IsDBNull(Row.Item("CveTransporte")) Then .CveTransporte = CType(Row.Item("CveTransporte"), String)
            End With
            Return EntityObject_
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))
        End Try
    End Function

#End Region


#Region " Book Interactions "

    ''' <summary>
    ''' Returns whatever InsertinBook returns. A Nothing entity is rejected before anything is
    ''' built. The error text goes to the console and is then rethrown with the "Insert:" prefix.
    ''' </summary>
    Public Function Insert(EntityObject As EntityObjects.CLS_CartaPorteMercancia_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                ' VB evaluates the arguments left to right, so the header list is built before the
                ' detail list. When there are no details, the detail argument is Nothing rather
                ' than an empty list.
                Return eBOOK.DataLayer.Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.CantidadesTransportadas), ConnectionString)
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim sError As String = String.Format("Insert: {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as Insert, but EntityObject.Id is passed as the document key. An entity that never
    ''' got an Id, from GetEntityObject or otherwise, keeps its default key.
    ''' </summary>
    Public Function Update(EntityObject As EntityObjects.CLS_CartaPorteMercancia_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.CantidadesTransportadas), EntityObject.Id, ConnectionString)
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim sError As String = String.Format("Update: {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
    End Function

    ''' <summary>
    ''' Every value is sent as a string tagged with a field type. Numbers go through CStr, which
    ''' formats with the current culture. For example, Decimal 1.5 becomes "1,5" under a culture
    ''' that uses a comma separator. NUM_DOC is not in this list; the key reaches Update separately.
    ''' </summary>
    Private Function GetHeaderFieldValues(EntityObject As EntityObjects.CLS_CartaPorteMercancia_Info) As List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        Try
            Dim Field_Values As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Dim dtNothing As DateTime = New Date(1753, 1, 1)
            With EntityObject
                ' Integer ids are sent as they stand, so a default 0 is written as "0" rather than
                ' being left out.
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionId", CStr(.OperacionId), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CartaPorteId", CStr(.CartaPorteId), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                ' String properties are handed over without any trimming or default, exactly as
                ' the entity holds them.
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("BienesTransportados", .BienesTransportados, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveSTCC", .ClaveSTCC, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.FT_ALFANUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", CStr(.Cantidad), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveUnidad", .ClaveUnidad, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Unidad", .Unidad, eBOOK.DataLayer.ModEnums.FieldType.FT_ALFANUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Dimensiones", .Dimensiones, eBOOK.DataLayer.ModEnums.FieldType.FT_ALFANUMERIC))
                ' CStr of a Boolean yields "True" or "False", which is paired with the FT_LOGICAL
                ' type.
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MaterialPeligroso", CStr(.MaterialPeligroso), eBOOK.DataLayer.ModEnums.FieldType.FT_LOGICAL))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveMaterialPeligroso", .CveMaterialPeligroso, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Embalaje", .Embalaje, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionEmbalaje", .DescripcionEmbalaje, eBOOK.DataLayer.ModEnums.FieldType.FT_ALFANUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PesoEnKg", CStr(.PesoEnKg), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorMercancia", CStr(.ValorMercancia), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FraccionArancelaria", .FraccionArancelaria, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUIDComercioExterior", .UUIDComercioExterior, eBOOK.DataLayer.ModEnums.FieldType.FT_ALFANUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteId", CStr(.ComprobanteId), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                ' Whether or not DetalleMercancia exists, the same five Det* fields are added. A
                ' missing object becomes an empty text field and four zeros, so the header always
                ' carries the same column set.
                If .DetalleMercancia IsNot Nothing Then
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetUnidadPeso", .DetalleMercancia.UnidadPeso, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetPesoBruto", CStr(.DetalleMercancia.PesoBruto), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetPesoNeto", CStr(.DetalleMercancia.PesoNeto), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetPesoTara", CStr(.DetalleMercancia.PesoTara), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetNumPiezas", CStr(.DetalleMercancia.NumPiezas), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                Else
                    ' Empty text stands in for DetUnidadPeso when there is no DetalleMercancia to
                    ' read it from.
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetUnidadPeso", "", eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetPesoBruto", CStr(0), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetPesoNeto", CStr(0), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetPesoTara", CStr(0), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                    Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DetNumPiezas", CStr(0), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                End If
                ' These two ids are added after the Det* block. The list order follows the code
                ' order here, not the order of the column reads in GetEntityHeader.
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PedimentosId", CStr(.PedimentosId), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                Field_Values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GuiasIdentificacionId", CStr(.GuiasIdentificacionId), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
            End With
            Return Field_Values
        Catch ex As Exception
            Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds one inner list per detail item, in the source list's order, each with the same four
    ''' fields. A Nothing or empty input returns Nothing instead of an empty outer list.
    ''' </summary>
    Private Function GetDetailFieldValues(DetailsInfo As List(Of EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)) As List(Of List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues))
        Try
            If DetailsInfo IsNot Nothing AndAlso DetailsInfo.Count > 0 Then
                Dim FieldValues_ As New List(Of List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues))
                ' The outer list is created only inside this branch, so an empty input never
                ' yields an empty outer list.
                Dim dtNothing As DateTime = New Date(1753, 1, 1)
                Dim Item_ As EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
                ' A Nothing item in the list makes the first property access inside With throw.
                ' That error is rewrapped below with the "GetDetailFieldValues:" prefix.
                For Each Item_ In DetailsInfo
                    Dim DetailFieldValues_ As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With Item_
                        ' CantidadTransporta is formatted with CStr under the current culture,
                        ' like the numeric header fields.
                        DetailFieldValues_.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CantidadTransporta", CStr(.CantidadTransporta), eBOOK.DataLayer.ModEnums.FieldType.FT_NUMERIC))
                        DetailFieldValues_.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDOrigen", .IDOrigen, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                        DetailFieldValues_.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDDestino", .IDDestino, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                        DetailFieldValues_.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveTransporte", .CveTransporte, eBOOK.DataLayer.ModEnums.FieldType.FT_TEXT))
                    End With
                    ' Each item's fields stay in their own inner list, so items never share or
                    ' merge field entries.
                    FieldValues_.Add(DetailFieldValues_)
                Next
                Return FieldValues_
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
End Namespace
