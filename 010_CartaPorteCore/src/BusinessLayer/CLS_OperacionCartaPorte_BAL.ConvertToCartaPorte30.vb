' Converts the application's carta porte entity (CLS_ComplementoCartaPorte_Info) into the CFDLib
' CartaPorte 3.0 complement object. It fills the header, locations, goods, transport modes and
' transport figures in that order. A single function walks the input from top to bottom, turning
' each input list into a typed array. Along the way it keeps running totals (destination distance,
' goods gross and net weight, rail container and car weights) and writes them into the header and
' goods sections after the loops that produce them. It checks the input as it goes and throws
' plain Exceptions for missing locations and a bad vehicle gross weight, so a caller gets either a
' complete object or an exception. The only outside call is the hazardous-material status lookup
' through m_ComprobanteCartaPorte_DAL.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.General.CLS_Enumeradores
Imports CartaPorteCore.EntityObjects

Imports CFDLib.Entities.Complementos.CartaPorte30

Namespace BusinessLayer

    Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "Convert to Comprobante CartaPorte30"

        ''' <summary>
        ''' Builds a new CartaPorte from cartaporte_info, or returns Nothing when cartaporte_info is
        ''' Nothing. The input is changed, not only read: when IdCCP is blank, a generated value is
        ''' written back into cartaporte_info. That write happens before any of the checks, so the
        ''' input keeps the new IdCCP even if a later check throws. Optional sub-objects and lists
        ''' that are Nothing or empty are generally skipped and leave the matching output property
        ''' unassigned. Ubicaciones is the exception: it must hold at least two entries. Exceptions
        ''' from the checks reach the caller unchanged.
        ''' </summary>
        Public Function ConvertToComprobanteCartaPorte30(ByVal cartaporte_info As CartaPorteCore.EntityObjects.CLS_ComplementoCartaPorte_Info) As CartaPorte
            If Not cartaporte_info Is Nothing Then

                ' Version is fixed at "3.0" whatever the input says. It is the only header field
                ' not copied from cartaporte_info or derived from it.
                Dim cartaporte = New CartaPorte() With {.Version = "3.0"}
                With cartaporte

                    ' True maps to Sí and False to No, so TranspInternac is always assigned.
                    If cartaporte_info.TransporteInternacional = True Then
                        .TranspInternac = CartaPorteTranspInternac.Sí
                    Else
                        .TranspInternac = CartaPorteTranspInternac.No
                    End If

                    ' Only ENTRADA and SALIDA are mapped. Any other EntradaSalidaMercancia value
                    ' leaves EntradaSalidaMerc at whatever a new CartaPorte holds by default.
                    If cartaporte_info.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA Then
                        .EntradaSalidaMerc = CartaPorteEntradaSalidaMerc.Entrada
                    ElseIf cartaporte_info.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA Then
                        .EntradaSalidaMerc = CartaPorteEntradaSalidaMerc.Salida
                    End If

                    ' A Nothing, empty or whitespace-only country is not copied, so
                    ' PaisOrigenDestino keeps its default instead of receiving blank text.
                    If Not String.IsNullOrWhiteSpace(cartaporte_info.PaisOrigenDestino) Then
                        .PaisOrigenDestino = cartaporte_info.PaisOrigenDestino
                    End If

                    ' Copied without any check, including Nothing or blank values. Unlike
                    ' PaisOrigenDestino there is no whitespace guard here.
                    .ViaEntradaSalida = cartaporte_info.ViaEntradaSalida

                    ' When no IdCCP was supplied, one is made from a new GUID in its default
                    ' 36-character hyphenated form, upper-cased, with its first three characters
                    ' replaced by "CCC". For example, 3F2504E0-4F89-... becomes CCC504E0-4F89-...,
                    ' and the length stays 36. Because the value is stored back on
                    ' cartaporte_info, a second call with the same object reuses that IdCCP
                    ' instead of generating another.
                    If (String.IsNullOrWhiteSpace(cartaporte_info.IdCCP) = True) Then
                        cartaporte_info.IdCCP = Guid.NewGuid.ToString.ToUpper
                        cartaporte_info.IdCCP = "CCC" + cartaporte_info.IdCCP.Substring(3)
                    End If

                    ' Whatever is now in cartaporte_info.IdCCP, supplied or generated, is copied
                    ' exactly. A supplied value is neither reformatted nor checked.
                    .IdCCP = cartaporte_info.IdCCP
                    ' RegistroISTMO is always copied, but the two polo fields are copied only when
                    ' it is True. When it is False they keep their defaults even if the input
                    ' holds values.
                    .RegistroISTMO = cartaporte_info.RegistroISTMO
                    If (cartaporte_info.RegistroISTMO = True) Then
                        .UbicacionPoloOrigen = cartaporte_info.UbicacionPoloOrigen
                        .UbicacionPoloDestino = cartaporte_info.UbicacionPoloDestino
                    End If

                    ' Running sum of DistanciaRecorrida over destination locations only. It is
                    ' written to TotalDistRec after the location loop.
                    Dim total_distancia_recorrida As Decimal = 0
                    ' The location check only counts entries: fewer than two throws, and two or
                    ' more passes. It does not check that an origin and a destination are both
                    ' present, so two origins pass this step.
                    If cartaporte_info.Ubicaciones Is Nothing OrElse cartaporte_info.Ubicaciones.Count = 0 Then

                        Throw New Exception("Es requerido agregar las ubicaciones de origen y destino")

                    ElseIf cartaporte_info.Ubicaciones.Count = 1 Then

                        ' With exactly one location, the message names the kind that is missing. A
                        ' lone ORIGEN entry asks for "destino"; a lone entry of any other type
                        ' asks for "origen".
                        Throw New Exception(String.Format("Es requerido agregar la ubicación de {0}", If(cartaporte_info.Ubicaciones(0).TipoUbicacion = eTipoUbicacion.ORIGEN, "destino", "origen")))

                    ElseIf cartaporte_info.Ubicaciones.Count > 1 Then

                        ' Output locations keep the input order; nothing here puts origins before
                        ' destinations.
                        Dim list_ubicaciones = New List(Of CartaPorteUbicacion)

                        For Each ubicacion_info As CLS_CartaPorteUbicacion_Info In cartaporte_info.Ubicaciones

                            ' Only ORIGEN maps to Origen. Every other TipoUbicacion value, not
                            ' just DESTINO, becomes Destino, and that mapped value picks the ID
                            ' prefix below.
                            Dim ubicacion = New CartaPorteUbicacion() With {
                                    .TipoUbicacion = If(ubicacion_info.TipoUbicacion = eTipoUbicacion.ORIGEN, CartaPorteUbicacionTipoUbicacion.Origen, CartaPorteUbicacionTipoUbicacion.Destino)
                                    }
                            With ubicacion
                                ' The ID gets a two-letter prefix from the mapped type: input ID
                                ' 000001 becomes OR000001 for an origin and DE000001 for a
                                ' destination. CantidadTransporta further down adds the same OR
                                ' and DE prefixes to IDOrigen and IDDestino. Both places must
                                ' change together, or those references will stop matching any
                                ' location ID.
                                If .TipoUbicacion = CartaPorteUbicacionTipoUbicacion.Origen Then
                                    .IDUbicacion = "OR" + ubicacion_info.IDUbicacion
                                Else
                                    .IDUbicacion = "DE" + ubicacion_info.IDUbicacion
                                End If

                                ' Party and station fields are copied as given, with no format or
                                ' catalogue checks at this point.
                                .RFCRemitenteDestinatario = ubicacion_info.RFC
                                .NombreRemitenteDestinatario = ubicacion_info.Nombre
                                .NumRegIdTrib = ubicacion_info.NumRegIdTrib
                                .ResidenciaFiscal = ubicacion_info.ResidenciaFiscal
                                .NumEstacion = ubicacion_info.NumEstacion
                                .NombreEstacion = ubicacion_info.NombreEstacion

                                ' Only ALTURA maps to Altura. Every other value, including an
                                ' unset one, becomes Cabotaje, so NavegacionTrafico is always
                                ' filled.
                                If ubicacion_info.NavegacionTrafico = eNavegacionTrafico.ALTURA Then
                                    .NavegacionTrafico = CartaPorteUbicacionNavegacionTrafico.Altura
                                Else
                                    .NavegacionTrafico = CartaPorteUbicacionNavegacionTrafico.Cabotaje
                                End If

                                ' The "s" sortable format already gives the yyyy-MM-ddTHH:mm:ss
                                ' shape with no time zone. The Replace calls then turn any space
                                ' into T and any slash into a dash in that text.
                                .FechaHoraSalidaLlegada = ubicacion_info.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")
                                .TipoEstacion = ubicacion_info.TipoEstacion
                                ' Copied for every location, origins included; only destination
                                ' entries count toward the total.
                                .DistanciaRecorrida = ubicacion_info.DistanciaRecorrida

                                ' This tests the input type, not the mapped one. A location whose
                                ' type is neither ORIGEN nor DESTINO is output as Destino but adds
                                ' nothing to the total. With destinations of 120 and 80 and an
                                ' origin of 0, TotalDistRec ends at 200.
                                If ubicacion_info.TipoUbicacion = eTipoUbicacion.DESTINO Then
                                    total_distancia_recorrida = total_distancia_recorrida + .DistanciaRecorrida
                                End If

                                ' Every location gets a Domicilio object, even when the input has
                                ' no address. In that case the object is attached with all of its
                                ' fields unset.
                                .Domicilio = New CartaPorteUbicacionDomicilio
                                If Not ubicacion_info.Domicilio Is Nothing Then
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
                            list_ubicaciones.Add(ubicacion)
                        Next

                        ' The array is assigned only in the two-or-more branch, because the
                        ' earlier branches have already thrown.
                        .Ubicaciones = list_ubicaciones.ToArray

                    End If

                    ' Assigned after the location loop, so it holds the destination distance sum
                    ' built there. It would be 0 if no entry was a DESTINO.
                    .TotalDistRec = total_distancia_recorrida

                    ' The goods section is created unconditionally, even when there are no goods.
                    ' UnidadPeso, CargoPorTasacion and LogisticaInversaRecoleccionDevolucion are
                    ' therefore always copied.
                    .Mercancias = New CartaPorteMercancias
                    ' The gross total adds up PesoEnKg of every item. The net total adds up
                    ' PesoNeto only from items that carry DetalleMercancia. The transport branches
                    ' and the final PesoBrutoTotal assignment read these two sums.
                    Dim total_peso_bruto_mercancias As Decimal = 0
                    Dim total_peso_neto_mercancias As Decimal = 0 'De las Mercancías
                    With .Mercancias
                        .UnidadPeso = cartaporte_info.UnidadPeso
                        .CargoPorTasacion = cartaporte_info.CargoPorTasacion
                        .LogisticaInversaRecoleccionDevolucion = cartaporte_info.LogisticaInversaRecoleccionDevolucion

                        If Not cartaporte_info.Mercancias Is Nothing AndAlso cartaporte_info.Mercancias.Count > 0 Then
                            ' NumTotalMercancias is the count of input items and is set only when
                            ' that list is non-empty. With no goods it is not assigned at all.
                            .NumTotalMercancias = cartaporte_info.Mercancias.Count

                            Dim list_mercancias = New List(Of CartaPorteMercanciasMercancia)

                            For Each mercancia_info As CLS_CartaPorteMercancia_Info In cartaporte_info.Mercancias
                                Dim mercancia = New CartaPorteMercanciasMercancia
                                With mercancia
                                    ' Item fields are copied as given. The only outside lookup
                                    ' made per item is the hazardous-status query below.
                                    .BienesTransp = mercancia_info.BienesTransportados
                                    .ClaveSTCC = mercancia_info.ClaveSTCC
                                    .Descripcion = mercancia_info.Descripcion
                                    .Cantidad = mercancia_info.Cantidad
                                    .ClaveUnidad = mercancia_info.ClaveUnidad
                                    .Unidad = mercancia_info.Unidad
                                    .Dimensiones = mercancia_info.Dimensiones

                                    ' True maps to Sí and anything else to No, so
                                    ' MaterialPeligroso always has a value.
                                    If mercancia_info.MaterialPeligroso = True Then
                                        .MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.Sí
                                    Else
                                        .MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.No
                                    End If

                                    ' MaterialPeligrosoSpecified is set to True only when the
                                    ' data-access lookup for BienesTransp returns SIN_DEFINIR. Any
                                    ' other status leaves the flag as the new object has it. Any
                                    ' exception from the lookup is caught and dropped, so a failed
                                    ' lookup also leaves the flag unchanged and the conversion
                                    ' goes on.
                                    Try
                                        If Me.m_ComprobanteCartaPorte_DAL.GetEstatusMaterialPeligroso(.BienesTransp) = eEstatusPeligroso.SIN_DEFINIR Then
                                            .MaterialPeligrosoSpecified = True
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    ' Copied whether or not MaterialPeligroso is Sí; no link
                                    ' between the two values is enforced here.
                                    .CveMaterialPeligroso = mercancia_info.CveMaterialPeligroso
                                    .Embalaje = mercancia_info.Embalaje
                                    .DescripEmbalaje = mercancia_info.DescripcionEmbalaje
                                    .PesoEnKg = mercancia_info.PesoEnKg
                                    .ValorMercancia = mercancia_info.ValorMercancia
                                    .Moneda = mercancia_info.Moneda
                                    .FraccionArancelaria = mercancia_info.FraccionArancelaria
                                    .UUIDComercioExt = mercancia_info.UUIDComercioExterior

                                    ' Every item's PesoEnKg is added, hazardous or not. Two items
                                    ' of 10.5 and 4 kg give a gross total of 14.5.
                                    total_peso_bruto_mercancias = total_peso_bruto_mercancias + .PesoEnKg

                                    .SectorCOFEPRIS = mercancia_info.SectorCOFEPRIS
                                    .NombreIngredienteActivo = mercancia_info.NombreIngredienteActivo
                                    .NomQuimico = mercancia_info.NomQuimico
                                    .DenominacionGenericaProd = mercancia_info.DenominacionGenericaProd
                                    .DenominacionDistintivaProd = mercancia_info.DenominacionDistintivaProd
                                    .Fabricante = mercancia_info.Fabricante
                                    ' CStr converts FechaCaducidad using Visual Basic conversion
                                    ' rules. The resulting text therefore depends on the input's
                                    ' type and the current culture, not on a fixed pattern.
                                    .FechaCaducidad = CStr(mercancia_info.FechaCaducidad)
                                    .LoteMedicamento = mercancia_info.LoteMedicamento
                                    .FormaFarmaceutica = mercancia_info.FormaFarmaceutica
                                    .CondicionesEspTransp = mercancia_info.CondicionesEspTransp
                                    .RegistroSanitarioFolioAutorizacion = mercancia_info.RegistroSanitarioFolioAutorizacion
                                    .PermisoImportacion = mercancia_info.PermisoImportacion
                                    .FolioImpoVUCEM = mercancia_info.FolioImpoVUCEM
                                    .NumCAS = mercancia_info.NumCAS
                                    .RazonSocialEmpImp = mercancia_info.RazonSocialEmpImp
                                    .NumRegSanPlagCOFEPRIS = mercancia_info.NumRegSanPlagCOFEPRIS
                                    .DatosFabricante = mercancia_info.DatosFabricante
                                    .DatosFormulador = mercancia_info.DatosFormulador
                                    .DatosMaquilador = mercancia_info.DatosMaquilador
                                    .UsoAutorizado = mercancia_info.UsoAutorizado
                                    .TipoMateria = mercancia_info.TipoMateria
                                    .DescripcionMateria = mercancia_info.DescripcionMateria

                                    ' Customs documents are copied one for one, in input order. A
                                    ' Nothing or empty list leaves DocumentacionAduanera
                                    ' unassigned rather than set to an empty array.
                                    If Not mercancia_info.DocumentacionAduaneras Is Nothing AndAlso mercancia_info.DocumentacionAduaneras.Count > 0 Then
                                        Dim list_documentacionaduaneras = New List(Of CartaPorteMercanciasMercanciaDocumentacionAduanera)
                                        For Each documentaciondaoutaneras_info In mercancia_info.DocumentacionAduaneras
                                            Dim documentacionaduanera = New CartaPorteMercanciasMercanciaDocumentacionAduanera
                                            documentacionaduanera.TipoDocumento = documentaciondaoutaneras_info.TipoDocumento
                                            documentacionaduanera.NumPedimento = documentaciondaoutaneras_info.NumPedimento
                                            documentacionaduanera.IdentDocAduanero = documentaciondaoutaneras_info.IdentDocAduanero
                                            documentacionaduanera.RFCImpo = documentaciondaoutaneras_info.RFCImpo
                                            list_documentacionaduaneras.Add(documentacionaduanera)
                                        Next
                                        .DocumentacionAduanera = list_documentacionaduaneras.ToArray
                                    End If

                                    ' Identification guides follow the same rule: copied one for
                                    ' one in order, and left unassigned when the list is Nothing
                                    ' or empty.
                                    If Not mercancia_info.GuiasIdentificacion Is Nothing AndAlso mercancia_info.GuiasIdentificacion.Count > 0 Then
                                        Dim list_guias = New List(Of CartaPorteMercanciasMercanciaGuiasIdentificacion)
                                        For Each guia_info In mercancia_info.GuiasIdentificacion
                                            Dim guia = New CartaPorteMercanciasMercanciaGuiasIdentificacion()
                                            guia.NumeroGuiaIdentificacion = guia_info.NumeroGuiaIdentificacion
                                            guia.DescripGuiaIdentificacion = guia_info.Descripcion
                                            guia.PesoGuiaIdentificacion = guia_info.Peso
                                            list_guias.Add(guia)
                                        Next
                                        .GuiasIdentificacion = list_guias.ToArray
                                    End If

                                    If Not mercancia_info.CantidadesTransportadas Is Nothing AndAlso mercancia_info.CantidadesTransportadas.Count > 0 Then
                                        Dim list = New List(Of CartaPorteMercanciasMercanciaCantidadTransporta)
                                        ' Each quantity entry refers to locations by ID. The
                                        ' prefixes added here mirror the ones added to
                                        ' IDUbicacion, so input IDOrigen 000001 points at output
                                        ' location OR000001.
                                        For Each cantidad As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info In mercancia_info.CantidadesTransportadas
                                            Dim cantidadtransporta = New CartaPorteMercanciasMercanciaCantidadTransporta()
                                            cantidadtransporta.Cantidad = cantidad.CantidadTransporta
                                            cantidadtransporta.IDOrigen = "OR" & cantidad.IDOrigen
                                            cantidadtransporta.IDDestino = "DE" & cantidad.IDDestino
                                            cantidadtransporta.CvesTransporte = cantidad.CveTransporte
                                            list.Add(cantidadtransporta)
                                        Next
                                        .CantidadTransporta = list.ToArray
                                    End If

                                    ' Detail is optional for each item. Without it, the item adds
                                    ' nothing to the net total, so the net total can be lower than
                                    ' the sum of item weights.
                                    If Not mercancia_info.DetalleMercancia Is Nothing Then
                                        .DetalleMercancia = New CartaPorteMercanciasMercanciaDetalleMercancia
                                        With .DetalleMercancia
                                            .UnidadPesoMerc = mercancia_info.DetalleMercancia.UnidadPeso
                                            .PesoBruto = mercancia_info.DetalleMercancia.PesoBruto
                                            .PesoNeto = mercancia_info.DetalleMercancia.PesoNeto
                                            ' Tara is derived, not read: with PesoBruto 100 and
                                            ' PesoNeto 92.5 it becomes 7.5. If net exceeds gross,
                                            ' the result is negative.
                                            .PesoTara = .PesoBruto - .PesoNeto
                                            ' Convert.ToInt32 throws if NumPiezas cannot be
                                            ' converted, and that exception ends the whole
                                            ' conversion.
                                            .NumPiezas = Convert.ToInt32(mercancia_info.DetalleMercancia.NumPiezas)
                                            ' Only items with detail reach this sum. The maritime
                                            ' branch later uses it as PesoNetoTotal.
                                            total_peso_neto_mercancias = total_peso_neto_mercancias + .PesoNeto
                                        End With
                                    End If

                                End With
                                list_mercancias.Add(mercancia)
                            Next

                            ' Assigned only inside the non-empty branch, so Mercancia stays
                            ' unassigned when there are no goods.
                            .Mercancia = list_mercancias.ToArray
                        End If

                        ' The four transport branches below are separate If blocks, so any mix of
                        ' them can be filled. When two branches write the same goods-level total,
                        ' the one that runs later decides the value.
                        If Not cartaporte_info.Transporte Is Nothing Then
                            'Autotransporte
                            If Not cartaporte_info.Transporte.AutotransporteFederal Is Nothing Then

                                ' The road section is created only when AutotransporteFederal is
                                ' present. Its vehicle, insurance and trailer parts are filled in
                                ' turn below.
                                .Autotransporte = New CartaPorteMercanciasAutotransporte

                                With .Autotransporte
                                    .PermSCT = cartaporte_info.Transporte.AutotransporteFederal.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.AutotransporteFederal.NumPermisoSCT

                                    ' The same permit-number rule appears in the road, maritime
                                    ' and air branches. A value that is blank, ".", "0", or equal
                                    ' to NA after trimming and RemoveSpecialCharacters is replaced
                                    ' by the fixed text "Permiso no contemplado en el catálogo". "
                                    ' NA " therefore becomes that text, while any other value is
                                    ' kept exactly as given, untrimmed. Keep the three copies in
                                    ' step.
                                    If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim.Equals(".") OrElse .NumPermisoSCT.Trim.Equals("0") OrElse LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim).Equals("NA") Then
                                        .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                                    End If

                                    .IdentificacionVehicular = New CartaPorteMercanciasAutotransporteIdentificacionVehicular
                                    With .IdentificacionVehicular
                                        .ConfigVehicular = cartaporte_info.Transporte.AutotransporteFederal.ConfigVehicular
                                        .PlacaVM = cartaporte_info.Transporte.AutotransporteFederal.PlacaVM
                                        ' Convert.ToInt32 throws if the model year cannot be
                                        ' converted, which stops the conversion.
                                        .AnioModeloVM = Convert.ToInt32(cartaporte_info.Transporte.AutotransporteFederal.AnioModeloVM)

                                        ' Checked right after assignment. Exactly 0 throws. Any
                                        ' other value must print as digits with at most two
                                        ' decimals: 31.5 and 40 pass, while 31.555 fails. A
                                        ' negative value also fails, because the pattern allows no
                                        ' sign.
                                        .PesoBrutoVehicular = cartaporte_info.Transporte.AutotransporteFederal.PesoBrutoVehicular
                                        If .PesoBrutoVehicular = 0 Then
                                            Throw New Exception("Peso Bruto Vehicular debe ser mayor a 0")
                                        Else
                                            Dim rgx As New Regex("^(\d+(\.\d{1,2})?)$")
                                            If rgx.IsMatch(.PesoBrutoVehicular.ToString) = False Then
                                                Throw New Exception("Peso Bruto Vehicular debe tener máximo 2 decimales")
                                            End If
                                        End If

                                    End With

                                    ' Insurance fields are copied without checks. The Seguros
                                    ' object is created even when every value is empty.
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


                                    ' Trailers are added only when the list has entries, each
                                    ' keeping its subtype and plate in input order.
                                    If Not cartaporte_info.Transporte.AutotransporteFederal.Remolques Is Nothing AndAlso
                                        cartaporte_info.Transporte.AutotransporteFederal.Remolques.Count > 0 Then

                                        Dim list = New List(Of CartaPorteMercanciasAutotransporteRemolque)
                                        For Each remolque In cartaporte_info.Transporte.AutotransporteFederal.Remolques
                                            list.Add(New CartaPorteMercanciasAutotransporteRemolque With {
                                                     .SubTipoRem = remolque.SubTipoRemolque,
                                                     .Placa = remolque.Placa
                                                     })
                                        Next
                                        .Remolques = list.ToArray
                                    End If

                                End With

                            End If

                            'TransporteMarítimo
                            If Not cartaporte_info.Transporte.TransporteMaritimo Is Nothing Then

                                ' The maritime branch sets the goods-level PesoNetoTotal from the
                                ' net sum built over items with DetalleMercancia, and marks it as
                                ' specified. If the rail branch also runs, it replaces this value
                                ' later.
                                .TransporteMaritimo = New CartaPorteMercanciasTransporteMaritimo

                                .PesoNetoTotal = total_peso_neto_mercancias
                                .PesoNetoTotalSpecified = True

                                With .TransporteMaritimo

                                    .PermSCT = cartaporte_info.Transporte.TransporteMaritimo.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.TransporteMaritimo.NumPermisoSCT

                                    ' Same permit-number substitution as in the road branch.
                                    If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim.Equals(".") OrElse .NumPermisoSCT.Trim.Equals("0") OrElse LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim).Equals("NA") Then
                                        .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                                    End If

                                    .NombreAseg = cartaporte_info.Transporte.TransporteMaritimo.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteMaritimo.NumPolizaSeguro
                                    .TipoEmbarcacion = cartaporte_info.Transporte.TransporteMaritimo.TipoEmbarcacion
                                    .Matricula = cartaporte_info.Transporte.TransporteMaritimo.Matricula
                                    .NumeroOMI = cartaporte_info.Transporte.TransporteMaritimo.NumeroOMI
                                    ' Convert.ToInt32 throws on a year it cannot convert, which
                                    ' ends the conversion.
                                    .AnioEmbarcacion = Convert.ToInt32(cartaporte_info.Transporte.TransporteMaritimo.AnioEmbarcacion)
                                    .NombreEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NombreEmbarcacion
                                    .NacionalidadEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NacionalidadEmbarcacion
                                    .UnidadesDeArqBruto = cartaporte_info.Transporte.TransporteMaritimo.UnidadesArqueoBruto
                                    .TipoCarga = cartaporte_info.Transporte.TransporteMaritimo.TipoCarga
                                    .Eslora = cartaporte_info.Transporte.TransporteMaritimo.Eslora
                                    .Manga = cartaporte_info.Transporte.TransporteMaritimo.Manga
                                    .Calado = cartaporte_info.Transporte.TransporteMaritimo.Calado
                                    .LineaNaviera = cartaporte_info.Transporte.TransporteMaritimo.LineaNaviera
                                    .NombreAgenteNaviero = cartaporte_info.Transporte.TransporteMaritimo.NombreAgenteNaviero
                                    .NumAutorizacionNaviero = cartaporte_info.Transporte.TransporteMaritimo.NumAutorizacionNaviero
                                    .NumViaje = cartaporte_info.Transporte.TransporteMaritimo.NumViaje
                                    .NumConocEmbarc = cartaporte_info.Transporte.TransporteMaritimo.NumConocimientoEmbarque
                                    .Puntal = cartaporte_info.Transporte.TransporteMaritimo.Puntal
                                    .PermisoTempNavegacion = cartaporte_info.Transporte.TransporteMaritimo.PermisoTempNavegacion

                                    ' Containers are copied one for one with registration, type
                                    ' and seal number, and left unassigned when there are none.
                                    If Not cartaporte_info.Transporte.TransporteMaritimo.Contenedores Is Nothing AndAlso cartaporte_info.Transporte.TransporteMaritimo.Contenedores.Count > 0 Then
                                        Dim list = New List(Of CartaPorteMercanciasTransporteMaritimoContenedor)

                                        For Each contenedor_info As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info In cartaporte_info.Transporte.TransporteMaritimo.Contenedores
                                            Dim contenedor = New CartaPorteMercanciasTransporteMaritimoContenedor With {
                                                .MatriculaContenedor = contenedor_info.MatriculaContenedor,
                                                .TipoContenedor = contenedor_info.TipoContenedor,
                                                .NumPrecinto = contenedor_info.NumPrecinto
                                            }
                                            list.Add(contenedor)
                                        Next

                                        .Contenedor = list.ToArray
                                    End If

                                End With

                            End If

                            'TransporteAereo
                            If Not cartaporte_info.Transporte.TransporteAereo Is Nothing Then

                                ' The air section is created only when TransporteAereo is present.
                                ' The shipper fields marked Opcional are copied even when they are
                                ' empty.
                                .TransporteAereo = New CartaPorteMercanciasTransporteAereo

                                With .TransporteAereo
                                    .PermSCT = cartaporte_info.Transporte.TransporteAereo.PermisoSCT
                                    .NumPermisoSCT = cartaporte_info.Transporte.TransporteAereo.NumPermisoSCT

                                    ' Same permit-number substitution as in the road branch.
                                    If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim.Equals(".") OrElse .NumPermisoSCT.Trim.Equals("0") OrElse LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim).Equals("NA") Then
                                        .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                                    End If

                                    .MatriculaAeronave = cartaporte_info.Transporte.TransporteAereo.MatriculaAeronave
                                    .NombreAseg = cartaporte_info.Transporte.TransporteAereo.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteAereo.NumPolizaSeguro
                                    .NumeroGuia = cartaporte_info.Transporte.TransporteAereo.NumeroGuia
                                    .LugarContrato = cartaporte_info.Transporte.TransporteAereo.LugarContrato
                                    .CodigoTransportista = cartaporte_info.Transporte.TransporteAereo.CodigoTransportista
                                    .RFCEmbarcador = cartaporte_info.Transporte.TransporteAereo.RFCEmbarcador 'Opcional
                                    .NumRegIdTribEmbarc = cartaporte_info.Transporte.TransporteAereo.NumRegIdTribEmbarcador 'Opcional
                                    .ResidenciaFiscalEmbarc = cartaporte_info.Transporte.TransporteAereo.ResidenciaFiscalEmbarcador 'Opcional
                                    .NombreEmbarcador = cartaporte_info.Transporte.TransporteAereo.NombreEmbarcador 'Opcional

                                End With

                                ' The air branch writes the PesoEnKg sum as PesoBrutoTotal. The
                                ' same value is assigned again after all the branches.
                                .PesoBrutoTotal = total_peso_bruto_mercancias

                            End If

                            'Ferroviario
                            If Not cartaporte_info.Transporte.TransporteFerroviario Is Nothing Then


                                .TransporteFerroviario = New CartaPorteMercanciasTransporteFerroviario

                                ' Two sums used only by the rail branch: gross container weight
                                ' (empty weight plus net goods weight, across every container of
                                ' every car) and net tonnes across all cars.
                                Dim total_peso_bruto_contenedor As Decimal = 0
                                Dim total_peso_neto_carro_ferroviario As Decimal = 0

                                With .TransporteFerroviario
                                    .TipoDeServicio = cartaporte_info.Transporte.TransporteFerroviario.TipoDeServicio
                                    .NombreAseg = cartaporte_info.Transporte.TransporteFerroviario.NombreAseguradora
                                    .NumPolizaSeguro = cartaporte_info.Transporte.TransporteFerroviario.NumPolizaSeguro

                                    ' Rights of way are copied as pairs of type and paid
                                    ' kilometres, and left unassigned when there are none.
                                    If Not cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso Is Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso.Count > 0 Then
                                        Dim list = New List(Of CartaPorteMercanciasTransporteFerroviarioDerechosDePaso)

                                        For Each dp In cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso
                                            Dim derechodepaso = New CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
                                            derechodepaso.TipoDerechoDePaso = dp.TipoDerechoDePaso
                                            derechodepaso.KilometrajePagado = dp.KilometrajePagado
                                            list.Add(derechodepaso)
                                        Next

                                        .DerechosDePaso = list.ToArray
                                    End If

                                    If Not cartaporte_info.Transporte.TransporteFerroviario.Carros Is Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.Carros.Count > 0 Then
                                        Dim list = New List(Of CartaPorteMercanciasTransporteFerroviarioCarro)
                                        For Each carros_info In cartaporte_info.Transporte.TransporteFerroviario.Carros
                                            Dim carro = New CartaPorteMercanciasTransporteFerroviarioCarro
                                            carro.TipoCarro = carros_info.TipoCarro
                                            carro.MatriculaCarro = carros_info.MatriculaCarro
                                            carro.GuiaCarro = carros_info.GuiaCarro
                                            carro.ToneladasNetasCarro = carros_info.ToneladasNetasCarro

                                            ' Car net tonnes are added whether or not the car has
                                            ' containers. Cars of 50 and 45.5 give 95.5.
                                            total_peso_neto_carro_ferroviario = total_peso_neto_carro_ferroviario + carro.ToneladasNetasCarro

                                            If Not carros_info.Contenedores Is Nothing AndAlso carros_info.Contenedores.Count > 0 Then
                                                Dim list_cont = New List(Of CartaPorteMercanciasTransporteFerroviarioCarroContenedor)
                                                For Each contenedor_info In carros_info.Contenedores
                                                    Dim contenedor_carro = New CartaPorteMercanciasTransporteFerroviarioCarroContenedor With {
                                                        .TipoContenedor = contenedor_info.TipoContenedor,
                                                        .PesoContenedorVacio = contenedor_info.PesoContenedorVacio,
                                                        .PesoNetoMercancia = contenedor_info.PesoNetoMercancia
                                                    }
                                                    ' Each container adds its empty weight plus its net
                                                    ' goods weight. A container weighing 2.2 empty and
                                                    ' carrying 20 adds 22.2 to the gross total.
                                                    total_peso_bruto_contenedor = total_peso_bruto_contenedor + contenedor_carro.PesoContenedorVacio + contenedor_carro.PesoNetoMercancia
                                                    list_cont.Add(contenedor_carro)
                                                Next
                                                carro.Contenedor = list_cont.ToArray
                                            End If

                                            list.Add(carro)
                                        Next


                                        .Carro = list.ToArray

                                    End If
                                End With

                                .PesoBrutoTotal = total_peso_bruto_contenedor
                                ' The rail net total replaces any PesoNetoTotal the maritime
                                ' branch set earlier, and is marked as specified.
                                .PesoNetoTotal = total_peso_neto_carro_ferroviario
                                .PesoNetoTotalSpecified = True

                            End If

                        End If

                        ' This runs after every transport branch. The PesoBrutoTotal in the
                        ' returned object is therefore the sum of item PesoEnKg, whatever the
                        ' branches above assigned.
                        .PesoBrutoTotal = total_peso_bruto_mercancias

                    End With

                    ' Figures from the four lists are merged into one array in a fixed order:
                    ' operators, then owners, then lessees, then notified parties, each in input
                    ' order. If FiguraTransporte exists but every list is empty, the output gets
                    ' an empty array rather than Nothing.
                    If Not cartaporte_info.FiguraTransporte Is Nothing Then

                        Dim list_figuratransportes = New List(Of CartaPorteTiposFigura)

                        If Not cartaporte_info.FiguraTransporte.Operadores Is Nothing AndAlso cartaporte_info.FiguraTransporte.Operadores.Count > 0 Then

                            For Each operador_info As CLS_CartaPorteOperador_Info In cartaporte_info.FiguraTransporte.Operadores

                                Dim figuratransporte = New CartaPorteTiposFigura
                                With figuratransporte
                                    ' Operators are tagged "01". They always get PartesTransporte
                                    ' set to Nothing, and they are the only figures that carry
                                    ' NumLicencia.
                                    .TipoFigura = "01"
                                    .RFCFigura = operador_info.RFC
                                    .NombreFigura = operador_info.Nombre
                                    .NumRegIdTribFigura = operador_info.NumRegIdTrib
                                    .ResidenciaFiscalFigura = operador_info.ResidenciaFiscal
                                    .NumLicencia = operador_info.NumLicencia
                                    .PartesTransporte = Nothing

                                    ' An address is written only when DomicilioEspecificado is
                                    ' True and the address object exists. If either condition
                                    ' fails, Domicilio is left unset.
                                    If operador_info.DomicilioEspecificado AndAlso Not operador_info.Domicilio Is Nothing Then
                                        .Domicilio = New CartaPorteTiposFiguraDomicilio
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

                                list_figuratransportes.Add(figuratransporte)
                            Next
                        End If

                        If Not cartaporte_info.FiguraTransporte.Propietarios Is Nothing AndAlso cartaporte_info.FiguraTransporte.Propietarios.Count > 0 Then

                            For Each propietario_info As CLS_CartaPortePropietario_Info In cartaporte_info.FiguraTransporte.Propietarios

                                Dim figuratransporte = New CartaPorteTiposFigura
                                With figuratransporte
                                    ' Owners are tagged "02" and, unlike operators, may list
                                    ' transport parts.
                                    .TipoFigura = "02"
                                    .RFCFigura = propietario_info.RFC
                                    .NombreFigura = propietario_info.Nombre
                                    .NumRegIdTribFigura = propietario_info.NumRegIdTrib
                                    .ResidenciaFiscalFigura = propietario_info.ResidenciaFiscal
                                    .PartesTransporte = Nothing

                                    ' PartesTransporte starts as Nothing and becomes an array only
                                    ' when the input list has entries. Each part is copied exactly
                                    ' as given.
                                    If Not propietario_info.PartesTransporte Is Nothing AndAlso propietario_info.PartesTransporte.Count > 0 Then
                                        Dim list = New List(Of CartaPorteTiposFiguraPartesTransporte)

                                        For Each partetransporte_info In propietario_info.PartesTransporte
                                            Dim partetransporte = New CartaPorteTiposFiguraPartesTransporte
                                            partetransporte.ParteTransporte = partetransporte_info.ParteTransporte
                                            list.Add(partetransporte)
                                        Next

                                        .PartesTransporte = list.ToArray
                                    End If

                                    ' Same address rule as for operators: both the flag and the
                                    ' object are required.
                                    If propietario_info.DomicilioEspecificado AndAlso Not propietario_info.Domicilio Is Nothing Then
                                        .Domicilio = New CartaPorteTiposFiguraDomicilio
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

                                list_figuratransportes.Add(figuratransporte)
                            Next
                        End If

                        If Not cartaporte_info.FiguraTransporte.Arrendatarios Is Nothing AndAlso cartaporte_info.FiguraTransporte.Arrendatarios.Count > 0 Then

                            For Each arrendatario_info As CLS_CartaPorteArrendatario_Info In cartaporte_info.FiguraTransporte.Arrendatarios

                                Dim figuratransporte = New CartaPorteTiposFigura
                                With figuratransporte
                                    ' Lessees are tagged "03" and use the same layout as owners,
                                    ' including transport parts and the address rule.
                                    .TipoFigura = "03"
                                    .RFCFigura = arrendatario_info.RFC
                                    .NombreFigura = arrendatario_info.Nombre
                                    .NumRegIdTribFigura = arrendatario_info.NumRegIdTrib
                                    .ResidenciaFiscalFigura = arrendatario_info.ResidenciaFiscal
                                    .PartesTransporte = Nothing

                                    If Not arrendatario_info.PartesTransporte Is Nothing AndAlso arrendatario_info.PartesTransporte.Count > 0 Then
                                        Dim list = New List(Of CartaPorteTiposFiguraPartesTransporte)

                                        For Each partetransporte_info In arrendatario_info.PartesTransporte
                                            Dim partetransporte = New CartaPorteTiposFiguraPartesTransporte
                                            partetransporte.ParteTransporte = partetransporte_info.ParteTransporte
                                            list.Add(partetransporte)
                                        Next

                                        .PartesTransporte = list.ToArray
                                    End If

                                    If arrendatario_info.DomicilioEspecificado AndAlso Not arrendatario_info.Domicilio Is Nothing Then
                                        .Domicilio = New CartaPorteTiposFiguraDomicilio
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

                                list_figuratransportes.Add(figuratransporte)
                            Next
                        End If

                        If Not cartaporte_info.FiguraTransporte.Notificados Is Nothing AndAlso cartaporte_info.FiguraTransporte.Notificados.Count > 0 Then

                            For Each notificado_info As CLS_CartaPorteNotificado_Info In cartaporte_info.FiguraTransporte.Notificados

                                Dim figuratransporte = New CartaPorteTiposFigura
                                With figuratransporte
                                    ' Notified parties are tagged "04". Like operators, they never
                                    ' get transport parts.
                                    .TipoFigura = "04"
                                    .RFCFigura = notificado_info.RFC
                                    .NombreFigura = notificado_info.Nombre
                                    .NumRegIdTribFigura = notificado_info.NumRegIdTrib
                                    .ResidenciaFiscalFigura = notificado_info.ResidenciaFiscal
                                    .PartesTransporte = Nothing

                                    If notificado_info.DomicilioEspecificado AndAlso Not notificado_info.Domicilio Is Nothing Then
                                        .Domicilio = New CartaPorteTiposFiguraDomicilio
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

                                list_figuratransportes.Add(figuratransporte)
                            Next
                        End If

                        ' Assigned only when FiguraTransporte exists; otherwise the output has no
                        ' figures at all.
                        .FiguraTransporte = list_figuratransportes.ToArray

                    End If
                End With

                ' Reached only after every section is filled. When a check throws, no partly built
                ' object is returned.
                Return cartaporte
            Else
                ' A Nothing input gives Nothing instead of an exception, so callers must check the
                ' result before using it.
                Return Nothing
            End If
        End Function


#End Region

    End Class

End Namespace
