' Reads and writes the Carta Porte complement and its EDI header. GetComplementoCartaPorteDataSet
' loads a whole complement through one stored procedure into a DataSet of named tables. Insert,
' Update, GetHeaderFieldValues and GetEntityHeader map the EDI header entity to and from the eBOOK
' book named by BookName, using one shared set of column names. SaveComplementoCartaPorte replaces
' any complement already linked to an operation: it deletes the earlier one, saves the new header
' through the business layer, stamps the resulting CartaPorteId on every child before saving it,
' and writes the EDI header last. The CreateProcedure methods install or alter the stored
' procedures that the other methods call by name, and failures in every Try block are rethrown as
' a plain Exception carrying only the original message, prefixed with the failing method's name.
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions

Namespace DataLayer
    Public Class CLS_EDICartaPorte_DAL

        ''' <summary>
        ''' Book name passed to InsertinBook and UpdateinBook, so every header insert and update
        ''' goes to this one eBOOK book; changing it points both at another book.
        ''' </summary>
        Public Const BookName As String = "EDICartaPorte"
        ''' <summary>
        ''' Used by the SqlConnection in GetComplementoCartaPorteDataSet and by every helper call
        ''' here that takes a connection string; it is Nothing unless the constructor or a caller
        ''' sets it.
        ''' </summary>
        Private m_ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Takes the system connection string from the global configuration only when that
        ''' configuration exists and its string is non-empty; otherwise ConnectionString stays
        ''' Nothing until the caller assigns it.
        ''' </summary>
        Sub New()
            If Not LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub

