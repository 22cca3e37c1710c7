' Loads and stores the carta porte complement attached to an operation. Reading takes two steps:
' GetOperacionCartaPorteDataSet fetches a DataSet of named tables through the class's
' m_ComprobanteCartaPorte_DAL field. GetOperacionCartaPorte then turns that DataSet into one
' CLS_ComplementoCartaPorte_Info graph, handing each row to a per-section BAL's GetEntityHeader or
' GetEntityDetail and matching child rows to parents by NUM_DOC. Writing goes through Save, which
' starts connections and a transaction on SqlHelper.CHKConnections, saves the operation, then
' calls SaveCartaPorte to save the header, clear each section and save every child with the new
' ids, committing or rolling back as a whole. BALs on the save and operation paths get this
' class's ConnectionString, and GetOperacionesPendientesTable replaces the DAL field the other
' methods read.
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL
#Region "Variables globales"

#End Region

#Region "Funciones de operación"
    ''' <summary>
    ''' Builds a fresh CLS_OperacionBAL bound to this class's ConnectionString and returns whatever
    ''' its GetOperacion yields for the given series and operation id; nothing is cached between
    ''' calls.
    ''' </summary>
    Public Function GetOperacion(serie_info As CLS_SerieInfo, operation_id As Integer) As CLS_OperacionInfo
        Dim operacion_bal As New CLS_OperacionBAL() With {.ConnectionString = ConnectionString}
        Return operacion_bal.GetOperacion(serie_info, operation_id)
    End Function

    ''' <summary>
    ''' Same delegation for the operation's detail lines, passing transac through unchanged so the
    ''' caller can read inside a transaction it already holds.
    ''' </summary>
    Public Function GetOperacionDetalles(operation_bookid As Integer, operation_id As Integer, transac As CLS_SqlCommandWithTransaction) As List(Of CLS_OperacionDetalleInfo)
        Dim operacionbase_bal As New CLS_OperacionBAL() With {.ConnectionString = ConnectionString}
        Return operacionbase_bal.GetOperacionDetails(operation_bookid, operation_id, transac)
    End Function
#End Region

#Region "Funciones de comprobante carta porte"

    ''' <summary>
    ''' operacion_book_id arrives as a String and is converted with CInt before the DAL is called,
    ''' so "12" becomes 12 and a non-numeric value raises an InvalidCastException here.
    ''' </summary>
    Public Function GetOperacionCartaPorteDataSet(operacion_book_id As String, operacion_id As Integer) As DataSet
        Return m_ComprobanteCartaPorte_DAL.GetOperacionCartaPorteDataSet(CInt(operacion_book_id), operacion_id)
    End Function


    ''' <summary>
    ''' Maps a DataSet of named tables into one complement graph. Each section is read only when its
    ''' table exists and has rows; a missing or empty table leaves that section's list as Nothing
    ''' rather than empty. Child rows are tied to their parent by filtering on NUM_DOC equal to the
    ''' parent's Id.
    ''' </summary>
    Public Function GetOperacionCartaPorte(ds As DataSet) As CLS_ComplementoCartaPorte_Info
        ' A null DataSet yields Nothing instead of an exception, so the overload taking ids passes
        ' a Nothing from the DAL straight back to its caller.
        If ds Is Nothing Then Return Nothing

        Dim cartaporte_info As CLS_ComplementoCartaPorte_Info = Nothing

        ' Encabezado.
        Dim comprobante_bal As New CLS_ComplementoCartaPorte_BAL()
        ' The CartaPorte table is read without a Contains check, so it has to be present; only its
        ' first row is mapped and any further rows are ignored.
        If ds.Tables("CartaPorte").Rows.Count > 0 Then cartaporte_info = comprobante_bal.GetEntityHeader(ds.Tables("CartaPorte").Rows(0))
        ' With no header row, or a header the mapper returns as Nothing, the whole result is
        ' Nothing and no section table is read.
        If cartaporte_info Is Nothing Then Return Nothing

        ' Both containers are created before any section is read, so a non-Nothing result always
        ' has non-null FiguraTransporte and Transporte even when every related table is empty; the
        ' code below assigns into them without null checks.
        cartaporte_info.FiguraTransporte = New CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info()
        cartaporte_info.Transporte = New CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info()

        ' Ubicaciones
        If ds.Tables.Contains("Ubicaciones") AndAlso ds.Tables("Ubicaciones").Rows.Count > 0 Then
            ' Every location row is added exactly as GetEntityHeader returns it, with no null
            ' filtering, unlike the goods loop below.
            cartaporte_info.Ubicaciones = New List(Of CLS_CartaPorteUbicacion_Info)()
            Dim ubicaciones_bal As New CLS_CartaPorteUbicacion_BAL()
            For Each dr As DataRow In ds.Tables("Ubicaciones").Rows
                cartaporte_info.Ubicaciones.Add(ubicaciones_bal.GetEntityHeader(dr))
            Next
        End If

        ' Mercancias
        If ds.Tables.Contains("Mercancias") AndAlso ds.Tables("Mercancias").Rows.Count > 0 Then
            Dim mercancias_bal As New CLS_CartaPorteMercancia_BAL()
            cartaporte_info.Mercancias = New List(Of CLS_CartaPorteMercancia_Info)()
            For Each dr As DataRow In ds.Tables("Mercancias").Rows
                ' Rows for which GetEntityHeader returns Nothing are skipped, so the Mercancias
                ' list can end up shorter than the table, or empty while still non-null.
                Dim mercancia_info = mercancias_bal.GetEntityHeader(dr)
                If mercancia_info IsNot Nothing Then

                    If ds.Tables.Contains("CantidadesTransportadas") Then
                        ' DataTable.Select with a filter expression; for a goods line whose Id is
                        ' 7 the filter is "NUM_DOC = 7", returning only that line's transported
                        ' quantities.
                        Dim drs As DataRow() = ds.Tables("CantidadesTransportadas").Select($"NUM_DOC = {mercancia_info.Id }")
                        If drs IsNot Nothing AndAlso drs.Length > 0 Then
                            ' The list is created only when at least one matching row exists, so a
                            ' goods line without quantities keeps CantidadesTransportadas as
                            ' Nothing.
                            mercancia_info.CantidadesTransportadas = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)()
                            For Each detail_dr As DataRow In drs
                                mercancia_info.CantidadesTransportadas.Add(mercancias_bal.GetEntityDetail(detail_dr))
                            Next
                        End If

                    End If
                    cartaporte_info.Mercancias.Add(mercancia_info)
                End If
            Next
        End If

        ' Transporte
        ' Transporte terrestre.
        If ds.Tables.Contains("AutoTransporteFederal") AndAlso ds.Tables("AutoTransporteFederal").Rows.Count > 0 Then
            Dim autotransporte_bal = New CLS_CartaPorteAutoTransporteFederal_BAL()
            ' Only the first AutoTransporteFederal row is mapped, giving at most one
            ' road-transport block per complement.
            cartaporte_info.Transporte.AutotransporteFederal = autotransporte_bal.GetEntityHeader(ds.Tables("AutoTransporteFederal").Rows(0))
            ' Trailer rows are not filtered by NUM_DOC: every row of
            ' AutoTransporteFederalRemolques is attached to the single road-transport header just
            ' loaded.
            If ds.Tables.Contains("AutoTransporteFederalRemolques") AndAlso ds.Tables("AutoTransporteFederalRemolques").Rows.Count > 0 Then
                cartaporte_info.Transporte.AutotransporteFederal.Remolques = New List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)()
                For Each dr As DataRow In ds.Tables("AutoTransporteFederalRemolques").Rows
                    cartaporte_info.Transporte.AutotransporteFederal.Remolques.Add(autotransporte_bal.GetEntityDetail(dr))
                Next
            End If
        End If
        ' Transporte marítimo.
        If ds.Tables.Contains("TransporteMaritimo") AndAlso ds.Tables("TransporteMaritimo").Rows.Count > 0 Then
            Dim transportemaritimo_bal = New CLS_CartaPorteTransporteMaritimo_BAL()
            ' As with road transport, only the first row becomes the maritime block and every
            ' container row is attached to it without filtering.
            cartaporte_info.Transporte.TransporteMaritimo = transportemaritimo_bal.GetEntityHeader(ds.Tables("TransporteMaritimo").Rows(0))
            If ds.Tables.Contains("TransporteMaritimoContenedores") AndAlso ds.Tables("TransporteMaritimoContenedores").Rows.Count > 0 Then
                cartaporte_info.Transporte.TransporteMaritimo.Contenedores = New List(Of CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)()
                For Each dr As DataRow In ds.Tables("TransporteMaritimoContenedores").Rows
                    cartaporte_info.Transporte.TransporteMaritimo.Contenedores.Add(transportemaritimo_bal.GetEntityDetail(dr))
                Next
            End If
        End If
        ' Transporte aéreo.
        If ds.Tables.Contains("TransporteAereo") AndAlso ds.Tables("TransporteAereo").Rows.Count > 0 Then
            Dim transporteaereo_bal = New CLS_CartaPorteTransporteAereo_BAL()
            ' Air transport is header-only here: one row and no detail table.
            cartaporte_info.Transporte.TransporteAereo = transporteaereo_bal.GetEntityHeader(ds.Tables("TransporteAereo").Rows(0))
        End If
        ' Transporte ferroviario.
        If ds.Tables.Contains("TransporteFerroviario") AndAlso ds.Tables("TransporteFerroviario").Rows.Count > 0 Then
            Dim transporteferroviario_bal = New CLS_CartaPorteTransporteFerroviario_BAL()
            ' One rail header is mapped; its rights-of-way rows are attached unfiltered, while car
            ' containers below are matched per car.
            cartaporte_info.Transporte.TransporteFerroviario = transporteferroviario_bal.GetEntityHeader(ds.Tables("TransporteFerroviario").Rows(0))
            If ds.Tables.Contains("TransporteFerroviarioDerechosDePaso") AndAlso ds.Tables("TransporteFerroviarioDerechosDePaso").Rows.Count > 0 Then
                cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso = New List(Of CLS_CartaPorteTransporteFerroviario_Info.CLS_DerechoDePaso_Info)()
                For Each dr As DataRow In ds.Tables("TransporteFerroviarioDerechosDePaso").Rows
                    cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso.Add(transporteferroviario_bal.GetEntityDetail(dr))
                Next
            End If

            If ds.Tables.Contains("TransporteFerroviarioCarros") AndAlso ds.Tables("TransporteFerroviarioCarros").Rows.Count > 0 Then
                Dim carrosferroviario_bal = New CLS_CartaPorteTransporteFerroviarioCarro_BAL()
                cartaporte_info.Transporte.TransporteFerroviario.Carros = New List(Of CLS_CartaPorteTransporteFerroviarioCarro_Info)()
                For Each dr As DataRow In ds.Tables("TransporteFerroviarioCarros").Rows
                    Dim carro_info = carrosferroviario_bal.GetEntityHeader(dr)
                    carro_info = carrosferroviario_bal.GetEntityHeader(dr)
                    If carro_info IsNot Nothing Then

                        If ds.Tables.Contains("TransporteFerroviarioCarrosContenedores") Then
                            ' Containers belong to individual cars, so they are filtered against
                            ' each car's Id; a car with Id 3 gets only rows where NUM_DOC = 3.
                            Dim drs As DataRow() = ds.Tables("TransporteFerroviarioCarrosContenedores").Select($"NUM_DOC = {carro_info.Id }")
                            If drs IsNot Nothing AndAlso drs.Length > 0 Then
                                carro_info.Contenedores = New List(Of CLS_CartaPorteTransporteFerroviarioCarro_Info.CLS_Contenedor_Info)()
                                For Each detail_dr As DataRow In drs
                                    carro_info.Contenedores.Add(carrosferroviario_bal.GetEntityDetail(detail_dr))
                                Next
                            End If

                        End If
                        ' Cars that map to Nothing never reach this Add, the same as goods lines.
                        cartaporte_info.Transporte.TransporteFerroviario.Carros.Add(carro_info)
                    End If
                Next
            End If
        End If

        ' Figuras de transporte.
        ' Operadores.
        If ds.Tables.Contains("Operadores") AndAlso ds.Tables("Operadores").Rows.Count > 0 Then
            Dim operadores_bal As New CLS_CartaPorteOperador_BAL()
            cartaporte_info.FiguraTransporte.Operadores = New List(Of CLS_CartaPorteOperador_Info)()
            For Each dr As DataRow In ds.Tables("Operadores").Rows
                cartaporte_info.FiguraTransporte.Operadores.Add(operadores_bal.GetEntityHeader(dr))
            Next
        End If
        ' Propietarios.
        If ds.Tables.Contains("Propietarios") AndAlso ds.Tables("Propietarios").Rows.Count > 0 Then
            Dim propietarios_bal As New CLS_CartaPortePropietario_BAL()
            cartaporte_info.FiguraTransporte.Propietarios = New List(Of CLS_CartaPortePropietario_Info)()
            For Each dr As DataRow In ds.Tables("Propietarios").Rows
                Dim propietario_info = propietarios_bal.GetEntityHeader(dr)
                cartaporte_info.FiguraTransporte.Propietarios.Add(propietario_info)
                ' Unlike goods and cars, PartesTransporte is set to a list on every owner, so an
                ' owner with no matching parts gets an empty list rather than Nothing.
                propietario_info.PartesTransporte = New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)()
                If ds.Tables.Contains("PropietariosParteTransporte") Then
                    ' Each owner's parts are selected by its own Id against NUM_DOC; when the
                    ' parts table is absent the list simply stays empty.
                    For Each parte_transporte As DataRow In ds.Tables("PropietariosParteTransporte").Select($"NUM_DOC = {propietario_info.Id}")
                        propietario_info.PartesTransporte.Add(propietarios_bal.GetEntityDetails(parte_transporte))
                    Next
                End If
            Next
        End If
        ' Arrendatarios
        If ds.Tables.Contains("Arrendatarios") AndAlso ds.Tables("Arrendatarios").Rows.Count > 0 Then
            Dim arrendatarios_bal = New CLS_CartaPorteArrendatario_BAL()
            cartaporte_info.FiguraTransporte.Arrendatarios = New List(Of CLS_CartaPorteArrendatario_Info)()
            For Each dr As DataRow In ds.Tables("Arrendatarios").Rows
                Dim arrendatario_info = arrendatarios_bal.GetEntityHeader(dr)
                cartaporte_info.FiguraTransporte.Arrendatarios.Add(arrendatario_info)
                ' Same pattern as owners: the parts list is created for every lessee and filled
                ' from rows whose NUM_DOC equals the lessee's Id.
                arrendatario_info.PartesTransporte = New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)()
                If ds.Tables.Contains("ArrendatariosParteTransporte") Then
                    For Each parte_transporte As DataRow In ds.Tables("ArrendatariosParteTransporte").Select($"NUM_DOC = {arrendatario_info.Id}")
                        arrendatario_info.PartesTransporte.Add(arrendatarios_bal.GetEntityDetails(parte_transporte))
                    Next
                End If
            Next
        End If
        ' Notificados.
        If ds.Tables.Contains("Notificados") AndAlso ds.Tables("Notificados").Rows.Count > 0 Then
            Dim notificados_bal As New CLS_CartaPorteNotificado_BAL()
            cartaporte_info.FiguraTransporte.Notificados = New List(Of CLS_CartaPorteNotificado_Info)()
            For Each dr As DataRow In ds.Tables("Notificados").Rows
                ' Notified parties have no detail rows, so each row maps straight to one entry.
                cartaporte_info.FiguraTransporte.Notificados.Add(notificados_bal.GetEntityHeader(dr))
            Next
        End If

        ' Sections with no data stay Nothing, and SaveCartaPorte skips a Nothing list when
        ' writing.
        Return cartaporte_info
    End Function

    ''' <summary>
    ''' Chains the two read steps, fetching the DataSet through the DAL and then mapping it, so it
    ''' carries the CInt conversion and the Nothing results of both.
    ''' </summary>
    Public Function GetOperacionCartaPorte(operacion_book_id As String, operacion_id As Integer) As CLS_ComplementoCartaPorte_Info
        Dim ds As DataSet = GetOperacionCartaPorteDataSet(operacion_book_id, operacion_id)
        Return GetOperacionCartaPorte(ds)
    End Function

    ''' <summary>
    ''' Saves an operation and its complement as one unit and returns the operation's Id.
    ''' operacion_info.Id is overwritten with the value from CLS_OperacionBAL.Save before the
    ''' complement is written, and that Id is what SaveCartaPorte stamps on every child.
    ''' </summary>
    Public Function Save(operacion_booid As Integer, operacion_info As CLS_OperacionInfo, cartaporte_info As CLS_ComplementoCartaPorte_Info) As Integer
        Try
            ' A new CHKConnections object is assigned to SqlHelper and started here, and the same
            ' object is committed or rolled back below, so the operation and every complement
            ' write fall between these two points.
            SqlHelper.CHKConnections = New LORVAVEX.EVRERA.Clases.CLS_CHKConnections()
            SqlHelper.CHKConnections.StartConnectionsAndTransactions()

            Dim operacion_bal As New CLS_OperacionBAL() With {.ConnectionString = ConnectionString}
            operacion_info.Id = operacion_bal.Save(operacion_info)
            ' Has to follow the operation save: SaveCartaPorte rejects an operation id of 0 or
            ' less, so an unsaved operation would make it throw and the whole unit would roll
            ' back.
            SaveCartaPorte(operacion_booid, operacion_info.Id, cartaporte_info)
            ' The commit runs only after both saves succeed; SaveCartaPorte's return value is not
            ' used.
            SqlHelper.CHKConnections.CloseWithCommit()
            Return operacion_info.Id
        Catch ex As Exception
            ' Any failure, SaveCartaPorte's validation errors included, rolls back when a
            ' CHKConnections object exists and is rethrown with a "Save: " prefix, keeping the
            ' original as InnerException. A missing complement thus surfaces as "Save:
            ' SaveCartaPorte: No se recibió el complemento carta porte."
            If SqlHelper.CHKConnections IsNot Nothing Then SqlHelper.CHKConnections.CloseWithRollBack()
            Throw New Exception(String.Format("Save: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the complement for an already-saved operation: the header first, then a clear per
    ''' section, then each child. It opens no transaction of its own; called from Save it runs
    ''' inside Save's, and its exceptions reach Save's rollback. The passed-in graph is changed in
    ''' place, since every entity gets its ids rewritten.
    ''' </summary>
    Public Function SaveCartaPorte(operacion_bookid As Integer, operacion_id As Integer, cartaporte_info As CLS_ComplementoCartaPorte_Info) As Integer
        Try
            ' Preconditions are checked before any write: a complement must be given and both ids
            ' must be positive, so 0 counts as missing.
            If cartaporte_info Is Nothing Then Throw New Exception("No se recibió el complemento carta porte.")
            If operacion_bookid <= 0 Then Throw New Exception("No se recibió el Id del book de operaciones.")
            If operacion_id <= 0 Then Throw New Exception("No se recibió el Id de la operación.")

            ' One BAL per section, all bound to this class's ConnectionString; their BookName
            ' values also feed the clear step below.
            Dim cartaporte_bal As New CLS_ComplementoCartaPorte_BAL() With {.ConnectionString = ConnectionString}
            Dim ubicacion_bal As New CLS_CartaPorteUbicacion_BAL() With {.ConnectionString = ConnectionString}
            Dim mercancia_bal As New CLS_CartaPorteMercancia_BAL() With {.ConnectionString = ConnectionString}
            Dim autotransporte_bal As New CLS_CartaPorteAutoTransporteFederal_BAL() With {.ConnectionString = ConnectionString}
            Dim transportemaritimo_bal As New CLS_CartaPorteTransporteMaritimo_BAL() With {.ConnectionString = ConnectionString}
            Dim transporteaereo_bal As New CLS_CartaPorteTransporteAereo_BAL() With {.ConnectionString = ConnectionString}
            Dim transporteferroviario_bal As New CLS_CartaPorteTransporteFerroviario_BAL() With {.ConnectionString = ConnectionString}
            Dim carrosferroviario_bal As New CLS_CartaPorteTransporteFerroviarioCarro_BAL() With {.ConnectionString = ConnectionString}
            Dim operadores_bal As New CLS_CartaPorteOperador_BAL() With {.ConnectionString = ConnectionString}
            Dim propietarios_bal As New CLS_CartaPortePropietario_BAL() With {.ConnectionString = ConnectionString}
            Dim arrendatarios_bal As New CLS_CartaPorteArrendatario_BAL() With {.ConnectionString = ConnectionString}
            Dim notificados_bal As New CLS_CartaPorteNotificado_BAL() With {.ConnectionString = ConnectionString}

            ' Seteo de Ids.
            cartaporte_info.OperacionBookId = operacion_bookid
            ' The ids are set on the header before it is saved, and the Id that
            ' cartaporte_bal.Save returns then becomes CartaPorteId on every child.
            cartaporte_info.OperacionId = operacion_id

            ' Alta de carta porte
            cartaporte_info.Id = cartaporte_bal.Save(cartaporte_info)

            ' Limpia los detalles por guardar.
            m_ComprobanteCartaPorte_DAL.ClearDetails(ubicacion_bal.BookName, operacion_bookid, operacion_id)
            ' ClearDetails is called for every section with that section BAL's BookName and this
            ' book and operation pair, whether or not the incoming graph has data for the section,
            ' and every clear runs before any child is saved.
            m_ComprobanteCartaPorte_DAL.ClearDetails(mercancia_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(autotransporte_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(transportemaritimo_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(transporteaereo_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(transporteferroviario_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(carrosferroviario_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(operadores_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(propietarios_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(arrendatarios_bal.BookName, operacion_bookid, operacion_id)
            m_ComprobanteCartaPorte_DAL.ClearDetails(notificados_bal.BookName, operacion_bookid, operacion_id)

            ' Salva ubicaciones
            If cartaporte_info.Ubicaciones IsNot Nothing Then
                ' Locations are saved in list order, each stamped with the book, operation and
                ' header ids.
                For Each ubicacion As CLS_CartaPorteUbicacion_Info In cartaporte_info.Ubicaciones
                    With ubicacion
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        ' Id is reset to 0 before each Save and then replaced by Save's result, so
                        ' an Id left from an earlier load never reaches the BAL; the same
                        ' reset-then-assign step repeats for every section below.
                        .Id = 0
                        ' Alta de datos generales
                        .Id = ubicacion_bal.Save(ubicacion)
                    End With
                Next
            End If

            ' Salva Mercancias.
            If cartaporte_info.Mercancias IsNot Nothing Then
                For Each mercancia As CLS_CartaPorteMercancia_Info In cartaporte_info.Mercancias
                    With mercancia
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        ' Alta de datos generales
                        .Id = mercancia_bal.Save(mercancia)
                    End With
                Next
            End If

            ' Salva transporte
            If cartaporte_info.Transporte IsNot Nothing Then
                ' Transporte terrestre.
                If cartaporte_info.Transporte.AutotransporteFederal IsNot Nothing Then
                    ' Road, maritime and air blocks are single objects, each saved once when
                    ' present; a Transporte whose blocks are all Nothing saves nothing.
                    With cartaporte_info.Transporte.AutotransporteFederal
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        ' Alta de datos generales
                        .Id = autotransporte_bal.Save(cartaporte_info.Transporte.AutotransporteFederal)
                    End With
                End If
                ' Transporte maritimo.
                If cartaporte_info.Transporte.TransporteMaritimo IsNot Nothing Then
                    With cartaporte_info.Transporte.TransporteMaritimo
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        ' Alta de datos generales
                        .Id = transportemaritimo_bal.Save(cartaporte_info.Transporte.TransporteMaritimo)
                    End With
                End If

                ' Transporte aéreo.
                If cartaporte_info.Transporte.TransporteAereo IsNot Nothing Then
                    With cartaporte_info.Transporte.TransporteAereo
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        .Id = 0
                        ' Alta de datos generales
                        .Id = transporteaereo_bal.Save(cartaporte_info.Transporte.TransporteAereo)
                    End With
                End If

                ' Transporte ferroviario.
                If cartaporte_info.Transporte.TransporteFerroviario IsNot Nothing Then
                    With cartaporte_info.Transporte.TransporteFerroviario
                        .OperacionBookId = operacion_bookid
                        .OperacionId = operacion_id
                        .CartaPorteId = cartaporte_info.Id
                        ' The rail header is saved before its cars because each car takes
                        ' TransporteFerroviarioId from the Id this Save returns.
                        .Id = 0
                        ' Alta de datos generales, documentos, remolques y contenedores marítimos.
                        .Id = transporteferroviario_bal.Save(cartaporte_info.Transporte.TransporteFerroviario)

                        ' Salva los vagones del ferrocarril.
                        If .Carros IsNot Nothing AndAlso .Carros.Count > 0 Then
                            For Each carro As CLS_CartaPorteTransporteFerroviarioCarro_Info In .Carros
                                ' Inside the nested With, a leading dot refers to the car rather
                                ' than the rail header, which is why the rail Id is read through
                                ' the full cartaporte_info.Transporte.TransporteFerroviario path.
                                With carro
                                    .OperacionBookId = operacion_bookid
                                    .OperacionId = operacion_id
                                    .CartaPorteId = cartaporte_info.Id
                                    .TransporteFerroviarioId = cartaporte_info.Transporte.TransporteFerroviario.Id
                                    .Id = 0
                                    ' Alta de datos generales y contenedores.
                                    .Id = carrosferroviario_bal.Save(carro)
                                End With
                            Next
                        End If
                    End With
                End If
            End If

            ' Salva las figuras de transporte.
            If cartaporte_info.FiguraTransporte IsNot Nothing Then
                ' Salva operadores
                If cartaporte_info.FiguraTransporte.Operadores IsNot Nothing Then
                    ' Figures are saved in the order operators, owners, lessees, notified parties,
                    ' each only when its list is non-null; a Nothing FiguraTransporte skips all
                    ' four.
                    For Each operador As CLS_CartaPorteOperador_Info In cartaporte_info.FiguraTransporte.Operadores
                        With operador
                            .OperacionBookId = operacion_bookid
                            .OperacionId = operacion_id
                            .CartaPorteId = cartaporte_info.Id
                            .Id = 0
                            ' Alta de datos generales
                            .Id = operadores_bal.Save(operador)
                        End With
                    Next
                End If

                ' Salva propietarios
                If cartaporte_info.FiguraTransporte.Propietarios IsNot Nothing Then
                    ' No separate save of PartesTransporte happens here; each owner object is
                    ' passed whole to propietarios_bal.Save.
                    For Each propietario As CLS_CartaPortePropietario_Info In cartaporte_info.FiguraTransporte.Propietarios
                        With propietario
                            .OperacionBookId = operacion_bookid
                            .OperacionId = operacion_id
                            .CartaPorteId = cartaporte_info.Id
                            .Id = 0
                            ' Alta de datos generales
                            .Id = propietarios_bal.Save(propietario)
                        End With
                    Next
                End If

                ' Salva arrendatarios
                If cartaporte_info.FiguraTransporte.Arrendatarios IsNot Nothing Then
                    For Each arrendatario As CLS_CartaPorteArrendatario_Info In cartaporte_info.FiguraTransporte.Arrendatarios
                        With arrendatario
                            .OperacionBookId = operacion_bookid
                            .OperacionId = operacion_id
                            .CartaPorteId = cartaporte_info.Id
                            .Id = 0
                            ' Alta de datos generales
                            .Id = arrendatarios_bal.Save(arrendatario)
                        End With
                    Next
                End If


                ' Salva los notificados del CFDI
                If cartaporte_info.FiguraTransporte.Notificados IsNot Nothing Then
                    ' Notified parties are the last section written; after them the header Id goes
                    ' back to Save, which does not use it.
                    For Each notificado As CLS_CartaPorteNotificado_Info In cartaporte_info.FiguraTransporte.Notificados
                        With notificado
                            .OperacionBookId = operacion_bookid
                            .OperacionId = operacion_id
                            .CartaPorteId = cartaporte_info.Id
                            .Id = 0
                            .Id = notificados_bal.Save(notificado)
                        End With
                    Next
                End If
            End If

            ' The returned value equals cartaporte_info.Id, which the caller's object already
            ' holds after the call.
            Return cartaporte_info.Id
        Catch ex As Exception
            ' Wraps with a "SaveCartaPorte: " prefix and keeps the original as InnerException; no
            ' rollback happens here, and when called from Save, Save's catch handles it.
            Throw New Exception(String.Format("SaveCartaPorte: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the class's m_ComprobanteCartaPorte_DAL field with a new DAL bound to the current
    ''' ConnectionString before querying, so later calls to GetOperacionCartaPorteDataSet and
    ''' SaveCartaPorte use this instance. CamposExtra defaults to an empty string and SkipSeriesId
    ''' to Nothing; both reach GetOperacionesTable unchanged, with False as its first argument.
    ''' </summary>
    Public Function GetOperacionesPendientesTable(Optional CamposExtra As String = "", Optional SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try
            m_ComprobanteCartaPorte_DAL = New CLS_OperacionCartaPorte_DAL() With {.ConnectionString = ConnectionString}
            Return m_ComprobanteCartaPorte_DAL.GetOperacionesTable(False, CamposExtra, SkipSeriesId)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region

End Class
End Namespace
