' Loads and saves the carta porte complement of an operation. Reading starts in
' GetOperacionCartaPorteDataSet, which gets a multi-table DataSet from the
' m_ComprobanteCartaPorte_DAL field. GetOperacionCartaPorte then turns the named tables into one
' CLS_ComplementoCartaPorte_Info tree: each row goes to a per-section BAL factory, and child rows
' are joined to their parent on NUM_DOC. Saving runs through Save, which starts the transactions
' held in SqlHelper.CHKConnections, stores the operation to get its Id, and then calls
' SaveCartaPorte. That method stores the header, clears each detail book for the operation and
' re-inserts the sections from the object tree. Commit and rollback happen only in Save.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "Interface IFacturakSession"

    ''' <summary>
    ''' Delegates to a new CLS_OperacionBAL that gets this instance's connection string; the series
    ''' info and operation id are passed through unchanged.
    ''' </summary>
    Public Function GetOperacion(ByVal serie_info As CLS_SerieInfo, ByVal operation_id As Integer) As CLS_OperacionInfo
        Dim factory As New CLS_OperacionBAL With {.ConnectionString = Me.ConnectionString}
        Return factory.GetOperacion(serie_info, operation_id)
    End Function

    ''' <summary>
    ''' Delegates in the same way for the detail lines, forwarding the caller's transac command
    ''' object to the lower layer unchanged.
    ''' </summary>
    Public Function GetOperacionDetalles(ByVal operation_bookid As Integer, ByVal operation_id As Integer, ByVal transac As CLS_SqlCommandWithTransaction) As List(Of CLS_OperacionDetalleInfo)
        Dim factory As New CLS_OperacionBAL With {.ConnectionString = Me.ConnectionString}
        Return factory.GetOperacionDetails(operation_bookid, operation_id, transac)
    End Function

#End Region 'Interface IFacturakSession

