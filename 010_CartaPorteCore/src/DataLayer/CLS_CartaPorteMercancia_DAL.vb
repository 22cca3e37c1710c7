' Reads and writes one cargo record, stored as a header row with a list of detail rows, through
' the eBOOK data layer under the book name "CartaPorteMercancia". GetEntityObject asks CLS_MAESTRA
' for the book's header and detail table names, reads the header row by NUM_DOC, and then reads
' the detail rows with the same NUM_DOC. It maps the header row with GetEntityHeader and each
' detail row with GetEntityDetail. Insert and Update go the other way: the private builders turn
' the entity into field/value lists, and InsertinBook or UpdateinBook write them. Every method
' needs ConnectionString, which the constructor fills from the global configuration when it is
' available.
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
''' <summary>
''' Clase de acceso a datos de la entidad <see cref="CLS_CartaPorteMercancia_Info" />.
''' </summary>
Public Class CLS_CartaPorteMercancia_DAL

#Region " Atributos "

    ''' <summary>Nombre del book para la manipulación mediante el Data Layer.</summary>
    Const m_BookName As String = "CartaPorteMercancia"

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Obtiene o establece la cadena de conexión que se usará durante
    ''' toda la ejecución de los métodos de la instancia actual.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>Obtiene el nombre del book a utilizar.</summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            ' Every query and write in the class goes through this property rather than the
            ' constant, so a derived class that overrides it sends all of them to a different
            ' book.
            Return m_BookName
        End Get
    End Property

#End Region

#Region " Constructores "

    ''' <summary>
    ''' Constructor para la clase <see cref="CLS_CartaPorteMercancia_DAL" />.
    ''' </summary>
    Public Sub New()
        ' Obteniendo la conexión por defecto
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            ' If the global configuration is missing or its connection string is empty,
            ' ConnectionString stays Nothing, and the caller must set it before calling any
            ' method.
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

#End Region

#Region " Métodos "

