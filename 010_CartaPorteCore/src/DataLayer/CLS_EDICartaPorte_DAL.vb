' Reads, saves and deletes Carta Porte complement data in SQL Server, and keeps a matching header
' record in the "EDICartaPorte" book. SaveComplementoCartaPorte is the main write path: it deletes
' any complement already tied to the operation, saves the new complement header to get its id,
' stamps that id on every child record before saving it, and then inserts the EDI header. The
' shared SqlHelper.CHKConnections holds the transaction for that sequence. Reads come back as a
' DataSet of named tables or as a header entity built from a DataRow. The Create procedures
' install or redefine the stored procedures the other methods call.
Imports System.Data.SqlClient
Imports CFDI
Imports CFDI.My.Resources
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLogic
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports cEntity = CartaPorteCore.EntityObjects
Imports cBusiness = CartaPorteCore.BusinessLayer

Namespace DataLayer
Public Class CLS_EDICartaPorte_DAL
    ''' <summary>
    ''' Holds Nothing until the constructor finds a configured system connection string or a caller
    ''' assigns ConnectionString; every query and book call in the class passes this value.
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
    ''' Book identity passed to Functions.InsertinBook and UpdateinBook, so Insert and Update both
    ''' write to the same book.
    ''' </summary>
    Public Const BookName As String = "EDICartaPorte"

    ''' <summary>
    ''' Takes the connection string from the global configuration only when that configuration
    ''' exists and its string is non-empty; otherwise the caller must set ConnectionString before
    ''' any data call.
    ''' </summary>
    Public Sub New()
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Returns the whole complement for one CartaPorteId as a DataSet named
    ''' "ComplementoCartaPorte", with one table per result set of usp_GetCartaPorte, so callers can
    ''' reach child data by table name.
    ''' </summary>
    Public Function GetComplementoCartaPorteDataSet(ByVal CartaPorteId As Integer) As DataSet
        Try
            Dim ds As New DataSet("ComplementoCartaPorte")
            ' Opens its own connection from ConnectionString rather than using
            ' SqlHelper.CHKConnections, so this read does not join a transaction started by
            ' SaveComplementoCartaPorte.
            Using cn As New SqlConnection(Me.ConnectionString)
                Using cmd As New SqlCommand("usp_GetCartaPorte", cn)
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.Parameters.AddWithValue("@CartaPorteId", CartaPorteId)
                    Using da As New SqlDataAdapter(cmd)
                        ' Fill opens and closes the connection itself and adds one table per
                        ' result set, named Table, Table1, and so on, until they are renamed
                        ' below.
                        da.Fill(ds)
                    End Using
                End Using
            End Using

            ' Names are assigned by position, so usp_GetCartaPorte must return at least these 21
            ' result sets in exactly this order. With fewer, Tables(n) throws and the whole call
            ' fails. If the order changes, data lands under the wrong name without any error.
            ds.Tables(0).TableName = "CartaPorte"
            ds.Tables(1).TableName = "Ubicaciones"
            ds.Tables(2).TableName = "Mercancias"
            ds.Tables(3).TableName = "CantidadesTransportadas"
            ds.Tables(4).TableName = "AutoTransporteFederal"
            ds.Tables(5).TableName = "AutoTransporteFederalRemolques"
            ds.Tables(6).TableName = "TransporteMaritimo"
            ds.Tables(7).TableName = "TransporteMaritimoContenedores"
            ds.Tables(8).TableName = "TransporteAereo"
            ds.Tables(9).TableName = "TransporteFerroviario"
            ds.Tables(10).TableName = "TransporteFerroviarioDerechosDePaso"
            ds.Tables(11).TableName = "TransporteFerroviarioCarros"
            ds.Tables(12).TableName = "TransporteFerroviarioCarrosContenedores"
            ds.Tables(13).TableName = "Operadores"
            ds.Tables(14).TableName = "Propietarios"
            ds.Tables(15).TableName = "Arrendatarios"
            ds.Tables(16).TableName = "Notificados"
            ds.Tables(17).TableName = "GuiasIdentificacion"
            ds.Tables(18).TableName = "Pedimentos"
            ds.Tables(19).TableName = "PropietariosParteTransporte"
            ds.Tables(20).TableName = "ArrendatariosParteTransporte"

            Return ds
        Catch ex As Exception
            ' Only the original message is kept, prefixed with the method name; the same pattern
            ' in nested calls chains the prefixes, for example "SaveComplementoCartaPorte: Insert:
            ' ..." when Insert fails during a save.
            Throw New Exception(String.Format("GetComplementoCartaPorteDataSet: {0}", ex.Message))
        End Try
    End Function