#Region "Complemento carta porte"

        ''' <summary>
        ''' Returns every part of one complement in a single round trip by running
        ''' usp_GetCartaPorte, the procedure installed by CreateProcedure_GetCartaPorteById, and
        ''' naming its result sets by position.
        ''' </summary>
        Public Function GetComplementoCartaPorteDataSet(CartaPorteId As Integer) As DataSet
            Try
                Dim DS As New DataSet("ComplementoCartaPorte")

                Using Connection As New SqlClient.SqlConnection(Me.ConnectionString)
                    Using Command As New SqlClient.SqlCommand("usp_GetCartaPorte", Connection)
                        Command.CommandType = CommandType.StoredProcedure
                        Command.Parameters.AddWithValue("@CartaPorteId", CartaPorteId)

                        Using DA As New SqlClient.SqlDataAdapter(Command)
                            ' Fill adds one DataTable per result set, in the order the procedure
                            ' returns them, under default names (Table, Table1, and so on), which
                            ' the lines below replace.
                            DA.Fill(DS)
                        End Using
                    End Using
                End Using
                ' The names are tied to position, so the procedure must return at least 19 result
                ' sets in exactly this order. With fewer sets, the indexer throws and the error is
                ' rethrown below; extra sets keep their default names, and a reordered SELECT in
                ' the procedure silently mislabels tables.
                DS.Tables(0).TableName = "CartaPorte"
                DS.Tables(1).TableName = "Ubicaciones"
                DS.Tables(2).TableName = "Mercancias"
                DS.Tables(3).TableName = "CantidadesTransportadas"
                DS.Tables(4).TableName = "AutoTransporteFederal"
                DS.Tables(5).TableName = "AutoTransporteFederalRemolques"
                DS.Tables(6).TableName = "TransporteMaritimo"
                DS.Tables(7).TableName = "TransporteMaritimoContenedores"
                DS.Tables(8).TableName = "TransporteAereo"
                DS.Tables(9).TableName = "TransporteFerroviario"
                DS.Tables(10).TableName = "TransporteFerroviarioDerechosDePaso"
                DS.Tables(11).TableName = "TransporteFerroviarioCarros"
                DS.Tables(12).TableName = "TransporteFerroviarioCarrosContenedores"
                DS.Tables(13).TableName = "Operadores"
                DS.Tables(14).TableName = "Propietarios"
                DS.Tables(15).TableName = "Arrendatarios"
                DS.Tables(16).TableName = "Notificados"
                DS.Tables(17).TableName = "GuiasIdentificacion"
                DS.Tables(18).TableName = "Pedimentos"

                Return DS

            Catch ex As Exception
                ' The DataSet built so far is discarded; callers only see the message prefixed
                ' with the method name.
                Throw New Exception(String.Format("GetComplementoCartaPorteDataSet: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region "CartaPorte Header"

        'Método que agrega la instancia del objeto (que es un registro) en el Book
        Public Function Insert(ByVal EntityObject As EntityObjects.CLS_EDICartaPorte_Info) As Integer
            ' A Nothing entity is rejected before any field list is built, so InsertinBook never
            ' receives a partial record.
            Try
                If EntityObject Is Nothing Then
                    Throw New Exception("No se recibió el parámetro correcto")
                End If

                ' The field list comes from GetHeaderFieldValues, so the columns written here
                ' always match those Update writes; the result of InsertinBook is returned
                ' unchanged.
                Return InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, Me.ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("Insert: {0}", ex.Message))
            End Try
        End Function

        'Actualiza la instancia del objeto (que es un registro) en el Book
        Public Function Update(ByVal EntityObject As EntityObjects.CLS_EDICartaPorte_Info) As Integer
            Try
                ' Same guard as Insert, so a Nothing entity never reaches GetHeaderFieldValues.
                If EntityObject Is Nothing Then Throw New Exception("No se recibió el parámetro correcto")

                ' EntityObject.Id selects the record to overwrite. GetEntityHeader fills Id from
                ' the NUM_DOC column, so an entity read by it can be passed straight back here.
                Return UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, Me.ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("Update: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Removes a stored complement by running usp_DeleteComplementoCartaPorte, the procedure
        ''' installed by CreateProcedure_DeleteCartaPorte, with the id as its single parameter;
        ''' SaveComplementoCartaPorte calls it before writing a replacement.
        ''' </summary>
        Public Sub DeleteCartaPorte(CartaPorteId As Integer)
            Try
                Dim _hash As New Hashtable
                _hash.Add("@CartaPorteId", CartaPorteId)

                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteStoredProcedure("usp_DeleteComplementoCartaPorte", _hash, Me.ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("DeleteCartaPorte: {0}", ex.Message))
            End Try
        End Sub

        'Método para obtener los nombres de los campos y sus valores 
        'para guardar una instancia del objeto (que es un registro)
        Private Function GetHeaderFieldValues(EntityObject As EntityObjects.CLS_EDICartaPorte_Info) As List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            ' Builds the column list that Insert and Update hand to the eBOOK layer. Each entry
            ' pairs a book column name with the entity value and a field type, and GetEntityHeader
            ' reads the same column names back.
            Try
                Dim FieldValues As New List(Of CLS_FieldValues)

                With EntityObject
                    ' CartaPorteId, IDContratante and IDPagador are tagged AutoIncrement although
                    ' they are written from the entity. CartaPorteId holds a string, as the CStr
                    ' conversions in GetEntityHeader and SaveComplementoCartaPorte show.
                    FieldValues.Add(New CLS_FieldValues("CartaPorteID", .CartaPorteId, eBOOK.DataLayer.ModEnums.FieldType.AutoIncrement))
                    FieldValues.Add(New CLS_FieldValues("Version", .Version, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("IdentificadorUUID", .IdentificadorUUID, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("S_NumeroGuiaIdentificacion", .S_NumeroGuiaIdentificacion, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("S_DescripcionGuiaIdentificacion", .S_DescripcionGuiaIdentificacion, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' CStr formats the Decimal with the current culture. For example, 12.5 becomes
                    ' "12.5" or "12,5", and GetEntityHeader turns it back with CDec, so reads and
                    ' writes need the same culture to round-trip.
                    FieldValues.Add(New CLS_FieldValues("S_PesoGuiaIdentificacion", CStr(.S_PesoGuiaIdentificacion), eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("Instruccion", .Instruccion, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("S_RFCRemitente", .S_RFCRemitente, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("IDContratante", CStr(.IDContratante), eBOOK.DataLayer.ModEnums.FieldType.AutoIncrement))
                    FieldValues.Add(New CLS_FieldValues("IDPagador", CStr(.IDPagador), eBOOK.DataLayer.ModEnums.FieldType.AutoIncrement))
                    ' The column name is spelled SecuenciaEntraOSalidaDelPais while the property
                    ' is SecuenciaEntradaOSalidaDelPais. GetEntityHeader reads the same column
                    ' spelling, so a rename must change both methods together.
                    FieldValues.Add(New CLS_FieldValues("SecuenciaEntraOSalidaDelPais", .SecuenciaEntradaOSalidaDelPais, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' From here on, several columns drop the S_ prefix their properties carry
                    ' (NombreRemitente, ViaEntrada, ViaSalida, PaisOrigen, PaisDestino);
                    ' GetEntityHeader uses the same unprefixed names.
                    FieldValues.Add(New CLS_FieldValues("NombreRemitente", .S_NombreRemitente, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("S_NumRegIdTrib", .S_NumRegIdTrib, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("S_ResidenciaFiscal", .S_ResidenciaFiscal, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' This is the only YesNo field in the header; GetEntityHeader reads it back
                    ' with CStr.
                    FieldValues.Add(New CLS_FieldValues("S_TranspInternacional", .S_TranspInternacional, eBOOK.DataLayer.ModEnums.FieldType.YesNo))
                    FieldValues.Add(New CLS_FieldValues("S_EntradaMercancia", .S_EntradaMercancia, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("S_SalidaMercancia", .S_SalidaMercancia, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("ViaEntrada", .S_ViaEntrada, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("ViaSalida", .S_ViaSalida, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("PaisOrigen", .S_PaisOrigen, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("PaisDestino", .S_PaisDestino, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    FieldValues.Add(New CLS_FieldValues("EDICPXML", .EDICPXML, eBOOK.DataLayer.ModEnums.FieldType.Text))

                End With

                Return FieldValues

            Catch ex As Exception
                Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Turns a book row into a header entity. A Nothing row yields Nothing, and a DBNull column
        ''' leaves that property at its default value. A column missing from the row makes the
        ''' indexer throw, which is rethrown below, so the row must carry every name read here plus
        ''' NUM_DOC.
        ''' </summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CartaPorteCore.EntityObjects.CLS_EDICartaPorte_Info
            Try
                If (Row Is Nothing) Then Return Nothing

                Dim EntityObject As New CartaPorteCore.EntityObjects.CLS_EDICartaPorte_Info
                With EntityObject
                    ' NUM_DOC is not in the GetHeaderFieldValues list; it becomes the Id that
                    ' Update uses to locate the record.
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = CInt(Row("NUM_DOC"))
                    If Not IsDBNull(Row("CartaPorteID")) Then .CartaPorteId = CStr(Row("CartaPorteID"))
                    If Not IsDBNull(Row("Version")) Then .Version = CStr(Row("Version"))
                    If Not IsDBNull(Row("IdentificadorUUID")) Then .IdentificadorUUID = CStr(Row("IdentificadorUUID"))
                    If Not IsDBNull(Row("S_NumeroGuiaIdentificacion")) Then .S_NumeroGuiaIdentificacion = CStr(Row("S_NumeroGuiaIdentificacion"))
                    If Not IsDBNull(Row("S_DescripcionGuiaIdentificacion")) Then .S_DescripcionGuiaIdentificacion = CStr(Row("S_DescripcionGuiaIdentificacion"))
                    ' CDec parses a stored text value with the current culture; see the matching
                    ' CStr in GetHeaderFieldValues.
                    If Not IsDBNull(Row("S_PesoGuiaIdentificacion")) Then .S_PesoGuiaIdentificacion = CDec(Row("S_PesoGuiaIdentificacion"))
                    If Not IsDBNull(Row("Instruccion")) Then .Instruccion = CStr(Row("Instruccion"))
                    If Not IsDBNull(Row("S_RFCRemitente")) Then .S_RFCRemitente = CStr(Row("S_RFCRemitente"))
                    ' CInt needs the stored text to be a whole number; any other text throws, and
                    ' the error is rethrown with this method's name.
                    If Not IsDBNull(Row("IDContratante")) Then .IDContratante = CInt(Row("IDContratante"))
                    If Not IsDBNull(Row("IDPagador")) Then .IDPagador = CInt(Row("IDPagador"))
                    If Not IsDBNull(Row("SecuenciaEntraOSalidaDelPais")) Then .SecuenciaEntradaOSalidaDelPais = CStr(Row("SecuenciaEntraOSalidaDelPais"))
                    If Not IsDBNull(Row("NombreRemitente")) Then .S_NombreRemitente = CStr(Row("NombreRemitente"))
                    If Not IsDBNull(Row("S_NumRegIdTrib")) Then .S_NumRegIdTrib = CStr(Row("S_NumRegIdTrib"))
                    If Not IsDBNull(Row("S_ResidenciaFiscal")) Then .S_ResidenciaFiscal = CStr(Row("S_ResidenciaFiscal"))
                    If Not IsDBNull(Row("S_TranspInternacional")) Then .S_TranspInternacional = CStr(Row("S_TranspInternacional"))
                    If Not IsDBNull(Row("S_EntradaMercancia")) Then .S_EntradaMercancia = CStr(Row("S_EntradaMercancia"))
                    If Not IsDBNull(Row("S_SalidaMercancia")) Then .S_SalidaMercancia = CStr(Row("S_SalidaMercancia"))
                    If Not IsDBNull(Row("ViaEntrada")) Then .S_ViaEntrada = CStr(Row("ViaEntrada"))
                    If Not IsDBNull(Row("ViaSalida")) Then .S_ViaSalida = CStr(Row("ViaSalida"))
                    If Not IsDBNull(Row("PaisOrigen")) Then .S_PaisOrigen = CStr(Row("PaisOrigen"))
                    If Not IsDBNull(Row("PaisDestino")) Then .S_PaisDestino = CStr(Row("PaisDestino"))
                    If Not IsDBNull(Row("EDICPXML")) Then .EDICPXML = CStr(Row("EDICPXML"))
                End With

                Return EntityObject

            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region "Exportar factura como complemento carta porte"

        ''' <summary>
        ''' Writes a complement for one operation and returns the new CartaPorteId, or 0 when the
        ''' operation is already generated. Children are saved only after the header, because each
        ''' one is stamped with the header's new id first; the EDI header, when given, is inserted
        ''' last with that id.
        ''' </summary>
        Public Function SaveComplementoCartaPorte(CCartaPorte As EntityObjects.CLS_ComplementoCartaPorte_Info, EDICP As EntityObjects.CLS_EDICartaPorte_Info, operacion_info As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo) As Integer
            Try
                ' operacion_info must not be Nothing; the check reads IsGenerated before any
                ' transaction starts, so an early return of 0 leaves the database untouched.
                If operacion_info.IsGenerated Then Return 0 ' Evitar duplicidad

                ' The delete of the earlier complement and every save below run in one transaction,
                ' so a failure part way rolls back to the earlier complement.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections()
                ' Every save below runs while these connections and transactions are open; they
                ' are closed either by CloseWithCommit on success or by CloseWithRollBack in the
                ' Catch.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections.StartConnectionsAndTransactions()

                Dim Negocios_CartaPorte As New BusinessLayer.CLS_ComplementoCartaPorte_BAL
                Dim CartaPorteId As Integer = 0
                Dim ComplementoCartaPorte_Info As New EntityObjects.CLS_ComplementoCartaPorte_Info

                ' Looks up the complement already linked to this operation by its book id and
                ' record id; Nothing means this is the first save for it.
                ComplementoCartaPorte_Info = Negocios_CartaPorte.GetComplementoCartaPorteGeneral(operacion_info.BookId, operacion_info.Id)
                If ComplementoCartaPorte_Info IsNot Nothing Then
                    ' CCartaPorte takes over the earlier record's Id, which is both the id deleted
                    ' on the next line and the Id carried into Negocios_CartaPorte.Save below.
                    CCartaPorte.Id = ComplementoCartaPorte_Info.Id
                    DeleteCartaPorte(CCartaPorte.Id)
                End If

                'GUARDA DATOS EN LOS EBOOKS
                CartaPorteId = Negocios_CartaPorte.Save(CCartaPorte)

                'Guardamos las ubicaciones (remitente, destinatario, etc)
                If CCartaPorte.Ubicaciones IsNot Nothing Then
                    ' Each location gets the new CartaPorteId before its own save, linking it to
                    ' the header just written.
                    Dim Negocio As New BusinessLayer.CLS_CartaPorteUbicacion_BAL
                    For Each Ubicacion In CCartaPorte.Ubicaciones
                        Ubicacion.CartaPorteId = CartaPorteId
                        Negocio.Save(Ubicacion)
                    Next
                End If

                ' Goods follow the same pattern: stamp the header id, then save each one through
                ' its own business class.
                If CCartaPorte.Mercancias IsNot Nothing Then
                    Dim Negocio As New BusinessLayer.CLS_CartaPorteMercancia_BAL
                    For Each Mercancia In CCartaPorte.Mercancias
                        Mercancia.CartaPorteId = CartaPorteId
                        Negocio.Save(Mercancia)
                    Next
                End If

                'Figura Transporte
                If CCartaPorte.FiguraTransporte IsNot Nothing Then
                    ' The four lists are read with Count and no null check, so whenever
                    ' FiguraTransporte is set, all four must be non-null. A Nothing list throws,
                    ' which rolls the whole save back.
                    If CCartaPorte.FiguraTransporte.Operadores.Count > 0 Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPorteOperador_BAL
                        For Each Operador In CCartaPorte.FiguraTransporte.Operadores
                            Operador.CartaPorteId = CartaPorteId
                            Negocio.Save(Operador)
                        Next
                    End If
                    If CCartaPorte.FiguraTransporte.Propietarios.Count > 0 Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPortePropietario_BAL
                        For Each Propietario In CCartaPorte.FiguraTransporte.Propietarios
                            Propietario.CartaPorteId = CartaPorteId
                            Negocio.Save(Propietario)
                        Next
                    End If
                    If CCartaPorte.FiguraTransporte.Arrendatarios.Count > 0 Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPorteArrendatario_BAL
                        For Each Arrendatario In CCartaPorte.FiguraTransporte.Arrendatarios
                            Arrendatario.CartaPorteId = CartaPorteId
                            Negocio.Save(Arrendatario)
                        Next
                    End If
                    If CCartaPorte.FiguraTransporte.Notificados.Count > 0 Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPorteNotificado_BAL
                        For Each Notificado In CCartaPorte.FiguraTransporte.Notificados
                            Notificado.CartaPorteId = CartaPorteId
                            Negocio.Save(Notificado)
                        Next
                    End If
                End If

                ' Each transport mode is optional and is a single object rather than a list, so at
                ' most one of each mode is saved, stamped with the same CartaPorteId.
                If CCartaPorte.Transporte IsNot Nothing Then
                    If CCartaPorte.Transporte.AutotransporteFederal IsNot Nothing Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPorteAutoTransporteFederal_BAL
                        CCartaPorte.Transporte.AutotransporteFederal.CartaPorteId = CartaPorteId
                        Negocio.Save(CCartaPorte.Transporte.AutotransporteFederal)
                    End If
                    If CCartaPorte.Transporte.TransporteMaritimo IsNot Nothing Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPorteTransporteMaritimo_BAL
                        CCartaPorte.Transporte.TransporteMaritimo.CartaPorteId = CartaPorteId
                        Negocio.Save(CCartaPorte.Transporte.TransporteMaritimo)
                    End If
                    If CCartaPorte.Transporte.TransporteAereo IsNot Nothing Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPorteTransporteAereo_BAL
                        CCartaPorte.Transporte.TransporteAereo.CartaPorteId = CartaPorteId
                        Negocio.Save(CCartaPorte.Transporte.TransporteAereo)
                    End If
                    If CCartaPorte.Transporte.TransporteFerroviario IsNot Nothing Then
                        Dim Negocio As New BusinessLayer.CLS_CartaPorteTransporteFerroviario_BAL
                        CCartaPorte.Transporte.TransporteFerroviario.CartaPorteId = CartaPorteId
                        Negocio.Save(CCartaPorte.Transporte.TransporteFerroviario)
                    End If
                End If

                If EDICP IsNot Nothing Then
                    ' The EDI header stores the id as text, so it is converted with CStr before
                    ' Insert writes it.
                    EDICP.CartaPorteId = CStr(CartaPorteId)
                    Me.Insert(EDICP)
                End If

                ' Commit happens only after the header, every child and the EDI header have all
                ' been saved.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections.CloseWithCommit()

                'done
                Return CartaPorteId

            Catch ex As Exception
                ' The rollback runs only when CHKConnections is set; the original error is then
                ' rethrown with this method's name.
                If LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections IsNot Nothing Then LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections.CloseWithRollBack()
                Throw New Exception(String.Format("SaveComplementoCartaPorte: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region "Procedimientos"

        ''' <summary>
        ''' Installs usp_SetCartaPorteOperacionId from the embedded resource script when it is
        ''' absent, and otherwise reruns the same script as an ALTER, so calling this repeatedly
        ''' brings the procedure up to the resource's text.
        ''' </summary>
        Public Sub CreateProcedure_SetCartaPorteOperacionId()
            Try
                Dim QUERY As String = ""

                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_SetCartaPorteOperacionId") Then
                    QUERY = My.Resources.usp_SetCartaPorteOperacionId
                    LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(QUERY, ConnectionString)
                Else
                    If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_SetCartaPorteOperacionId") Then
                        ' String.Replace is case-sensitive and replaces every "CREATE" in the
                        ' script, not only the header. For example, "CREATE PROCEDURE usp_X"
                        ' becomes "ALTER PROCEDURE usp_X", but any other uppercase CREATE in the
                        ' body changes too.
                        QUERY = My.Resources.usp_SetCartaPorteOperacionId.Replace("CREATE", "ALTER")
                        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(QUERY, ConnectionString)
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_SetCartaPorteOperacionId: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Installs or alters usp_GetCartaPorte, the procedure behind
        ''' GetComplementoCartaPorteDataSet. Its script must return the 19 result sets in the order
        ''' that method names them.
        ''' </summary>
        Public Sub CreateProcedure_GetCartaPorteById()
            Try
                Dim QUERY As String

                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_GetCartaPorte") Then
                    QUERY = My.Resources.usp_GetCartaPorte
                    LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(QUERY, ConnectionString)
                Else
                    If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_GetCartaPorte") Then
                        ' Same CREATE-to-ALTER rewrite as in
                        ' CreateProcedure_SetCartaPorteOperacionId, with the same case-sensitive,
                        ' whole-script replacement.
                        QUERY = My.Resources.usp_GetCartaPorte.Replace("CREATE", "ALTER")
                        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(QUERY, ConnectionString)
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_GetCartaPorteById: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Installs or alters usp_DeleteComplementoCartaPorte, the procedure DeleteCartaPorte runs,
        ''' by the same create-or-alter pattern as the methods above.
        ''' </summary>
        Public Sub CreateProcedure_DeleteCartaPorte()
            Try
                Dim QUERY As String = ""

                If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_DeleteComplementoCartaPorte") Then
                    QUERY = My.Resources.usp_DeleteComplementoCartaPorte
                    LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(QUERY, ConnectionString)
                Else
                    If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_DeleteComplementoCartaPorte") Then
                        QUERY = My.Resources.usp_DeleteComplementoCartaPorte.Replace("CREATE", "ALTER")
                        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(QUERY, ConnectionString)
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_DeleteCartaPorte: {0}", ex.Message))
            End Try
        End Sub

#End Region

#Region "Métodos"

        ''' <summary>
        ''' Runs usp_SetCartaPorteOperacionId with the operation's book id, the operation id and the
        ''' complement id; the procedure must exist, as installed by
        ''' CreateProcedure_SetCartaPorteOperacionId.
        ''' </summary>
        Public Sub SetCartaPorteOperacionId(operacioBookId As Integer, operacionId As Integer, CartaPorteId As Integer)
            Try
                Dim _hash As New Hashtable
                ' The Hashtable keys must match the procedure's parameter names exactly, including
                ' the @ prefix.
                _hash.Add("@OperacionBookId", operacioBookId)
                _hash.Add("@OperacionId", operacionId)
                _hash.Add("@CartaPorteId", CartaPorteId)

                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteStoredProcedure("usp_SetCartaPorteOperacionId", _hash, Me.ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("SetCartaPorteOperacionId: {0}", ex.Message))
            End Try
        End Sub

#End Region

    End Class
End Namespace