#Region " GetEntity... "

    ''' <summary>
    ''' Obtiene un contenedor de datos con la informacion de un registro
    ''' identificado por el parámetro <paramref name="Id" />
    ''' de la base de datos.
    ''' </summary>
    ''' <param name="Id">Identificador único de la tabla.</param>
    Public Function GetEntityObject(Id As Integer) As CLS_CartaPorteMercancia_Info
        ' Any failure below, including the table-name checks, is caught and rethrown with the
        ' method name in front. A nested failure therefore reads like "GetEntityObject:
        ' GetEntityHeader: ...".
        Try
            ' A new CLS_MAESTRA is built on each call and given this instance's connection string,
            ' so it looks up table names in the same database the queries use.
            Dim _Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }

            ' The book name resolves to two physical tables, one for the header and one for the
            ' details; both are needed before any query runs.
            Dim HeaderTable = _Maestra.GetHeaderTableName(BookName)
            Dim DetailTable = _Maestra.GetDetailTableName(BookName)

            ' A blank name for either table stops the method before it touches the data. The
            ' message is then wrapped, for example as "GetEntityObject: No se ha cargado el nombre
            ' de la tabla encabezado del book <CartaPorteMercancia>".
            If String.IsNullOrWhiteSpace(HeaderTable) Then
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            If String.IsNullOrWhiteSpace(DetailTable) Then
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", BookName))
            End If

            ' Consulto el encabezado
            Dim Table = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTable, Id), ConnectionString)
            ' The header query matches only NUM_DOC > 0 and equal to Id, and keeps the top row. An
            ' Id of 0 or below can never match, so it reaches the Return Nothing further down.
            If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then

                ' Encabezado 
                Dim EntityObject = GetEntityHeader(Table.Rows(0))

                ' The detail query uses the Id mapped from the header row's NUM_DOC. The filter
                ' above makes that value equal to the Id argument.
                Table = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", DetailTable, EntityObject.Id), ConnectionString)

                ' With no detail rows, CantidadesTransportadas is not assigned here and keeps
                ' whatever the entity's constructor gave it. Callers should not assume it holds
                ' items.
                If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then

                    ' The list is created fresh only when detail rows exist, then filled in query
                    ' order.
                    EntityObject.CantidadesTransportadas = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)

                    For Each _Row As DataRow In Table.Rows
                        EntityObject.CantidadesTransportadas.Add(GetEntityDetail(_Row))
                    Next
                End If

                Return EntityObject
            End If

            ' Reached only when the header query returns no rows.
            Return Nothing
        Catch ex As Exception
            ' The new exception carries only the text of the original message, so the original
            ' exception type is not passed on to the caller.
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Obtiene un contenedor de datos con la informacion de un header
    ''' a partir de la fila de una tabla ADO.NET.
    ''' </summary>
    ''' <param name="Row">Objeto <see cref="DataRow" /> que contiene los datos del header.</param>
    Public Function GetEntityHeader(Row As DataRow) As CLS_CartaPorteMercancia_Info
        ' Failures here, such as a column missing from the row, are rethrown with the prefix
        ' "GetEntityHeader:".
        Try
            ' A null row gives Nothing rather than an error.
            If Row Is Nothing Then Return Nothing

            ' DetalleMercancia is created up front, so the Det* columns below always have an
            ' object to fill, even when every one of them is null.
            Dim _ReturnValue As New CLS_CartaPorteMercancia_Info() With {
                .DetalleMercancia = New CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info()
            }

            With _ReturnValue

                ' Each column follows the same pattern. A DBNull value leaves the property at its
                ' default, and any other value is assigned from the Object the row returns.
                ' Reading a column name the table does not have throws.
                If Not IsDBNull(Row("NUM_DOC")) Then
                    .Id = Row("NUM_DOC")
                End If
                If Not IsDBNull(Row("OperacionBookId")) Then
                    .OperacionBookId = Row("OperacionBookId")
                End If
                If Not IsDBNull(Row("OperacionId")) Then
                    .OperacionId = Row("OperacionId")
                End If
                If Not IsDBNull(Row("CartaPorteId")) Then
                    .CartaPorteId = Row("CartaPorteId")
                End If
                If Not IsDBNull(Row("Clave")) Then
                    .Clave = Row("Clave")
                End If
                If Not IsDBNull(Row("BienesTransportados")) Then
                    .BienesTransportados = Row("BienesTransportados")
                End If
                If Not IsDBNull(Row("ClaveSTCC")) Then
                    .ClaveSTCC = Row("ClaveSTCC")
                End If
                If Not IsDBNull(Row("Descripcion")) Then
                    .Descripcion = Row("Descripcion")
                End If
                If Not IsDBNull(Row("Cantidad")) Then
                    .Cantidad = Row("Cantidad")
                End If
                If Not IsDBNull(Row("ClaveUnidad")) Then
                    .ClaveUnidad = Row("ClaveUnidad")
                End If
                If Not IsDBNull(Row("Unidad")) Then
                    .Unidad = Row("Unidad")
                End If
                If Not IsDBNull(Row("Dimensiones")) Then
                    .Dimensiones = Row("Dimensiones")
                End If
                If Not IsDBNull(Row("MaterialPeligroso")) Then
                    .MaterialPeligroso = Row("MaterialPeligroso")
                End If
                If Not IsDBNull(Row("CveMaterialPeligroso")) Then
                    .CveMaterialPeligroso = Row("CveMaterialPeligroso")
                End If
                If Not IsDBNull(Row("Embalaje")) Then
                    .Embalaje = Row("Embalaje")
                End If
                If Not IsDBNull(Row("DescripcionEmbalaje")) Then
                    .DescripcionEmbalaje = Row("DescripcionEmbalaje")
                End If
                If Not IsDBNull(Row("PesoEnKg")) Then
                    .PesoEnKg = Row("PesoEnKg")
                End If
                If Not IsDBNull(Row("ValorMercancia")) Then
                    .ValorMercancia = Row("ValorMercancia")
                End If
                If Not IsDBNull(Row("Moneda")) Then
                    .Moneda = Row("Moneda")
                End If
                If Not IsDBNull(Row("FraccionArancelaria")) Then
                    .FraccionArancelaria = Row("FraccionArancelaria")
                End If
                If Not IsDBNull(Row("UUIDComercioExterior")) Then
                    .UUIDComercioExterior = Row("UUIDComercioExterior")
                End If
                ' The five Det* columns are flattened fields of the nested DetalleMercancia.
                ' GetHeaderFieldValues writes them back under the same names.
                If Not IsDBNull(Row("DetUnidadPeso")) Then
                    .DetalleMercancia.UnidadPeso = Row("DetUnidadPeso")
                End If
                If Not IsDBNull(Row("DetPesoBruto")) Then
                    .DetalleMercancia.PesoBruto = Row("DetPesoBruto")
                End If
                If Not IsDBNull(Row("DetPesoNeto")) Then
                    .DetalleMercancia.PesoNeto = Row("DetPesoNeto")
                End If
                If Not IsDBNull(Row("DetPesoTara")) Then
                    .DetalleMercancia.PesoTara = Row("DetPesoTara")
                End If
                If Not IsDBNull(Row("DetNumPiezas")) Then
                    .DetalleMercancia.NumPiezas = Row("DetNumPiezas")
                End If
                ' PedimentosId, GuiasIdentificacionId and ComprobanteId are plain numeric
                ' references stored on the header. They are written back as Numeric fields.
                If Not IsDBNull(Row("PedimentosId")) Then
                    .PedimentosId = Row("PedimentosId")
                End If
                If Not IsDBNull(Row("GuiasIdentificacionId")) Then
                    .GuiasIdentificacionId = Row("GuiasIdentificacionId")
                End If
                If Not IsDBNull(Row("ComprobanteId")) Then
                    .ComprobanteId = Row("ComprobanteId")
                End If

            End With

            ' The entity is returned even if every column was null, in which case it holds only
            ' defaults and an empty DetalleMercancia.
            Return _ReturnValue
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one detail row, with the same DBNull pattern as the header. The row's NUM_DOC is not
    ''' read, so the link to the header exists only through the query that fetched the row.
    ''' </summary>
    Public Function GetEntityDetail(Row As DataRow) As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
        Try
            ' A null row gives Nothing, which GetEntityObject would add to the list as is.
            If Row Is Nothing Then Return Nothing

            Dim _ReturnValue As New CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info()

            With _ReturnValue

                ' The detail key comes from the column idDet. GetDetailFieldValues never sends it
                ' back, so Id is only read here.
                If Not IsDBNull(Row("idDet")) Then
                    .Id = Row("idDet")
                End If
                If Not IsDBNull(Row("CantidadTransporta")) Then
                    .CantidadTransporta = Row("CantidadTransporta")
                End If
                If Not IsDBNull(Row("IDOrigen")) Then
                    .IDOrigen = Row("IDOrigen")
                End If
                If Not IsDBNull(Row("IDDestino")) Then
                    .IDDestino = Row("IDDestino")
                End If
                If Not IsDBNull(Row("CveTransporte")) Then
                    .CveTransporte = Row("CveTransporte")
                End If

            End With

            ' A row whose columns are all null still yields an object holding only defaults.
            Return _ReturnValue
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))
        End Try
    End Function

#End Region

#Region " Insert "

    ''' <summary>
    ''' Inserta un registro en la base de datos mediante el proceso
    ''' del DataLayer.
    ''' </summary>
    ''' <param name="EntityObject">Contenedor de datos a insertar.</param>
    Public Function Insert(EntityObject As CLS_CartaPorteMercancia_Info) As Integer

        Try

            ' Si tiene información a insertar
            If (EntityObject IsNot Nothing) Then

                ' Both field lists are built before the call, so an error while building them
                ' surfaces as "Insert: GetHeaderFieldValues: ...". When the entity has no details,
                ' Nothing is passed for the detail lists. The call's return value is passed
                ' straight back to the caller.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.CantidadesTransportadas), ConnectionString)

            Else
                ' This is thrown inside the Try, so the caller receives "Insert: No se recibió el
                ' parámetro correcto".
                Throw New Exception("No se recibió el parámetro correcto")
            End If

        Catch ex As Exception
            Dim _Message = String.Format("Insert: {0}", ex.Message)
            ' The prefixed message is written to the console before it is rethrown, so it shows up
            ' even if a caller swallows the exception.
            System.Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try

    End Function

