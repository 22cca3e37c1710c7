' Builds a Carta Porte 2.0 complement object for the CFDLib serializer from the application's own
' carta porte info entity, copying general flags, locations, goods, the transport mode blocks and
' the transport figures. One function does all of this, running from top to bottom. Order matters
' because running totals are summed while locations and goods are copied, and later sections read
' them: destination distances feed TotalDistRec, goods weights feed the Mercancias weight totals,
' and rail car data feeds its own totals. Location identifiers get an OR or DE prefix, and the
' same prefixes are added to the origin and destination references in transported quantities so
' both sides match. The one outside call is a hazardous-material status lookup through the
' data-access member, and any exception it raises is swallowed.
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CFDLib.Entities.Complementos.CartaPorte20
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL

    ''' <summary>
    ''' Returns a new CartaPorte on each call and only reads the input. A Nothing argument returns
    ''' Nothing rather than an empty complement, so callers must check the result. When an input
    ''' collection is Nothing or empty, the matching array property is left unassigned. The
    ''' exception is FiguraTransporte, which becomes an array, possibly empty, whenever the figures
    ''' container exists.
    ''' </summary>
    Public Function ConvertToComprobanteCartaPorte20(cartaporte_info As CLS_ComplementoCartaPorte_Info) As CartaPorte
        If cartaporte_info Is Nothing Then Return Nothing

        Dim cp_result As New CartaPorte
        With cp_result
            ' The version string is fixed, so every complement produced here declares itself 2.0
            ' whatever the input holds.
            .Version = "2.0"

            ' The Boolean is mapped onto the generated enum, so False always emits No instead of
            ' leaving the value out.
            If (cartaporte_info.TransporteInternacional) Then
                .TranspInternac = CartaPorteTranspInternac.Sí
            Else
                .TranspInternac = CartaPorteTranspInternac.No
            End If

            ' Only ENTRADA and SALIDA are mapped. Any other source value leaves EntradaSalidaMerc
            ' at the default of the generated type.
            If (cartaporte_info.EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.ENTRADA) Then
                .EntradaSalidaMerc = CartaPorteEntradaSalidaMerc.Entrada
            ElseIf (cartaporte_info.EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.SALIDA) Then
                .EntradaSalidaMerc = CartaPorteEntradaSalidaMerc.Salida
            End If

            ' A blank or whitespace-only country leaves PaisOrigenDestino unassigned rather than
            ' copying an empty string.
            If (Not String.IsNullOrWhiteSpace(cartaporte_info.PaisOrigenDestino)) Then
                .PaisOrigenDestino = cartaporte_info.PaisOrigenDestino
            End If

            ' Copied as is with no blank check, unlike the country above.
            .ViaEntradaSalida = cartaporte_info.ViaEntradaSalida

            ' Running sum of the distances of destination stops. It stays 0 when there are no
            ' locations and is written to TotalDistRec after the loop.
            Dim totalDistRec As Decimal = 0

            If (Not cartaporte_info.Ubicaciones Is Nothing AndAlso cartaporte_info.Ubicaciones.Count > 0) Then
                Dim cpUbicaicaciones As New List(Of CartaPorteUbicacion)
                For Each ubicacion_info As CLS_CartaPorteUbicacion_Info In cartaporte_info.Ubicaciones
                    Dim ubicacion As New CartaPorteUbicacion
                    With ubicacion
                        ' Any value other than ORIGEN, including an unset one, becomes Destino in
                        ' the output.
                        .TipoUbicacion = If(ubicacion_info.TipoUbicacion = General.CLS_Enumeradores.eTipoUbicacion.ORIGEN, CartaPorteUbicacionTipoUbicacion.Origen, CartaPorteUbicacionTipoUbicacion.Destino)
                        ' The prefix keeps origin and destination IDs apart even when the source
                        ' uses the same number for both: source ID 000001 becomes OR000001 for an
                        ' origin and DE000001 for a destination. The same prefixes are added to
                        ' IDOrigen and IDDestino in CantidadTransporta further down, so a change
                        ' here must be mirrored there.
                        If (.TipoUbicacion = CartaPorteUbicacionTipoUbicacion.Origen) Then
                            .IDUbicacion = "OR" + ubicacion_info.IDUbicacion
                        Else
                            .IDUbicacion = "DE" + ubicacion_info.IDUbicacion
                        End If
                        ' The RFC, foreign tax ID and fiscal residence are all copied as given; no
                        ' choice between a domestic and a foreign identity is made here.
                        .RFCRemitenteDestinatario = ubicacion_info.RFC
                        .NombreRemitenteDestinatario = ubicacion_info.Nombre

                        .NumRegIdTrib = ubicacion_info.NumRegIdTrib
                        .ResidenciaFiscal = ubicacion_info.ResidenciaFiscal

                        ' Station fields are copied unchanged for every location, whatever
                        ' transport mode the complement uses.
                        .NumEstacion = ubicacion_info.NumEstacion
                        .NombreEstacion = ubicacion_info.NombreEstacion

                        ' Only ALTURA maps to Altura. Every other value, including an unset one,
                        ' yields Cabotaje, so this attribute always carries a value.
                        If (ubicacion_info.NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA) Then
                            .NavegacionTrafico = CartaPorteUbicacionNavegacionTrafico.Altura
                        Else
                            .NavegacionTrafico = CartaPorteUbicacionNavegacionTrafico.Cabotaje
                        End If

                        ' The standard s format gives the sortable pattern yyyy-MM-ddTHH:mm:ss
                        ' with a T separator and dashes. The Replace calls turn any space or slash
                        ' in the formatted text into those same separators.
                        .FechaHoraSalidaLlegada = ubicacion_info.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")

                        .TipoEstacion = ubicacion_info.TipoEstacion


                        ' DistanciaRecorrida is copied for every location, but only destinations
                        ' count toward the total.
                        .DistanciaRecorrida = ubicacion_info.DistanciaRecorrida

                        ' This check reads the source enum, not the mapped TipoUbicacion, so it
                        ' adds only when the source is exactly DESTINO. A source value that is
                        ' neither ORIGEN nor DESTINO is emitted as Destino but not counted.
                        ' Example: destinations with 120.5 and 80 and an origin with 0 give a
                        ' total of 200.5.
                        If (ubicacion_info.TipoUbicacion = General.CLS_Enumeradores.eTipoUbicacion.DESTINO) Then
                            totalDistRec = totalDistRec + .DistanciaRecorrida
                        End If

                        ' A domicile object is always attached, so a location with no source
                        ' domicile still carries an empty Domicilio with every field unset.
                        .Domicilio = New CartaPorteUbicacionDomicilio
                        If (Not ubicacion_info.Domicilio Is Nothing) Then
                            With .Domicilio
                                .Calle = ubicacion_info.Domicilio.Calle
                                .NumeroExterior = ubicacion_info.Domicilio.NumeroExterior
                                .NumeroInterior = ubicacion_info.Domicilio.NumeroInterior
                                .Colonia = ubicacion_info.Domicilio.Colonia
                                .Localidad = ubicacion_info.Domicilio.Localidad
                                .Referencia = ubicacion_info.Domicilio.Referencia
                                .Municipio = ubicacion_info.Domicilio.Municipio
                                .Estado = ubicacion_info.Domicilio.Estado
                                .Pais = ubicacion_info.Domicilio.Pais
                                .CodigoPostal = ubicacion_info.Domicilio.CodigoPostal
                            End With
                        End If
                    End With

                    cpUbicaicaciones.Add(ubicacion)
                Next

                ' Assigned only when the input has at least one location, in input order;
                ' otherwise Ubicaciones stays unassigned.
                .Ubicaciones = cpUbicaicaciones.ToArray
            End If 'Ubicaciones

            ' Set every time, so a complement without locations reports a total distance of 0.
            .TotalDistRec = totalDistRec

            ' Mercancias is always created, even when the input has no goods and no transport
            ' data.
            .Mercancias = New CartaPorteMercancias

            ' Both sums are filled in the goods loop. The transport blocks and the final
            ' PesoBrutoTotal assignment read them, so the goods loop must run before those blocks.
            Dim pesoBrutoTotal As Decimal = 0
            Dim pesoNetoTotal As Decimal = 0

            With .Mercancias
                .UnidadPeso = cartaporte_info.UnidadPeso
                .CargoPorTasacion = cartaporte_info.CargoPorTasacion

                If (Not cartaporte_info.Mercancias Is Nothing AndAlso cartaporte_info.Mercancias.Count > 0) Then
                    ' Counts every input entry, including entries whose copied fields are empty.
                    .NumTotalMercancias = cartaporte_info.Mercancias.Count

                    Dim mercancias As New List(Of CartaPorteMercanciasMercancia)
                    For Each mercancia_info As CLS_CartaPorteMercancia_Info In cartaporte_info.Mercancias
                        Dim mercancia As New CartaPorteMercanciasMercancia
                        With mercancia
                            .BienesTransp = mercancia_info.BienesTransportados
                            .ClaveSTCC = mercancia_info.ClaveSTCC
                            .Descripcion = mercancia_info.Descripcion
                            .Cantidad = mercancia_info.Cantidad
                            .ClaveUnidad = mercancia_info.ClaveUnidad
                            .Unidad = mercancia_info.Unidad
                            .Dimensiones = mercancia_info.Dimensiones
                            ' Like the international transport flag, False always emits No rather
                            ' than leaving the attribute out.
                            If (mercancia_info.MaterialPeligroso) Then
                                .MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.Sí
                            Else
                                .MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.No
                            End If

                            ' Looks up the status of the goods key BienesTransp through the
                            ' data-access member. Only a SIN_DEFINIR result marks
                            ' MaterialPeligroso as specified; otherwise that flag keeps the
                            ' default of the generated type. Any exception from the lookup is
                            ' swallowed, and the goods entry is still converted with the flag
                            ' unchanged.
                            Try
                                If (m_ComprobanteCartaPorte_DAL.GetEstatusMaterialPeligroso(.BienesTransp) = CLS_Enumeradores.eEstatusPeligroso.SIN_DEFINIR) Then
                                    .MaterialPeligrosoSpecified = True
                                End If
                            Catch
                            End Try

                            .CveMaterialPeligroso = mercancia_info.CveMaterialPeligroso
                            .Embalaje = mercancia_info.Embalaje
                            .DescripEmbalaje = mercancia_info.DescripcionEmbalaje
                            ' The per-item weight in kilograms is copied and also added to the
                            ' gross sum a few lines below.
                            .PesoEnKg = mercancia_info.PesoEnKg
                            .ValorMercancia = mercancia_info.ValorMercancia
                            .Moneda = mercancia_info.Moneda
                            .FraccionArancelaria = mercancia_info.FraccionArancelaria
                            .UUIDComercioExt = mercancia_info.UUIDComercioExterior

                            ' Every goods entry adds its PesoEnKg to the gross sum, whether or not
                            ' it has detail data. Example: 1500 kg and 250.5 kg give 1750.5.
                            pesoBrutoTotal = pesoBrutoTotal + .PesoEnKg

                            ' Pedimentos are copied one to one in input order, and only the number
                            ' is carried. An empty or Nothing list leaves the array unassigned.
                            If (Not mercancia_info.Pedimentos Is Nothing AndAlso mercancia_info.Pedimentos.Count > 0) Then
                                Dim pedimentos As New List(Of CartaPorteMercanciasMercanciaPedimentos)
                                For Each pedimento_info As CLS_CartaPortePedimento_Info.CLS_Pedimento_Info In mercancia_info.Pedimentos
                                    Dim pedimento As New CartaPorteMercanciasMercanciaPedimentos
                                    pedimento.Pedimento = pedimento_info.Pedimento

                                    pedimentos.Add(pedimento)
                                Next

                                .Pedimentos = pedimentos.ToArray
                            End If

                            ' Each guide keeps its number, description and weight. An empty or
                            ' Nothing list leaves GuiasIdentificacion unassigned.
                            If (Not mercancia_info.GuiasIdentificacion Is Nothing AndAlso mercancia_info.GuiasIdentificacion.Count > 0) Then
                                Dim guiasIdentificacion As New List(Of CartaPorteMercanciasMercanciaGuiasIdentificacion)
                                For Each guiaIden_info As CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info In mercancia_info.GuiasIdentificacion
                                    Dim guia As New CartaPorteMercanciasMercanciaGuiasIdentificacion
                                    guia.NumeroGuiaIdentificacion = guiaIden_info.NumeroGuiaIdentificacion
                                    guia.DescripGuiaIdentificacion = guiaIden_info.Descripcion
                                    guia.PesoGuiaIdentificacion = guiaIden_info.Peso

                                    guiasIdentificacion.Add(guia)
                                Next

                                .GuiasIdentificacion = guiasIdentificacion.ToArray
                            End If

                            ' Each transported quantity ties part of this goods entry to a pair of
                            ' locations emitted above.
                            If (Not mercancia_info.CantidadesTransportadas Is Nothing AndAlso mercancia_info.CantidadesTransportadas.Count > 0) Then
                                Dim cantidadyTrans As New List(Of CartaPorteMercanciasMercanciaCantidadTransporta)
                                For Each cantidadTrans_info As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info In mercancia_info.CantidadesTransportadas
                                    Dim cantidadTrans As New CartaPorteMercanciasMercanciaCantidadTransporta
                                    cantidadTrans.Cantidad = cantidadTrans_info.CantidadTransporta

                                    ' Uses the same OR and DE prefixes as the location IDs, so a
                                    ' source origin ID 000001 becomes OR000001 and matches the
                                    ' origin emitted above. Without the prefixes these references
                                    ' would not equal any IDUbicacion.
                                    cantidadTrans.IDOrigen = "OR" + cantidadTrans_info.IDOrigen
                                    cantidadTrans.IDDestino = "DE" + cantidadTrans_info.IDDestino
                                    cantidadTrans.CvesTransporte = cantidadTrans_info.CveTransporte

                                    cantidadyTrans.Add(cantidadTrans)
                                Next

                                .CantidadTransporta = cantidadyTrans.ToArray
                            End If

                            ' Detail is optional. Without it, this goods entry adds nothing to the
                            ' net sum and has no tare.
                            If (Not mercancia_info.DetalleMercancia Is Nothing) Then
                                .DetalleMercancia = New CartaPorteMercanciasMercanciaDetalleMercancia
                                With .DetalleMercancia
                                    .UnidadPesoMerc = mercancia_info.DetalleMercancia.UnidadPeso
                                    .PesoBruto = mercancia_info.DetalleMercancia.PesoBruto
                                    .PesoNeto = mercancia_info.DetalleMercancia.PesoNeto
                                    ' Tare is computed, not read: gross 1000 and net 850 give 150.
                                    ' It relies on PesoBruto and PesoNeto being assigned just
                                    ' before it.
                                    .PesoTara = .PesoBruto - .PesoNeto
                                    ' Convert.ToInt32 throws if the value cannot be converted, and
                                    ' nothing here catches that, so the whole conversion stops.
                                    .NumPiezas = Convert.ToInt32(mercancia_info.DetalleMercancia.NumPiezas)

                                    ' Only goods with detail add to this sum, so pesoNetoTotal
                                    ' covers just those entries. Example: nets of 850 and 400 give
                                    ' 1250.
                                    pesoNetoTotal = pesoNetoTotal + .PesoNeto
                                End With
                            End If


                        End With

                        mercancias.Add(mercancia)
                    Next

                    ' Goods are emitted in input order and only when the input list has at least
                    ' one entry.
                    .Mercancia = mercancias.ToArray
                End If 'mercancias

                ' Each transport mode is checked on its own, so several mode blocks are emitted
                ' together when the input fills more than one.
                If (Not cartaporte_info.Transporte Is Nothing) Then
                    If (Not cartaporte_info.Transporte.AutotransporteFederal Is Nothing) Then
                        .Autotransporte = New CartaPorteMercanciasAutotransporte
                        With .Autotransporte
                            ' Permit type and number are read from the federal block. The number
                            ' is then normalized before it is emitted.
                            .PermSCT = cartaporte_info.Transporte.AutotransporteFederal.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.AutotransporteFederal.NumPermisoSCT
                            ' [741-15112022-2330 si viene vacio no se mandó en el pac]
                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim().Equals(".") OrElse .NumPermisoSCT.Trim().Equals("0") OrElse
                               Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim()).Equals("NA") Then
                                ' The placeholder text replaces a permit number that is blank, a
                                ' single dot, a single zero, or a value that
                                ' RemoveSpecialCharacters reduces to NA after trimming. Any other
                                ' value is kept exactly as given, without trimming.
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If
                            ' [741-15112022-2330 si viene vacio no se mandó en el pac]

                            .IdentificacionVehicular = New CartaPorteMercanciasAutotransporteIdentificacionVehicular
                            With .IdentificacionVehicular
                                .ConfigVehicular = cartaporte_info.Transporte.AutotransporteFederal.ConfigVehicular
                                .PlacaVM = cartaporte_info.Transporte.AutotransporteFederal.PlacaVM
                                ' Convert.ToInt32 throws on a model year it cannot convert.
                                ' Nothing here catches that, so the conversion stops.
                                .AnioModeloVM = Convert.ToInt32(cartaporte_info.Transporte.AutotransporteFederal.AnioModeloVM)
                            End With

                            ' Seguros is always created with the federal block, and every insurer,
                            ' policy and premium field is copied as given.
                            .Seguros = New CartaPorteMercanciasAutotransporteSeguros
                            With .Seguros
                                .AseguraRespCivil = cartaporte_info.Transporte.AutotransporteFederal.AseguraRespCivil
                                .PolizaRespCivil = cartaporte_info.Transporte.AutotransporteFederal.PolizaRespCivil
                                .AseguraMedAmbiente = cartaporte_info.Transporte.AutotransporteFederal.AseguraMedAmbiente
                                .PolizaMedAmbiente = cartaporte_info.Transporte.AutotransporteFederal.PolizaMedAmbiente
                                .AseguraCarga = cartaporte_info.Transporte.AutotransporteFederal.AseguraCarga
                                .PolizaCarga = cartaporte_info.Transporte.AutotransporteFederal.PolizaCarga
                                .PrimaSeguro = cartaporte_info.Transporte.AutotransporteFederal.PrimaSeguro
                            End With

                            ' Trailers are copied one to one, with subtype and plate. With no
                            ' trailers the Remolques array stays unassigned.
                            If (Not cartaporte_info.Transporte.AutotransporteFederal.Remolques Is Nothing AndAlso cartaporte_info.Transporte.AutotransporteFederal.Remolques.Count > 0) Then
                                Dim remolques As New List(Of CartaPorteMercanciasAutotransporteRemolque)
                                For Each remolque_info As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info In cartaporte_info.Transporte.AutotransporteFederal.Remolques
                                    Dim remolque As New CartaPorteMercanciasAutotransporteRemolque
                                    remolque.SubTipoRem = remolque_info.SubTipoRemolque
                                    remolque.Placa = remolque_info.Placa

                                    remolques.Add(remolque)
                                Next

                                .Remolques = remolques.ToArray
                            End If
                        End With
                    End If 'Autotransporte federal

                    If (Not cartaporte_info.Transporte.TransporteMaritimo Is Nothing) Then
                        .TransporteMaritimo = New CartaPorteMercanciasTransporteMaritimo

                        ' Written onto Mercancias, not onto the maritime block, using the net sum
                        ' from goods detail; nets of 850 and 400 give 1250. The Specified flag
                        ' makes the XML serializer emit the value. If rail data is also present,
                        ' the rail block later replaces this value.
                        .PesoNetoTotal = pesoNetoTotal
                        .PesoNetoTotalSpecified = True
                        With .TransporteMaritimo
                            ' Permit handling follows the same normalization as the federal block.
                            .PermSCT = cartaporte_info.Transporte.TransporteMaritimo.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.TransporteMaritimo.NumPermisoSCT
                            ' [741-15112022-2330 si viene vacio no se mandó en el pac]
                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim().Equals(".") OrElse .NumPermisoSCT.Trim().Equals("0") OrElse
                               Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim()).Equals("NA") Then
                                ' Same placeholder rule as the federal block: blank, dot, zero or
                                ' NA after cleanup becomes the fixed text.
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If
                            ' [741-15112022-2330 si viene vacio no se mandó en el pac]
                            .NombreAseg = cartaporte_info.Transporte.TransporteMaritimo.NombreAseguradora
                            .NumPolizaSeguro = cartaporte_info.Transporte.TransporteMaritimo.NumPolizaSeguro

                            .TipoEmbarcacion = cartaporte_info.Transporte.TransporteMaritimo.TipoEmbarcacion
                            .Matricula = cartaporte_info.Transporte.TransporteMaritimo.Matricula
                            .NumeroOMI = cartaporte_info.Transporte.TransporteMaritimo.NumeroOMI
                            ' A vessel year that Convert.ToInt32 cannot convert throws here and
                            ' stops the conversion.
                            .AnioEmbarcacion = Convert.ToInt32(cartaporte_info.Transporte.TransporteMaritimo.AnioEmbarcacion)
                            .NombreEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NombreEmbarcacion
                            .NacionalidadEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NacionalidadEmbarcacion
                            .UnidadesDeArqBruto = cartaporte_info.Transporte.TransporteMaritimo.UnidadesArqueoBruto
                            .TipoCarga = cartaporte_info.Transporte.TransporteMaritimo.TipoCarga
                            .NumCertITC = cartaporte_info.Transporte.TransporteMaritimo.NumeroCertificadoITC
                            .Eslora = cartaporte_info.Transporte.TransporteMaritimo.Eslora
                            .Manga = cartaporte_info.Transporte.TransporteMaritimo.Manga
                            .Calado = cartaporte_info.Transporte.TransporteMaritimo.Calado
                            .LineaNaviera = cartaporte_info.Transporte.TransporteMaritimo.LineaNaviera
                            .NombreAgenteNaviero = cartaporte_info.Transporte.TransporteMaritimo.NombreAgenteNaviero
                            .NumAutorizacionNaviero = cartaporte_info.Transporte.TransporteMaritimo.NumAutorizacionNaviero
                            .NumViaje = cartaporte_info.Transporte.TransporteMaritimo.NumViaje
                            .NumConocEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NumConocimientoEmbarque

                            ' Each container keeps its registration, type and seal number. No
                            ' containers leaves the array unassigned.
                            If (Not cartaporte_info.Transporte.TransporteMaritimo.Contenedores Is Nothing AndAlso cartaporte_info.Transporte.TransporteMaritimo.Contenedores.Count > 0) Then
                                Dim contenedores As New List(Of CartaPorteMercanciasTransporteMaritimoContenedor)
                                For Each contenedor_info As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info In cartaporte_info.Transporte.TransporteMaritimo.Contenedores
                                    Dim contenedor As New CartaPorteMercanciasTransporteMaritimoContenedor
                                    contenedor.MatriculaContenedor = contenedor_info.MatriculaContenedor
                                    contenedor.TipoContenedor = contenedor_info.TipoContenedor
                                    contenedor.NumPrecinto = contenedor_info.NumPrecinto

                                    contenedores.Add(contenedor)
                                Next

                                .Contenedor = contenedores.ToArray
                            End If
                        End With
                    End If 'Transporte maritimo

                    If (Not cartaporte_info.Transporte.TransporteAereo Is Nothing) Then
                        .TransporteAereo = New CartaPorteMercanciasTransporteAereo
                        With .TransporteAereo
                            .PermSCT = cartaporte_info.Transporte.TransporteAereo.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.TransporteAereo.NumPermisoSCT
                            ' [741-15112022-2330 si viene vacio no se mandó en el pac]
                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim().Equals(".") OrElse .NumPermisoSCT.Trim().Equals("0") OrElse
                               Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim()).Equals("NA") Then
                                ' Same placeholder rule as the other modes for the permit number.
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If
                            ' [741-15112022-2330 si viene vacio no se mandó en el pac]
                            .MatriculaAeronave = cartaporte_info.Transporte.TransporteAereo.MatriculaAeronave
                            .NombreAseg = cartaporte_info.Transporte.TransporteAereo.NombreAseguradora
                            .NumPolizaSeguro = cartaporte_info.Transporte.TransporteAereo.NumPolizaSeguro
                            .NumeroGuia = cartaporte_info.Transporte.TransporteAereo.NumeroGuia

                            .LugarContrato = cartaporte_info.Transporte.TransporteAereo.LugarContrato

                            .CodigoTransportista = cartaporte_info.Transporte.TransporteAereo.CodigoTransportista

                            .RFCEmbarcador = cartaporte_info.Transporte.TransporteAereo.RFCEmbarcador
                            .NumRegIdTribEmbarc = cartaporte_info.Transporte.TransporteAereo.NumRegIdTribEmbarcador
                            .ResidenciaFiscalEmbarc = cartaporte_info.Transporte.TransporteAereo.ResidenciaFiscalEmbarcador
                            .NombreEmbarcador = cartaporte_info.Transporte.TransporteAereo.NombreEmbarcador


                        End With

                        ' Sets the Mercancias gross total to the PesoEnKg sum from the goods loop;
                        ' the same sum is written again after all transport blocks.
                        .PesoBrutoTotal = pesoBrutoTotal
                    End If 'Transporte aereo

                    If (Not cartaporte_info.Transporte.TransporteFerroviario Is Nothing) Then
                        .TransporteFerroviario = New CartaPorteMercanciasTransporteFerroviario

                        ' Rail totals come from car and container data, not from the goods weights
                        ' that the other modes use.
                        Dim pesoBrutoFerroviario As Decimal = 0
                        Dim pesoNetoFerroviario As Decimal = 0

                        With .TransporteFerroviario
                            .TipoDeServicio = cartaporte_info.Transporte.TransporteFerroviario.TipoDeServicio
                            .NombreAseg = cartaporte_info.Transporte.TransporteFerroviario.NombreAseguradora
                            .NumPolizaSeguro = cartaporte_info.Transporte.TransporteFerroviario.NumPolizaSeguro

                            If (Not cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso Is Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso.Count > 0) Then
                                Dim derechosDePaso As New List(Of CartaPorteMercanciasTransporteFerroviarioDerechosDePaso)
                                For Each derechoPaso_info As CLS_CartaPorteTransporteFerroviario_Info.CLS_DerechoDePaso_Info In cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso
                                    Dim derechoPaso As New CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
                                    derechoPaso.TipoDerechoDePaso = derechoPaso_info.TipoDerechoDePaso
                                    derechoPaso.KilometrajePagado = derechoPaso_info.KilometrajePagado

                                    derechosDePaso.Add(derechoPaso)
                                Next

                                .DerechosDePaso = derechosDePaso.ToArray
                            End If

                            If (Not cartaporte_info.Transporte.TransporteFerroviario.Carros Is Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.Carros.Count > 0) Then
                                Dim carros As New List(Of CartaPorteMercanciasTransporteFerroviarioCarro)
                                For Each carro_info As CLS_CartaPorteTransporteFerroviarioCarro_Info In cartaporte_info.Transporte.TransporteFerroviario.Carros
                                    Dim carro As New CartaPorteMercanciasTransporteFerroviarioCarro
                                    With carro
                                        .TipoCarro = carro_info.TipoCarro
                                        .MatriculaCarro = carro_info.MatriculaCarro
                                        .GuiaCarro = carro_info.GuiaCarro
                                        .ToneladasNetasCarro = carro_info.ToneladasNetasCarro
                                        ' The net total is the sum of ToneladasNetasCarro over all
                                        ' cars: cars with 40 and 35.5 give 75.5.
                                        pesoNetoFerroviario = pesoNetoFerroviario + .ToneladasNetasCarro

                                        If (Not carro_info.Contenedores Is Nothing AndAlso carro_info.Contenedores.Count > 0) Then
                                            Dim contenedores As New List(Of CartaPorteMercanciasTransporteFerroviarioCarroContenedor)
                                            For Each contenedor_info As CLS_CartaPorteTransporteFerroviarioCarro_Info.CLS_Contenedor_Info In carro_info.Contenedores
                                                Dim contenedorCarro As New CartaPorteMercanciasTransporteFerroviarioCarroContenedor
                                                With contenedorCarro
                                                    .TipoContenedor = contenedor_info.TipoContenedor
                                                    .PesoContenedorVacio = contenedor_info.PesoContenedorVacio
                                                    .PesoNetoMercancia = contenedor_info.PesoNetoMercancia

                                                    ' Each container adds its empty weight plus the net
                                                    ' weight of its goods to the rail gross sum:
                                                    ' containers of 2.2 plus 20 and 3.8 plus 25 add 51.
                                                    ' Cars without containers add nothing to this sum.
                                                    pesoBrutoFerroviario = pesoBrutoFerroviario + (.PesoContenedorVacio + .PesoNetoMercancia)

                                                End With

                                                contenedores.Add(contenedorCarro)
                                            Next

                                            .Contenedor = contenedores.ToArray
                                        End If

                                    End With

                                    carros.Add(carro)
                                Next

                                .Carro = carros.ToArray
                            End If
                        End With

                        ' These replace totals set earlier on Mercancias. PesoNetoTotal here
                        ' overrides the maritime value when both modes are present.
                        .PesoBrutoTotal = pesoBrutoFerroviario
                        .PesoNetoTotal = pesoNetoFerroviario
                        .PesoNetoTotalSpecified = True
                    End If 'Transporte ferroviario
                End If 'cartaporte_info.Transporte

                ' Runs after every transport block, so the PesoBrutoTotal left on Mercancias is
                ' the PesoEnKg sum from the goods loop, whatever a transport block assigned before
                ' it.
                .PesoBrutoTotal = pesoBrutoTotal
            End With 'Mercancias

            'Figuras Transporte

            If (Not cartaporte_info.FiguraTransporte Is Nothing) Then
                ' Figures from the four lists go into one array in a fixed order: operators,
                ' owners, lessees, then notified parties, each keeping its input order. When the
                ' container exists but all four lists are empty, FiguraTransporte becomes an empty
                ' array rather than staying unassigned.
                Dim tiposFigura As New List(Of CartaPorteTiposFigura)

                If (Not cartaporte_info.FiguraTransporte.Operadores Is Nothing AndAlso cartaporte_info.FiguraTransporte.Operadores.Count > 0) Then
                    For Each figura_info As CLS_CartaPorteOperador_Info In cartaporte_info.FiguraTransporte.Operadores
                        Dim figura As New CartaPorteTiposFigura
                        With figura
                            ' Operators are tagged 01. Owners, lessees and notified parties below
                            ' get 02, 03 and 04, and this code is the only thing that tells them
                            ' apart in the output.
                            .TipoFigura = "01"
                            .RFCFigura = figura_info.RFC
                            .NombreFigura = figura_info.Nombre
                            .NumRegIdTribFigura = figura_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = figura_info.ResidenciaFiscal

                            ' Only operators carry a license number.
                            .NumLicencia = figura_info.NumLicencia

                            ' Operators never emit transport parts.
                            .PartesTransporte = Nothing 'No se usa 

                            ' The domicile is emitted only when the flag is set and the object
                            ' exists. A filled Domicilio with the flag off is dropped.
                            If (figura_info.DomicilioEspecificado AndAlso Not figura_info.Domicilio Is Nothing) Then
                                .Domicilio = New CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = figura_info.Domicilio.Pais
                                    .Estado = figura_info.Domicilio.Estado
                                    .CodigoPostal = figura_info.Domicilio.CodigoPostal
                                    .Localidad = figura_info.Domicilio.Localidad
                                    .Municipio = figura_info.Domicilio.Municipio
                                    .Colonia = figura_info.Domicilio.Colonia
                                    .Calle = figura_info.Domicilio.Calle
                                    .NumeroExterior = figura_info.Domicilio.NumeroExterior
                                    .NumeroInterior = figura_info.Domicilio.NumeroInterior
                                    .Referencia = figura_info.Domicilio.Referencia
                                End With
                            End If
                        End With

                        tiposFigura.Add(figura)
                    Next 'Operadores
                End If

                If (Not cartaporte_info.FiguraTransporte.Propietarios Is Nothing AndAlso cartaporte_info.FiguraTransporte.Propietarios.Count > 0) Then
                    For Each figura_info As CLS_CartaPortePropietario_Info In cartaporte_info.FiguraTransporte.Propietarios
                        Dim figura As New CartaPorteTiposFigura
                        With figura
                            ' Owners follow the operator layout, without a license but with
                            ' optional transport parts.
                            .TipoFigura = "02"
                            .RFCFigura = figura_info.RFC
                            .NombreFigura = figura_info.Nombre
                            .NumRegIdTribFigura = figura_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = figura_info.ResidenciaFiscal

                            ' Cleared first, then replaced when the owner lists parts, so an empty
                            ' or Nothing list leaves it Nothing.
                            .PartesTransporte = Nothing
                            If (Not figura_info.PartesTransporte Is Nothing AndAlso figura_info.PartesTransporte.Count > 0) Then
                                Dim partesTransportes As New List(Of CartaPorteTiposFiguraPartesTransporte)
                                For Each parteTrans_info As CLS_TipoFigura_Info.CLS_ParteTransporte_Info In figura_info.PartesTransporte
                                    Dim parte As New CartaPorteTiposFiguraPartesTransporte
                                    parte.ParteTransporte = parteTrans_info.ParteTransporte

                                    partesTransportes.Add(parte)
                                Next

                                .PartesTransporte = partesTransportes.ToArray
                            End If

                            ' Same rule as for operators: the flag and a non-Nothing domicile are
                            ' both needed.
                            If (figura_info.DomicilioEspecificado AndAlso Not figura_info.Domicilio Is Nothing) Then
                                .Domicilio = New CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = figura_info.Domicilio.Pais
                                    .Estado = figura_info.Domicilio.Estado
                                    .CodigoPostal = figura_info.Domicilio.CodigoPostal
                                    .Localidad = figura_info.Domicilio.Localidad
                                    .Municipio = figura_info.Domicilio.Municipio
                                    .Colonia = figura_info.Domicilio.Colonia
                                    .Calle = figura_info.Domicilio.Calle
                                    .NumeroExterior = figura_info.Domicilio.NumeroExterior
                                    .NumeroInterior = figura_info.Domicilio.NumeroInterior
                                    .Referencia = figura_info.Domicilio.Referencia
                                End With
                            End If
                        End With

                        tiposFigura.Add(figura)
                    Next 'Propietarios
                End If

                If (Not cartaporte_info.FiguraTransporte.Arrendatarios Is Nothing AndAlso cartaporte_info.FiguraTransporte.Arrendatarios.Count > 0) Then
                    For Each figura_info As CLS_CartaPorteArrendatario_Info In cartaporte_info.FiguraTransporte.Arrendatarios
                        Dim figura As New CartaPorteTiposFigura
                        With figura
                            ' Lessees use the same layout and rules as owners.
                            .TipoFigura = "03"
                            .RFCFigura = figura_info.RFC
                            .NombreFigura = figura_info.Nombre
                            .NumRegIdTribFigura = figura_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = figura_info.ResidenciaFiscal

                            ' Cleared first and replaced only when the lessee lists at least one
                            ' part.
                            .PartesTransporte = Nothing
                            If (Not figura_info.PartesTransporte Is Nothing AndAlso figura_info.PartesTransporte.Count > 0) Then
                                Dim partesTransportes As New List(Of CartaPorteTiposFiguraPartesTransporte)
                                For Each parteTrans_info As CLS_TipoFigura_Info.CLS_ParteTransporte_Info In figura_info.PartesTransporte
                                    Dim parte As New CartaPorteTiposFiguraPartesTransporte
                                    parte.ParteTransporte = parteTrans_info.ParteTransporte

                                    partesTransportes.Add(parte)
                                Next

                                .PartesTransporte = partesTransportes.ToArray
                            End If

                            If (figura_info.DomicilioEspecificado AndAlso Not figura_info.Domicilio Is Nothing) Then
                                .Domicilio = New CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = figura_info.Domicilio.Pais
                                    .Estado = figura_info.Domicilio.Estado
                                    .CodigoPostal = figura_info.Domicilio.CodigoPostal
                                    .Localidad = figura_info.Domicilio.Localidad
                                    .Municipio = figura_info.Domicilio.Municipio
                                    .Colonia = figura_info.Domicilio.Colonia
                                    .Calle = figura_info.Domicilio.Calle
                                    .NumeroExterior = figura_info.Domicilio.NumeroExterior
                                    .NumeroInterior = figura_info.Domicilio.NumeroInterior
                                    .Referencia = figura_info.Domicilio.Referencia
                                End With
                            End If
                        End With

                        tiposFigura.Add(figura)
                    Next 'Arrendatarios
                End If

                If (Not cartaporte_info.FiguraTransporte.Notificados Is Nothing AndAlso cartaporte_info.FiguraTransporte.Notificados.Count > 0) Then
                    For Each figura_info As CLS_CartaPorteNotificado_Info In cartaporte_info.FiguraTransporte.Notificados
                        Dim figura As New CartaPorteTiposFigura
                        With figura
                            ' Notified parties carry identity and domicile only.
                            .TipoFigura = "04"
                            .RFCFigura = figura_info.RFC
                            .NombreFigura = figura_info.Nombre
                            .NumRegIdTribFigura = figura_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = figura_info.ResidenciaFiscal

                            ' Notified parties never emit transport parts.
                            .PartesTransporte = Nothing

                            If (figura_info.DomicilioEspecificado AndAlso Not figura_info.Domicilio Is Nothing) Then
                                .Domicilio = New CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = figura_info.Domicilio.Pais
                                    .Estado = figura_info.Domicilio.Estado
                                    .CodigoPostal = figura_info.Domicilio.CodigoPostal
                                    .Localidad = figura_info.Domicilio.Localidad
                                    .Municipio = figura_info.Domicilio.Municipio
                                    .Colonia = figura_info.Domicilio.Colonia
                                    .Calle = figura_info.Domicilio.Calle
                                    .NumeroExterior = figura_info.Domicilio.NumeroExterior
                                    .NumeroInterior = figura_info.Domicilio.NumeroInterior
                                    .Referencia = figura_info.Domicilio.Referencia
                                End With
                            End If
                        End With

                        tiposFigura.Add(figura)
                    Next 'Notificados
                End If

                ' The array is assigned even when it has no entries.
                .FiguraTransporte = tiposFigura.ToArray
            End If

        End With

        ' Sections whose source data was Nothing or empty stay at the defaults of the generated
        ' types in the returned object.
        Return cp_result
    End Function

End Class
End Namespace