#Region "Interface Operacion CartaPorte"

    ''' <summary>
    ''' The book id arrives as text and is converted with CInt, so a non-numeric value raises
    ''' InvalidCastException before the data layer is called.
    ''' </summary>
    Public Function GetOperacionCartaPorteDataSet(ByVal operacion_book_id As String, ByVal operacion_id As Integer) As DataSet
        Return Me.m_ComprobanteCartaPorte_DAL.GetOperacionCartaPorteDataSet(CInt(operacion_book_id), operacion_id)
    End Function

    ''' <summary>
    ''' Returns Nothing for a null DataSet, an empty CartaPorte table, or a header factory that
    ''' yields Nothing. The CartaPorte table must exist, because Tables("CartaPorte") returns
    ''' Nothing for an absent name and .Rows would then throw. Most other sections are checked with
    ''' Contains and a row count before they are read.
    ''' </summary>
    Public Function GetOperacionCartaPorte(ByVal ds As DataSet) As CLS_ComplementoCartaPorte_Info
        If ds Is Nothing Then Return Nothing

        Dim result_info As CLS_ComplementoCartaPorte_Info = Nothing
        Dim factory As New CLS_ComplementoCartaPorte_BAL

        ' Only the first CartaPorte row is read; any further rows are ignored.
        If ds.Tables("CartaPorte").Rows.Count > 0 Then
            result_info = factory.GetEntityHeader(ds.Tables("CartaPorte").Rows(0))
        End If

        If result_info Is Nothing Then Return Nothing

        ' Both containers are created whenever a header exists, so callers can reach Transporte
        ' and FiguraTransporte without a null check. Their inner lists and sections stay Nothing
        ' when the matching tables are absent or empty.
        result_info.FiguraTransporte = New CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info
        result_info.Transporte = New CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info

        If ds.Tables.Contains("Ubicaciones") AndAlso ds.Tables("Ubicaciones").Rows.Count > 0 Then
            result_info.Ubicaciones = New List(Of CLS_CartaPorteUbicacion_Info)

            Dim factory_ubicaciones As New CLS_CartaPorteUbicacion_BAL
            ' Every row is added as returned by the factory, including a Nothing result;
            ' Mercancias below skips those instead.
            For Each row As DataRow In ds.Tables("Ubicaciones").Rows
                result_info.Ubicaciones.Add(factory_ubicaciones.GetEntityHeader(row))
            Next
        End If

        If ds.Tables.Contains("Mercancias") AndAlso ds.Tables("Mercancias").Rows.Count > 0 Then
            Dim factory_mercancias As New CLS_CartaPorteMercancia_BAL
            result_info.Mercancias = New List(Of CLS_CartaPorteMercancia_Info)
            For Each row As DataRow In ds.Tables("Mercancias").Rows
                Dim Mercancia_info As CLS_CartaPorteMercancia_Info = factory_mercancias.GetEntityHeader(row)
                If Mercancia_info Is Nothing Then Continue For

                If ds.Tables.Contains("CantidadesTransportadas") Then
                    ' Quantities are matched to their merchandise through a DataTable.Select
                    ' filter built from the merchandise Id; for Id 15 the expression is "NUM_DOC =
                    ' 15".
                    Dim rows_cantidades() = ds.Tables("CantidadesTransportadas").Select(String.Format("NUM_DOC = {0}", Mercancia_info.Id))

                    ' When no quantity rows match, CantidadesTransportadas stays Nothing rather
                    ' than becoming an empty list.
                    If rows_cantidades IsNot Nothing AndAlso rows_cantidades.Length > 0 Then
                        Mercancia_info.CantidadesTransportadas = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                        For Each row_cantidades As DataRow In rows_cantidades
                            Mercancia_info.CantidadesTransportadas.Add(factory_mercancias.GetEntityDetail(row_cantidades))
                        Next
                    End If

                    ' The merchandise is added only inside the Contains check. If the DataSet has
                    ' no CantidadesTransportadas table, no merchandise reaches the result and
                    ' Mercancias stays an empty list.
                    result_info.Mercancias.Add(Mercancia_info)

                End If

            Next
        End If

        ' Only the first federal autotransport row becomes the section. Every row of the trailers
        ' table is attached to it with no NUM_DOC filter.
        If ds.Tables.Contains("AutoTransporteFederal") AndAlso ds.Tables("AutoTransporteFederal").Rows.Count > 0 Then
            Dim factory_autoTbteFed As New CLS_CartaPorteAutoTransporteFederal_BAL
            result_info.Transporte.AutotransporteFederal = factory_autoTbteFed.GetEntityHeader(ds.Tables("AutoTransporteFederal").Rows(0))

            If ds.Tables.Contains("AutoTransporteFederalRemolques") AndAlso ds.Tables("AutoTransporteFederalRemolques").Rows.Count > 0 Then
                result_info.Transporte.AutotransporteFederal.Remolques = New List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)
                For Each row As DataRow In ds.Tables("AutoTransporteFederalRemolques").Rows
                    result_info.Transporte.AutotransporteFederal.Remolques.Add(factory_autoTbteFed.GetEntityDetail(row))
                Next
            End If

        End If

        ' Same pattern for maritime transport: the first row is the header and every container row
        ' is attached to it without filtering.
        If ds.Tables.Contains("TransporteMaritimo") AndAlso ds.Tables("TransporteMaritimo").Rows.Count > 0 Then
            Dim factory_maritimo As New CLS_CartaPorteTransporteMaritimo_BAL
            result_info.Transporte.TransporteMaritimo = factory_maritimo.GetEntityHeader(ds.Tables("TransporteMaritimo").Rows(0))

            If ds.Tables.Contains("TransporteMaritimoContenedores") AndAlso ds.Tables("TransporteMaritimoContenedores").Rows.Count > 0 Then
                result_info.Transporte.TransporteMaritimo.Contenedores = New List(Of CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)
                For Each row As DataRow In ds.Tables("TransporteMaritimoContenedores").Rows
                    result_info.Transporte.TransporteMaritimo.Contenedores.Add(factory_maritimo.GetEntityDetail(row))
                Next
            End If

        End If

        ' Air transport is read from a single header row; this code reads no child table for it.
        If ds.Tables.Contains("TransporteAereo") AndAlso ds.Tables("TransporteAereo").Rows.Count > 0 Then
            Dim factory_aereo As New CLS_CartaPorteTransporteAereo_BAL
            result_info.Transporte.TransporteAereo = factory_aereo.GetEntityHeader(ds.Tables("TransporteAereo").Rows(0))
        End If

        ' The rail header comes from the first row. Rights of way are attached in full, while cars
        ' and their containers are matched per car below.
        If ds.Tables.Contains("TransporteFerroviario") AndAlso ds.Tables("TransporteFerroviario").Rows.Count > 0 Then
            Dim factory_ferroviario As New CLS_CartaPorteTransporteFerroviario_BAL
            result_info.Transporte.TransporteFerroviario = factory_ferroviario.GetEntityHeader(ds.Tables("TransporteFerroviario").Rows(0))

            If ds.Tables.Contains("TransporteFerroviarioDerechosDePaso") AndAlso ds.Tables("TransporteFerroviarioDerechosDePaso").Rows.Count > 0 Then
                result_info.Transporte.TransporteFerroviario.DerechosDePaso = New List(Of CLS_CartaPorteTransporteFerroviario_Info.CLS_DerechoDePaso_Info)
                For Each row As DataRow In ds.Tables("TransporteFerroviarioDerechosDePaso").Rows
                    result_info.Transporte.TransporteFerroviario.DerechosDePaso.Add(factory_ferroviario.GetEntityDetail(row))
                Next
            End If

            If ds.Tables.Contains("TransporteFerroviarioCarros") AndAlso ds.Tables("TransporteFerroviarioCarros").Rows.Count > 0 Then
                Dim factory_ferroviariocarros As New CLS_CartaPorteTransporteFerroviarioCarro_BAL
                result_info.Transporte.TransporteFerroviario.Carros = New List(Of CLS_CartaPorteTransporteFerroviarioCarro_Info)
                For Each row As DataRow In ds.Tables("TransporteFerroviarioCarros").Rows
                    Dim carro_info As CLS_CartaPorteTransporteFerroviarioCarro_Info = factory_ferroviariocarros.GetEntityHeader(row)
                    carro_info = factory_ferroviariocarros.GetEntityHeader(row)
                    ' A car whose header factory returns Nothing is skipped, along with its
                    ' containers.
                    If carro_info Is Nothing Then Continue For

                    If ds.Tables.Contains("TransporteFerroviarioCarrosContenedores") Then
                        ' Containers are matched to the car by its Id on NUM_DOC, as quantities
                        ' are for merchandise.
                        Dim rows_contenedores() = ds.Tables("TransporteFerroviarioCarrosContenedores").Select(String.Format("NUM_DOC = {0}", carro_info.Id))

                        If rows_contenedores IsNot Nothing AndAlso rows_contenedores.Length > 0 Then
                            carro_info.Contenedores = New List(Of CLS_CartaPorteTransporteFerroviarioCarro_Info.CLS_Contenedor_Info)
                            For Each row_contenedor As DataRow In rows_contenedores
                                carro_info.Contenedores.Add(factory_ferroviariocarros.GetEntityDetail(row_contenedor))
                            Next
                        End If
                        ' As with merchandise, a car is added only when the
                        ' TransporteFerroviarioCarrosContenedores table exists. Cars without
                        ' matching containers are still added, with Contenedores left Nothing.
                        result_info.Transporte.TransporteFerroviario.Carros.Add(carro_info)
                    End If
                Next
            End If

        End If

        ' Operators are added one per row with no Nothing filter and no child table.
        If ds.Tables.Contains("Operadores") AndAlso ds.Tables("Operadores").Rows.Count > 0 Then
            Dim factory_operadores As New CLS_CartaPorteOperador_BAL
            result_info.FiguraTransporte.Operadores = New List(Of CLS_CartaPorteOperador_Info)
            For Each row As DataRow In ds.Tables("Operadores").Rows
                result_info.FiguraTransporte.Operadores.Add(factory_operadores.GetEntityHeader(row))
            Next
        End If

        If ds.Tables.Contains("Propietarios") AndAlso ds.Tables("Propietarios").Rows.Count > 0 Then
            Dim factory_propietarios As New CLS_CartaPortePropietario_BAL
            result_info.FiguraTransporte.Propietarios = New List(Of CLS_CartaPortePropietario_Info)
            For Each row As DataRow In ds.Tables("Propietarios").Rows
                Dim info As CLS_CartaPortePropietario_Info = factory_propietarios.GetEntityHeader(row)
                result_info.FiguraTransporte.Propietarios.Add(info)

                ' Each owner always gets a PartesTransporte list, which stays empty when no part
                ' rows match its Id.
                info.PartesTransporte = New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)
                ' This lookup has no Contains guard, so the DataSet must include
                ' PropietariosParteTransporte whenever Propietarios has rows; otherwise Tables
                ' returns Nothing and Select throws.
                Dim rows_partesTransporte() As DataRow = ds.Tables("PropietariosParteTransporte").Select(String.Format("NUM_DOC = {0}", info.Id))
                For Each row_parteTransporte As DataRow In rows_partesTransporte
                    info.PartesTransporte.Add(factory_propietarios.GetEntityDetails(row_parteTransporte))
                Next
            Next
        End If

        If ds.Tables.Contains("Arrendatarios") AndAlso ds.Tables("Arrendatarios").Rows.Count > 0 Then
            Dim factory_arrendatarios As New CLS_CartaPorteArrendatario_BAL
            result_info.FiguraTransporte.Arrendatarios = New List(Of CLS_CartaPorteArrendatario_Info)
            For Each row As DataRow In ds.Tables("Arrendatarios").Rows
                Dim info As CLS_CartaPorteArrendatario_Info = factory_arrendatarios.GetEntityHeader(row)
                result_info.FiguraTransporte.Arrendatarios.Add(info)

                ' Same rule for lessees: the list is always created, and
                ' ArrendatariosParteTransporte must exist whenever Arrendatarios has rows.
                info.PartesTransporte = New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)
                Dim rows_partesTransporte() As DataRow = ds.Tables("ArrendatariosParteTransporte").Select(String.Format("NUM_DOC = {0}", info.Id))
                For Each row_parteTransporte As DataRow In rows_partesTransporte
                    info.PartesTransporte.Add(factory_arrendatarios.GetEntityDetails(row_parteTransporte))
                Next
            Next
        End If

        ' Notified parties are read as header rows only.
        If ds.Tables.Contains("Notificados") AndAlso ds.Tables("Notificados").Rows.Count > 0 Then
            Dim factory_notificados As New CLS_CartaPorteNotificado_BAL
            result_info.FiguraTransporte.Notificados = New List(Of CLS_CartaPorteNotificado_Info)
            For Each row As DataRow In ds.Tables("Notificados").Rows
                result_info.FiguraTransporte.Notificados.Add(factory_notificados.GetEntityHeader(row))
            Next
        End If

        Return result_info
    End Function

    ''' <summary>
    ''' Convenience overload that passes the fetched DataSet straight on, so a Nothing DataSet
    ''' yields a Nothing result.
    ''' </summary>
    Public Function GetOperacionCartaPorte(ByVal operacion_book_id As String, ByVal operacion_id As Integer) As CLS_ComplementoCartaPorte_Info
        Dim ds As DataSet = Me.GetOperacionCartaPorteDataSet(operacion_book_id, operacion_id)
        Return Me.GetOperacionCartaPorte(ds)
    End Function

    ''' <summary>
    ''' Saves the operation and its complement as one unit. SqlHelper.CHKConnections is replaced
    ''' with a new instance and its connections and transactions are started before any write. They
    ''' are committed only after both parts are stored.
    ''' </summary>
    Public Function Save(ByVal operacion_booid As Integer, ByVal operacion_info As CLS_OperacionInfo, ByVal cartaporte_info As CLS_ComplementoCartaPorte_Info) As Integer
        Try
            SqlHelper.CHKConnections = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections()
            SqlHelper.CHKConnections.StartConnectionsAndTransactions()

            Dim factory As New CLS_OperacionBAL With {.ConnectionString = Me.ConnectionString}

            '1. orcfacturak
            operacion_info.Id = factory.Save(operacion_info)

            ' The operation Id must be set before this call. SaveCartaPorte rejects an id of zero
            ' or less and uses it as the owner key of every section.
            Me.SaveCartaPorte(operacion_booid, operacion_info.Id, cartaporte_info)

            SqlHelper.CHKConnections.CloseWithCommit()

            Return operacion_info.Id

        Catch ex As Exception
            ' Any exception rolls back, then is rethrown wrapped with the original as
            ' InnerException. A failure inside SaveCartaPorte surfaces as "Save: SaveCartaPorte:
            ' ..." because both layers add a prefix.
            If SqlHelper.CHKConnections IsNot Nothing Then
                SqlHelper.CHKConnections.CloseWithRollBack()
            End If
            ' Wrapping keeps the failing method visible in the message while the inner exception
            ' keeps the original type and stack.
            Throw New Exception(String.Format("Save: {0}", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Called from Save after the operation is stored. It starts no transaction of its own and does
    ''' no commit or rollback. The three checks throw inside the Try, so their messages also reach
    ''' the caller with the "SaveCartaPorte: " prefix.
    ''' </summary>
    Public Function SaveCartaPorte(ByVal operacion_bookid As Integer, ByVal operacion_id As Integer, ByVal cartaporte_info As CLS_ComplementoCartaPorte_Info) As Integer
        Try
            If cartaporte_info Is Nothing Then Throw New Exception("No se recibió el complemento carta porte.")
            If operacion_bookid <= 0 Then Throw New Exception("No se recibió el Id del book de operaciones.")
            If operacion_id <= 0 Then Throw New Exception("No se recibió el Id de la operación.")

            ' All section factories are created first because their BookName values are needed by
            ' the clearing step, which runs before any section is saved.
            Dim factory_ComplementoCartaPorte As New CLS_ComplementoCartaPorte_BAL With {.ConnectionString = ConnectionString}
            '2. ComprobanteCartaPorte
            Dim factory_ubicaciones As New CLS_CartaPorteUbicacion_BAL With {.ConnectionString = ConnectionString}
            Dim factory_mercancias As New CLS_CartaPorteMercancia_BAL With {.ConnectionString = ConnectionString}
            Dim factory_autotbteFedTrans As New CLS_CartaPorteAutoTransporteFederal_BAL With {.ConnectionString = ConnectionString}
            Dim factory_maritimo As New CLS_CartaPorteTransporteMaritimo_BAL With {.ConnectionString = ConnectionString}
            Dim factory_aereo As New CLS_CartaPorteTransporteAereo_BAL With {.ConnectionString = ConnectionString}
            Dim factory_ferroviario As New CLS_CartaPorteTransporteFerroviario_BAL With {.ConnectionString = ConnectionString}
            Dim factory_ferroviariocarros As New CLS_CartaPorteTransporteFerroviarioCarro_BAL With {.ConnectionString = ConnectionString}
            Dim factory_operador As New CLS_CartaPorteOperador_BAL With {.ConnectionString = ConnectionString}
            Dim factory_propietario As New CLS_CartaPortePropietario_BAL With {.ConnectionString = ConnectionString}
            Dim factory_arrendatario As New CLS_CartaPorteArrendatario_BAL With {.ConnectionString = ConnectionString}
            Dim factory_notificado As New CLS_CartaPorteNotificado_BAL With {.ConnectionString = ConnectionString}

            '3. Guardar cartaporte
            cartaporte_info.OperacionBookId = operacion_bookid
            cartaporte_info.OperacionId = operacion_id
            ' The header is saved first, and the Id it returns becomes the CartaPorteId of every
            ' section saved below.
            cartaporte_info.Id = factory_ComplementoCartaPorte.Save(cartaporte_info)

            ' Eleven detail books are cleared for this book and operation before re-inserting, so
            ' each save replaces the stored sections. A list or section that is Nothing in the
            ' object tree ends up with no rows.
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_ubicaciones.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_mercancias.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_autotbteFedTrans.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_maritimo.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_aereo.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_ferroviario.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_ferroviariocarros.BookName, operacion_bookid, operacion_id)

            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_operador.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_propietario.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_arrendatario.BookName, operacion_bookid, operacion_id)
            Me.m_ComprobanteCartaPorte_DAL.ClearDetails(factory_notificado.BookName, operacion_bookid, operacion_id)

            ' Each item gets the owning keys, has its Id zeroed and then takes the Id that Save
            ' returns. After the loop the object tree holds the ids from this save instead of ids
            ' read earlier.
            If cartaporte_info.Ubicaciones IsNot Nothing Then
                For Each u As CLS_CartaPorteUbicacion_Info In cartaporte_info.Ubicaciones
                    u.OperacionBookId = operacion_bookid
                    u.OperacionId = operacion_id
                    u.CartaPorteId = cartaporte_info.Id
                    u.Id = 0
                    u.Id = factory_ubicaciones.Save(u)
                Next
            End If

            ' Merchandise gets the same key assignment and Id reset as locations; no further step
            ' in this method writes their CantidadesTransportadas lists.
            If cartaporte_info.Mercancias IsNot Nothing Then
                For Each m As CLS_CartaPorteMercancia_Info In cartaporte_info.Mercancias
                    m.OperacionBookId = operacion_bookid
                    m.OperacionId = operacion_id
                    m.CartaPorteId = cartaporte_info.Id
                    m.Id = 0
                    m.Id = factory_mercancias.Save(m)
                Next
            End If

            ' The transport sections are saved only when Transporte itself is not Nothing. Each
            ' present mode is keyed to the operation and the header like the list items above.
            If cartaporte_info.Transporte IsNot Nothing Then
                If cartaporte_info.Transporte.AutotransporteFederal IsNot Nothing Then
                    With cartaporte_info.Transporte.AutotransporteFederal
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        ' The object inside the With block is passed explicitly, so Save receives
                        ' the same instance whose keys were just set.
                        .Id = factory_autotbteFedTrans.Save(cartaporte_info.Transporte.AutotransporteFederal)
                    End With
                End If

                If cartaporte_info.Transporte.TransporteMaritimo IsNot Nothing Then
                    With cartaporte_info.Transporte.TransporteMaritimo
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        .Id = factory_maritimo.Save(cartaporte_info.Transporte.TransporteMaritimo)
                    End With
                End If

                If cartaporte_info.Transporte.TransporteAereo IsNot Nothing Then
                    With cartaporte_info.Transporte.TransporteAereo
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        .Id = factory_aereo.Save(cartaporte_info.Transporte.TransporteAereo)
                    End With
                End If

                ' The rail header has to be saved before its cars, because each car stores the Id
                ' that this save returns.
                If cartaporte_info.Transporte.TransporteFerroviario IsNot Nothing Then
                    With cartaporte_info.Transporte.TransporteFerroviario
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        .Id = factory_ferroviario.Save(cartaporte_info.Transporte.TransporteFerroviario)

                        If .Carros IsNot Nothing AndAlso .Carros.Count > 0 Then
                            For Each c As CLS_CartaPorteTransporteFerroviarioCarro_Info In .Carros
                                c.OperacionBookId = operacion_bookid
                                c.OperacionId = operacion_id
                                c.CartaPorteId = cartaporte_info.Id
                                ' Reads the rail Id assigned just above; if the cars were saved
                                ' first, this value would be zero.
                                c.TransporteFerroviarioId = cartaporte_info.Transporte.TransporteFerroviario.Id
                                c.Id = 0
                                c.Id = factory_ferroviariocarros.Save(c)
                            Next
                        End If

                    End With
                End If
            End If

            ' Operators, owners, lessees and notified parties each get the same key assignment and
            ' Id reset. Their saves run only when FiguraTransporte and the specific list are both
            ' present.
            If cartaporte_info.FiguraTransporte IsNot Nothing Then
                If cartaporte_info.FiguraTransporte.Operadores IsNot Nothing Then
                    For Each f As CLS_CartaPorteOperador_Info In cartaporte_info.FiguraTransporte.Operadores
                        f.OperacionBookId = operacion_bookid
                        f.OperacionId = operacion_id
                        f.CartaPorteId = cartaporte_info.Id
                        f.Id = 0
                        f.Id = factory_operador.Save(f)
                    Next
                End If

                ' Owners are saved through the propietario factory; the PartesTransporte lists
                ' that GetOperacionCartaPorte fills are not written by any step in this method.
                If cartaporte_info.FiguraTransporte.Propietarios IsNot Nothing Then
                    For Each f As CLS_CartaPortePropietario_Info In cartaporte_info.FiguraTransporte.Propietarios
                        f.OperacionBookId = operacion_bookid
                        f.OperacionId = operacion_id
                        f.CartaPorteId = cartaporte_info.Id
                        f.Id = 0
                        f.Id = factory_propietario.Save(f)
                    Next
                End If

                If cartaporte_info.FiguraTransporte.Arrendatarios IsNot Nothing Then
                    For Each f As CLS_CartaPorteArrendatario_Info In cartaporte_info.FiguraTransporte.Arrendatarios
                        f.OperacionBookId = operacion_bookid
                        f.OperacionId = operacion_id
                        f.CartaPorteId = cartaporte_info.Id
                        f.Id = 0
                        f.Id = factory_arrendatario.Save(f)
                    Next
                End If

                If cartaporte_info.FiguraTransporte.Notificados IsNot Nothing Then
                    For Each f As CLS_CartaPorteNotificado_Info In cartaporte_info.FiguraTransporte.Notificados
                        f.OperacionBookId = operacion_bookid
                        f.OperacionId = operacion_id
                        f.CartaPorteId = cartaporte_info.Id
                        f.Id = 0
                        f.Id = factory_notificado.Save(f)
                    Next
                End If

            End If
            ' Returns the header Id obtained above; Save returns the operation Id instead.
            Return cartaporte_info.Id
        Catch ex As Exception
            Throw New Exception(String.Format("SaveCartaPorte: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the shared m_ComprobanteCartaPorte_DAL field with a new data layer built from the
    ''' current connection string. GetOperacionCartaPorteDataSet and SaveCartaPorte also use this
    ''' field, so they use the new instance after this runs. The extra fields and skipped series ids
    ''' are passed through with False as the first argument.
    ''' </summary>
    Public Function GetOperacionesPendientesTable(Optional CamposExtra As String = "", Optional SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try
            Me.m_ComprobanteCartaPorte_DAL = New DataLayer.CLS_OperacionCartaPorte_DAL With {.ConnectionString = Me.ConnectionString}

            Return Me.m_ComprobanteCartaPorte_DAL.GetOperacionesTable(False, CamposExtra, SkipSeriesId)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region 'Interface Operacion CartaPorte

End Class
End Namespace