#End Region

#Region " Update "

    ''' <summary>
    ''' Actualiza un registro en la base de datos mediante el proceso
    ''' del DataLayer.
    ''' </summary>
    ''' <param name="EntityObject">Contenedor de datos a actualizar.</param>
    Public Function Update(EntityObject As CLS_CartaPorteMercancia_Info) As Integer

        Try

            ' Si tiene información a actualizar
            If (EntityObject IsNot Nothing) Then

                ' Same field lists as Insert. EntityObject.Id, which GetEntityHeader mapped from
                ' NUM_DOC, names the record to update. Id is not part of the field list itself.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.CantidadesTransportadas), EntityObject.Id, ConnectionString)

            Else
                ' This is caught by the Try below and reaches the caller as "Update: No se recibió
                ' el parámetro correcto".
                Throw New Exception("No se recibió el parámetro correcto")
            End If

        Catch ex As Exception
            Dim _Message = String.Format("Update: {0}", ex.Message)
            ' The message is printed before the rethrow, as in Insert.
            System.Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try

    End Function

#End Region

#End Region

#Region " Métodos Privados "

#Region " GetFieldValues "

    ''' <summary>
    ''' Obtiene la colección de campos y valores a insertar o actualizar
    ''' en el DataLayer.
    ''' </summary>
    ''' <param name="EntityObject">Objeto que contiene la información.</param>
    Private Function GetHeaderFieldValues(EntityObject As CLS_CartaPorteMercancia_Info) As List(Of CLS_FieldValues)
        ' Builds one CLS_FieldValues per header column. Each name matches the column read in
        ' GetEntityHeader, and the FieldType tells the book layer what kind of value it holds.
        Try

            Dim _Fields As New List(Of CLS_FieldValues)
            Dim _MinDate = New Date(1753, 1, 1)

            With EntityObject
                ' Id is deliberately absent from this list. Update passes it separately, and
                ' NUM_DOC is never written as a field.
                _Fields.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                _Fields.Add(New CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                _Fields.Add(New CLS_FieldValues("CartaPorteId", .CartaPorteId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                _Fields.Add(New CLS_FieldValues("Clave", .Clave, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("BienesTransportados", .BienesTransportados, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("ClaveSTCC", .ClaveSTCC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                _Fields.Add(New CLS_FieldValues("Cantidad", .Cantidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                _Fields.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("Unidad", .Unidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                _Fields.Add(New CLS_FieldValues("Dimensiones", .Dimensiones, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' MaterialPeligroso is the only Bit field. The text columns are split between
                ' VarChar and Text, matching how each one is declared here.
                _Fields.Add(New CLS_FieldValues("MaterialPeligroso", .MaterialPeligroso, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bit))
                _Fields.Add(New CLS_FieldValues("CveMaterialPeligroso", .CveMaterialPeligroso, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("Embalaje", .Embalaje, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("DescripcionEmbalaje", .DescripcionEmbalaje, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                _Fields.Add(New CLS_FieldValues("PesoEnKg", .PesoEnKg, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                _Fields.Add(New CLS_FieldValues("ValorMercancia", .ValorMercancia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                _Fields.Add(New CLS_FieldValues("Moneda", .Moneda, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("FraccionArancelaria", .FraccionArancelaria, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                _Fields.Add(New CLS_FieldValues("UUIDComercioExterior", .UUIDComercioExterior, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                _Fields.Add(New CLS_FieldValues("ComprobanteId", .ComprobanteId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' When DetalleMercancia is Nothing, the five Det* columns are still sent, as an
                ' empty string and four zeros. The header field set is therefore the same size in
                ' both branches: 20 leading fields, 5 Det* fields and 2 trailing fields.
                If (.DetalleMercancia IsNot Nothing) Then
                    _Fields.Add(New CLS_FieldValues("DetUnidadPeso", .DetalleMercancia.UnidadPeso, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                    _Fields.Add(New CLS_FieldValues("DetPesoBruto", .DetalleMercancia.PesoBruto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    _Fields.Add(New CLS_FieldValues("DetPesoNeto", .DetalleMercancia.PesoNeto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    _Fields.Add(New CLS_FieldValues("DetPesoTara", .DetalleMercancia.PesoTara, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    _Fields.Add(New CLS_FieldValues("DetNumPiezas", .DetalleMercancia.NumPiezas, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                Else
                    _Fields.Add(New CLS_FieldValues("DetUnidadPeso", "", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                    _Fields.Add(New CLS_FieldValues("DetPesoBruto", 0, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    _Fields.Add(New CLS_FieldValues("DetPesoNeto", 0, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    _Fields.Add(New CLS_FieldValues("DetPesoTara", 0, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    _Fields.Add(New CLS_FieldValues("DetNumPiezas", 0, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                End If
                ' These two references are appended after the Det* block in both branches.
                _Fields.Add(New CLS_FieldValues("PedimentosId", .PedimentosId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                _Fields.Add(New CLS_FieldValues("GuiasIdentificacionId", .GuiasIdentificacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
            End With

            ' The list is in the order the fields were added above.
            Return _Fields
        Catch ex As Exception
            Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds one inner field list per detail item. The outer list keeps the order of
    ''' CantidadesTransportadas.
    ''' </summary>
    Private Function GetDetailFieldValues(DetailsInfo As List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)) As List(Of List(Of CLS_FieldValues))
        Try
            ' A null or empty detail list returns Nothing rather than an empty list, and Insert
            ' and Update pass that Nothing on unchanged.
            If (DetailsInfo Is Nothing OrElse DetailsInfo.Count <= 0) Then Return Nothing

            Dim _Fields As New List(Of List(Of CLS_FieldValues))
            Dim _MinDate = New Date(1753, 1, 1)

            ' Items are not checked for Nothing, so a null item makes the With block throw. That
            ' error is rethrown with the prefix "GetDetailFieldValues:".
            For Each _Detail In DetailsInfo

                Dim _DetailFields = New List(Of CLS_FieldValues)

                With _Detail
                    ' Only four columns are written per detail. idDet is not among them, and
                    ' NUM_DOC is not sent here either.
                    _DetailFields.Add(New CLS_FieldValues("CantidadTransporta", .CantidadTransporta, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    _DetailFields.Add(New CLS_FieldValues("IDOrigen", .IDOrigen, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                    _DetailFields.Add(New CLS_FieldValues("IDDestino", .IDDestino, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                    _DetailFields.Add(New CLS_FieldValues("CveTransporte", .CveTransporte, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.VarChar))
                End With

                ' Each inner list becomes one entry, so three detail items produce three inner
                ' lists of four fields each.
                _Fields.Add(_DetailFields)
            Next

            Return _Fields
        Catch ex As Exception
            Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))
        End Try
    End Function

#End Region

#End Region

End Class
End Namespace
