' Converts the application's carta porte data (CLS_ComplementoCartaPorte_Info) into the CFDLib
' CartaPorte complement entity tree. It copies each section in turn: the header attributes, then
' Ubicaciones, then Mercancias with whichever transport-mode blocks are present, then
' FiguraTransporte. While mapping, it keeps running totals in local variables: distance over
' destinations, gross weight over merchandise, net weight over merchandise details, and per-car
' weights for rail. It writes these totals onto the complement after the loops finish. No state is
' shared outside the single call, and a Nothing input yields Nothing with no work done.
Imports MinetraLogic.CLS_SqlHelper
Imports MinetraCore
Imports Excel = SpreadsheetGear
Imports CartaPorteCore.PresentationLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer

    Partial Public Class CLS_OperacionCartaPorte_BAL

        ''' <summary>
        ''' Builds the complement with a single pass over the input. Each source collection becomes
        ''' a List that is turned into an array once its loop ends. The weight and distance totals
        ''' are computed from the values already mapped, so every sum matches the entities being
        ''' emitted.
        ''' </summary>
        Public Function ConvertToComprobanteCartaPorte(cartaporte_info As CLS_ComplementoCartaPorte_Info) As CFDLib.Entities.Complementos.CartaPorte.CartaPorte
            ' A Nothing input skips every step and falls through to Return Nothing at the end, so
            ' callers must handle a missing result rather than an empty complement.
            If cartaporte_info IsNot Nothing Then
                Dim cartaporte_cfd As New CFDLib.Entities.Complementos.CartaPorte.CartaPorte()

                'Atributos: 
                With cartaporte_cfd
                    ' The version is fixed here and does not come from the input.
                    .Version = "1.0"
                    ' The input flag is Boolean, and each of its two values maps to the matching
                    ' two-valued CFDLib enum.
                    If cartaporte_info.TransporteInternacional = True Then
                        .TranspInternac = CFDLib.Entities.Complementos.CartaPorte.CartaPorteTranspInternac.Sí
                    Else
                        .TranspInternac = CFDLib.Entities.Complementos.CartaPorte.CartaPorteTranspInternac.No
                    End If
                    ' Only ENTRADA and SALIDA are mapped. Any other enumerator leaves
                    ' EntradaSalidaMerc at whatever value the new object was created with.
                    If cartaporte_info.EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.ENTRADA Then
                        .EntradaSalidaMerc = CFDLib.Entities.Complementos.CartaPorte.CartaPorteEntradaSalidaMerc.Entrada
                    ElseIf cartaporte_info.EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.SALIDA Then
                        .EntradaSalidaMerc = CFDLib.Entities.Complementos.CartaPorte.CartaPorteEntradaSalidaMerc.Salida
                    End If
                    ' Copied as given, with no lookup or validation against the entry/exit flag
                    ' above.
                    .ViaEntradaSalida = cartaporte_info.ViaEntradaSalida
                    ' Running sum of DistanciaRecorrida, fed only by destination locations inside
                    ' the loop below, and written to TotalDistRec after it.
                    Dim distancia_recorrida_sumatoria As Decimal = 0
                    'Ubicaciones
                    If cartaporte_info.Ubicaciones IsNot Nothing AndAlso cartaporte_info.Ubicaciones.Count > 0 Then
                        ' Collected in a List and converted to an array after the loop, keeping
                        ' the input order.
                        Dim ubicaciones As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacion)
                        For Each it_ubicaciones In cartaporte_info.Ubicaciones
                            Dim ubicacion As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacion
                            With ubicacion
                                ' TipoEstacion and DistanciaRecorrida are copied onto every
                                ' location whatever its type. Only destinations add their distance
                                ' to the total.
                                .TipoEstacion = it_ubicaciones.TipoEstacion
                                .DistanciaRecorrida = it_ubicaciones.DistanciaRecorrida
                                ' Each location fills either Origen or Destino according to its
                                ' type. Any other TipoUbicacion fills neither, yet the location is
                                ' still added with its station type, distance and address.
                                Select Case it_ubicaciones.TipoUbicacion
                                    Case General.CLS_Enumeradores.eTipoUbicacion.ORIGEN
                                        .Origen = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacionOrigen
                                        With .Origen
                                            ' The "OR" prefix joined to the location id forms the
                                            ' origin id. For example, IDUbicacion 12 becomes
                                            ' "OR12". CantidadTransporta below builds IDOrigen the
                                            ' same way, so both ids match.
                                            .IDOrigen = "OR" & it_ubicaciones.IDUbicacion
                                            .RFCRemitente = it_ubicaciones.RFC
                                            .NombreRemitente = it_ubicaciones.Nombre
                                            .NumRegIdTrib = it_ubicaciones.NumRegIdTrib
                                            .ResidenciaFiscal = it_ubicaciones.ResidenciaFiscal
                                            .NumEstacion = it_ubicaciones.NumEstacion
                                            .NombreEstacion = it_ubicaciones.NombreEstacion
                                            If it_ubicaciones.NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA Then
                                                .NavegacionTrafico = CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacionOrigenNavegacionTrafico.Altura
                                            Else
                                                .NavegacionTrafico = CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacionOrigenNavegacionTrafico.Cabotaje
                                            End If
                                            ' The "s" format gives a sortable date-time, and the
                                            ' two Replace calls also turn any space into "T" and
                                            ' any slash into "-".
                                            .FechaHoraSalida = it_ubicaciones.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")
                                        End With
                                    Case General.CLS_Enumeradores.eTipoUbicacion.DESTINO
                                        ' The distance added here is the one already copied onto
                                        ' this ubicacion. For example, an origin at 0 and
                                        ' destinations at 120 and 80 give a TotalDistRec of 200,
                                        ' and any distance on the origin is never counted.
                                        .Destino = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacionDestino
                                        'Cálculo de la Distancia Recorrida sumatoria
                                        distancia_recorrida_sumatoria = distancia_recorrida_sumatoria + ubicacion.DistanciaRecorrida
                                        'Asignación de datos: 
                                        With .Destino
                                            ' The "DE" prefix mirrors the "OR" scheme used for
                                            ' origins. CantidadTransporta builds IDDestino the
                                            ' same way, so a goods row points at this destination.
                                            .IDDestino = "DE" & it_ubicaciones.IDUbicacion
                                            .RFCDestinatario = it_ubicaciones.RFC
                                            .NombreDestinatario = it_ubicaciones.Nombre
                                            .NumRegIdTrib = it_ubicaciones.NumRegIdTrib
                                            .ResidenciaFiscal = it_ubicaciones.ResidenciaFiscal
                                            .NumEstacion = it_ubicaciones.NumEstacion
                                            .NombreEstacion = it_ubicaciones.NombreEstacion
                                            If it_ubicaciones.NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA Then
                                                .NavegacionTrafico = CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacionDestinoNavegacionTrafico.Altura
                                            Else
                                                .NavegacionTrafico = CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacionDestinoNavegacionTrafico.Cabotaje
                                            End If
                                            ' Formatted the same way as the origin's
                                            ' FechaHoraSalida, but it fills the scheduled arrival
                                            ' field.
                                            .FechaHoraProgLlegada = it_ubicaciones.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")
                                        End With
                                End Select
                                ' A Domicilio object is created for every location, even when the
                                ' source has no address. In that case it stays unfilled, unlike
                                ' the figure addresses further down, which are omitted.
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacionDomicilio
                                ' The address fields are copied one to one with no reformatting.
                                If it_ubicaciones.Domicilio IsNot Nothing Then
                                    With .Domicilio
                                        .Calle = it_ubicaciones.Domicilio.Calle
                                        .NumeroExterior = it_ubicaciones.Domicilio.NumeroExterior
                                        .NumeroInterior = it_ubicaciones.Domicilio.NumeroInterior
                                        .Colonia = it_ubicaciones.Domicilio.Colonia
                                        .Localidad = it_ubicaciones.Domicilio.Localidad
                                        .Referencia = it_ubicaciones.Domicilio.Referencia
                                        .Municipio = it_ubicaciones.Domicilio.Municipio
                                        .Estado = it_ubicaciones.Domicilio.Estado
                                        .Pais = it_ubicaciones.Domicilio.Pais
                                        .CodigoPostal = it_ubicaciones.Domicilio.CodigoPostal
                                    End With
                                End If
                            End With
                            ' Added after every branch, so the output has exactly as many
                            ' locations as the input, including those of an unrecognised type.
                            ubicaciones.Add(ubicacion)
                        Next
                        ' Ubicaciones is set only when the input list has items. With a Nothing or
                        ' empty list it is left unassigned, and TotalDistRec below becomes 0.
                        .Ubicaciones = ubicaciones.ToArray
                    End If
                    ' Written after the location loop, so it holds the full destination sum. It is
                    ' set even when there are no locations at all.
                    .TotalDistRec = distancia_recorrida_sumatoria
                    'Mercancias
                    .Mercancias = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercancias
                    'Sección de Mercancías - Peso Bruto Total
                    Dim peso_bruto_total As Decimal = 0
                    ' peso_bruto_total sums PesoEnKg over all goods, and peso_neto_total sums
                    ' PesoNeto over goods that have a DetalleMercancia. Only the air block uses
                    ' the first, and only the maritime block uses the second.
                    Dim peso_neto_total As Decimal = 0
                    With .Mercancias
                        ' UnidadPeso and CargoPorTasacion are copied at the complement level
                        ' whether or not any goods follow.
                        .UnidadPeso = cartaporte_info.UnidadPeso
                        .CargoPorTasacion = cartaporte_info.CargoPorTasacion
                        ' With no goods, NumTotalMercancias and Mercancia stay unassigned, and
                        ' both weight sums stay at 0.
                        If cartaporte_info.Mercancias IsNot Nothing AndAlso cartaporte_info.Mercancias.Count > 0 Then
                            ' Counts the source items, and each one produces exactly one Mercancia
                            ' below, so the count matches the emitted array length.
                            .NumTotalMercancias = cartaporte_info.Mercancias.Count
                            Dim mercancias As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasMercancia)
                            For Each it_mercancias In cartaporte_info.Mercancias
                                Dim mercancia As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasMercancia
                                With mercancia
                                    .BienesTransp = it_mercancias.BienesTransportados
                                    .ClaveSTCC = it_mercancias.ClaveSTCC
                                    .Descripcion = it_mercancias.Descripcion
                                    .Cantidad = it_mercancias.Cantidad
                                    .ClaveUnidad = it_mercancias.ClaveUnidad
                                    .Unidad = it_mercancias.Unidad
                                    .Dimensiones = it_mercancias.Dimensiones
                                    ' The Boolean input maps to the two-valued hazardous-material
                                    ' enum. CveMaterialPeligroso is copied either way.
                                    If it_mercancias.MaterialPeligroso = True Then
                                        .MaterialPeligroso = CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí
                                    Else
                                        .MaterialPeligroso = CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaMaterialPeligroso.No
                                    End If
                                    .CveMaterialPeligroso = it_mercancias.CveMaterialPeligroso
                                    .Embalaje = it_mercancias.Embalaje
                                    .DescripEmbalaje = it_mercancias.DescripcionEmbalaje
                                    ' After the remaining fields are mapped, the PesoEnKg copied
                                    ' here is added to peso_bruto_total. For example, goods of
                                    ' 1000 and 250.5 kg give 1250.5.
                                    .PesoEnKg = it_mercancias.PesoEnKg
                                    .ValorMercancia = it_mercancias.ValorMercancia
                                    .Moneda = it_mercancias.Moneda
                                    .FraccionArancelaria = it_mercancias.FraccionArancelaria
                                    .UUIDComercioExt = it_mercancias.UUIDComercioExterior
                                    'Sección de Mercancías - Peso Bruto Total
                                    peso_bruto_total = peso_bruto_total + .PesoEnKg

                                    ' Transported-quantity rows are optional. Without them
                                    ' CantidadTransporta stays unassigned for this item.
                                    If it_mercancias.CantidadesTransportadas IsNot Nothing AndAlso it_mercancias.CantidadesTransportadas.Count > 0 Then
                                        Dim cantidades_transportadas As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaCantidadTransporta)
                                        For Each it_cantidades_transportadas In it_mercancias.CantidadesTransportadas
                                            Dim cantidad_transportada As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaCantidadTransporta
                                            cantidad_transportada.Cantidad = it_cantidades_transportadas.CantidadTransporta
                                            ' The "OR" and "DE" prefixes rebuild the same ids that
                                            ' the location loop assigned. For example, IDOrigen 12
                                            ' and IDDestino 15 become "OR12" and "DE15", so each
                                            ' row links to existing locations.
                                            cantidad_transportada.IDOrigen = "OR" & it_cantidades_transportadas.IDOrigen
                                            cantidad_transportada.IDDestino = "DE" & it_cantidades_transportadas.IDDestino
                                            cantidad_transportada.CvesTransporte = it_cantidades_transportadas.CveTransporte

                                            cantidades_transportadas.Add(cantidad_transportada)
                                        Next
                                        ' The array replaces the property in one assignment,
                                        ' keeping the input row order.
                                        .CantidadTransporta = cantidades_transportadas.ToArray
                                    End If

                                    'Detalle de la Mercancía:
                                    If it_mercancias.DetalleMercancia IsNot Nothing Then
                                        ' The detail block is only built when the source has one.
                                        ' Items without a detail add nothing to peso_neto_total.
                                        .DetalleMercancia = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaDetalleMercancia
                                        With .DetalleMercancia
                                            .UnidadPeso = it_mercancias.DetalleMercancia.UnidadPeso
                                            .PesoBruto = it_mercancias.DetalleMercancia.PesoBruto
                                            .PesoNeto = it_mercancias.DetalleMercancia.PesoNeto
                                            ' The tare is derived rather than copied. It is read
                                            ' back from the two values just assigned, so 1500
                                            ' gross and 1200 net give a PesoTara of 300.
                                            .PesoTara = .PesoBruto - .PesoNeto
                                            ' After NumPiezas, the PesoNeto just set is added to
                                            ' peso_neto_total, which becomes the maritime
                                            ' PesoNetoTotal.
                                            .NumPiezas = it_mercancias.DetalleMercancia.NumPiezas
                                            'Sección de Mercancías - Peso Neto Total
                                            peso_neto_total += .PesoNeto
                                        End With
                                    End If
                                End With
                                ' Every source item produces one entity, whether or not it has
                                ' quantities or details.
                                mercancias.Add(mercancia)
                            Next
                            ' Mercancia is set only inside the non-empty branch, together with
                            ' NumTotalMercancias.
                            .Mercancia = mercancias.ToArray
                        End If

                        ' Each transport mode is mapped independently, so more than one block can
                        ' be filled. The weight totals are written per mode, and the rail block,
                        ' being last, overwrites any PesoBrutoTotal or PesoNetoTotal set by the
                        ' air or maritime blocks.
                        If cartaporte_info.Transporte IsNot Nothing Then
                            'Autotransporte Federal:
                            If cartaporte_info.Transporte.AutotransporteFederal IsNot Nothing Then
                                ' The road block takes no part in any weight total.
                                .AutotransporteFederal = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasAutotransporteFederal
                                With .AutotransporteFederal
                                    .PermSCT = cartaporte_info.Transporte.AutotransporteFederal.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.AutotransporteFederal.NumPermisoSCT
                                    .NombreAseg = cartaporte_info.Transporte.AutotransporteFederal.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.AutotransporteFederal.NumPolizaSeguro
                                    ' The vehicle identification is always created once the road
                                    ' block exists, built from the same source object's fields.
                                    .IdentificacionVehicular = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular
                                    With .IdentificacionVehicular
                                        .ConfigVehicular = cartaporte_info.Transporte.AutotransporteFederal.ConfigVehicular
                                        .PlacaVM = cartaporte_info.Transporte.AutotransporteFederal.PlacaVM
                                        .AnioModeloVM = cartaporte_info.Transporte.AutotransporteFederal.AnioModeloVM
                                    End With
                                    ' Trailers are optional. With none, Remolques stays
                                    ' unassigned.
                                    If cartaporte_info.Transporte.AutotransporteFederal.Remolques IsNot Nothing AndAlso cartaporte_info.Transporte.AutotransporteFederal.Remolques.Count > 0 Then
                                        Dim remolques As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasAutotransporteFederalRemolque)
                                        ' The loop variable is typed explicitly as the nested
                                        ' trailer info class. Only the subtype and plate are
                                        ' carried over.
                                        For Each it_remolques As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info In cartaporte_info.Transporte.AutotransporteFederal.Remolques
                                            Dim remolque As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasAutotransporteFederalRemolque
                                            remolque.SubTipoRem = it_remolques.SubTipoRemolque
                                            remolque.Placa = it_remolques.Placa
                                            remolques.Add(remolque)
                                        Next
                                        .Remolques = remolques.ToArray
                                    End If
                                End With
                            End If
                            ' PesoNetoTotal is set only when a maritime block is present. It uses
                            ' peso_neto_total from the goods details, which is already complete
                            ' because the goods loop ran first.
                            If cartaporte_info.Transporte.TransporteMaritimo IsNot Nothing Then
                                .TransporteMaritimo = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteMaritimo
                                ' The Specified flag is raised together with the value, so the
                                ' total counts as supplied even when the sum is 0.
                                .PesoNetoTotal = peso_neto_total
                                .PesoNetoTotalSpecified = True
                                With .TransporteMaritimo
                                    ' The vessel fields are copied one to one, with renamed
                                    ' targets such as NombreEmbarc and NumConocEmbarc.
                                    .PermSCT = cartaporte_info.Transporte.TransporteMaritimo.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.TransporteMaritimo.NumPermisoSCT
                                    .NombreAseg = cartaporte_info.Transporte.TransporteMaritimo.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteMaritimo.NumPolizaSeguro
                                    .TipoEmbarcacion = cartaporte_info.Transporte.TransporteMaritimo.TipoEmbarcacion
                                    .Matricula = cartaporte_info.Transporte.TransporteMaritimo.Matricula
                                    .NumeroOMI = cartaporte_info.Transporte.TransporteMaritimo.NumeroOMI
                                    .AnioEmbarcacion = cartaporte_info.Transporte.TransporteMaritimo.AnioEmbarcacion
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

                                    ' Containers are optional. Each one maps its registration,
                                    ' type and seal number.
                                    If cartaporte_info.Transporte.TransporteMaritimo.Contenedores IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteMaritimo.Contenedores.Count > 0 Then
                                        Dim contenedores As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteMaritimoContenedor)
                                        For Each it_contenedores In cartaporte_info.Transporte.TransporteMaritimo.Contenedores
                                            Dim contenedor As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteMaritimoContenedor
                                            contenedor.MatriculaContenedor = it_contenedores.MatriculaContenedor
                                            contenedor.TipoContenedor = it_contenedores.TipoContenedor
                                            contenedor.NumPrecinto = it_contenedores.NumPrecinto
                                            contenedores.Add(contenedor)
                                        Next
                                        .Contenedor = contenedores.ToArray
                                    End If
                                End With
                            End If
                            ' The air block copies carrier, shipper and contract data one to one.
                            ' Only this mode publishes the PesoEnKg sum as PesoBrutoTotal.
                            If cartaporte_info.Transporte.TransporteAereo IsNot Nothing Then
                                .TransporteAereo = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteAereo
                                With .TransporteAereo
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
                                'Sección de Mercancías - Peso Bruto Total
                                .PesoBrutoTotal = peso_bruto_total
                                ' Pairs with the PesoBrutoTotal assigned just above from
                                ' peso_bruto_total. If a rail block is also present, both are
                                ' overwritten later by the car-based totals.
                                .PesoBrutoTotalSpecified = True
                            End If
                            ' The rail totals come from the cars and containers, not from the
                            ' goods list. They are reset to 0 for this block and written after the
                            ' With block closes.
                            If cartaporte_info.Transporte.TransporteFerroviario IsNot Nothing Then
                                .TransporteFerroviario = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviario
                                ' Gross weight summed per container as empty weight plus net goods
                                ' weight. Cars without containers add nothing.
                                Dim peso_bruto_total_carro As Decimal = 0
                                Dim peso_neto_total_carro As Decimal = 0
                                With .TransporteFerroviario
                                    ' The service type, insurer, policy and concessionaire are
                                    ' copied directly.
                                    .TipoDeServicio = cartaporte_info.Transporte.TransporteFerroviario.TipoDeServicio
                                    .NombreAseg = cartaporte_info.Transporte.TransporteFerroviario.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteFerroviario.NumPolizaSeguro
                                    .Concesionario = cartaporte_info.Transporte.TransporteFerroviario.Concesionario
                                    'DerechosDePaso
                                    If cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso.Count > 0 Then
                                        ' Rights of way are optional. Each one carries its type
                                        ' and paid mileage.
                                        Dim derechos_de_paso As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso)
                                        For Each it_dp In cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso
                                            Dim derecho_de_paso As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
                                            derecho_de_paso.TipoDerechoDePaso = it_dp.TipoDerechoDePaso
                                            derecho_de_paso.KilometrajePagado = it_dp.KilometrajePagado
                                            derechos_de_paso.Add(derecho_de_paso)
                                        Next
                                        .DerechosDePaso = derechos_de_paso.ToArray
                                    End If
                                    'Carros
                                    If cartaporte_info.Transporte.TransporteFerroviario.Carros IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.Carros.Count > 0 Then
                                        ' Each car is mapped and counted in peso_neto_total_carro,
                                        ' whether or not it carries containers.
                                        Dim carros As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarro)
                                        For Each it_cf In cartaporte_info.Transporte.TransporteFerroviario.Carros
                                            Dim carro As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarro
                                            carro.TipoCarro = it_cf.TipoCarro
                                            carro.MatriculaCarro = it_cf.MatriculaCarro
                                            carro.GuiaCarro = it_cf.GuiaCarro
                                            ' After this, ToneladasNetasCarro is added to
                                            ' peso_neto_total_carro. For example, cars of 40 and
                                            ' 35.5 give a PesoNetoTotal of 75.5.
                                            carro.ToneladasNetasCarro = it_cf.ToneladasNetasCarro
                                            'Sección Peso Neto Total del Carro: 
                                            peso_neto_total_carro = peso_neto_total_carro + carro.ToneladasNetasCarro

                                            ' Containers within a car are optional. Without them,
                                            ' the car contributes to the net total but not to the
                                            ' gross total.
                                            If it_cf.Contenedores IsNot Nothing AndAlso it_cf.Contenedores.Count > 0 Then
                                                Dim contenedores_en_carro As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarroContenedor)
                                                For Each it_cf_cc In it_cf.Contenedores
                                                    Dim contenedor_en_carro As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarroContenedor
                                                    With contenedor_en_carro
                                                        .TipoContenedor = it_cf_cc.TipoContenedor
                                                        ' Both weights feed peso_bruto_total_carro right
                                                        ' after mapping. For example, containers of 2.5+20
                                                        ' and 2.3+18 add 42.8.
                                                        .PesoContenedorVacio = it_cf_cc.PesoContenedorVacio
                                                        .PesoNetoMercancia = it_cf_cc.PesoNetoMercancia
                                                        'Sección peso bruto total
                                                        peso_bruto_total_carro = peso_bruto_total_carro + (.PesoContenedorVacio + .PesoNetoMercancia)
                                                    End With
                                                    contenedores_en_carro.Add(contenedor_en_carro)
                                                Next
                                                ' The array is assigned to the car before it is
                                                ' added to the list, so the list holds the completed
                                                ' car.
                                                carro.Contenedor = contenedores_en_carro.ToArray
                                            End If

                                            carros.Add(carro)
                                        Next
                                        ' Carro is left unassigned when there are no cars, which
                                        ' leaves both rail totals at 0.
                                        .Carro = carros.ToArray
                                    End If
                                End With
                                'Sección Peso Bruto Total
                                .PesoBrutoTotal = peso_bruto_total_carro
                                ' The gross total written just above sums across all cars, not per
                                ' car.
                                .PesoBrutoTotalSpecified = True
                                ' It is written last, so it replaces any PesoNetoTotal that the
                                ' maritime block stored earlier.
                                .PesoNetoTotal = peso_neto_total_carro
                                .PesoNetoTotalSpecified = True
                            End If
                        End If
                    End With
                    'FiguraTransporte
                    If cartaporte_info.FiguraTransporte IsNot Nothing Then
                        ' The figures block is built only when the input has one. Each of its four
                        ' lists is then handled independently.
                        .FiguraTransporte = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporte
                        ' The transport key is read from a top-level field of the input, not from
                        ' the FiguraTransporte object being mapped.
                        .FiguraTransporte.CveTransporte = cartaporte_info.FiguraCveTransporte
                        'Operadores
                        If cartaporte_info.FiguraTransporte.Operadores IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Operadores.Count > 0 Then
                            ' Operators are gathered into one list, and every operator ends up in
                            ' the same inner array.
                            Dim operadores_list As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteOperadoresOperador)
                            For Each it_operadores In cartaporte_info.FiguraTransporte.Operadores
                                Dim operador As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteOperadoresOperador
                                With operador
                                    .RFCOperador = it_operadores.RFC
                                    .NumLicencia = it_operadores.NumLicencia
                                    .NombreOperador = it_operadores.Nombre
                                    .NumRegIdTribOperador = it_operadores.NumRegIdTrib
                                    .ResidenciaFiscalOperador = it_operadores.ResidenciaFiscal

                                    ' An operator address is emitted only when it exists and Pais
                                    ' holds non-blank text. Otherwise Domicilio stays unassigned,
                                    ' even if other address fields are filled.
                                    If it_operadores.Domicilio IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(it_operadores.Domicilio.Pais) Then
                                        .Domicilio = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteOperadoresOperadorDomicilio
                                        With .Domicilio
                                            .Calle = it_operadores.Domicilio.Calle
                                            .NumeroExterior = it_operadores.Domicilio.NumeroExterior
                                            .NumeroInterior = it_operadores.Domicilio.NumeroInterior
                                            .Colonia = it_operadores.Domicilio.Colonia
                                            .Localidad = it_operadores.Domicilio.Localidad
                                            .Referencia = it_operadores.Domicilio.Referencia
                                            .Municipio = it_operadores.Domicilio.Municipio
                                            .Estado = it_operadores.Domicilio.Estado
                                            .Pais = it_operadores.Domicilio.Pais
                                            .CodigoPostal = it_operadores.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                operadores_list.Add(operador)
                            Next
                            ' Operadores is a jagged array. The outer array here has exactly one
                            ' element, which holds all operators in input order.
                            .FiguraTransporte.Operadores = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteOperadoresOperador()() {operadores_list.ToArray}
                        End If
                        'Propietarios
                        If cartaporte_info.FiguraTransporte.Propietarios IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Propietarios.Count > 0 Then
                            ' Owners are mapped into a flat array, unlike operators, with the same
                            ' RFC, name, tax id and residence pattern.
                            Dim propietarios_list As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransportePropietario)
                            For Each it_propietarios In cartaporte_info.FiguraTransporte.Propietarios
                                Dim propietario As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransportePropietario
                                With propietario
                                    .RFCPropietario = it_propietarios.RFC
                                    .NombrePropietario = it_propietarios.Nombre
                                    .NumRegIdTribPropietario = it_propietarios.NumRegIdTrib
                                    .ResidenciaFiscalPropietario = it_propietarios.ResidenciaFiscal

                                    ' The same Pais guard as for operators applies: a blank or
                                    ' missing country drops the whole owner address.
                                    If it_propietarios.Domicilio IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(it_propietarios.Domicilio.Pais) Then
                                        .Domicilio = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransportePropietarioDomicilio
                                        With .Domicilio
                                            .Calle = it_propietarios.Domicilio.Calle
                                            .NumeroExterior = it_propietarios.Domicilio.NumeroExterior
                                            .NumeroInterior = it_propietarios.Domicilio.NumeroInterior
                                            .Colonia = it_propietarios.Domicilio.Colonia
                                            .Localidad = it_propietarios.Domicilio.Localidad
                                            .Referencia = it_propietarios.Domicilio.Referencia
                                            .Municipio = it_propietarios.Domicilio.Municipio
                                            .Estado = it_propietarios.Domicilio.Estado
                                            .Pais = it_propietarios.Domicilio.Pais
                                            .CodigoPostal = it_propietarios.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                propietarios_list.Add(propietario)
                            Next
                            ' Assigned only when owners exist. Otherwise Propietario stays
                            ' unassigned.
                            .FiguraTransporte.Propietario = propietarios_list.ToArray
                        End If
                        'Arrendatarios
                        If cartaporte_info.FiguraTransporte.Arrendatarios IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Arrendatarios.Count > 0 Then
                            ' Lessees follow the owner pattern with their own CFDLib types.
                            Dim arrendatarios_list As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteArrendatario)
                            For Each it_arrendatarios In cartaporte_info.FiguraTransporte.Arrendatarios
                                Dim arrendatario As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteArrendatario
                                With arrendatario
                                    .RFCArrendatario = it_arrendatarios.RFC
                                    .NombreArrendatario = it_arrendatarios.Nombre
                                    .NumRegIdTribArrendatario = it_arrendatarios.NumRegIdTrib
                                    .ResidenciaFiscalArrendatario = it_arrendatarios.ResidenciaFiscal
                                    ' The address is kept only when Pais is non-blank, matching
                                    ' the other figure types.
                                    If it_arrendatarios.Domicilio IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(it_arrendatarios.Domicilio.Pais) Then
                                        .Domicilio = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteArrendatarioDomicilio
                                        With .Domicilio
                                            .Calle = it_arrendatarios.Domicilio.Calle
                                            .NumeroExterior = it_arrendatarios.Domicilio.NumeroExterior
                                            .NumeroInterior = it_arrendatarios.Domicilio.NumeroInterior
                                            .Colonia = it_arrendatarios.Domicilio.Colonia
                                            .Localidad = it_arrendatarios.Domicilio.Localidad
                                            .Referencia = it_arrendatarios.Domicilio.Referencia
                                            .Municipio = it_arrendatarios.Domicilio.Municipio
                                            .Estado = it_arrendatarios.Domicilio.Estado
                                            .Pais = it_arrendatarios.Domicilio.Pais
                                            .CodigoPostal = it_arrendatarios.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                arrendatarios_list.Add(arrendatario)
                            Next
                            ' A flat array, set only for a non-empty list.
                            .FiguraTransporte.Arrendatario = arrendatarios_list.ToArray
                        End If
                        'Notificados
                        If cartaporte_info.FiguraTransporte.Notificados IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Notificados.Count > 0 Then
                            ' Notified parties follow the same mapping as owners and lessees.
                            Dim notificados_list As New List(Of CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteNotificado)
                            For Each it_notificado In cartaporte_info.FiguraTransporte.Notificados
                                Dim notificado As New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteNotificado
                                With notificado
                                    .RFCNotificado = it_notificado.RFC
                                    .NombreNotificado = it_notificado.Nombre
                                    .NumRegIdTribNotificado = it_notificado.NumRegIdTrib
                                    .ResidenciaFiscalNotificado = it_notificado.ResidenciaFiscal
                                    ' The Pais check decides whether any address is emitted for
                                    ' this party.
                                    If it_notificado.Domicilio IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(it_notificado.Domicilio.Pais) Then
                                        .Domicilio = New CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteNotificadoDomicilio
                                        With .Domicilio
                                            .Calle = it_notificado.Domicilio.Calle
                                            .NumeroExterior = it_notificado.Domicilio.NumeroExterior
                                            .NumeroInterior = it_notificado.Domicilio.NumeroInterior
                                            .Colonia = it_notificado.Domicilio.Colonia
                                            .Localidad = it_notificado.Domicilio.Localidad
                                            .Referencia = it_notificado.Domicilio.Referencia
                                            .Municipio = it_notificado.Domicilio.Municipio
                                            .Estado = it_notificado.Domicilio.Estado
                                            .Pais = it_notificado.Domicilio.Pais
                                            .CodigoPostal = it_notificado.Domicilio.CodigoPostal
                                        End With
                                    End If
                                End With
                                notificados_list.Add(notificado)
                            Next
                            ' This is the last section. Nothing after it changes the figures.
                            .FiguraTransporte.Notificado = notificados_list.ToArray
                        End If
                    End If
                End With
                ' Returns the filled entity. Sections whose input was missing or empty are left
                ' unassigned rather than set to empty arrays.
                Return cartaporte_cfd
            End If
            ' Reached only when the input is Nothing.
            Return Nothing
        End Function

    End Class

End Namespace
