Imports CartaPorteCore.DataAccessLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CartaPorteCore.General.CLS_Enumeradores
Imports CartaPorteCore.SharedLayer
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL

    ''' <summary>
    ''' Builds a new CartaPorte on every call and never changes the input. Nested source collections
    ''' that are Nothing or empty leave the matching output array unset (Nothing), not an empty
    ''' array. The one exception is FiguraTransporte, which yields an empty array whenever the
    ''' figure container itself exists.
    ''' </summary>
    Public Function ConvertToComprobanteCartaPorte20(cartaporte_info As CLS_ComplementoCartaPorte_Info) As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte
        ' A missing source yields Nothing instead of an empty complement, so callers must check
        ' the result before serializing it.
        If cartaporte_info Is Nothing Then Return Nothing
        Dim cp20 As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorte
        With cp20
            ' The version text is fixed here. Every child entity below comes from the CartaPorte20
            ' namespace and must match this value.
            .Version = "2.0"

            ' The boolean maps one-to-one onto the CFDLib enum. The Sí member's accented name is
            ' part of the generated type and must be spelled exactly.
            If cartaporte_info.TransporteInternacional Then
                .TranspInternac = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.Sí
            Else
                .TranspInternac = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.No
            End If

            ' Only ENTRADA and SALIDA are mapped. Any other source value leaves EntradaSalidaMerc
            ' at the CFDLib object's default, so nothing is written for it here.
            If cartaporte_info.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA Then
                .EntradaSalidaMerc = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteEntradaSalidaMerc.Entrada
            ElseIf cartaporte_info.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA Then
                .EntradaSalidaMerc = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteEntradaSalidaMerc.Salida
            End If

            ' A blank or whitespace-only country is not copied, so the property keeps its default.
            ' A blank string is never sent.
            If Not String.IsNullOrWhiteSpace(cartaporte_info.PaisOrigenDestino) Then
                .PaisOrigenDestino = cartaporte_info.PaisOrigenDestino
            End If

            ' Unlike PaisOrigenDestino, this value is copied with no blank check, so an empty
            ' source value reaches the output as is.
            .ViaEntradaSalida = cartaporte_info.ViaEntradaSalida

            ' Declared outside the location block so TotalDistRec is still set, to 0, when the
            ' source has no locations.
            Dim total_dist_rec As Decimal = 0D
            ' Each source location becomes one CartaPorteUbicacion, in source order. That order is
            ' kept when the list is turned into an array.
            If cartaporte_info.Ubicaciones IsNot Nothing AndAlso cartaporte_info.Ubicaciones.Count > 0 Then
                Dim l_ubicaciones As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion)
                For Each ubicacion_info As CLS_CartaPorteUbicacion_Info In cartaporte_info.Ubicaciones
                    Dim c_ubicacion As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion
                    With c_ubicacion
                        ' Only ORIGEN becomes Origen. Every other source value is written as
                        ' Destino.
                        .TipoUbicacion = If(ubicacion_info.TipoUbicacion = CLS_Enumeradores.eTipoUbicacion.ORIGEN, CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Origen, CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino)

                        ' The output ID is the source ID with a two-letter prefix, so source ID
                        ' 000001 becomes OR000001 for an origin or DE000001 for a destination. The
                        ' CantidadTransporta mapping further down uses the same prefixes, so both
                        ' places must change together.
                        If .TipoUbicacion = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Origen Then
                            .IDUbicacion = "OR" & ubicacion_info.IDUbicacion
                        Else
                            .IDUbicacion = "DE" & ubicacion_info.IDUbicacion
                        End If

                        .RFCRemitenteDestinatario = ubicacion_info.RFC
                        .NombreRemitenteDestinatario = ubicacion_info.Nombre
                        .NumRegIdTrib = ubicacion_info.NumRegIdTrib
                        .ResidenciaFiscal = ubicacion_info.ResidenciaFiscal
                        .NumEstacion = ubicacion_info.NumEstacion
                        .NombreEstacion = ubicacion_info.NombreEstacion

                        ' Only ALTURA maps to Altura. Any other value, including an unset one,
                        ' becomes Cabotaje, so this property is always filled.
                        If ubicacion_info.NavegacionTrafico = eNavegacionTrafico.ALTURA Then
                            .NavegacionTrafico = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionNavegacionTrafico.Altura
                        Else
                            .NavegacionTrafico = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionNavegacionTrafico.Cabotaje
                        End If

                        ' The "s" format gives the sortable pattern yyyy-MM-ddTHH:mm:ss, with no
                        ' fractional seconds or time-zone offset. The Replace calls run on that
                        ' text afterwards.
                        .FechaHoraSalidaLlegada = ubicacion_info.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")
                        .TipoEstacion = ubicacion_info.TipoEstacion
                        ' The distance is copied for every location, origins included, but only
                        ' destination distances count toward the total below.
                        .DistanciaRecorrida = ubicacion_info.DistanciaRecorrida

                        ' This checks the source enum, not the mapped TipoUbicacion. Example: an
                        ' origin at 0 plus destinations at 120 and 80 gives a TotalDistRec of 200.
                        If ubicacion_info.TipoUbicacion = eTipoUbicacion.DESTINO Then
                            total_dist_rec += c_ubicacion.DistanciaRecorrida
                        End If

                        ' An address object is always attached, even when the source has none. A
                        ' location without Domicilio therefore serializes with an empty address
                        ' instead of no address.
                        c_ubicacion.Domicilio = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionDomicilio
                        If ubicacion_info.Domicilio IsNot Nothing Then
                            With c_ubicacion.Domicilio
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
                    l_ubicaciones.Add(c_ubicacion)
                Next
                ' Set only inside the non-empty branch. With no source locations, Ubicaciones
                ' stays Nothing while TotalDistRec is still set, to 0.
                .Ubicaciones = l_ubicaciones.ToArray()
            End If
            .TotalDistRec = total_dist_rec

            ' These two accumulators live outside the goods With block because the transport
            ' branches later read them. peso_bruto_total sums PesoEnKg. peso_neto_total sums
            ' PesoNeto from the detail blocks.
            .Mercancias = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercancias
            Dim peso_bruto_total As Decimal = 0D
            Dim peso_neto_total As Decimal = 0D
            With .Mercancias
                ' The weight unit and rating charge are copied whether or not any goods exist.
                .UnidadPeso = cartaporte_info.UnidadPeso
                .CargoPorTasacion = cartaporte_info.CargoPorTasacion

                If cartaporte_info.Mercancias IsNot Nothing AndAlso cartaporte_info.Mercancias.Count > 0 Then
                    ' The count always equals the number of source goods lines converted in the
                    ' loop below. It is left unset when the list is Nothing or empty.
                    .NumTotalMercancias = cartaporte_info.Mercancias.Count
                    Dim l_mercancias As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia)
                    For Each mercancia_info As CLS_CartaPorteMercancia_Info In cartaporte_info.Mercancias
                        Dim c_mercancia As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia
                        With c_mercancia
                            .BienesTransp = mercancia_info.BienesTransportados
                            .ClaveSTCC = mercancia_info.ClaveSTCC
                            .Descripcion = mercancia_info.Descripcion
                            .Cantidad = mercancia_info.Cantidad
                            .ClaveUnidad = mercancia_info.ClaveUnidad
                            .Unidad = mercancia_info.Unidad
                            .Dimensiones = mercancia_info.Dimensiones

                            ' The boolean becomes the Sí/No enum. Whether the value is actually
                            ' emitted depends on the MaterialPeligrosoSpecified flag set next.
                            If mercancia_info.MaterialPeligroso Then
                                .MaterialPeligroso = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí
                            Else
                                .MaterialPeligroso = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.No
                            End If

                            ' The status is looked up by the product key just copied into
                            ' BienesTransp. Only a SIN_DEFINIR result sets
                            ' MaterialPeligrosoSpecified to True. Any other result, and any
                            ' exception from the lookup, leaves the flag as it was, and conversion
                            ' of this goods line continues.
                            Try
                                Dim estatus_mp As eEstatusPeligroso = m_ComprobanteCartaPorte_DAL.GetEstatusMaterialPeligroso(.BienesTransp)
                                If estatus_mp = eEstatusPeligroso.SIN_DEFINIR Then
                                    .MaterialPeligrosoSpecified = True
                                End If
                            Catch
                            End Try

                            .CveMaterialPeligroso = mercancia_info.CveMaterialPeligroso
                            .Embalaje = mercancia_info.Embalaje
                            .DescripEmbalaje = mercancia_info.DescripcionEmbalaje
                            .PesoEnKg = mercancia_info.PesoEnKg
                            .ValorMercancia = mercancia_info.ValorMercancia
                            .Moneda = mercancia_info.Moneda
                            .FraccionArancelaria = mercancia_info.FraccionArancelaria
                            .UUIDComercioExt = mercancia_info.UUIDComercioExterior

                            ' Every goods line adds its PesoEnKg. Example: lines of 500 and 700 kg
                            ' give a peso_bruto_total of 1200.
                            peso_bruto_total += .PesoEnKg

                            ' Each customs entry keeps only the Pedimento text. Entries are
                            ' emitted in source order under this goods line.
                            If mercancia_info.Pedimentos IsNot Nothing AndAlso mercancia_info.Pedimentos.Count > 0 Then
                                Dim l_pedimentos As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaPedimentos)
                                For Each pedimento_info As CLS_CartaPortePedimento_Info.CLS_Pedimento_Info In mercancia_info.Pedimentos
                                    Dim c_pedimento As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaPedimentos
                                    With c_pedimento
                                        .Pedimento = pedimento_info.Pedimento
                                    End With
                                    l_pedimentos.Add(c_pedimento)
                                Next
                                .Pedimentos = l_pedimentos.ToArray()
                            End If

                            ' Each guide keeps number, description and weight. Nothing from the
                            ' guides feeds the weight totals.
                            If mercancia_info.GuiasIdentificacion IsNot Nothing AndAlso mercancia_info.GuiasIdentificacion.Count > 0 Then
                                Dim l_guias_ident As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion)
                                For Each gia_identificacion_info As CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info In mercancia_info.GuiasIdentificacion
                                    Dim c_guia_identificacion As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion
                                    With c_guia_identificacion
                                        .NumeroGuiaIdentificacion = gia_identificacion_info.NumeroGuiaIdentificacion
                                        .DescripGuiaIdentificacion = gia_identificacion_info.Descripcion
                                        .PesoGuiaIdentificacion = gia_identificacion_info.Peso
                                    End With
                                    l_guias_ident.Add(c_guia_identificacion)
                                Next
                                .GuiasIdentificacion = l_guias_ident.ToArray()
                            End If

                            ' IDOrigen and IDDestino get the same OR and DE prefixes the locations
                            ' got, so they match the IDUbicacion values built above. Source origin
                            ' 000001 becomes OR000001 here and in the location list.
                            If mercancia_info.CantidadesTransportadas IsNot Nothing AndAlso mercancia_info.CantidadesTransportadas.Count > 0 Then
                                Dim l_cantidad_transporta As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaCantidadTransporta)
                                For Each cantidad_transporta_info As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info In mercancia_info.CantidadesTransportadas
                                    Dim c_cantidad_transporta As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaCantidadTransporta
                                    With c_cantidad_transporta
                                        .Cantidad = cantidad_transporta_info.CantidadTransporta
                                        .IDOrigen = "OR" & cantidad_transporta_info.IDOrigen
                                        .IDDestino = "DE" & cantidad_transporta_info.IDDestino
                                        .CvesTransporte = cantidad_transporta_info.CveTransporte
                                    End With
                                    l_cantidad_transporta.Add(c_cantidad_transporta)
                                Next
                                .CantidadTransporta = l_cantidad_transporta.ToArray()
                            End If

                            ' The detail block is optional per goods line. A line without it adds
                            ' nothing to peso_neto_total.
                            If mercancia_info.DetalleMercancia IsNot Nothing Then
                                .DetalleMercancia = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaDetalleMercancia
                                With .DetalleMercancia
                                    .UnidadPesoMerc = mercancia_info.DetalleMercancia.UnidadPeso
                                    .PesoBruto = mercancia_info.DetalleMercancia.PesoBruto
                                    .PesoNeto = mercancia_info.DetalleMercancia.PesoNeto
                                    ' The tare is derived, not copied. Gross 1200 and net 1000
                                    ' give a PesoTara of 200. If net exceeds gross, the tare comes
                                    ' out negative.
                                    .PesoTara = .PesoBruto - .PesoNeto
                                    ' Convert.ToInt32 rounds a fractional value to the nearest
                                    ' whole number, with ties going to the even number. A value it
                                    ' can't convert throws an exception that is not caught here,
                                    ' which ends the whole conversion.
                                    .NumPiezas = Convert.ToInt32(mercancia_info.DetalleMercancia.NumPiezas)
                                    ' Only goods that have a detail block add to the net total.
                                    ' The maritime and rail branches below read this total.
                                    peso_neto_total += .PesoNeto
                                End With
                            End If
                        End With
                        l_mercancias.Add(c_mercancia)
                    Next
                    .Mercancia = l_mercancias.ToArray()
                End If

                ' The four transport blocks are independent If statements, so the source may fill
                ' any combination of them. Each one builds its own child object under Mercancias.
                If cartaporte_info.Transporte IsNot Nothing Then
                    If cartaporte_info.Transporte.AutotransporteFederal IsNot Nothing Then
                        .Autotransporte = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporte
                        With .Autotransporte
                            .PermSCT = cartaporte_info.Transporte.AutotransporteFederal.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.AutotransporteFederal.NumPermisoSCT

                            ' An empty, ".", "0" or NA-like permit number is replaced with the
                            ' fixed placeholder text. The NA test runs on text that
                            ' Funciones.RemoveSpecialCharacters has stripped. The maritime and air
                            ' branches repeat this exact rule, so all three copies must stay in
                            ' step.
                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse
                               .NumPermisoSCT.Trim().Equals(".") OrElse
                               .NumPermisoSCT.Trim().Equals("0") OrElse
                               Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim()).Equals("NA") Then
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If

                            ' The vehicle identification object is always created when road
                            ' transport exists. The model year goes through Convert.ToInt32, which
                            ' rounds or throws like the NumPiezas conversion above.
                            .IdentificacionVehicular = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteIdentificacionVehicular
                            With .IdentificacionVehicular
                                .ConfigVehicular = cartaporte_info.Transporte.AutotransporteFederal.ConfigVehicular
                                .PlacaVM = cartaporte_info.Transporte.AutotransporteFederal.PlacaVM
                                .AnioModeloVM = Convert.ToInt32(cartaporte_info.Transporte.AutotransporteFederal.AnioModeloVM)
                            End With

                            ' All insurance fields are copied straight across. None is checked for
                            ' blank values.
                            .Seguros = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteSeguros
                            With .Seguros
                                .AseguraRespCivil = cartaporte_info.Transporte.AutotransporteFederal.AseguraRespCivil
                                .PolizaRespCivil = cartaporte_info.Transporte.AutotransporteFederal.PolizaRespCivil
                                .AseguraMedAmbiente = cartaporte_info.Transporte.AutotransporteFederal.AseguraMedAmbiente
                                .PolizaMedAmbiente = cartaporte_info.Transporte.AutotransporteFederal.PolizaMedAmbiente
                                .AseguraCarga = cartaporte_info.Transporte.AutotransporteFederal.AseguraCarga
                                .PolizaCarga = cartaporte_info.Transporte.AutotransporteFederal.PolizaCarga
                                .PrimaSeguro = cartaporte_info.Transporte.AutotransporteFederal.PrimaSeguro
                            End With

                            ' Trailers keep only subtype and plate, in source order. No source
                            ' trailers leaves Remolques as Nothing.
                            If cartaporte_info.Transporte.AutotransporteFederal.Remolques IsNot Nothing AndAlso cartaporte_info.Transporte.AutotransporteFederal.Remolques.Count > 0 Then
                                Dim l_remolques As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque)
                                For Each remolque_info As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info In cartaporte_info.Transporte.AutotransporteFederal.Remolques
                                    Dim c_remolque As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque
                                    With c_remolque
                                        .SubTipoRem = remolque_info.SubTipoRemolque
                                        .Placa = remolque_info.Placa
                                    End With
                                    l_remolques.Add(c_remolque)
                                Next
                                .Remolques = l_remolques.ToArray()
                            End If

                        End With
                    End If

                    ' Maritime transport also publishes the net weight total.
                    ' PesoNetoTotalSpecified must be True, or the net total is not emitted.
                    If cartaporte_info.Transporte.TransporteMaritimo IsNot Nothing Then
                        .TransporteMaritimo = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimo

                        ' This is the sum of PesoNeto from the goods detail blocks. With no detail
                        ' blocks it is 0, but it is still marked as specified.
                        .PesoNetoTotal = peso_neto_total
                        .PesoNetoTotalSpecified = True

                        With .TransporteMaritimo
                            .PermSCT = cartaporte_info.Transporte.TransporteMaritimo.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.TransporteMaritimo.NumPermisoSCT

                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse
                               .NumPermisoSCT.Trim().Equals(".") OrElse
                               .NumPermisoSCT.Trim().Equals("0") OrElse
                               Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim()).Equals("NA") Then
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If

                            .NombreAseg = cartaporte_info.Transporte.TransporteMaritimo.NombreAseguradora
                            .NumPolizaSeguro = cartaporte_info.Transporte.TransporteMaritimo.NumPolizaSeguro
                            .TipoEmbarcacion = cartaporte_info.Transporte.TransporteMaritimo.TipoEmbarcacion
                            .Matricula = cartaporte_info.Transporte.TransporteMaritimo.Matricula
                            .NumeroOMI = cartaporte_info.Transporte.TransporteMaritimo.NumeroOMI
                            ' The vessel year uses the same Convert.ToInt32 conversion as the
                            ' vehicle model year. A failure there stops the whole conversion.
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

                            ' Each container keeps its plate, type and seal number. No source
                            ' containers leaves the Contenedor array as Nothing.
                            If cartaporte_info.Transporte.TransporteMaritimo.Contenedores IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteMaritimo.Contenedores.Count > 0 Then
                                Dim l_contendores As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimoContenedor)
                                For Each contenedor_info As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info In cartaporte_info.Transporte.TransporteMaritimo.Contenedores
                                    Dim c_contenedor As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimoContenedor
                                    With c_contenedor
                                        .MatriculaContenedor = contenedor_info.MatriculaContenedor
                                        .TipoContenedor = contenedor_info.TipoContenedor
                                        .NumPrecinto = contenedor_info.NumPrecinto
                                    End With
                                    l_contendores.Add(c_contenedor)
                                Next
                                .Contenedor = l_contendores.ToArray()
                            End If
                        End With
                    End If

                    ' Air transport uses the same permit placeholder rule, then copies the shipper
                    ' and contract fields unchanged.
                    If cartaporte_info.Transporte.TransporteAereo IsNot Nothing Then
                        .TransporteAereo = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteAereo
                        With .TransporteAereo
                            .PermSCT = cartaporte_info.Transporte.TransporteAereo.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.TransporteAereo.NumPermisoSCT

                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse
                               .NumPermisoSCT.Trim().Equals(".") OrElse
                               .NumPermisoSCT.Trim().Equals("0") OrElse
                               Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim()).Equals("NA") Then
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If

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

                        ' The air branch sets the gross total from the PesoEnKg sum gathered in
                        ' the goods loop.
                        .PesoBrutoTotal = peso_bruto_total
                    End If

                    ' Rail uses its own totals, built from car tonnage and container weights
                    ' instead of the goods lines. That is why they are kept apart from
                    ' peso_bruto_total and peso_neto_total.
                    If cartaporte_info.Transporte.TransporteFerroviario IsNot Nothing Then
                        .TransporteFerroviario = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviario
                        Dim peso_bruto_total_ferro As Decimal = 0D
                        Dim peso_neto_total_ferro As Decimal = 0D
                        With .TransporteFerroviario
                            .TipoDeServicio = cartaporte_info.Transporte.TransporteFerroviario.TipoDeServicio
                            .NombreAseg = cartaporte_info.Transporte.TransporteFerroviario.NombreAseguradora
                            .NumPolizaSeguro = cartaporte_info.Transporte.TransporteFerroviario.NumPolizaSeguro

                            ' Each right-of-way keeps its type and paid kilometers. These values
                            ' do not feed any total.
                            If cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso.Count > 0 Then
                                Dim l_derechos_paso As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso)
                                For Each derecho_paso_info As CLS_CartaPorteTransporteFerroviario_Info.CLS_DerechoDePaso_Info In cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso
                                    Dim c_derecho_paso As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
                                    With c_derecho_paso
                                        .TipoDerechoDePaso = derecho_paso_info.TipoDerechoDePaso
                                        .KilometrajePagado = derecho_paso_info.KilometrajePagado
                                    End With
                                    l_derechos_paso.Add(c_derecho_paso)
                                Next
                                .DerechosDePaso = l_derechos_paso.ToArray()
                            End If

                            ' Each car adds its net tons to the rail net total, whether or not it
                            ' carries containers.
                            If cartaporte_info.Transporte.TransporteFerroviario.Carros IsNot Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.Carros.Count > 0 Then
                                Dim l_carros As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro)
                                For Each carro_info As CLS_CartaPorteTransporteFerroviarioCarro_Info In cartaporte_info.Transporte.TransporteFerroviario.Carros
                                    Dim c_carro As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro
                                    With c_carro
                                        .TipoCarro = carro_info.TipoCarro
                                        .MatriculaCarro = carro_info.MatriculaCarro
                                        .GuiaCarro = carro_info.GuiaCarro
                                        .ToneladasNetasCarro = carro_info.ToneladasNetasCarro
                                        peso_neto_total_ferro += .ToneladasNetasCarro

                                        If carro_info.Contenedores IsNot Nothing AndAlso carro_info.Contenedores.Count > 0 Then
                                            Dim l_contenedores As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor)
                                            For Each contenedor_info As CLS_CartaPorteTransporteFerroviarioCarro_Info.CLS_Contenedor_Info In carro_info.Contenedores
                                                Dim c_contenedor As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor
                                                With c_contenedor
                                                    .TipoContenedor = contenedor_info.TipoContenedor
                                                    .PesoContenedorVacio = contenedor_info.PesoContenedorVacio
                                                    .PesoNetoMercancia = contenedor_info.PesoNetoMercancia
                                                    ' The rail gross total counts only containers. Each
                                                    ' container adds its empty weight plus its net
                                                    ' cargo, so 2.5 plus 20 adds 22.5. Cars without
                                                    ' containers add nothing to it.
                                                    peso_bruto_total_ferro += (.PesoContenedorVacio + .PesoNetoMercancia)
                                                End With
                                                l_contenedores.Add(c_contenedor)
                                            Next
                                            .Contenedor = l_contenedores.ToArray()
                                        End If
                                    End With
                                    l_carros.Add(c_carro)
                                Next
                                .Carro = l_carros.ToArray()
                            End If
                        End With
                        .PesoBrutoTotal = peso_bruto_total_ferro
                        .PesoNetoTotal = peso_neto_total_ferro
                        ' The rail branch marks the net total as specified, like the maritime
                        ' branch does.
                        .PesoNetoTotalSpecified = True
                    End If
                End If

                ' This runs after all the transport branches and whether or not Transporte exists.
                ' It sets PesoBrutoTotal to the PesoEnKg sum from the goods loop.
                .PesoBrutoTotal = peso_bruto_total
            End With

            ' Operators, owners, lessees and notified parties all go into one list of
            ' CartaPorteTiposFigura. The list is filled in that fixed order and told apart only by
            ' the TipoFigura code on each entry.
            If cartaporte_info.FiguraTransporte IsNot Nothing Then
                Dim l_operadores As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura)
                If cartaporte_info.FiguraTransporte.Operadores IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Operadores.Count > 0 Then
                    For Each operador_info As CLS_CartaPorteOperador_Info In cartaporte_info.FiguraTransporte.Operadores
                        Dim c_operador As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura
                        With c_operador
                            ' Every operator entry gets code "01". The later groups use "02", "03"
                            ' and "04", and only operators carry NumLicencia.
                            .TipoFigura = "01"
                            .RFCFigura = operador_info.RFC
                            .NombreFigura = operador_info.Nombre
                            .NumRegIdTribFigura = operador_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = operador_info.ResidenciaFiscal
                            .NumLicencia = operador_info.NumLicencia
                            ' Operators never get transport parts. The property is cleared here so
                            ' the element is left out.
                            .PartesTransporte = Nothing
                            ' An address needs both the DomicilioEspecificado flag and a non-null
                            ' Domicilio. If either is missing, the figure has no Domicilio at all,
                            ' unlike locations, which always get one.
                            If operador_info.DomicilioEspecificado AndAlso operador_info.Domicilio IsNot Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = operador_info.Domicilio.Pais
                                    .Estado = operador_info.Domicilio.Estado
                                    .CodigoPostal = operador_info.Domicilio.CodigoPostal
                                    .Localidad = operador_info.Domicilio.Localidad
                                    .Municipio = operador_info.Domicilio.Municipio
                                    .Colonia = operador_info.Domicilio.Colonia
                                    .Calle = operador_info.Domicilio.Calle
                                    .NumeroExterior = operador_info.Domicilio.NumeroExterior
                                    .NumeroInterior = operador_info.Domicilio.NumeroInterior
                                    .Referencia = operador_info.Domicilio.Referencia
                                End With
                            End If
                        End With
                        l_operadores.Add(c_operador)
                    Next
                End If

                ' Owners, code "02", may list the transport parts they supply. Each part keeps
                ' only its ParteTransporte key.
                If cartaporte_info.FiguraTransporte.Propietarios IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Propietarios.Count > 0 Then
                    For Each propietario_info As CLS_CartaPortePropietario_Info In cartaporte_info.FiguraTransporte.Propietarios
                        Dim c_propietario As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura
                        With c_propietario
                            .TipoFigura = "02"
                            .RFCFigura = propietario_info.RFC
                            .NombreFigura = propietario_info.Nombre
                            .NumRegIdTribFigura = propietario_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = propietario_info.ResidenciaFiscal
                            .PartesTransporte = Nothing
                            If propietario_info.PartesTransporte IsNot Nothing AndAlso propietario_info.PartesTransporte.Count > 0 Then
                                Dim l_partes_transporte As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte)
                                For Each parte_transporte_info As CLS_TipoFigura_Info.CLS_ParteTransporte_Info In propietario_info.PartesTransporte
                                    Dim c_parte_transporte As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte
                                    With c_parte_transporte
                                        .ParteTransporte = parte_transporte_info.ParteTransporte
                                    End With
                                    l_partes_transporte.Add(c_parte_transporte)
                                Next
                                .PartesTransporte = l_partes_transporte.ToArray()
                            End If
                            ' The address rule matches the operators': the flag and the object
                            ' must both be present.
                            If propietario_info.DomicilioEspecificado AndAlso propietario_info.Domicilio IsNot Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = propietario_info.Domicilio.Pais
                                    .Estado = propietario_info.Domicilio.Estado
                                    .CodigoPostal = propietario_info.Domicilio.CodigoPostal
                                    .Localidad = propietario_info.Domicilio.Localidad
                                    .Municipio = propietario_info.Domicilio.Municipio
                                    .Colonia = propietario_info.Domicilio.Colonia
                                    .Calle = propietario_info.Domicilio.Calle
                                    .NumeroExterior = propietario_info.Domicilio.NumeroExterior
                                    .NumeroInterior = propietario_info.Domicilio.NumeroInterior
                                    .Referencia = propietario_info.Domicilio.Referencia
                                End With
                            End If
                        End With
                        l_operadores.Add(c_propietario)
                    Next
                End If

                ' Lessees, code "03", are built exactly like owners, including the optional
                ' transport parts and the two-condition address rule.
                If cartaporte_info.FiguraTransporte.Arrendatarios IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Arrendatarios.Count > 0 Then
                    For Each arrendatario_info As CLS_CartaPorteArrendatario_Info In cartaporte_info.FiguraTransporte.Arrendatarios
                        Dim c_arrendatario As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura
                        With c_arrendatario
                            .TipoFigura = "03"
                            .RFCFigura = arrendatario_info.RFC
                            .NombreFigura = arrendatario_info.Nombre
                            .NumRegIdTribFigura = arrendatario_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = arrendatario_info.ResidenciaFiscal
                            .PartesTransporte = Nothing
                            If arrendatario_info.PartesTransporte IsNot Nothing AndAlso arrendatario_info.PartesTransporte.Count > 0 Then
                                Dim l_partes_transporte As New List(Of CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte)
                                For Each parte_transporte_info As CLS_TipoFigura_Info.CLS_ParteTransporte_Info In arrendatario_info.PartesTransporte
                                    Dim c_parte_transporte As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte
                                    With c_parte_transporte
                                        .ParteTransporte = parte_transporte_info.ParteTransporte
                                    End With
                                    l_partes_transporte.Add(c_parte_transporte)
                                Next
                                .PartesTransporte = l_partes_transporte.ToArray()
                            End If
                            If arrendatario_info.DomicilioEspecificado AndAlso arrendatario_info.Domicilio IsNot Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = arrendatario_info.Domicilio.Pais
                                    .Estado = arrendatario_info.Domicilio.Estado
                                    .CodigoPostal = arrendatario_info.Domicilio.CodigoPostal
                                    .Localidad = arrendatario_info.Domicilio.Localidad
                                    .Municipio = arrendatario_info.Domicilio.Municipio
                                    .Colonia = arrendatario_info.Domicilio.Colonia
                                    .Calle = arrendatario_info.Domicilio.Calle
                                    .NumeroExterior = arrendatario_info.Domicilio.NumeroExterior
                                    .NumeroInterior = arrendatario_info.Domicilio.NumeroInterior
                                    .Referencia = arrendatario_info.Domicilio.Referencia
                                End With
                            End If
                        End With
                        l_operadores.Add(c_arrendatario)
                    Next
                End If

                ' Notified parties, code "04", never carry transport parts. Their address follows
                ' the same two-condition rule.
                If cartaporte_info.FiguraTransporte.Notificados IsNot Nothing AndAlso cartaporte_info.FiguraTransporte.Notificados.Count > 0 Then
                    For Each notificado_info As CLS_CartaPorteNotificado_Info In cartaporte_info.FiguraTransporte.Notificados
                        Dim c_notificado As New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura
                        With c_notificado
                            .TipoFigura = "04"
                            .RFCFigura = notificado_info.RFC
                            .NombreFigura = notificado_info.Nombre
                            .NumRegIdTribFigura = notificado_info.NumRegIdTrib
                            .ResidenciaFiscalFigura = notificado_info.ResidenciaFiscal
                            .PartesTransporte = Nothing
                            If notificado_info.DomicilioEspecificado AndAlso notificado_info.Domicilio IsNot Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = notificado_info.Domicilio.Pais
                                    .Estado = notificado_info.Domicilio.Estado
                                    .CodigoPostal = notificado_info.Domicilio.CodigoPostal
                                    .Localidad = notificado_info.Domicilio.Localidad
                                    .Municipio = notificado_info.Domicilio.Municipio
                                    .Colonia = notificado_info.Domicilio.Colonia
                                    .Calle = notificado_info.Domicilio.Calle
                                    .NumeroExterior = notificado_info.Domicilio.NumeroExterior
                                    .NumeroInterior = notificado_info.Domicilio.NumeroInterior
                                    .Referencia = notificado_info.Domicilio.Referencia
                                End With
                            End If
                        End With
                        l_operadores.Add(c_notificado)
                    Next
                End If

                ' Set whenever FiguraTransporte exists. If all four source lists are Nothing or
                ' empty, the result is an empty array, not Nothing.
                .FiguraTransporte = l_operadores.ToArray()
            End If
        End With
        ' The returned object holds only what the source supplied plus the derived totals,
        ' placeholder permit numbers and prefixed IDs built above.
        Return cp20
    End Function

End Class
End Namespace