#Region "Base"
    ''' <summary>
    ''' Writes a new header record to the EDICartaPorte book from the entity's field list and
    ''' returns the Integer given back by InsertinBook; a Nothing entity raises an exception, which
    ''' is then wrapped with the "Insert:" prefix.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As cEntity.CLS_EDICartaPorte_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                Return Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, Me.ConnectionString)
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Insert: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the book record identified by EntityObject.Id, which GetEntityHeader fills from
    ''' NUM_DOC, so an entity read with GetEntityHeader can be passed straight back here.
    ''' </summary>
    Public Function Update(ByVal EntityObject As cEntity.CLS_EDICartaPorte_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                Return Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, Me.ConnectionString)
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Update: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Removes the stored complement with this id through usp_DeleteComplementoCartaPorte;
    ''' SaveComplementoCartaPorte calls it to clear the earlier complement before saving a new one.
    ''' </summary>
    Public Sub DeleteCartaPorte(CartaPorteId As Integer)
        Try
            Dim params As New Hashtable
            params.Add("@CartaPorteId", CartaPorteId)
            ExecuteStoredProcedure("usp_DeleteComplementoCartaPorte", params, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("DeleteCartaPorte: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the column/value/type list used by both Insert and Update. The column names must
    ''' match those read back in GetEntityHeader. For example, property
    ''' SecuenciaEntradaOSalidaDelPais is stored under column "SecuenciaEntraOSalidaDelPais" and
    ''' S_NombreRemitente under "NombreRemitente", and both methods use those same names.
    ''' </summary>
    Private Function GetHeaderFieldValues(ByVal EntityObject As cEntity.CLS_EDICartaPorte_Info) As List(Of CLS_FieldValues)
        Try
            Dim h As New List(Of CLS_FieldValues)
            With EntityObject
                h.Add(New CLS_FieldValues("CartaPorteID", .CartaPorteId, ModEnums.FieldType.cv_Number))
                h.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("IdentificadorUUID", .IdentificadorUUID, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("S_NumeroGuiaIdentificacion", .S_NumeroGuiaIdentificacion, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("S_DescripcionGuiaIdentificacion", .S_DescripcionGuiaIdentificacion, ModEnums.FieldType.cv_Float))
                ' CStr formats the decimal weight as text using the current culture, and
                ' GetEntityHeader turns it back into a decimal with CDec when reading.
                h.Add(New CLS_FieldValues("S_PesoGuiaIdentificacion", CStr(.S_PesoGuiaIdentificacion), ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("Instruccion", .Instruccion, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("S_RFCRemitente", .S_RFCRemitente, ModEnums.FieldType.cv_Float))
                ' The integer ids are converted to text here, and GetEntityHeader converts them
                ' back with CInt.
                h.Add(New CLS_FieldValues("IDContratante", CStr(.IDContratante), ModEnums.FieldType.cv_Number))
                h.Add(New CLS_FieldValues("IDPagador", CStr(.IDPagador), ModEnums.FieldType.cv_Number))
                h.Add(New CLS_FieldValues("SecuenciaEntraOSalidaDelPais", .SecuenciaEntradaOSalidaDelPais, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("NombreRemitente", .S_NombreRemitente, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("S_NumRegIdTrib", .S_NumRegIdTrib, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("S_ResidenciaFiscal", .S_ResidenciaFiscal, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("S_TranspInternacional", .S_TranspInternacional, ModEnums.FieldType.cv_YesNo))
                h.Add(New CLS_FieldValues("S_EntradaMercancia", .S_EntradaMercancia, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("S_SalidaMercancia", .S_SalidaMercancia, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("ViaEntrada", .S_ViaEntrada, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("ViaSalida", .S_ViaSalida, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("PaisOrigen", .S_PaisOrigen, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("PaisDestino", .S_PaisDestino, ModEnums.FieldType.cv_Float))
                h.Add(New CLS_FieldValues("EDICPXML", .EDICPXML, ModEnums.FieldType.cv_Float))
            End With
            Return h
        Catch ex As Exception
            Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps a book row back to the header entity and returns Nothing for a Nothing row. A DBNull
    ''' column leaves that property at its default. A row lacking any of these columns makes the
    ''' indexer throw, and that error is wrapped with the "GetEntityHeader:" prefix.
    ''' </summary>
    Public Function GetEntityHeader(ByVal Row As DataRow) As cEntity.CLS_EDICartaPorte_Info
        Try
            If Row Is Nothing Then Return Nothing
            Dim e_info As New cEntity.CLS_EDICartaPorte_Info
            With e_info
                ' NUM_DOC becomes Id, the key that Update passes to UpdateinBook.
                If Not IsDBNull(Row("NUM_DOC")) Then .Id = CInt(Row("NUM_DOC"))
                If Not IsDBNull(Row("CartaPorteID")) Then .CartaPorteId = CStr(Row("CartaPorteID"))
                If Not IsDBNull(Row("Version")) Then .Version = CStr(Row("Version"))
                If Not IsDBNull(Row("IdentificadorUUID")) Then .IdentificadorUUID = CStr(Row("IdentificadorUUID"))
                If Not IsDBNull(Row("S_NumeroGuiaIdentificacion")) Then .S_NumeroGuiaIdentificacion = CStr(Row("S_NumeroGuiaIdentificacion"))
                If Not IsDBNull(Row("S_DescripcionGuiaIdentificacion")) Then .S_DescripcionGuiaIdentificacion = CStr(Row("S_DescripcionGuiaIdentificacion"))
                If Not IsDBNull(Row("S_PesoGuiaIdentificacion")) Then .S_PesoGuiaIdentificacion = CDec(Row("S_PesoGuiaIdentificacion"))
                If Not IsDBNull(Row("Instruccion")) Then .Instruccion = CStr(Row("Instruccion"))
                If Not IsDBNull(Row("S_RFCRemitente")) Then .S_RFCRemitente = CStr(Row("S_RFCRemitente"))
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
            Return e_info
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Replaces the complement attached to an operation and returns the new CartaPorteId, or 0 when
    ''' the operation is already generated. Steps run in a fixed order: find and delete the old
    ''' complement, save the header to obtain the id, save each child with that id, insert the EDI
    ''' header, then commit. A Nothing operacion_info fails on the first check and is wrapped like
    ''' any other error.
    ''' </summary>
    Function SaveComplementoCartaPorte(CCartaPorte As cEntity.CLS_ComplementoCartaPorte_Info, EDICP As CLS_EDICartaPorte_Info, ByVal operacion_info As CLS_OperacionInfo) As Integer

        Try
            ' An operation already marked as generated is left untouched: the method returns 0
            ' before any transaction starts or anything is deleted.
            If operacion_info.IsGenerated Then Return 0

            ' The delete of the earlier complement and every save below run in one transaction,
            ' so a failure part way rolls back to the earlier complement.
            SqlHelper.CHKConnections = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections()
            SqlHelper.CHKConnections.StartConnectionsAndTransactions()

            Dim CCartaPorteBAL As New CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL
            Dim CartaPorteId As Integer = 0
            Dim info As CLS_ComplementoCartaPorte_Info = New EntityObjects.CLS_ComplementoCartaPorte_Info()
            ' Looks up the complement currently linked to this operation by its book id and record
            ' id; Nothing means there is nothing to replace.
            info = CCartaPorteBAL.GetComplementoCartaPorteGeneral(operacion_info.BookId, operacion_info.Id)
            If info IsNot Nothing Then
                CCartaPorte.Id = (info.Id)
                ' The existing complement's Id is copied onto the incoming object and then used to
                ' delete the old data, so the save below starts from an empty slot.
                Me.DeleteCartaPorte(CCartaPorte.Id)

            End If

            ' The header must be saved before any child, because the id returned here is the
            ' foreign key stamped on every child record below.
            CartaPorteId = CCartaPorteBAL.Save(CCartaPorte)

            If Not CCartaPorte.Ubicaciones Is Nothing Then
                Dim CCartaPorteUbicasDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteUbicacion_BAL
                For Each CartaPorteUbicacion As cEntity.CLS_CartaPorteUbicacion_Info In CCartaPorte.Ubicaciones
                    ' Each location gets the new id before its own save; the same stamp-then-save
                    ' pattern repeats for goods, figures and transport below.
                    CartaPorteUbicacion.CartaPorteId = CartaPorteId
                    CCartaPorteUbicasDAO.Save(CartaPorteUbicacion)
                Next

            End If

            If CCartaPorte.Mercancias IsNot Nothing Then
                Dim CartaPorteMercanciasDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteMercancia_BAL
                For Each CartaPorteMercancia As cEntity.CLS_CartaPorteMercancia_Info In CCartaPorte.Mercancias
                    CartaPorteMercancia.CartaPorteId = CartaPorteId
                    CartaPorteMercanciasDAO.Save(CartaPorteMercancia)
                Next
            End If

            If CCartaPorte.FiguraTransporte IsNot Nothing Then
                ' When FiguraTransporte is set, its Operadores, Propietarios, Arrendatarios and
                ' Notificados lists must not be Nothing. Count on a Nothing list throws, and the
                ' catch then rolls back the whole save. Empty lists are skipped.
                If CCartaPorte.FiguraTransporte.Operadores.Count > 0 Then
                    Dim CartaPorteOperadoresDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteOperador_BAL
                    For Each CartaPorteOperador As cEntity.CLS_CartaPorteOperador_Info In CCartaPorte.FiguraTransporte.Operadores
                        CartaPorteOperador.CartaPorteId = CartaPorteId
                        CartaPorteOperadoresDAO.Save(CartaPorteOperador)
                    Next
                End If

                If CCartaPorte.FiguraTransporte.Propietarios.Count > 0 Then
                    Dim CartaPortePropietariosDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPortePropietario_BAL
                    For Each CartaPortePropietario As cEntity.CLS_CartaPortePropietario_Info In CCartaPorte.FiguraTransporte.Propietarios
                        CartaPortePropietario.CartaPorteId = CartaPorteId
                        CartaPortePropietariosDAO.Save(CartaPortePropietario)
                    Next
                End If

                If CCartaPorte.FiguraTransporte.Arrendatarios.Count > 0 Then
                    Dim CartaPorteArrendatariosDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteArrendatario_BAL
                    For Each CartaPorteArrendatario As cEntity.CLS_CartaPorteArrendatario_Info In CCartaPorte.FiguraTransporte.Arrendatarios
                        CartaPorteArrendatario.CartaPorteId = CartaPorteId
                        CartaPorteArrendatariosDAO.Save(CartaPorteArrendatario)
                    Next
                End If

                If CCartaPorte.FiguraTransporte.Notificados.Count > 0 Then
                    Dim CartaPorteNotificadosDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteNotificado_BAL
                    For Each CartaPorteNotificado As cEntity.CLS_CartaPorteNotificado_Info In CCartaPorte.FiguraTransporte.Notificados
                        CartaPorteNotificado.CartaPorteId = CartaPorteId
                        CartaPorteNotificadosDAO.Save(CartaPorteNotificado)
                    Next
                End If
            End If

            If CCartaPorte.Transporte IsNot Nothing Then

                ' Each transport mode is a single object rather than a list, and it is saved only
                ' when present; a complement can carry any mix of the four modes.
                If CCartaPorte.Transporte.AutotransporteFederal IsNot Nothing Then
                    Dim CartaPorteAutoTransporteFederalDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteAutoTransporteFederal_BAL
                    CCartaPorte.Transporte.AutotransporteFederal.CartaPorteId = CartaPorteId
                    CartaPorteAutoTransporteFederalDAO.Save(CCartaPorte.Transporte.AutotransporteFederal)
                End If

                If CCartaPorte.Transporte.TransporteMaritimo IsNot Nothing Then
                    Dim CartaPorteTransporteMaritimoDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteMaritimo_BAL
                    CCartaPorte.Transporte.TransporteMaritimo.CartaPorteId = CartaPorteId
                    CartaPorteTransporteMaritimoDAO.Save(CCartaPorte.Transporte.TransporteMaritimo)
                End If

                If CCartaPorte.Transporte.TransporteAereo IsNot Nothing Then
                    Dim CartaPorteTransporteAereoDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteAereo_BAL
                    CCartaPorte.Transporte.TransporteAereo.CartaPorteId = CartaPorteId
                    CartaPorteTransporteAereoDAO.Save(CCartaPorte.Transporte.TransporteAereo)
                End If

                If CCartaPorte.Transporte.TransporteFerroviario IsNot Nothing Then
                    Dim CartaPorteTransporteFerroviarioDAO As New CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviario_BAL
                    CCartaPorte.Transporte.TransporteFerroviario.CartaPorteId = CartaPorteId
                    CartaPorteTransporteFerroviarioDAO.Save(CCartaPorte.Transporte.TransporteFerroviario)
                End If
            End If

            'Guardar datos del CP en EntityObject
            If EDICP IsNot Nothing Then
                ' The new id is stored as text on the EDI header. Insert rather than Update is
                ' called, so the header goes through InsertinBook on every save.
                EDICP.CartaPorteId = CStr(CartaPorteId)
                Insert(EDICP)
            End If

            ' Commit happens only after every save above succeeded; the return value is the id
            ' from the header save.
            SqlHelper.CHKConnections.CloseWithCommit()

            Return CartaPorteId

        Catch ex As Exception
            ' Rolls back through whichever CHKConnections instance is present, then rethrows with
            ' the method-name prefix.
            If SqlHelper.CHKConnections IsNot Nothing Then SqlHelper.CHKConnections.CloseWithRollBack()
            Throw New Exception(String.Format("SaveComplementoCartaPorte: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Installs usp_SetCartaPorteOperacionId from the script in project resources. If the procedure
    ''' already exists, the script's CREATE text is swapped for ALTER, so its definition is replaced
    ''' in place rather than raising an "already exists" error. The same pattern serves the two
    ''' procedures below.
    ''' </summary>
    Public Sub CreateProcedure_SetCartaPorteOperacionId()
        Try
            If Not SqlHelper.StoreProcedureExists("usp_SetCartaPorteOperacionId") Then
                ExecuteNonQuery(My.Resources.usp_SetCartaPorteOperacionId, ConnectionString)
            Else
                If SqlHelper.StoreProcedureExists("usp_SetCartaPorteOperacionId") Then
                    ' The swap relies on the resource script starting with a CREATE PROCEDURE
                    ' statement; String.Replace changes every "CREATE" in the text, not just the
                    ' first.
                    ExecuteNonQuery(My.Resources.usp_SetCartaPorteOperacionId.Replace("CREATE", "ALTER"), ConnectionString)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_SetCartaPorteOperacionId: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps usp_GetCartaPorte current. GetComplementoCartaPorteDataSet depends on this procedure's
    ''' result-set order.
    ''' </summary>
    Public Sub CreateProcedure_GetCartaPorteById()
        Try
            If Not SqlHelper.StoreProcedureExists("usp_GetCartaPorte") Then
                ExecuteNonQuery(My.Resources.usp_GetCartaPorte, ConnectionString)
            Else
                If SqlHelper.StoreProcedureExists("usp_GetCartaPorte") Then
                    ExecuteNonQuery(My.Resources.usp_GetCartaPorte.Replace("CREATE", "ALTER"), ConnectionString)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_GetCartaPorteById: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps usp_DeleteComplementoCartaPorte current for DeleteCartaPorte, using the same
    ''' create-or-alter step.
    ''' </summary>
    Public Sub CreateProcedure_DeleteCartaPorte()
        Try
            If Not SqlHelper.StoreProcedureExists("usp_DeleteComplementoCartaPorte") Then
                ExecuteNonQuery(My.Resources.usp_DeleteComplementoCartaPorte, ConnectionString)
            Else
                If SqlHelper.StoreProcedureExists("usp_DeleteComplementoCartaPorte") Then
                    ExecuteNonQuery(My.Resources.usp_DeleteComplementoCartaPorte.Replace("CREATE", "ALTER"), ConnectionString)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_SetCartaPorteOperacionId: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Links a stored complement to an operation by passing the operation's book id, its record id
    ''' and the CartaPorteId to usp_SetCartaPorteOperacionId. The Hashtable keys must match that
    ''' procedure's parameter names.
    ''' </summary>
    Public Sub SetCartaPorteOperacionId(ByVal operacioBookId As Integer, ByVal operacionId As Integer, ByVal CartaPorteId As Integer)
        Try
            Dim params As New Hashtable
            params.Add("@OperacionBookId", operacioBookId)
            params.Add("@OperacionId", operacionId)
            params.Add("@CartaPorteId", CartaPorteId)
            ExecuteStoredProcedure("usp_SetCartaPorteOperacionId", params, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("SetCartaPorteOperacionId: {0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
