' Builds the version 3.1 Carta Porte complement object from the application's
' CLS_ComplementoCartaPorte_Info model, as one method of the partial class
' CLS_OperacionCartaPorte_BAL. The method walks the input from top to bottom: header attributes,
' customs regimes, locations, goods with their customs documents and quantities, each transport
' mode present, and finally the transport figures. Along the way it copies fields and converts the
' application's enums into the library's types. It also accumulates running totals (destination
' distances, gross and net weights) that are written into summary attributes once the loops
' producing them have finished. Failed checks raise a plain Exception with a Spanish message, and
' the input object itself is changed when it lacks an IdCCP.
Imports CartaPorteCore.DataAccessLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CartaPorteCore.General.CLS_Enumeradores

Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "METODOS"

    ''' <summary>
    ''' Returns a new CartaPorte31.CartaPorte filled section by section from cartaporte_info, or
    ''' Nothing for a null input. Optional sub-collections (regimes, goods, customs documents,
    ''' guides, quantities, trailers, containers, rights of way, cars, transport parts) are
    ''' converted only when non-null and non-empty, so an absent or empty input list leaves the
    ''' matching array unassigned. FiguraTransporte differs: it receives an array, possibly empty,
    ''' whenever its container object exists. Missing locations, a zero vehicle weight or a vehicle
    ''' weight with more than two decimals throw, and no partial result is returned.
    ''' </summary>
    Public Function ConvertToComprobanteCartaPorte31(cartaporte_info As CLS_ComplementoCartaPorte_Info) As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte
        ' A null input gives Nothing rather than an exception, so callers must check the result
        ' before using it.
        If cartaporte_info Is Nothing Then Return Nothing

        Dim cartaporte As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorte
        With cartaporte
            ' The version is a fixed literal and does not depend on any value in cartaporte_info.
            .Version = "3.1"

            'Atributos
            If cartaporte_info.TransporteInternacional Then
                .TranspInternac = CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.Sí
            Else
                .TranspInternac = CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.No
            End If

            ' Only ENTRADA and SALIDA are mapped; any other value leaves EntradaSalidaMerc
            ' unassigned, so the library object keeps whatever it held when created.
            If cartaporte_info.EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.ENTRADA Then
                .EntradaSalidaMerc = CFDLib.Entities.Complementos.CartaPorte31.CartaPorteEntradaSalidaMerc.Entrada
            ElseIf cartaporte_info.EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.SALIDA Then
                .EntradaSalidaMerc = CFDLib.Entities.Complementos.CartaPorte31.CartaPorteEntradaSalidaMerc.Salida
            End If

            ' Blank or whitespace-only country text is skipped so the attribute stays unassigned
            ' instead of carrying an empty value; ViaEntradaSalida below has no such check and is
            ' copied as it is.
            If Not String.IsNullOrWhiteSpace(cartaporte_info.PaisOrigenDestino) Then
                .PaisOrigenDestino = cartaporte_info.PaisOrigenDestino
            End If

            .ViaEntradaSalida = cartaporte_info.ViaEntradaSalida
            ' When no IdCCP exists, one is generated and written back into cartaporte_info before
            ' any of the validations below run. The identifier therefore stays on the input even
            ' if a later check throws, and converting the same object again reuses it instead of
            ' producing a new one.
            If String.IsNullOrWhiteSpace(cartaporte_info.IdCCP) Then
                cartaporte_info.IdCCP = Guid.NewGuid.ToString.ToUpper
                ' The first three characters of the uppercase GUID text are replaced by CCC, which
                ' keeps the 36-character length and the hyphen positions; for example ABCD1234-...
                ' becomes CCCD1234-....
                cartaporte_info.IdCCP = "CCC" & cartaporte_info.IdCCP.Substring(3)
            End If
            .IdCCP = cartaporte_info.IdCCP
            .RegistroISTMO = cartaporte_info.RegistroISTMO
            ' The origin and destination poles are copied only when RegistroISTMO is set;
            ' otherwise they stay unassigned even if the input holds values for them.
            If cartaporte_info.RegistroISTMO Then
                .UbicacionPoloOrigen = cartaporte_info.UbicacionPoloOrigen
                .UbicacionPoloDestino = cartaporte_info.UbicacionPoloDestino
            End If

            'Regímenes Aduaneros
            If Not cartaporte_info.RegimenesAduaneros Is Nothing AndAlso cartaporte_info.RegimenesAduaneros.Count > 0 Then
                ' Each input regime becomes a library node that carries only its RegimenAduanero
                ' code, in input order.
                Dim listaRegimenesAduaneros As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteRegimenAduaneroCCP)
                For Each regimen As CLS_CartaPorteRegimenAduaneroCCP_Info In cartaporte_info.RegimenesAduaneros
                    Dim regimen31 As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteRegimenAduaneroCCP
                    regimen31.RegimenAduanero = regimen.RegimenAduanero
                    listaRegimenesAduaneros.Add(regimen31)
                Next
                .RegimenesAduaneros = listaRegimenesAduaneros.ToArray()
            End If

            'Ubicaciones
            Dim distTmp As Decimal = 0
            ' At least two locations are required. Zero locations throw a generic message. Exactly
            ' one location throws a message naming the missing side, chosen from the type of the
            ' single location present. The last branch is therefore reached for every count of two
            ' or more.
            If cartaporte_info.Ubicaciones Is Nothing OrElse cartaporte_info.Ubicaciones.Count = 0 Then
                Throw New Exception("Es requerido agregar las ubicaciones de origen y destino")
            ElseIf cartaporte_info.Ubicaciones.Count = 1 Then
                ' Worked case: a single location of type ORIGEN produces a message asking for the
                ' destino location, and a single location of any other type asks for the origen.
                Throw New Exception($"Es requerido agregar la ubicación de {If(cartaporte_info.Ubicaciones(0).TipoUbicacion = eTipoUbicacion.ORIGEN, "destino", "origen")}")
            ElseIf cartaporte_info.Ubicaciones.Count > 1 Then
                Dim listaUbicaciones As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacion)
                For Each ubicacion As CLS_CartaPorteUbicacion_Info In cartaporte_info.Ubicaciones
                    Dim ubicacion31 As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacion
                    With ubicacion31
                        ' Only ORIGEN maps to Origen; every other input value, not just DESTINO,
                        ' becomes Destino.
                        .TipoUbicacion = If(ubicacion.TipoUbicacion = eTipoUbicacion.ORIGEN, CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Origen, CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Destino)
                        ' The emitted ID is prefixed by side: an origin with IDUbicacion 000123
                        ' becomes OR000123, and a destination with the same ID becomes DE000123.
                        ' The CantidadTransporta loop further down adds the same OR and DE
                        ' prefixes to its IDOrigen and IDDestino. For the references to match,
                        ' both places must keep receiving the raw, unprefixed IDs from the input,
                        ' and the prefixes must stay identical.
                        If .TipoUbicacion = CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Origen Then
                            .IDUbicacion = "OR" & ubicacion.IDUbicacion
                        Else
                            .IDUbicacion = "DE" & ubicacion.IDUbicacion
                        End If
                        .RFCRemitenteDestinatario = ubicacion.RFC
                        .NombreRemitenteDestinatario = ubicacion.Nombre
                        .NumRegIdTrib = ubicacion.NumRegIdTrib
                        .ResidenciaFiscal = ubicacion.ResidenciaFiscal
                        .NumEstacion = ubicacion.NumEstacion
                        .NombreEstacion = ubicacion.NombreEstacion
                        ' Only ALTURA maps to Altura; any other value becomes Cabotaje. This node
                        ' is assigned for every location, whatever the transport mode.
                        .NavegacionTrafico = If(ubicacion.NavegacionTrafico = eNavegacionTrafico.ALTURA, CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionNavegacionTrafico.Altura, CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionNavegacionTrafico.Cabotaje)
                        ' The standard s format string yields sortable yyyy-MM-ddTHH:mm:ss text,
                        ' with no fractional seconds and no time zone offset.
                        .FechaHoraSalidaLlegada = ubicacion.FechaHora.ToString("s").Replace(" ", "T").Replace("/", "-")
                        .TipoEstacion = ubicacion.TipoEstacion
                        .DistanciaRecorrida = ubicacion.DistanciaRecorrida
                        ' Only destination rows add to the total, tested on the input's
                        ' TipoUbicacion. For example, an origin with 0 and destinations with 150
                        ' and 80 give TotalDistRec 230. An origin's distance is still copied onto
                        ' its own node but does not count toward the total.
                        If ubicacion.TipoUbicacion = eTipoUbicacion.DESTINO Then
                            distTmp += .DistanciaRecorrida
                        End If

                        ' Domicilio is created for every location, so a location without an input
                        ' address still emits an empty address node rather than none.
                        ubicacion31.Domicilio = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionDomicilio
                        If Not ubicacion.Domicilio Is Nothing Then
                            With ubicacion31.Domicilio
                                .Calle = ubicacion.Domicilio.Calle
                                .NumeroExterior = ubicacion.Domicilio.NumeroExterior
                                .NumeroInterior = ubicacion.Domicilio.NumeroInterior
                                .Colonia = ubicacion.Domicilio.Colonia
                                .Localidad = ubicacion.Domicilio.Localidad
                                .Referencia = ubicacion.Domicilio.Referencia
                                .Municipio = ubicacion.Domicilio.Municipio
                                .Estado = ubicacion.Domicilio.Estado
                                .Pais = ubicacion.Domicilio.Pais
                                .CodigoPostal = ubicacion.Domicilio.CodigoPostal
                            End With
                        End If
                    End With

                    listaUbicaciones.Add(ubicacion31)
                Next
                ' Locations are emitted in input order; nothing sorts or groups them by type.
                .Ubicaciones = listaUbicaciones.ToArray
            End If
            ' Reached only after at least two locations were accepted, because the other branches
            ' throw; the value is the destination sum built in the loop above.
            .TotalDistRec = distTmp

            'Mercancias
            .Mercancias = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercancias
            Dim pesoTotalMercancias As Decimal = 0 'SE SUMAN LOS PESOS DE LAS MERCANCS PARA IMPRIMIRLO EN EL CFDI (TAG pesoBrutoTotal)
            Dim pesoNetoTotal As Decimal = 0 'SE SUMAN LOS PESOS NETOS DE LAS MERCANCAS PARA IMPRIMIRLOS COMO PesoNetoTotal EN EL CFDI (los nodos de peso son obligatorios)

            ' The Mercancias node is always created, even without goods, because the weight unit,
            ' the weight totals and every transport node hang from it.
            With .Mercancias
                ' Unit, appraisal charge and reverse-logistics values are copied as they are,
                ' whether or not any goods exist.
                .UnidadPeso = cartaporte_info.UnidadPeso
                .CargoPorTasacion = cartaporte_info.CargoPorTasacion
                .LogisticaInversaRecoleccionDevolucion = cartaporte_info.LogisticaInversaRecoleccionDevolucion
                ' NumTotalMercancias is the number of input goods and is set together with the
                ' goods array; with no goods neither is assigned, and both weight accumulators
                ' stay at 0.
                If Not cartaporte_info.Mercancias Is Nothing AndAlso cartaporte_info.Mercancias.Count > 0 Then
                    .NumTotalMercancias = cartaporte_info.Mercancias.Count
                    Dim listaMercancias As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia)
                    For Each mercancia As CLS_CartaPorteMercancia_Info In cartaporte_info.Mercancias
                        Dim mercancia31 As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia
                        With mercancia31
                            ' BienesTransp must be set on the new node first, because the
                            ' hazardous-material lookup below reads it from there.
                            .BienesTransp = mercancia.BienesTransportados
                            .ClaveSTCC = mercancia.ClaveSTCC
                            .Descripcion = mercancia.Descripcion
                            .Cantidad = mercancia.Cantidad
                            .ClaveUnidad = mercancia.ClaveUnidad
                            .Unidad = mercancia.Unidad
                            .Dimensiones = mercancia.Dimensiones
                            .MaterialPeligroso = If(mercancia.MaterialPeligroso, CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí, CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaMaterialPeligroso.No)
                            ' The Sí or No value above is always set from the boolean, but its
                            ' Specified flag is raised only when the catalog lookup for this
                            ' BienesTransp reports SIN_DEFINIR. If the lookup throws, the error is
                            ' discarded and the flag is left as it was, so a lookup failure never
                            ' stops the conversion.
                            Try
                                If m_ComprobanteCartaPorte_DAL.GetEstatusMaterialPeligroso(.BienesTransp) = eEstatusPeligroso.SIN_DEFINIR Then
                                    .MaterialPeligrosoSpecified = True
                                End If
                            Catch
                            End Try
                            ' The hazardous-material key is copied whatever the MaterialPeligroso
                            ' flag says.
                            .CveMaterialPeligroso = mercancia.CveMaterialPeligroso
                            .Embalaje = mercancia.Embalaje
                            .DescripEmbalaje = mercancia.DescripcionEmbalaje
                            .PesoEnKg = mercancia.PesoEnKg
                            .ValorMercancia = mercancia.ValorMercancia
                            .Moneda = mercancia.Moneda
                            .FraccionArancelaria = mercancia.FraccionArancelaria
                            .UUIDComercioExt = mercancia.UUIDComercioExterior
                            ' Every item's PesoEnKg feeds the gross total written to
                            ' PesoBrutoTotal at the end of the goods section. For example, items
                            ' of 120.5 and 79.5 kg add up to 200.
                            pesoTotalMercancias += .PesoEnKg

                            ' The sanitary and chemical fields that follow are copied directly;
                            ' none is checked or derived here.
                            .SectorCOFEPRIS = mercancia.SectorCOFEPRIS
                            .NombreIngredienteActivo = mercancia.NombreIngredienteActivo
                            .NomQuimico = mercancia.NomQuimico
                            .DenominacionGenericaProd = mercancia.DenominacionGenericaProd
                            .DenominacionDistintivaProd = mercancia.DenominacionDistintivaProd
                            .Fabricante = mercancia.Fabricante
                            .FechaCaducidad = CStr(mercancia.FechaCaducidad)
                            .LoteMedicamento = mercancia.LoteMedicamento
                            .FormaFarmaceutica = mercancia.FormaFarmaceutica
                            .CondicionesEspTransp = mercancia.CondicionesEspTransp
                            .RegistroSanitarioFolioAutorizacion = mercancia.RegistroSanitarioFolioAutorizacion
                            .PermisoImportacion = mercancia.PermisoImportacion
                            .FolioImpoVUCEM = mercancia.FolioImpoVUCEM
                            .NumCAS = mercancia.NumCAS
                            .RazonSocialEmpImp = mercancia.RazonSocialEmpImp
                            .NumRegSanPlagCOFEPRIS = mercancia.NumRegSanPlagCOFEPRIS
                            .DatosFabricante = mercancia.DatosFabricante
                            .DatosFormulador = mercancia.DatosFormulador
                            .DatosMaquilador = mercancia.DatosMaquilador
                            .UsoAutorizado = mercancia.UsoAutorizado
                            .TipoMateria = mercancia.TipoMateria
                            .DescripcionMateria = mercancia.DescripcionMateria

                            ' Customs documents, identification guides and transported quantities
                            ' follow the same pattern. Each list is converted item by item only
                            ' when non-null and non-empty; otherwise that array on this item stays
                            ' unassigned.
                            If Not mercancia.DocumentacionAduaneras Is Nothing AndAlso mercancia.DocumentacionAduaneras.Count > 0 Then
                                Dim lista As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDocumentacionAduanera)
                                For Each docAdu As CLS_CartaPorteDocumentacionAduanera_Info.CLS_DocumentacionAduanera_Info In mercancia.DocumentacionAduaneras
                                    Dim objAduanera As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDocumentacionAduanera
                                    objAduanera.TipoDocumento = docAdu.TipoDocumento
                                    objAduanera.NumPedimento = docAdu.NumPedimento
                                    objAduanera.IdentDocAduanero = docAdu.IdentDocAduanero
                                    objAduanera.RFCImpo = docAdu.RFCImpo
                                    lista.Add(objAduanera)
                                Next

                                .DocumentacionAduanera = lista.ToArray
                            End If

                            If Not mercancia.GuiasIdentificacion Is Nothing AndAlso mercancia.GuiasIdentificacion.Count > 0 Then
                                Dim lista As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaGuiasIdentificacion)
                                For Each guia As CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info In mercancia.GuiasIdentificacion
                                    Dim objGuia As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaGuiasIdentificacion
                                    objGuia.NumeroGuiaIdentificacion = guia.NumeroGuiaIdentificacion
                                    objGuia.DescripGuiaIdentificacion = guia.Descripcion
                                    objGuia.PesoGuiaIdentificacion = guia.Peso
                                    lista.Add(objGuia)
                                Next

                                .GuiasIdentificacion = lista.ToArray
                            End If

                            If Not mercancia.CantidadesTransportadas Is Nothing AndAlso mercancia.CantidadesTransportadas.Count > 0 Then
                                Dim lista As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaCantidadTransporta)
                                For Each cantidad As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info In mercancia.CantidadesTransportadas
                                    Dim objCantidadTrans As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaCantidadTransporta
                                    objCantidadTrans.Cantidad = cantidad.CantidadTransporta
                                    ' Quantities refer to locations by ID, so they get the same OR
                                    ' and DE prefixes as the location nodes. An IDOrigen of 000123
                                    ' becomes OR000123 and matches the origin emitted earlier.
                                    objCantidadTrans.IDOrigen = "OR" & cantidad.IDOrigen
                                    objCantidadTrans.IDDestino = "DE" & cantidad.IDDestino
                                    objCantidadTrans.CvesTransporte = cantidad.CveTransporte
                                    lista.Add(objCantidadTrans)
                                Next

                                .CantidadTransporta = lista.ToArray
                            End If

                            ' Goods without DetalleMercancia add nothing to pesoNetoTotal, and
                            ' that total is written out only when maritime transport is present.
                            If Not mercancia.DetalleMercancia Is Nothing Then
                                .DetalleMercancia = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDetalleMercancia
                                With .DetalleMercancia
                                    .UnidadPesoMerc = mercancia.DetalleMercancia.UnidadPeso
                                    .PesoBruto = mercancia.DetalleMercancia.PesoBruto
                                    .PesoNeto = mercancia.DetalleMercancia.PesoNeto
                                    ' Tare is derived rather than read from the input: gross 1000
                                    ' and net 950 give PesoTara 50.
                                    .PesoTara = .PesoBruto - .PesoNeto
                                    ' Convert.ToInt32 throws when the value cannot be converted,
                                    ' and that aborts the whole conversion.
                                    .NumPiezas = Convert.ToInt32(mercancia.DetalleMercancia.NumPiezas)
                                    pesoNetoTotal += .PesoNeto 'Se suman los pesos netos porque ahora el pesoNetoTotal será un nodo obligatorio en la sección de la Carta Porte
                                End With
                            End If
                        End With

                        listaMercancias.Add(mercancia31)
                    Next

                    .Mercancia = listaMercancias.ToArray
                End If

                ' Each transport mode present in the input gets its own node, independently of the
                ' others. The blocks run in the fixed order road, maritime, air, rail. The order
                ' matters because the maritime and rail blocks both write PesoNetoTotal, and the
                ' later block's value is the one kept. With Transporte null, no transport node is
                ' built.
                If Not cartaporte_info.Transporte Is Nothing Then
                    If Not cartaporte_info.Transporte.AutotransporteFederal Is Nothing Then
                        .Autotransporte = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporte
                        With .Autotransporte
                            .PermSCT = cartaporte_info.Transporte.AutotransporteFederal.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.AutotransporteFederal.NumPermisoSCT
                            ' Permit numbers that are blank, a lone period, a lone zero, or equal
                            ' to NA after RemoveSpecialCharacters are replaced by the fixed
                            ' catalog text. The Equals comparisons are ordinal and case-sensitive.
                            ' The trimmed value is used only for testing, so a valid number is
                            ' kept with any surrounding spaces. The maritime and air nodes repeat
                            ' this rule, so a change here must be made there too.
                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim.Equals(".") OrElse .NumPermisoSCT.Trim.Equals("0") OrElse LORVAVEX.PROCNASA.Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim).Equals("NA") Then
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If

                            ' IdentificacionVehicular is always created for road transport, and
                            ' its weight checks below are the only validations in the transport
                            ' section.
                            .IdentificacionVehicular = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteIdentificacionVehicular
                            With .IdentificacionVehicular
                                .ConfigVehicular = cartaporte_info.Transporte.AutotransporteFederal.ConfigVehicular
                                .PlacaVM = cartaporte_info.Transporte.AutotransporteFederal.PlacaVM
                                ' Convert.ToInt32 throws on a value it cannot convert, aborting
                                ' the conversion; the model year is not range-checked here.
                                .AnioModeloVM = Convert.ToInt32(cartaporte_info.Transporte.AutotransporteFederal.AnioModeloVM)
                                .PesoBrutoVehicular = cartaporte_info.Transporte.AutotransporteFederal.PesoBrutoVehicular
                                ' Zero is rejected first with its own message. A negative weight
                                ' passes that test but fails the pattern below, which allows no
                                ' sign, so it gets the two-decimals message instead.
                                If .PesoBrutoVehicular = 0 Then Throw New Exception("Peso Bruto Vehicular debe ser mayor a 0")
                                ' The pattern accepts digits with an optional point followed by
                                ' one or two decimals, and it is tested on the ToString text. For
                                ' example, 12.5 and 12.50 pass, while 12.345 fails.
                                Dim regex As New System.Text.RegularExpressions.Regex("^(\d+(\.\d{1,2})?)$")
                                If Not regex.IsMatch(.PesoBrutoVehicular.ToString) Then
                                    Throw New Exception("Peso Bruto Vehicular debe tener máximo 2 decimales")
                                End If
                            End With

                            ' Seguros is always created for road transport, and each insurer and
                            ' policy field is copied as it is, empty or not.
                            .Seguros = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteSeguros
                            With .Seguros
                                .AseguraRespCivil = cartaporte_info.Transporte.AutotransporteFederal.AseguraRespCivil
                                .PolizaRespCivil = cartaporte_info.Transporte.AutotransporteFederal.PolizaRespCivil
                                .AseguraMedAmbiente = cartaporte_info.Transporte.AutotransporteFederal.AseguraMedAmbiente
                                .PolizaMedAmbiente = cartaporte_info.Transporte.AutotransporteFederal.PolizaMedAmbiente
                                .AseguraCarga = cartaporte_info.Transporte.AutotransporteFederal.AseguraCarga
                                .PolizaCarga = cartaporte_info.Transporte.AutotransporteFederal.PolizaCarga
                                .PrimaSeguro = cartaporte_info.Transporte.AutotransporteFederal.PrimaSeguro
                            End With

                            ' Trailers are optional: a null or empty list leaves Remolques
                            ' unassigned.
                            If Not cartaporte_info.Transporte.AutotransporteFederal.Remolques Is Nothing AndAlso cartaporte_info.Transporte.AutotransporteFederal.Remolques.Count > 0 Then
                                Dim lista As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque)
                                For Each remolque As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info In cartaporte_info.Transporte.AutotransporteFederal.Remolques
                                    Dim objRemolque As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque
                                    objRemolque.SubTipoRem = remolque.SubTipoRemolque
                                    objRemolque.Placa = remolque.Placa
                                    lista.Add(objRemolque)
                                Next

                                .Remolques = lista.ToArray
                            End If
                        End With
                    End If

                    If Not cartaporte_info.Transporte.TransporteMaritimo Is Nothing Then
                        .TransporteMaritimo = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimo

                        ' Maritime transport is the only mode that publishes the net total from
                        ' goods details. For example, details with 950 and 400 net give
                        ' PesoNetoTotal 1350. The paired Specified flag marks this optional value
                        ' as present.
                        .PesoNetoTotal = pesoNetoTotal
                        .PesoNetoTotalSpecified = True

                        With .TransporteMaritimo
                            .PermSCT = cartaporte_info.Transporte.TransporteMaritimo.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.TransporteMaritimo.NumPermisoSCT
                            ' Same permit-number rule as the road node.
                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim.Equals(".") OrElse .NumPermisoSCT.Trim.Equals("0") OrElse LORVAVEX.PROCNASA.Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim).Equals("NA") Then
                                .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                            End If

                            .NombreAseg = cartaporte_info.Transporte.TransporteMaritimo.NombreAseguradora
                            .NumPolizaSeguro = cartaporte_info.Transporte.TransporteMaritimo.NumPolizaSeguro
                            .TipoEmbarcacion = cartaporte_info.Transporte.TransporteMaritimo.TipoEmbarcacion
                            .Matricula = cartaporte_info.Transporte.TransporteMaritimo.Matricula
                            .NumeroOMI = cartaporte_info.Transporte.TransporteMaritimo.NumeroOMI
                            ' Convert.ToInt32 throws on a year that cannot be converted, aborting
                            ' the whole conversion.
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

                            ' Containers are copied one by one when present; they do not feed any
                            ' weight total in maritime transport.
                            If Not cartaporte_info.Transporte.TransporteMaritimo.Contenedores Is Nothing AndAlso cartaporte_info.Transporte.TransporteMaritimo.Contenedores.Count > 0 Then
                                Dim lista As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoContenedor)
                                For Each cont As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info In cartaporte_info.Transporte.TransporteMaritimo.Contenedores
                                    Dim objContenedor As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoContenedor
                                    objContenedor.MatriculaContenedor = cont.MatriculaContenedor
                                    objContenedor.TipoContenedor = cont.TipoContenedor
                                    objContenedor.NumPrecinto = cont.NumPrecinto
                                    lista.Add(objContenedor)
                                Next

                                .Contenedor = lista.ToArray
                            End If
                        End With
                    End If

                    If Not cartaporte_info.Transporte.TransporteAereo Is Nothing Then
                        ' The air node copies its fields directly and has no checks of its own
                        ' beyond the permit-number rule.
                        .TransporteAereo = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteAereo
                        With .TransporteAereo
                            .PermSCT = cartaporte_info.Transporte.TransporteAereo.PermisoSCT
                            .NumPermisoSCT = cartaporte_info.Transporte.TransporteAereo.NumPermisoSCT
                            ' Same permit-number rule as the road and maritime nodes.
                            If String.IsNullOrWhiteSpace(.NumPermisoSCT) OrElse .NumPermisoSCT.Trim.Equals(".") OrElse .NumPermisoSCT.Trim.Equals("0") OrElse LORVAVEX.PROCNASA.Funciones.RemoveSpecialCharacters(.NumPermisoSCT.Trim).Equals("NA") Then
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

                        ' The air node publishes the gross sum of goods weights; the end of the
                        ' goods section assigns that same value again.
                        .PesoBrutoTotal = pesoTotalMercancias
                    End If

                    If Not cartaporte_info.Transporte.TransporteFerroviario Is Nothing Then
                        .TransporteFerroviario = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviario
                        Dim pesoBrutoTotalFerroviario As Decimal = 0       'SE SUMAN LOS PESOS DE LAS MERCANCS PARA IMPRIMIRLO EN EL CFDI (el nodo de peso bruto total es obligatorio en el transporte ferroviario)
                        Dim pesoNetoTotalFerroviario As Decimal = 0        'SE SUMAN LOS PESOS DE LOS CARROS PARA IMPRIMIRLOS COMO PesoNetoTotal EN EL CFDI (el nodo de peso neto total es obligatorio en el transporte ferroviario)
                        With .TransporteFerroviario
                            ' Service type and insurance data are copied as they are; the rail
                            ' totals come only from cars and their containers, not from the goods
                            ' list.
                            .TipoDeServicio = cartaporte_info.Transporte.TransporteFerroviario.TipoDeServicio
                            .NombreAseg = cartaporte_info.Transporte.TransporteFerroviario.NombreAseguradora
                            .NumPolizaSeguro = cartaporte_info.Transporte.TransporteFerroviario.NumPolizaSeguro

                            ' Rights of way are copied pair by pair when present; they do not
                            ' affect any total.
                            If Not cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso Is Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso.Count > 0 Then
                                Dim lista As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso)
                                For Each Der As CLS_CartaPorteTransporteFerroviario_Info.CLS_DerechoDePaso_Info In cartaporte_info.Transporte.TransporteFerroviario.DerechosDePaso
                                    Dim objDerecho As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
                                    objDerecho.TipoDerechoDePaso = Der.TipoDerechoDePaso
                                    objDerecho.KilometrajePagado = Der.KilometrajePagado
                                    lista.Add(objDerecho)
                                Next

                                .DerechosDePaso = lista.ToArray
                            End If

                            If Not cartaporte_info.Transporte.TransporteFerroviario.Carros Is Nothing AndAlso cartaporte_info.Transporte.TransporteFerroviario.Carros.Count > 0 Then
                                Dim lista As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro)
                                For Each carro As CLS_CartaPorteTransporteFerroviarioCarro_Info In cartaporte_info.Transporte.TransporteFerroviario.Carros
                                    Dim objCarro As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro
                                    objCarro.TipoCarro = carro.TipoCarro
                                    objCarro.MatriculaCarro = carro.MatriculaCarro
                                    objCarro.GuiaCarro = carro.GuiaCarro
                                    objCarro.ToneladasNetasCarro = carro.ToneladasNetasCarro
                                    ' Each car adds its net tons to the rail net total; for
                                    ' example, cars of 40 and 35.5 give 75.5.
                                    pesoNetoTotalFerroviario += objCarro.ToneladasNetasCarro

                                    If Not carro.Contenedores Is Nothing AndAlso carro.Contenedores.Count > 0 Then
                                        Dim listaContenedores As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor)
                                        For Each cont As CLS_CartaPorteTransporteFerroviarioCarro_Info.CLS_Contenedor_Info In carro.Contenedores
                                            Dim objContenedor As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor
                                            With objContenedor
                                                .TipoContenedor = cont.TipoContenedor
                                                .PesoContenedorVacio = cont.PesoContenedorVacio
                                                .PesoNetoMercancia = cont.PesoNetoMercancia
                                                ' The rail gross accumulator sums empty weight plus
                                                ' net goods weight for every container across all
                                                ' cars; a container of 2.2 empty holding 20 of goods
                                                ' adds 22.2.
                                                pesoBrutoTotalFerroviario += (.PesoContenedorVacio + .PesoNetoMercancia)
                                            End With
                                            listaContenedores.Add(objContenedor)
                                        Next
                                        objCarro.Contenedor = listaContenedores.ToArray
                                    End If

                                    lista.Add(objCarro)
                                Next

                                .Carro = lista.ToArray
                            End If
                        End With

                        .PesoBrutoTotal = pesoBrutoTotalFerroviario
                        ' This block runs after the maritime one, so when both modes are present,
                        ' this car-tonnage total replaces the PesoNetoTotal written there.
                        .PesoNetoTotal = pesoNetoTotalFerroviario
                        .PesoNetoTotalSpecified = True
                    End If
                End If

                ' PesoBrutoTotal is set from the PesoEnKg sum built in the goods loop, with or
                ' without transport nodes; with no goods it is 0.
                .PesoBrutoTotal = pesoTotalMercancias
            End With

            ' All figure types go into one flat array in the order operators, owners, lessees,
            ' notified parties, each told apart only by its TipoFigura code. The array is assigned
            ' whenever FiguraTransporte exists, so empty lists give an empty array rather than no
            ' node. With FiguraTransporte null, the node stays unassigned.
            If Not cartaporte_info.FiguraTransporte Is Nothing Then
                Dim listaFiguras As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura)

                'Operadores
                If Not cartaporte_info.FiguraTransporte.Operadores Is Nothing AndAlso cartaporte_info.FiguraTransporte.Operadores.Count > 0 Then
                    For Each operador As CLS_CartaPorteOperador_Info In cartaporte_info.FiguraTransporte.Operadores
                        Dim objOperador As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura
                        With objOperador
                            ' Each loop writes a fixed code: 01 for operators, 02 for owners, 03
                            ' for lessees and 04 for notified parties.
                            .TipoFigura = "01"
                            .RFCFigura = operador.RFC
                            .NombreFigura = operador.Nombre
                            .NumRegIdTribFigura = operador.NumRegIdTrib
                            .ResidenciaFiscalFigura = operador.ResidenciaFiscal
                            .NumLicencia = operador.NumLicencia
                            ' Operators carry a license number but never transport parts, so
                            ' PartesTransporte is explicitly cleared.
                            .PartesTransporte = Nothing
                            ' An address is emitted only when the DomicilioEspecificado flag is
                            ' set and an address object exists. The flag alone with a null
                            ' address, or an address without the flag, yields no Domicilio. The
                            ' other three figure loops apply the same test.
                            If operador.DomicilioEspecificado AndAlso Not operador.Domicilio Is Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = operador.Domicilio.Pais
                                    .Estado = operador.Domicilio.Estado
                                    .CodigoPostal = operador.Domicilio.CodigoPostal
                                    .Localidad = operador.Domicilio.Localidad
                                    .Municipio = operador.Domicilio.Municipio
                                    .Colonia = operador.Domicilio.Colonia
                                    .Calle = operador.Domicilio.Calle
                                    .NumeroExterior = operador.Domicilio.NumeroExterior
                                    .NumeroInterior = operador.Domicilio.NumeroInterior
                                    .Referencia = operador.Domicilio.Referencia
                                End With
                            End If
                        End With

                        listaFiguras.Add(objOperador)
                    Next
                End If

                'Propietarios
                If Not cartaporte_info.FiguraTransporte.Propietarios Is Nothing AndAlso cartaporte_info.FiguraTransporte.Propietarios.Count > 0 Then
                    For Each propietario As CLS_CartaPortePropietario_Info In cartaporte_info.FiguraTransporte.Propietarios
                        Dim objPropietario As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura
                        With objPropietario
                            .TipoFigura = "02"
                            .RFCFigura = propietario.RFC
                            .NombreFigura = propietario.Nombre
                            .NumRegIdTribFigura = propietario.NumRegIdTrib
                            .ResidenciaFiscalFigura = propietario.ResidenciaFiscal
                            .PartesTransporte = Nothing
                            ' Owners and lessees may list transport parts, each becoming a node
                            ' holding only its ParteTransporte code; an empty list keeps the
                            ' Nothing assigned just above.
                            If Not propietario.PartesTransporte Is Nothing AndAlso propietario.PartesTransporte.Count > 0 Then
                                Dim listaPartesTransp As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte)
                                For Each parte As CLS_TipoFigura_Info.CLS_ParteTransporte_Info In propietario.PartesTransporte
                                    Dim objParteT As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte
                                    objParteT.ParteTransporte = parte.ParteTransporte
                                    listaPartesTransp.Add(objParteT)
                                Next

                                .PartesTransporte = listaPartesTransp.ToArray
                            End If

                            If propietario.DomicilioEspecificado AndAlso Not propietario.Domicilio Is Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = propietario.Domicilio.Pais
                                    .Estado = propietario.Domicilio.Estado
                                    .CodigoPostal = propietario.Domicilio.CodigoPostal
                                    .Localidad = propietario.Domicilio.Localidad
                                    .Municipio = propietario.Domicilio.Municipio
                                    .Colonia = propietario.Domicilio.Colonia
                                    .Calle = propietario.Domicilio.Calle
                                    .NumeroExterior = propietario.Domicilio.NumeroExterior
                                    .NumeroInterior = propietario.Domicilio.NumeroInterior
                                    .Referencia = propietario.Domicilio.Referencia
                                End With
                            End If
                        End With

                        listaFiguras.Add(objPropietario)
                    Next
                End If

                'Arrendatarios
                If Not cartaporte_info.FiguraTransporte.Arrendatarios Is Nothing AndAlso cartaporte_info.FiguraTransporte.Arrendatarios.Count > 0 Then
                    For Each arrendatario As CLS_CartaPorteArrendatario_Info In cartaporte_info.FiguraTransporte.Arrendatarios
                        Dim objArrendatario As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura
                        With objArrendatario
                            ' Lessees are built exactly like owners, including transport parts,
                            ' and differ only in their code.
                            .TipoFigura = "03"
                            .RFCFigura = arrendatario.RFC
                            .NombreFigura = arrendatario.Nombre
                            .NumRegIdTribFigura = arrendatario.NumRegIdTrib
                            .ResidenciaFiscalFigura = arrendatario.ResidenciaFiscal
                            .PartesTransporte = Nothing
                            If Not arrendatario.PartesTransporte Is Nothing AndAlso arrendatario.PartesTransporte.Count > 0 Then
                                Dim listaPartesTransp As New List(Of CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte)
                                For Each parte As CLS_TipoFigura_Info.CLS_ParteTransporte_Info In arrendatario.PartesTransporte
                                    Dim objParteT As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte
                                    objParteT.ParteTransporte = parte.ParteTransporte
                                    listaPartesTransp.Add(objParteT)
                                Next

                                .PartesTransporte = listaPartesTransp.ToArray
                            End If

                            If arrendatario.DomicilioEspecificado AndAlso Not arrendatario.Domicilio Is Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = arrendatario.Domicilio.Pais
                                    .Estado = arrendatario.Domicilio.Estado
                                    .CodigoPostal = arrendatario.Domicilio.CodigoPostal
                                    .Localidad = arrendatario.Domicilio.Localidad
                                    .Municipio = arrendatario.Domicilio.Municipio
                                    .Colonia = arrendatario.Domicilio.Colonia
                                    .Calle = arrendatario.Domicilio.Calle
                                    .NumeroExterior = arrendatario.Domicilio.NumeroExterior
                                    .NumeroInterior = arrendatario.Domicilio.NumeroInterior
                                    .Referencia = arrendatario.Domicilio.Referencia
                                End With
                            End If
                        End With

                        listaFiguras.Add(objArrendatario)
                    Next
                End If

                'Notificados
                If Not cartaporte_info.FiguraTransporte.Notificados Is Nothing AndAlso cartaporte_info.FiguraTransporte.Notificados.Count > 0 Then
                    For Each notificado As CLS_CartaPorteNotificado_Info In cartaporte_info.FiguraTransporte.Notificados
                        Dim objNotificado As New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura
                        With objNotificado
                            ' Notified parties, like operators, never carry transport parts.
                            .TipoFigura = "04"
                            .RFCFigura = notificado.RFC
                            .NombreFigura = notificado.Nombre
                            .NumRegIdTribFigura = notificado.NumRegIdTrib
                            .ResidenciaFiscalFigura = notificado.ResidenciaFiscal
                            .PartesTransporte = Nothing
                            If notificado.DomicilioEspecificado AndAlso Not notificado.Domicilio Is Nothing Then
                                .Domicilio = New CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraDomicilio
                                With .Domicilio
                                    .Pais = notificado.Domicilio.Pais
                                    .Estado = notificado.Domicilio.Estado
                                    .CodigoPostal = notificado.Domicilio.CodigoPostal
                                    .Localidad = notificado.Domicilio.Localidad
                                    .Municipio = notificado.Domicilio.Municipio
                                    .Colonia = notificado.Domicilio.Colonia
                                    .Calle = notificado.Domicilio.Calle
                                    .NumeroExterior = notificado.Domicilio.NumeroExterior
                                    .NumeroInterior = notificado.Domicilio.NumeroInterior
                                    .Referencia = notificado.Domicilio.Referencia
                                End With
                            End If
                        End With

                        listaFiguras.Add(objNotificado)
                    Next
                End If

                ' With no operators, owners, lessees or notified parties, this assigns an empty
                ' array.
                .FiguraTransporte = listaFiguras.ToArray
            End If
        End With

        ' Reached only when every validation passed; the object returned holds the arrays built in
        ' this method.
        Return cartaporte
    End Function
#End Region


End Class
End Namespace
