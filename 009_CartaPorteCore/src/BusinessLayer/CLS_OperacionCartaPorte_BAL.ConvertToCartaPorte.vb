' Converts a CLS_ComplementoCartaPorte_Info into the CFDLib CartaPorte complement by copying
' fields into new library objects. It works through the sections in a fixed order: header,
' locations (Ubicaciones), goods (Mercancias), each transport mode, then transport figures. Source
' collections are copied into a List and then into an array. A section's array is assigned only
' when its source collection is non-null and has at least one element. Distance and weight totals
' are summed in local variables during the loops and written to the header or the Mercancias node
' afterward, and a later transport section can overwrite totals written by an earlier one. A
' Nothing input returns Nothing, and the method does no other validation.
Imports CFDLib.Entities.Complementos.CartaPorte
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CartaPorteCore.General.CLS_Enumeradores

Namespace BusinessLayer
    Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "Conversion a comprobante"
        ''' <summary>
        ''' The result depends only on the argument: the method reads no instance state and keeps
        ''' nothing between calls. Failures in the CInt conversions below, or null references in
        ''' nested source objects that are not checked, are not caught here and reach the caller as
        ''' exceptions.
        ''' </summary>
        Public Function ConvertToComprobanteCartaPorte(cartaporte_info As CLS_ComplementoCartaPorte_Info) As CartaPorte
            ' A Nothing argument skips all the work and falls through to the final Return Nothing,
            ' so callers must handle a Nothing result instead of expecting an empty complement.
            If cartaporte_info IsNot Nothing Then
                Dim comprobante_cartaporte As New CartaPorte
                With comprobante_cartaporte
                    ' The version is fixed, so every complement built here carries "1.0" whatever
                    ' the input holds.
                    .Version = "1.0"
                    ' The Boolean maps straight to the library enumeration, and False falls to No,
                    ' so this attribute is always given a value.
                    If cartaporte_info.TransporteInternacional = True Then
                        .TranspInternac = CartaPorteTranspInternac.Sí
                    Else
                        .TranspInternac = CartaPorteTranspInternac.No
                    End If
                    ' Only ENTRADA and SALIDA are mapped. Any other eEntradaSalidaMercancia value
                    ' leaves EntradaSalidaMerc at the default of a new CartaPorte, because there
                    ' is no Else branch.
                    If cartaporte_info.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA Then
                        .EntradaSalidaMerc = CartaPorteEntradaSalidaMerc.Entrada
                    ElseIf cartaporte_info.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA Then
                        .EntradaSalidaMerc = CartaPorteEntradaSalidaMerc.Salida
                    End If
                    ' Copied unchanged. Nothing here checks that it agrees with TranspInternac or
                    ' EntradaSalidaMerc.
                    .ViaEntradaSalida = cartaporte_info.ViaEntradaSalida

                    ' Ubicaciones
                    Dim distanciaRecorrida As Decimal = 0D
                    ' When there are no locations, Ubicaciones is never assigned, but TotalDistRec
                    ' below is still written as 0 from the accumulator declared just above. Only
                    ' DESTINO locations add to that accumulator. For example, an origin with 0 and
                    ' destinations with 120.5 and 80 give a TotalDistRec of 200.5.
                    If cartaporte_info.Ubicaciones IsNot Nothing AndAlso cartaporte_info.Ubicaciones.Count > 0 Then
                        Dim list_ubicaciones As New List(Of CartaPorteUbicacion)
                        For Each ubicacion_info As CLS_CartaPorteUbicacion_Info In cartaporte_info.Ubicaciones
                            Dim ubicacion As New CartaPorteUbicacion
                            With ubicacion
                                ' Station type and distance are copied for every location before
                                ' the type branch, so origins also keep their own
                                ' DistanciaRecorrida even though it is not summed.
                                .TipoEstacion = ubicacion_info.TipoEstacion
                                .DistanciaRecorrida = ubicacion_info.DistanciaRecorrida
                                ' Each location gets either Origen or Destino, chosen by
                                ' TipoUbicacion. A value that is neither gets both left unset, yet
                                ' the location is still added to the array with its Domicilio.
                                Select Case ubicacion_info.TipoUbicacion
                                    Case eTipoUbicacion.ORIGEN
                                        ubicacion.Origen = New CartaPorteUbicacionOrigen
                                        With ubicacion.Origen
                                            ' The "OR" prefix is joined directly to the source ID,
                                            ' so IDUbicacion 5 becomes "OR5". CantidadTransporta
                                            ' further down applies the same prefix to its IDOrigen
                                            ' so it points at this origin, and changing one prefix
                                            ' without the other breaks that link.
                                            .IDOrigen = "OR" & ubicacion_info.IDUbicacion
                                            .RFCRemitente = ubicacion_info.RFC
                                            .NombreRemitente = ubicacion_info.Nombre
                                            .NumRegIdTrib = ubicacion_info.NumRegIdTrib
                                            .ResidenciaFiscal = ubicacion_info.ResidenciaFiscal
                                            .NumEstacion = ubicacion_info.NumEstacion
                                            .NombreEstacion = ubicacion_info.NombreEstacion
                                            ' Only ALTURA gives Altura. Every other value,
                                            ' including an unset one, becomes Cabotaje.
                                            If ubicacion_info.NavegacionTrafico = eNavegacionTrafico.ALTURA Then
                                                .NavegacionTrafico = CartaPorteUbicacionOrigenNavegacionTrafico.Altura
                                            Else
                                                .NavegacionTrafico = CartaPorteUbicacionOrigenNavegacionTrafico.Cabotaje
                                            End If
                                            ' Format "s" gives the sortable pattern
                                            ' yyyy-MM-ddTHH:mm:ss, with no fractional seconds and
                                            ' no offset. The Replace calls change any space to T
                                            ' and any slash to a dash, so the text keeps that
                                            ' date-T-time shape.
                                            .FechaHoraSalida = ubicacion_info.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")
                                        End With
                                    Case eTipoUbicacion.DESTINO
                                        ubicacion.Destino = New CartaPorteUbicacionDestino
                                        ' Inside the outer With, .DistanciaRecorrida refers to the
                                        ' new ubicacion, not the source, so it reads the value
                                        ' copied before the Select. That copy must stay ahead of
                                        ' this line, or the destination would add 0 to the total.
                                        distanciaRecorrida += .DistanciaRecorrida
                                        With ubicacion.Destino
                                            ' Mirrors the origin scheme with "DE", so IDUbicacion
                                            ' 7 becomes "DE7", matching the "DE" prefix given to
                                            ' IDDestino in CantidadTransporta.
                                            .IDDestino = "DE" & ubicacion_info.IDUbicacion
                                            .RFCDestinatario = ubicacion_info.RFC
                                            .NombreDestinatario = ubicacion_info.Nombre
                                            .NumRegIdTrib = ubicacion_info.NumRegIdTrib
                                            .ResidenciaFiscal = ubicacion_info.ResidenciaFiscal
                                            .NumEstacion = ubicacion_info.NumEstacion
                                            .NombreEstacion = ubicacion_info.NombreEstacion
                                            ' Same mapping as for the origin, written against the
                                            ' destination's own enumeration type: only ALTURA
                                            ' gives Altura, anything else gives Cabotaje.
                                            If ubicacion_info.NavegacionTrafico = eNavegacionTrafico.ALTURA Then
                                                .NavegacionTrafico = CartaPorteUbicacionDestinoNavegacionTrafico.Altura
                                            Else
                                                .NavegacionTrafico = CartaPorteUbicacionDestinoNavegacionTrafico.Cabotaje
                                            End If
                                            ' Uses the same text conversion as FechaHoraSalida,
                                            ' but here it fills the scheduled arrival time.
                                            .FechaHoraProgLlegada = ubicacion_info.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")
                                        End With
                                End Select

                                ' The address object is created for every location, even when the
                                ' source has no Domicilio. In that case the location carries an
                                ' empty address. The figure addresses further down work
                                ' differently and are omitted unless Pais is filled.
                                ubicacion.Domicilio = New CartaPorteUbicacionDomicilio
                                ' Fields are copied one to one with no trimming or validation, so
                                ' blank source values pass through as they are.
                                If ubicacion_info.Domicilio IsNot Nothing Then
                                    With ubicacion.Domicilio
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
                            ' The location is added only after the With block has filled it, and
                            ' it is added whatever its TipoUbicacion resolved to.
                            list_ubicaciones.Add(ubicacion)
                        Next
                        ' Assigned only inside the non-empty branch, so an input with no locations
                        ' produces a complement whose Ubicaciones was never set.
                        .Ubicaciones = list_ubicaciones.ToArray
                    End If
                    ' Written unconditionally: it is the sum of destination distances, or 0 when
                    ' there are no locations or no destinations.
                    .TotalDistRec = distanciaRecorrida

                    ' Mercancias
                    .Mercancias = New CartaPorteMercancias
                    ' Two running totals. pesoBrutoTotal adds PesoEnKg for every goods item.
                    ' pesoNetoTotal adds PesoNeto only for items that have DetalleMercancia.
                    ' Neither is written to Mercancias unless the maritime or air section below
                    ' uses it.
                    Dim pesoBrutoTotal As Decimal = 0D
                    Dim pesoNetoTotal As Decimal = 0D
                    With .Mercancias
                        ' Weight unit and appraisal charge are set even when the goods list is
                        ' empty.
                        .UnidadPeso = cartaporte_info.UnidadPeso
                        .CargoPorTasacion = cartaporte_info.CargoPorTasacion
                        If cartaporte_info.Mercancias IsNot Nothing AndAlso cartaporte_info.Mercancias.Count > 0 Then
                            ' Taken from the source Count, so it always equals the number of
                            ' Mercancia entries built below. It is left unset when the list is
                            ' null or empty.
                            .NumTotalMercancias = cartaporte_info.Mercancias.Count
                            Dim list_mercancias As New List(Of CartaPorteMercanciasMercancia)
                            For Each mercancia_info As CLS_CartaPorteMercancia_Info In cartaporte_info.Mercancias
                                Dim mercancia_comp As New CartaPorteMercanciasMercancia
                                With mercancia_comp
                                    ' Goods fields are copied as-is. The source property names
                                    ' differ in places from the target names, for example
                                    ' BienesTransportados goes to BienesTransp and
                                    ' DescripcionEmbalaje to DescripEmbalaje.
                                    .BienesTransp = mercancia_info.BienesTransportados
                                    .ClaveSTCC = mercancia_info.ClaveSTCC
                                    .Descripcion = mercancia_info.Descripcion
                                    .Cantidad = mercancia_info.Cantidad
                                    .ClaveUnidad = mercancia_info.ClaveUnidad
                                    .Unidad = mercancia_info.Unidad
                                    .Dimensiones = mercancia_info.Dimensiones
                                    ' True gives Sí and False gives No. The hazardous-material key
                                    ' and packaging fields are copied regardless of this flag.
                                    If mercancia_info.MaterialPeligroso = True Then
                                        .MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.Sí
                                    Else
                                        .MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.No
                                    End If
                                    .CveMaterialPeligroso = mercancia_info.CveMaterialPeligroso
                                    .Embalaje = mercancia_info.Embalaje
                                    .DescripEmbalaje = mercancia_info.DescripcionEmbalaje
                                    ' PesoEnKg is read back from the target object in the running
                                    ' total a few lines down, so it must be assigned before that
                                    ' sum.
                                    .PesoEnKg = mercancia_info.PesoEnKg
                                    .ValorMercancia = mercancia_info.ValorMercancia
                                    .Moneda = mercancia_info.Moneda
                                    .FraccionArancelaria = mercancia_info.FraccionArancelaria
                                    ' The UUID is copied without being checked against the
                                    ' header's international-transport flag.
                                    .UUIDComercioExt = mercancia_info.UUIDComercioExterior
                                    ' For example, two goods of 150.5 kg and 49.5 kg give a
                                    ' pesoBrutoTotal of 200. Only the air transport section writes
                                    ' this value out.
                                    pesoBrutoTotal += .PesoEnKg

                                    ' cantidades transportadas
                                    If mercancia_info.CantidadesTransportadas IsNot Nothing AndAlso mercancia_info.CantidadesTransportadas.Count > 0 Then
                                        ' Each CantidadTransporta entry ties a quantity to an
                                        ' origin and a destination. It is built only when the
                                        ' goods item has a non-empty CantidadesTransportadas
                                        ' collection, and otherwise CantidadTransporta stays unset
                                        ' for that item.
                                        Dim cantTrans_list As New List(Of CartaPorteMercanciasMercanciaCantidadTransporta)
                                        For Each cantidadTransportada_info As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info In mercancia_info.CantidadesTransportadas
                                            Dim cantidad_t_comp As New CartaPorteMercanciasMercanciaCantidadTransporta
                                            With cantidad_t_comp
                                                .Cantidad = cantidadTransportada_info.CantidadTransporta
                                                ' The prefixes must match the location ID scheme.
                                                ' IDOrigen 5 becomes "OR5" and IDDestino 7 becomes
                                                ' "DE7", which point at the Origen and Destino built
                                                ' from IDUbicacion 5 and 7. Nothing checks that
                                                ' those locations exist.
                                                .IDOrigen = "OR" & cantidadTransportada_info.IDOrigen
                                                .IDDestino = "DE" & cantidadTransportada_info.IDDestino
                                                ' A single source key fills the library's
                                                ' CvesTransporte property.
                                                .CvesTransporte = cantidadTransportada_info.CveTransporte
                                            End With
                                            cantTrans_list.Add(cantidad_t_comp)
                                        Next
                                        .CantidadTransporta = cantTrans_list.ToArray
                                    End If

                                    ' detalle de la mercancia
                                    If mercancia_info.DetalleMercancia IsNot Nothing Then
                                        ' DetalleMercancia is optional, and only items that have
                                        ' it add to pesoNetoTotal. An item without it adds to the
                                        ' gross total but not to the net total.
                                        .DetalleMercancia = New CartaPorteMercanciasMercanciaDetalleMercancia
                                        With .DetalleMercancia
                                            .UnidadPeso = mercancia_info.DetalleMercancia.UnidadPeso
                                            .PesoBruto = mercancia_info.DetalleMercancia.PesoBruto
                                            .PesoNeto = mercancia_info.DetalleMercancia.PesoNeto
                                            ' Tare is derived rather than read from input: a gross
                                            ' of 120 and a net of 100 give a tare of 20. A net
                                            ' above the gross gives a negative tare, and nothing
                                            ' here prevents that.
                                            .PesoTara = .PesoBruto - .PesoNeto
                                            ' CInt turns the source value into an Integer.
                                            ' Fractional numbers round to the nearest even integer
                                            ' (2.5 becomes 2), and a value that cannot convert
                                            ' throws, ending the whole conversion.
                                            .NumPiezas = CInt(mercancia_info.DetalleMercancia.NumPiezas)
                                            ' The net total grows only here, so pesoNetoTotal is
                                            ' the sum of detail net weights, which the maritime
                                            ' section writes out.
                                            pesoNetoTotal += .PesoNeto
                                        End With
                                    End If

                                End With
                                ' The item is added after its CantidadTransporta and
                                ' DetalleMercancia parts are built, so the array holds complete
                                ' objects in source order.
                                list_mercancias.Add(mercancia_comp)
                            Next
                            .Mercancia = list_mercancias.ToArray
                        End If

                        ' autotransporteFederal
                        If cartaporte_info.Transporte IsNot Nothing Then
                            ' Each transport section checks Transporte on its own, so one
                            ' complement can carry several modes at once if the source fills them.
                            If cartaporte_info.Transporte.AutotransporteFederal IsNot Nothing Then
                                .AutotransporteFederal = New CartaPorteMercanciasAutotransporteFederal
                                With .AutotransporteFederal
                                    ' Permit, insurer and policy fields are copied directly from
                                    ' the source AutotransporteFederal object.
                                    .PermSCT = cartaporte_info.Transporte.AutotransporteFederal.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.AutotransporteFederal.NumPermisoSCT
                                    .NombreAseg = cartaporte_info.Transporte.AutotransporteFederal.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.AutotransporteFederal.NumPolizaSeguro
                                    ' The vehicle identification node is always created when
                                    ' AutotransporteFederal exists. Its year goes through CInt,
                                    ' which throws if the source year cannot be converted to an
                                    ' Integer.
                                    .IdentificacionVehicular = New CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular
                                    With .IdentificacionVehicular
                                        .ConfigVehicular = cartaporte_info.Transporte.AutotransporteFederal.ConfigVehicular
                                        .PlacaVM = cartaporte_info.Transporte.AutotransporteFederal.PlacaVM
                                        .AnioModeloVM = CInt(cartaporte_info.Transporte.AutotransporteFederal.AnioModeloVM)
                                    End With

                                    ' Remolques
                                    If cartaporte_info.Transporte.AutotransporteFederal.Remolques IsNot Nothing AndAlso cartaporte_info.Transporte.AutotransporteFederal.Remolques.Count > 0 Then
                                        ' Trailers are added only when the source list is
                                        ' non-empty, and each one carries just a subtype and a
                                        ' plate.
                                        Dim remolque_list As New List(Of CartaPorteMercanciasAutotransporteFederalRemolque)
                                        For Each remolque_info As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info In cartaporte_info.Transporte.AutotransporteFederal.Remolques
                                            Dim remol As New CartaPorteMercanciasAutotransporteFederalRemolque
                                            With remol
                                                .SubTipoRem = remolque_info.SubTipoRemolque
                                                .Placa = remolque_info.Placa
                                            End With
                                            remolque_list.Add(remol)
                                        Next
                                        ' Assigned inside the non-empty branch, so Remolques stays
                                        ' unset when there are no trailers.
                                        .Remolques = remolque_list.ToArray
                                    End If

                                End With
                            End If
                        End If

                        ' transporteMaritimo
                        If cartaporte_info.Transporte IsNot Nothing Then
                            ' The maritime section also writes the goods net total. If the rail
                            ' section below is present too, its own net total overwrites this one.
                            If cartaporte_info.Transporte.TransporteMaritimo IsNot Nothing Then
                                .TransporteMaritimo = New CartaPorteMercanciasTransporteMaritimo
                                ' The value comes from the DetalleMercancia net weights summed
                                ' earlier. It is 0 if no goods had detail, and it is still marked
                                ' as specified in that case.
                                .PesoNetoTotal = pesoNetoTotal
                                ' Setting the Specified flag makes XmlSerializer emit the optional
                                ' PesoNetoTotal value. Without it the total would be left out of
                                ' the serialized XML.
                                .PesoNetoTotalSpecified = True
                                With .TransporteMaritimo
                                    .PermSCT = cartaporte_info.Transporte.TransporteMaritimo.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.TransporteMaritimo.NumPermisoSCT
                                    .NombreAseg = cartaporte_info.Transporte.TransporteMaritimo.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteMaritimo.NumPolizaSeguro
                                    .TipoEmbarcacion = cartaporte_info.Transporte.TransporteMaritimo.TipoEmbarcacion
                                    .Matricula = cartaporte_info.Transporte.TransporteMaritimo.Matricula
                                    .NumeroOMI = cartaporte_info.Transporte.TransporteMaritimo.NumeroOMI
                                    ' The vessel year is converted with CInt like the vehicle
                                    ' model year, with the same rounding and the same exception on
                                    ' bad input.
                                    .AnioEmbarcacion = CInt(cartaporte_info.Transporte.TransporteMaritimo.AnioEmbarcacion)
                                    .NombreEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NombreEmbarcacion
                                    .NacionalidadEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NacionalidadEmbarcacion
                                    ' Gross tonnage, length (Eslora), beam (Manga) and draft
                                    ' (Calado) are copied without unit conversion or range checks.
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

                                    ' contenedores
                                    If cartaporte_info.Transporte.TransporteMaritimo.Contenedores IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteMaritimo.Contenedores.Count > 0 Then
                                        ' Containers are built only for a non-empty source list,
                                        ' and each one carries registration, type and seal number.
                                        Dim contenedor_list As New List(Of CartaPorteMercanciasTransporteMaritimoContenedor)
                                        For Each contenedor_info As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info In cartaporte_info.Transporte.TransporteMaritimo.Contenedores
                                            Dim contenedor_comp As New CartaPorteMercanciasTransporteMaritimoContenedor
                                            With contenedor_comp
                                                .MatriculaContenedor = contenedor_info.MatriculaContenedor
                                                .TipoContenedor = contenedor_info.TipoContenedor
                                                .NumPrecinto = contenedor_info.NumPrecinto
                                            End With
                                            contenedor_list.Add(contenedor_comp)
                                        Next
                                        ' Assigned to TransporteMaritimo, because the enclosing
                                        ' With at this point is the maritime node, not Mercancias.
                                        .Contenedor = contenedor_list.ToArray
                                    End If

                                End With
                            End If
                        End If

                        ' transporteAereo
                        If cartaporte_info.Transporte IsNot Nothing Then
                            ' The air section writes the gross total from the PesoEnKg sum. The
                            ' rail section below overwrites it when that mode is also present.
                            If cartaporte_info.Transporte.TransporteAereo IsNot Nothing Then
                                .TransporteAereo = New CartaPorteMercanciasTransporteAereo
                                With .TransporteAereo
                                    ' All carrier and shipper identity fields are plain copies.
                                    ' Only the source property names differ from the library
                                    ' names, such as NumRegIdTribTransportista going to
                                    ' NumRegIdTribTranspor.
                                    .PermSCT = cartaporte_info.Transporte.TransporteAereo.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.TransporteAereo.NumPermisoSCT
                                    .MatriculaAeronave = cartaporte_info.Transporte.TransporteAereo.MatriculaAeronave
                                    .NombreAseg = cartaporte_info.Transporte.TransporteAereo.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteAereo.NumPolizaSeguro
                                    .NumeroGuia = cartaporte_info.Transporte.TransporteAereo.NumeroGuia
                                    .LugarContrato = cartaporte_info.Transporte.TransporteAereo.LugarContrato
                                    .RFCTransportista = cartaporte_info.Transporte.TransporteAereo.RFCTransportista
                                    .CodigoTransportista = cartaporte_info.Transporte.TransporteAereo.CodigoTransportista
                                    .NumRegIdTribTranspor = cartaporte_info.Transporte.TransporteAereo.NumRegIdTribTransportista
                                    .ResidenciaFiscalTranspor = cartaporte_info.Transporte.TransporteAereo.ResidenciaFiscalTransportista
                                    .NombreTransportista = cartaporte_info.Transporte.TransporteAereo.NombreTransportista
                                    .RFCEmbarcador = cartaporte_info.Transporte.TransporteAereo.RFCEmbarcador
                                    .NumRegIdTribEmbarc = cartaporte_info.Transporte.TransporteAereo.NumRegIdTribEmbarcador
                                    .ResidenciaFiscalEmbarc = cartaporte_info.Transporte.TransporteAereo.ResidenciaFiscalEmbarcador
                                    .NombreEmbarcador = cartaporte_info.Transporte.TransporteAereo.NombreEmbarcador
                                End With
                                ' Placed after the inner With block because PesoBrutoTotal belongs
                                ' to Mercancias, not TransporteAereo. Example: goods of 150.5 kg
                                ' and 49.5 kg give 200.
                                .PesoBrutoTotal = pesoBrutoTotal
                                ' As with the net total, the Specified flag makes the serializer
                                ' include this optional gross weight.
                                .PesoBrutoTotalSpecified = True
                            End If
                        End If

                        '** Mercancia ferroviario
                        If cartaporte_info.Transporte IsNot Nothing Then
                            ' The rail section keeps its own accumulators, filled from cars and
                            ' containers instead of goods. Whenever this section exists, its
                            ' totals replace any PesoBrutoTotal or PesoNetoTotal written by the
                            ' maritime or air sections.
                            If cartaporte_info.Transporte.TransporteFerroviario IsNot Nothing Then
                                .TransporteFerroviario = New CartaPorteMercanciasTransporteFerroviario
                                ' pesoBrutoTotalcarro adds the empty weight plus net cargo of each
                                ' container. pesoNetoTotalferro adds ToneladasNetasCarro of each
                                ' car. Both start at 0 for each call.
                                Dim pesoBrutoTotalcarro As Decimal = 0D
                                Dim pesoNetoTotalferro As Decimal = 0D
                                With .TransporteFerroviario
                                    ' Service type, insurer, policy and concessionaire are copied
                                    ' directly from the source rail object.
                                    .TipoDeServicio = cartaporte_info.Transporte.TransporteFerroviario.TipoDeServicio
                                    .NombreAseg = cartaporte_info.Transporte.TransporteFerroviario.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteFerroviario.NumPolizaSeguro
                                    .Concesionario = cartaporte_info.Transporte.TransporteFerroviario.Concesionario

                                    ' derechos de paso
                                    If cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso.Count > 0 Then
                                        ' Rights-of-way are copied only when present. Each entry
                                        ' keeps its type and paid kilometers unchanged, and none
                                        ' of them affect the weight totals.
                                        Dim list_derecho_paso As New List(Of CartaPorteMercanciasTransporteFerroviarioDerechosDePaso)
                                        For Each derecho_pas_info As CLS_CartaPorteTransporteFerroviario_Info.CLS_DerechoDePaso_Info In cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso
                                            Dim TransportistaFerrovias As New CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
                                            With TransportistaFerrovias
                                                .TipoDerechoDePaso = derecho_pas_info.TipoDerechoDePaso
                                                .KilometrajePagado = derecho_pas_info.KilometrajePagado
                                            End With
                                            list_derecho_paso.Add(TransportistaFerrovias)
                                        Next
                                        .DerechosDePaso = list_derecho_paso.ToArray
                                    End If

                                    ' carro
                                    If cartaporte_info.Transporte.TransporteFerroviario.Carros IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.Carros.Count > 0 Then
                                        ' Each car contributes its net tonnage to the net total
                                        ' whether or not it has containers.
                                        Dim list_carro As New List(Of CartaPorteMercanciasTransporteFerroviarioCarro)
                                        For Each carro_info As CLS_CartaPorteTransporteFerroviarioCarro_Info In cartaporte_info.Transporte.TransporteFerroviario.Carros
                                            Dim carro_componet As New CartaPorteMercanciasTransporteFerroviarioCarro
                                            With carro_componet
                                                .TipoCarro = carro_info.TipoCarro
                                                .MatriculaCarro = carro_info.MatriculaCarro
                                                .GuiaCarro = carro_info.GuiaCarro
                                                .ToneladasNetasCarro = carro_info.ToneladasNetasCarro
                                                ' Example: cars with 40 and 35.5 net tonnes give a
                                                ' net total of 75.5.
                                                pesoNetoTotalferro += .ToneladasNetasCarro

                                                ' Contenedor
                                                If carro_info.Contenedores IsNot Nothing AndAlso carro_info.Contenedores.Count > 0 Then
                                                    ' Containers are nested per car, so each car builds
                                                    ' its own list and array.
                                                    Dim list_contenedor_carro As New List(Of CartaPorteMercanciasTransporteFerroviarioCarroContenedor)
                                                    For Each conte_info As CLS_CartaPorteTransporteFerroviarioCarro_Info.CLS_Contenedor_Info In carro_info.Contenedores
                                                        Dim contenedor_carro As New CartaPorteMercanciasTransporteFerroviarioCarroContenedor
                                                        With contenedor_carro
                                                            .TipoContenedor = conte_info.TipoContenedor
                                                            .PesoContenedorVacio = conte_info.PesoContenedorVacio
                                                            .PesoNetoMercancia = conte_info.PesoNetoMercancia
                                                            ' Each container adds its empty weight plus its net
                                                            ' cargo weight. For example, 2.5 and 20 add 22.5. A
                                                            ' car without containers adds nothing to the gross
                                                            ' total even though its net tonnage counts toward
                                                            ' the net total.
                                                            pesoBrutoTotalcarro += .PesoContenedorVacio + .PesoNetoMercancia
                                                        End With
                                                        list_contenedor_carro.Add(contenedor_carro)
                                                    Next
                                                    ' Assigned to the car, because the enclosing With
                                                    ' here is carro_componet.
                                                    .Contenedor = list_contenedor_carro.ToArray
                                                End If
                                            End With
                                            list_carro.Add(carro_componet)
                                        Next
                                        ' The cars array is assigned only when the source list is
                                        ' non-empty.
                                        .Carro = list_carro.ToArray
                                    End If
                                End With

                                'pesos
                                .PesoBrutoTotal = pesoBrutoTotalcarro
                                ' Both totals and both Specified flags are set whenever the rail
                                ' section exists. With no cars, both are emitted as 0.
                                .PesoBrutoTotalSpecified = True
                                .PesoNetoTotal = pesoNetoTotalferro
                                .PesoNetoTotalSpecified = True

                            End If
                        End If
                    End With

                    ' All transport figures depend on the FiguraTransporte object existing.
                    ' Without it, no figure node is created, and the header-level
                    ' FiguraCveTransporte is then ignored.
                    If cartaporte_info.FiguraTransporte IsNot Nothing Then
                        .FiguraTransporte = New CartaPorteFiguraTransporte
                        ' The transport key comes from the header property FiguraCveTransporte,
                        ' not from the FiguraTransporte source object.
                        .FiguraTransporte.CveTransporte = cartaporte_info.FiguraCveTransporte
                        ' operadores
                        If cartaporte_info.FiguraTransporte.Operadores IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Operadores.Count > 0 Then
                            ' Operators are built only when the source list is non-empty.
                            Dim list_operador As New List(Of CartaPorteFiguraTransporteOperadoresOperador)
                            For Each operador_info As CLS_CartaPorteOperador_Info In cartaporte_info.FiguraTransporte.Operadores
                                Dim operador As New CartaPorteFiguraTransporteOperadoresOperador
                                With operador
                                    .RFCOperador = operador_info.RFC
                                    .NumLicencia = operador_info.NumLicencia
                                    .NombreOperador = operador_info.Nombre
                                    .NumRegIdTribOperador = operador_info.NumRegIdTrib
                                    .ResidenciaFiscalOperador = operador_info.ResidenciaFiscal
                                    ' An operator's address is included only when Pais is
                                    ' non-blank. An address with other fields filled but Pais
                                    ' empty or whitespace is dropped entirely. Location addresses
                                    ' above are handled differently.
                                    If operador_info.Domicilio IsNot Nothing AndAlso String.IsNullOrWhiteSpace(operador_info.Domicilio.Pais) = False Then
                                        .Domicilio = New CartaPorteFiguraTransporteOperadoresOperadorDomicilio
                                        With .Domicilio
                                            .Calle = operador_info.Domicilio.Calle
                                            .NumeroExterior = operador_info.Domicilio.NumeroExterior
                                            .NumeroInterior = operador_info.Domicilio.NumeroInterior
                                            .Colonia = operador_info.Domicilio.Colonia
                                            .Localidad = operador_info.Domicilio.Localidad
                                            .Referencia = operador_info.Domicilio.Referencia
                                            .Municipio = operador_info.Domicilio.Municipio
                                            .Estado = operador_info.Domicilio.Estado
                                            .Pais = operador_info.Domicilio.Pais
                                            .CodigoPostal = operador_info.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                ' Added whether or not an address was attached, so every source
                                ' operator appears in the result.
                                list_operador.Add(operador)
                            Next
                            ' Operadores is a jagged array. All operators go into a single inner
                            ' array, so the result always has exactly one Operadores group when
                            ' any operator exists.
                            .FiguraTransporte.Operadores = New CartaPorteFiguraTransporteOperadoresOperador()() {list_operador.ToArray}
                        End If
                        ' propietarios
                        If cartaporte_info.FiguraTransporte.Propietarios IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Propietarios.Count > 0 Then
                            ' Owners follow the same pattern as operators: identity fields are
                            ' copied, and an address is attached only when its Pais is filled.
                            Dim list_propietario As New List(Of CartaPorteFiguraTransportePropietario)
                            For Each propietario_info As CLS_CartaPortePropietario_Info In cartaporte_info.FiguraTransporte.Propietarios
                                Dim propietario As New CartaPorteFiguraTransportePropietario
                                With propietario
                                    .RFCPropietario = propietario_info.RFC
                                    .NombrePropietario = propietario_info.Nombre
                                    .NumRegIdTribPropietario = propietario_info.NumRegIdTrib
                                    .ResidenciaFiscalPropietario = propietario_info.ResidenciaFiscal
                                    ' A blank Pais drops the owner's whole address, not just the
                                    ' country.
                                    If propietario_info.Domicilio IsNot Nothing AndAlso String.IsNullOrWhiteSpace(propietario_info.Domicilio.Pais) = False Then
                                        .Domicilio = New CartaPorteFiguraTransportePropietarioDomicilio
                                        With .Domicilio
                                            .Calle = propietario_info.Domicilio.Calle
                                            .NumeroExterior = propietario_info.Domicilio.NumeroExterior
                                            .NumeroInterior = propietario_info.Domicilio.NumeroInterior
                                            .Colonia = propietario_info.Domicilio.Colonia
                                            .Localidad = propietario_info.Domicilio.Localidad
                                            .Referencia = propietario_info.Domicilio.Referencia
                                            .Municipio = propietario_info.Domicilio.Municipio
                                            .Estado = propietario_info.Domicilio.Estado
                                            .Pais = propietario_info.Domicilio.Pais
                                            .CodigoPostal = propietario_info.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                list_propietario.Add(propietario)
                            Next
                            ' Unlike Operadores, Propietario is a flat array.
                            .FiguraTransporte.Propietario = list_propietario.ToArray
                        End If
                        ' arrendatarios
                        If cartaporte_info.FiguraTransporte.Arrendatarios IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Arrendatarios.Count > 0 Then
                            ' Lessees use the same copy-and-conditional-address rule as owners and
                            ' operators.
                            Dim list_arrendatario As New List(Of CartaPorteFiguraTransporteArrendatario)
                            For Each arrendatario_info As CLS_CartaPorteArrendatario_Info In cartaporte_info.FiguraTransporte.Arrendatarios
                                Dim arrendatario As New CartaPorteFiguraTransporteArrendatario
                                With arrendatario
                                    .RFCArrendatario = arrendatario_info.RFC
                                    .NombreArrendatario = arrendatario_info.Nombre
                                    .NumRegIdTribArrendatario = arrendatario_info.NumRegIdTrib
                                    .ResidenciaFiscalArrendatario = arrendatario_info.ResidenciaFiscal
                                    ' The address is attached only when the lessee's Domicilio
                                    ' exists and Pais is non-blank.
                                    If arrendatario_info.Domicilio IsNot Nothing AndAlso String.IsNullOrWhiteSpace(arrendatario_info.Domicilio.Pais) = False Then
                                        .Domicilio = New CartaPorteFiguraTransporteArrendatarioDomicilio
                                        With .Domicilio
                                            .Calle = arrendatario_info.Domicilio.Calle
                                            .NumeroExterior = arrendatario_info.Domicilio.NumeroExterior
                                            .NumeroInterior = arrendatario_info.Domicilio.NumeroInterior
                                            .Colonia = arrendatario_info.Domicilio.Colonia
                                            .Localidad = arrendatario_info.Domicilio.Localidad
                                            .Referencia = arrendatario_info.Domicilio.Referencia
                                            .Municipio = arrendatario_info.Domicilio.Municipio
                                            .Estado = arrendatario_info.Domicilio.Estado
                                            .Pais = arrendatario_info.Domicilio.Pais
                                            .CodigoPostal = arrendatario_info.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                list_arrendatario.Add(arrendatario)
                            Next
                            ' Assigned only when at least one lessee exists. Otherwise the
                            ' property stays unset.
                            .FiguraTransporte.Arrendatario = list_arrendatario.ToArray
                        End If
                        ' notificados
                        If cartaporte_info.FiguraTransporte.Notificados IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Notificados.Count > 0 Then
                            ' Notified parties follow the same pattern, and their address likewise
                            ' depends on a non-blank Pais.
                            Dim list_notificado As New List(Of CartaPorteFiguraTransporteNotificado)
                            For Each notificado_info As CLS_CartaPorteNotificado_Info In cartaporte_info.FiguraTransporte.Notificados
                                Dim notificado As New CartaPorteFiguraTransporteNotificado
                                With notificado
                                    .RFCNotificado = notificado_info.RFC
                                    .NombreNotificado = notificado_info.Nombre
                                    .NumRegIdTribNotificado = notificado_info.NumRegIdTrib
                                    .ResidenciaFiscalNotificado = notificado_info.ResidenciaFiscal
                                    ' As with the other figures, a whitespace-only Pais leaves the
                                    ' notified party without an address.
                                    If notificado_info.Domicilio IsNot Nothing AndAlso String.IsNullOrWhiteSpace(notificado_info.Domicilio.Pais) = False Then
                                        .Domicilio = New CartaPorteFiguraTransporteNotificadoDomicilio
                                        With .Domicilio
                                            .Calle = notificado_info.Domicilio.Calle
                                            .NumeroExterior = notificado_info.Domicilio.NumeroExterior
                                            .NumeroInterior = notificado_info.Domicilio.NumeroInterior
                                            .Colonia = notificado_info.Domicilio.Colonia
                                            .Localidad = notificado_info.Domicilio.Localidad
                                            .Referencia = notificado_info.Domicilio.Referencia
                                            .Municipio = notificado_info.Domicilio.Municipio
                                            .Estado = notificado_info.Domicilio.Estado
                                            .Pais = notificado_info.Domicilio.Pais
                                            .CodigoPostal = notificado_info.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                list_notificado.Add(notificado)
                            Next
                            ' Assigned only inside the non-empty branch, so an empty source list
                            ' leaves Notificado unset.
                            .FiguraTransporte.Notificado = list_notificado.ToArray
                        End If
                    End If

                End With
                ' The complement is returned fully built. Sections whose source data was missing
                ' are left at their defaults instead of causing an error.
                Return comprobante_cartaporte
            End If
            ' Reached only when the argument was Nothing.
            Return Nothing
        End Function
#End Region

    End Class
End Namespace
