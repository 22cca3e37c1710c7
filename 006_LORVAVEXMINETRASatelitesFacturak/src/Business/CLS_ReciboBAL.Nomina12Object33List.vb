' Turns the payroll complements embedded in an already-built invoice object into NominaEntity
' objects, one for each nomina12:Nomina element found in its Complemento.Any collection. A single
' method reads each such element's attributes and then walks its sections in a fixed sequence:
' issuer, receiver, perceptions, deductions, other payments and incapacities. Each section is read
' the same way: lowercase every attribute name, copy the recognised values into a freshly created
' entity, and attach that entity to its parent once its nested parts are filled. No state is kept
' between calls, and each call builds a new list and entity graph.
Imports CFDLib.DTO
Imports CFDLib.Entities
Imports SpreadsheetGear
Imports CFDLib.Entities.Complementos.Nomina12
Imports System.Xml

Namespace Business
Partial Public Class CLS_ReciboBAL


    ''' <summary>
    ''' Comprobante is typed Object, so Complemento.Any and everything below it is resolved by late
    ''' binding at run time; any object exposing a Complemento with an Any collection of XmlElement
    ''' works here. The result is Nothing when Any is Nothing, and an empty list when Any holds no
    ''' nomina12:Nomina element. For example, Any holding one stamp element and two nomina12:Nomina
    ''' elements yields a list of two entities in document order.
    ''' </summary>
    Public Function CreateNomina12Object3_3_List(Ds As DataSet, Comprobante As Object) As List(Of NominaEntity)
        Try

            ' Receives one entity per qualifying complement element, in the order the elements
            ' appear in Any.
            Dim listNomina As New List(Of NominaEntity)

            ' Guard before the loop, because a For Each over Nothing would throw. If Complemento
            ' itself is Nothing, this line already throws and ends in the Catch. Callers must
            ' handle a Nothing result as well as an empty list.
            If Comprobante.Complemento.Any Is Nothing Then
                Return Nothing
            End If

            ' Each entry is cast to XmlElement by the loop. A non-element entry in Any fails that
            ' cast and surfaces through the Catch as a plain Exception.
            For Each l As XmlElement In Comprobante.Complemento.Any
                ' The match is on the exact qualified name, so it is case-sensitive and bound to
                ' the nomina12 prefix. An element that uses another prefix for the same namespace
                ' is skipped and produces no entity.
                If l.Name = "nomina12:Nomina" Then
                    Dim Nomina As New NominaEntity
                    For Each xAtt As XmlAttribute In l.Attributes
                        ' Attribute names are lowercased before matching, so TipoNomina and
                        ' tiponomina both reach the same case. Attributes not listed are dropped,
                        ' and a property whose attribute is absent keeps whatever default
                        ' NominaEntity gives it.
                        Select Case xAtt.Name.ToLower
                            Case "version"
                                Nomina.Version = xAtt.Value
                            Case "tiponomina"
                                Nomina.TipoNomina = xAtt.Value
                            Case "totalpercepciones"
                                Nomina.TotalPercepciones = xAtt.Value
                            Case "totaldeducciones"
                                Nomina.TotalDeducciones = xAtt.Value
                            Case "totalotrospagos"
                                Nomina.TotalOtrosPagos = xAtt.Value
                            Case "numdiaspagados"
                                Nomina.NumDiasPagados = xAtt.Value
                            Case "fechainicialpago"
                                Nomina.FechaInicialPago = xAtt.Value
                            Case "fechafinalpago"
                                Nomina.FechaFinalPago = xAtt.Value
                            Case "fechapago"
                                Nomina.FechaPago = xAtt.Value
                        End Select
                    Next

                    ' GetElementsByTagName searches every descendant, not only direct children.
                    ' Each match replaces Nomina.Emisor, so if more than one issuer element
                    ' appears, the last one found wins.
                    For Each Emisor As XmlElement In l.GetElementsByTagName("nomina12:Emisor")
                        If Emisor.Name = "nomina12:Emisor" Then

                            Dim LocalEmisor As New EmisorEntity
                            For Each xAtt As XmlAttribute In Emisor.Attributes
                                Select Case xAtt.Name.ToLower
                                    Case "curp"
                                        LocalEmisor.Curp = xAtt.Value
                                    Case "rfcpatronorigen"
                                        LocalEmisor.RfcPatronOrigen = xAtt.Value
                                    Case "registropatronal"
                                        LocalEmisor.RegistroPatronal = xAtt.Value
                                End Select
                            Next

                            ' The same descendant search runs inside the issuer for the optional
                            ' EntidadSNCF part.
                            For Each LocalEntidadSNCF As XmlElement In Emisor.GetElementsByTagName("nomina12:EntidadSNCF")
                                If LocalEntidadSNCF.Name = "nomina12:EntidadSNCF" Then
                                    Dim LocalEntidad As New EntidadSNCFEntity
                                    For Each xAttEntidad As XmlAttribute In LocalEntidadSNCF.Attributes
                                        Select Case xAttEntidad.Name.ToLower
                                            Case "origenrecurso"
                                                LocalEntidad.OrigenRecurso = xAttEntidad.Value
                                            Case "montorecursopropio"
                                                LocalEntidad.MontoRecursoPropio = xAttEntidad.Value
                                        End Select
                                    Next
                                    ' Values are copied into the EntidadSNCF object already held
                                    ' by LocalEmisor rather than assigning LocalEntidad, so this
                                    ' needs EmisorEntity to expose a non-Nothing EntidadSNCF;
                                    ' otherwise a NullReferenceException is raised and rethrown by
                                    ' the Catch. An attribute missing from the element copies
                                    ' LocalEntidad's default over the existing value.
                                    LocalEmisor.EntidadSNCF.OrigenRecurso = LocalEntidad.OrigenRecurso
                                    LocalEmisor.EntidadSNCF.MontoRecursoPropio = LocalEntidad.MontoRecursoPropio

                                End If
                            Next

                            ' Assigned only after the issuer's attributes and EntidadSNCF are
                            ' filled in. When no Emisor element exists, Nomina.Emisor is never
                            ' assigned here.
                            Nomina.Emisor = LocalEmisor
                        End If
                    Next


                    ' Receiver section. As with the issuer, a second Receptor found anywhere below
                    ' the complement overwrites the first.
                    For Each Receptor As XmlElement In l.GetElementsByTagName("nomina12:Receptor")
                        If Receptor.Name = "nomina12:Receptor" Then

                            Dim LocalReceptor As New ReceptorEntity

                            For Each xAttReceptor As XmlAttribute In Receptor.Attributes

                                Select Case xAttReceptor.Name.ToLower
                                    Case "curp"
                                        LocalReceptor.Curp = xAttReceptor.Value
                                    Case "numseguridadsocial"
                                        LocalReceptor.NumSeguridadSocial = xAttReceptor.Value
                                    Case "fechainiciorellaboral"
                                        LocalReceptor.FechaInicioRelLaboral = xAttReceptor.Value
                                    ' The attribute name carries a ü, which ToLower leaves as is.
                                    ' The match therefore succeeds only when the XML uses that
                                    ' same character.
                                    Case "antigüedad"
                                        LocalReceptor.Antigüedad = xAttReceptor.Value
                                    Case "tipocontrato"
                                        LocalReceptor.TipoContrato = xAttReceptor.Value
                                    Case "sindicalizado"
                                        LocalReceptor.Sindicalizado = xAttReceptor.Value
                                    Case "tipojornada"
                                        LocalReceptor.TipoJornada = xAttReceptor.Value
                                    Case "tiporegimen"
                                        LocalReceptor.TipoRegimen = xAttReceptor.Value
                                    Case "numempleado"
                                        LocalReceptor.NumEmpleado = xAttReceptor.Value
                                    Case "departamento"
                                        LocalReceptor.Departamento = xAttReceptor.Value
                                    Case "puesto"
                                        LocalReceptor.Puesto = xAttReceptor.Value
                                    Case "riesgopuesto"
                                        LocalReceptor.RiesgoPuesto = xAttReceptor.Value
                                    Case "periodicidadpago"
                                        LocalReceptor.PeriodicidadPago = xAttReceptor.Value
                                    Case "banco"
                                        LocalReceptor.Banco = xAttReceptor.Value
                                    Case "cuentabancaria"
                                        LocalReceptor.CuentaBancaria = xAttReceptor.Value
                                    Case "salariobasecotapor"
                                        LocalReceptor.SalarioBaseCotApor = xAttReceptor.Value
                                    Case "salariodiariointegrado"
                                        LocalReceptor.SalarioDiarioIntegrado = xAttReceptor.Value
                                    Case "claveentfed"
                                        LocalReceptor.ClaveEntFed = xAttReceptor.Value
                                End Select
                            Next

                            ' A new list is made for each receiver and assigned even when no
                            ' SubContratacion element exists. Every parsed receptor therefore ends
                            ' with an empty list rather than Nothing.
                            Dim LocalListSubContratacionEntity As New List(Of SubContratacionEntity)

                            For Each SubContratacion As XmlElement In Receptor.GetElementsByTagName("nomina12:SubContratacion")
                                If SubContratacion.Name = "nomina12:SubContratacion" Then

                                    Dim LocalSubContratacionEntity As New SubContratacionEntity
                                    For Each xAttSubContratacion As XmlAttribute In SubContratacion.Attributes
                                        Select Case xAttSubContratacion.Name.ToLower
                                            Case "rfclabora"
                                                LocalSubContratacionEntity.RfcLabora = xAttSubContratacion.Value
                                            Case "porcentajetiempo"
                                                LocalSubContratacionEntity.PorcentajeTiempo = xAttSubContratacion.Value
                                        End Select
                                    Next

                                    ' Every matching element is appended, so three SubContratacion
                                    ' children give a list of three in document order.
                                    LocalListSubContratacionEntity.Add(LocalSubContratacionEntity)
                                End If
                            Next
                            LocalReceptor.SubContrataciones = LocalListSubContratacionEntity

                            ' Set only once the receiver's attributes and its subcontracting list
                            ' are complete.
                            Nomina.Receptor = LocalReceptor

                        End If
                    Next


                    ' Perception block: the totals come from the container's attributes, then
                    ' individual perceptions, then the retirement and severance details.
                    For Each Percepciones As XmlElement In l.GetElementsByTagName("nomina12:Percepciones")
                        If Percepciones.Name = "nomina12:Percepciones" Then

                            Dim LocalPercepciones As New PercepcionesEntity
                            ' The inner list is created before any child is read, so a
                            ' Percepciones element with no Percepcion children still yields an
                            ' empty, non-Nothing list.
                            LocalPercepciones.Percepciones = New List(Of PercepcionEntity)

                            For Each xAttPercepciones As XmlAttribute In Percepciones.Attributes
                                Select Case xAttPercepciones.Name.ToLower
                                    Case "totalsueldos"
                                        LocalPercepciones.TotalSueldos = xAttPercepciones.Value
                                    Case "totalseparacionindemnizacion"
                                        LocalPercepciones.TotalSeparacionIndemnizacion = xAttPercepciones.Value
                                    Case "totaljubilacionpensionretiro"
                                        LocalPercepciones.TotalJubilacionPensionRetiro = xAttPercepciones.Value
                                    Case "totalgravado"
                                        LocalPercepciones.TotalGravado = xAttPercepciones.Value
                                    Case "totalexento"
                                        LocalPercepciones.TotalExento = xAttPercepciones.Value
                                End Select
                            Next

                            ' Collects each Percepcion descendant. The exact tag match means the
                            ' container name nomina12:Percepciones is never picked up here.
                            For Each Percepcion As XmlElement In Percepciones.GetElementsByTagName("nomina12:Percepcion")
                                If Percepcion.Name = "nomina12:Percepcion" Then
                                    Dim LocalPercepcion As New PercepcionEntity
                                    ' Pre-created for the same reason as the perception list: a
                                    ' perception without overtime detail gets an empty HorasExtra
                                    ' list, not Nothing.
                                    LocalPercepcion.HorasExtra = New List(Of HorasExtraEntity)

                                    For Each xAttPercepcion As XmlAttribute In Percepcion.Attributes
                                        Select Case xAttPercepcion.Name.ToLower
                                            Case "tipopercepcion"
                                                LocalPercepcion.TipoPercepcion = xAttPercepcion.Value
                                            Case "clave"
                                                LocalPercepcion.Clave = xAttPercepcion.Value
                                            Case "concepto"
                                                LocalPercepcion.Concepto = xAttPercepcion.Value
                                            Case "importegravado"
                                                LocalPercepcion.ImporteGravado = xAttPercepcion.Value
                                            Case "importeexento"
                                                LocalPercepcion.ImporteExento = xAttPercepcion.Value
                                        End Select
                                    Next

                                    ' AccionesOTitulos is a single object per perception. If
                                    ' several are nested, each assignment replaces the previous
                                    ' one and the last remains.
                                    For Each AccionesOTitulos As XmlElement In Percepcion.GetElementsByTagName("nomina12:AccionesOTitulos")
                                        If AccionesOTitulos.Name = "nomina12:AccionesOTitulos" Then

                                            Dim LocalAcciones As New AccionesOTitulosEntity
                                            For Each xAttAccionesOTitulos As XmlAttribute In AccionesOTitulos.Attributes
                                                Select Case xAttAccionesOTitulos.Name.ToLower
                                                    Case "valormercado"
                                                        LocalAcciones.ValorMercado = xAttAccionesOTitulos.Value
                                                    Case "precioalotorgarse"
                                                        LocalAcciones.PrecioAlOtorgarse = xAttAccionesOTitulos.Value
                                                End Select
                                            Next
                                            LocalPercepcion.AccionesOTitulos = LocalAcciones
                                        End If
                                    Next

                                    ' Overtime entries accumulate. A perception with two
                                    ' HorasExtra children ends with HorasExtra.Count equal to 2.
                                    For Each HorasExtra As XmlElement In Percepcion.GetElementsByTagName("nomina12:HorasExtra")
                                        If HorasExtra.Name = "nomina12:HorasExtra" Then

                                            Dim LocalHorasExtra As New HorasExtraEntity
                                            For Each xAttHorasExtra As XmlAttribute In HorasExtra.Attributes
                                                Select Case xAttHorasExtra.Name.ToLower
                                                    Case "dias"
                                                        LocalHorasExtra.Dias = xAttHorasExtra.Value
                                                    Case "tipohoras"
                                                        LocalHorasExtra.TipoHoras = xAttHorasExtra.Value
                                                    ' The horasextra attribute fills the HorasExtra
                                                    ' property of this overtime entry, which is separate
                                                    ' from the perception's HorasExtra list.
                                                    Case "horasextra"
                                                        LocalHorasExtra.HorasExtra = xAttHorasExtra.Value
                                                    Case "importepagado"
                                                        LocalHorasExtra.ImportePagado = xAttHorasExtra.Value
                                                End Select
                                            Next

                                            LocalPercepcion.HorasExtra.Add(LocalHorasExtra)

                                        End If
                                    Next
                                    ' The perception is appended only after its shares and
                                    ' overtime parts are read, so the list holds fully filled
                                    ' entries.
                                    LocalPercepciones.Percepciones.Add(LocalPercepcion)
                                End If
                            Next

                            ' Searched from the Percepciones element, so JubilacionPensionRetiro
                            ' is found at any depth below it. A single object is kept, and the
                            ' last match wins.
                            For Each JubilacionPensionRetiro As XmlElement In Percepciones.GetElementsByTagName("nomina12:JubilacionPensionRetiro")
                                If JubilacionPensionRetiro.Name = "nomina12:JubilacionPensionRetiro" Then
                                    Dim LocalJubilacion As New JubilacionPensionRetiroEntity
                                    For Each xAttJubilacion As XmlAttribute In JubilacionPensionRetiro.Attributes
                                        Select Case xAttJubilacion.Name.ToLower
                                            Case "totalunaexhibicion"
                                                LocalJubilacion.TotalUnaExhibicion = xAttJubilacion.Value
                                            Case "totalparcialidad"
                                                LocalJubilacion.TotalParcialidad = xAttJubilacion.Value
                                            Case "montodiario"
                                                LocalJubilacion.MontoDiario = xAttJubilacion.Value
                                            Case "ingresoacumulable"
                                                LocalJubilacion.IngresoAcumulable = xAttJubilacion.Value
                                            Case "ingresonoacumulable"
                                                LocalJubilacion.IngresoNoAcumulable = xAttJubilacion.Value
                                        End Select
                                    Next
                                    LocalPercepciones.JubilacionPensionRetiro = LocalJubilacion
                                End If
                            Next

                            ' Severance details follow the same single-object rule: any depth
                            ' below Percepciones, last match kept.
                            For Each SeparacionIndemnizacion As XmlElement In Percepciones.GetElementsByTagName("nomina12:SeparacionIndemnizacion")

                                If SeparacionIndemnizacion.Name = "nomina12:SeparacionIndemnizacion" Then
                                    Dim LocalSeparacionIndemnizacion As New SeparacionIndemnizacionEntity
                                    For Each xAttSeparacionIndemnizacion As XmlAttribute In SeparacionIndemnizacion.Attributes
                                        Select Case xAttSeparacionIndemnizacion.Name.ToLower
                                            Case "totalpagado"
                                                LocalSeparacionIndemnizacion.TotalPagado = xAttSeparacionIndemnizacion.Value
                                            ' The ñ in this name survives lowercasing, so it
                                            ' matches only when the XML spells the attribute with
                                            ' that character.
                                            Case "numañosservicio"
                                                LocalSeparacionIndemnizacion.NumAñosServicio = xAttSeparacionIndemnizacion.Value
                                            Case "ultimosueldomensord"
                                                LocalSeparacionIndemnizacion.UltimoSueldoMensOrd = xAttSeparacionIndemnizacion.Value
                                            Case "ingresoacumulable"
                                                LocalSeparacionIndemnizacion.IngresoAcumulable = xAttSeparacionIndemnizacion.Value
                                            Case "ingresonoacumulable"
                                                LocalSeparacionIndemnizacion.IngresoNoAcumulable = xAttSeparacionIndemnizacion.Value
                                        End Select
                                    Next
                                    LocalPercepciones.SeparacionIndemnizacion = LocalSeparacionIndemnizacion
                                End If

                            Next

                            ' Nomina.Percepciones is assigned only when a Percepciones element
                            ' exists; otherwise it keeps the entity's default.
                            Nomina.Percepciones = LocalPercepciones
                        End If
                    Next


                    ' Deductions follow the perception pattern: totals from the container's
                    ' attributes, then one DeduccionEntity per Deduccion descendant. For example,
                    ' three Deduccion children give Deducciones.Deducciones.Count equal to 3.
                    For Each Deducciones As XmlElement In l.GetElementsByTagName("nomina12:Deducciones")
                        If Deducciones.Name = "nomina12:Deducciones" Then
                            Dim LocalDeducciones As New DeduccionesEntity
                            ' Created before the loop so a deductions block with no Deduccion
                            ' children still has an empty list.
                            LocalDeducciones.Deducciones = New List(Of DeduccionEntity)

                            For Each xAttDeducciones As XmlAttribute In Deducciones.Attributes
                                Select Case xAttDeducciones.Name.ToLower
                                    Case "totalotrasdeducciones"
                                        LocalDeducciones.TotalOtrasDeducciones = xAttDeducciones.Value
                                    Case "totalimpuestosretenidos"
                                        LocalDeducciones.TotalImpuestosRetenidos = xAttDeducciones.Value
                                End Select
                            Next

                            ' The exact name match keeps the container tag nomina12:Deducciones
                            ' out of this loop.
                            For Each Deduccion As XmlElement In Deducciones.GetElementsByTagName("nomina12:Deduccion")
                                If Deduccion.Name = "nomina12:Deduccion" Then

                                    Dim LocalDeduccion As New DeduccionEntity

                                    For Each xAttDeduccion As XmlAttribute In Deduccion.Attributes
                                        Select Case xAttDeduccion.Name.ToLower
                                            Case "tipodeduccion"
                                                LocalDeduccion.TipoDeduccion = xAttDeduccion.Value
                                            Case "clave"
                                                LocalDeduccion.Clave = xAttDeduccion.Value
                                            Case "concepto"
                                                LocalDeduccion.Concepto = xAttDeduccion.Value
                                            Case "importe"
                                                LocalDeduccion.Importe = xAttDeduccion.Value
                                        End Select
                                    Next

                                    LocalDeducciones.Deducciones.Add(LocalDeduccion)
                                End If
                            Next

                            Nomina.Deducciones = LocalDeducciones
                        End If
                    Next


                    ' Other payments are stored as a bare list with no container entity, so any
                    ' attributes on OtrosPagos are not read. Each container builds its own list,
                    ' so with two OtrosPagos elements only the second list survives. With none,
                    ' Nomina.OtrosPagos is not assigned.
                    For Each OtrosPagos As XmlElement In l.GetElementsByTagName("nomina12:OtrosPagos")
                        If OtrosPagos.Name = "nomina12:OtrosPagos" Then

                            Dim LocalOtrosPagos As New List(Of OtroPagoEntity)

                            For Each OtroPago As XmlElement In OtrosPagos.GetElementsByTagName("nomina12:OtroPago")
                                If OtroPago.Name = "nomina12:OtroPago" Then
                                    Dim LocalOtroPago As New OtroPagoEntity
                                    For Each xAttOtrosPago As XmlAttribute In OtroPago.Attributes
                                        Select Case xAttOtrosPago.Name.ToLower
                                            Case "tipootropago"
                                                LocalOtroPago.TipoOtroPago = xAttOtrosPago.Value
                                            Case "clave"
                                                LocalOtroPago.Clave = xAttOtrosPago.Value
                                            Case "concepto"
                                                LocalOtroPago.Concepto = xAttOtrosPago.Value
                                            Case "importe"
                                                LocalOtroPago.Importe = xAttOtrosPago.Value
                                        End Select
                                    Next

                                    ' SubsidioAlEmpleo and CompensacionSaldosAFavor are optional
                                    ' single parts of one payment. Each is assigned only when
                                    ' present, and a repeated one replaces the earlier value.
                                    For Each SubsidioAlEmpleo As XmlElement In OtroPago.GetElementsByTagName("nomina12:SubsidioAlEmpleo")
                                        If SubsidioAlEmpleo.Name = "nomina12:SubsidioAlEmpleo" Then
                                            Dim LocalSubsidioAlEmpleo As New SubsidioAlEmpleoEntity
                                            For Each xAttSubsidioAlEmpleo As XmlAttribute In SubsidioAlEmpleo.Attributes
                                                Select Case xAttSubsidioAlEmpleo.Name.ToLower
                                                    Case "subsidiocausado"
                                                        LocalSubsidioAlEmpleo.SubsidioCausado = xAttSubsidioAlEmpleo.Value
                                                End Select
                                            Next
                                            LocalOtroPago.SubsidioAlEmpleo = LocalSubsidioAlEmpleo
                                        End If
                                    Next


                                    For Each CompensacionSaldosAFavor As XmlElement In OtroPago.GetElementsByTagName("nomina12:CompensacionSaldosAFavor")
                                        If CompensacionSaldosAFavor.Name = "nomina12:CompensacionSaldosAFavor" Then

                                            Dim LocalCompensacionSaldosAFavor As New CompensacionSaldosAFavorEntity
                                            For Each xAttCompensacionSaldosAFavor As XmlAttribute In CompensacionSaldosAFavor.Attributes
                                                Select Case xAttCompensacionSaldosAFavor.Name.ToLower
                                                    Case "saldoafavor"
                                                        LocalCompensacionSaldosAFavor.SaldoAFavor = xAttCompensacionSaldosAFavor.Value
                                                    ' The ñ in año is kept by ToLower, so the XML must
                                                    ' use the same character for this case to match.
                                                    Case "año"
                                                        LocalCompensacionSaldosAFavor.Año = xAttCompensacionSaldosAFavor.Value
                                                    Case "remanentesalfav"
                                                        LocalCompensacionSaldosAFavor.RemanenteSalFav = xAttCompensacionSaldosAFavor.Value
                                                End Select
                                            Next
                                            LocalOtroPago.CompensacionSaldosAFavor = LocalCompensacionSaldosAFavor
                                        End If
                                    Next


                                    ' The payment is appended only after both optional parts have
                                    ' been read.
                                    LocalOtrosPagos.Add(LocalOtroPago)
                                End If
                            Next
                            Nomina.OtrosPagos = LocalOtrosPagos
                        End If
                    Next

                    ' Incapacities mirror other payments. Each container replaces
                    ' Nomina.Incapacidades with its own list, and the property is left unassigned
                    ' when the section is missing.
                    For Each Incapacidades As XmlElement In l.GetElementsByTagName("nomina12:Incapacidades")
                        If Incapacidades.Name = "nomina12:Incapacidades" Then

                            Dim LocalIncapacidades As New List(Of IncapacidadEntity)

                            For Each Incapacidad As XmlElement In Incapacidades.GetElementsByTagName("nomina12:Incapacidad")
                                If Incapacidad.Name = "nomina12:Incapacidad" Then
                                    Dim LocalIncapacidad As New IncapacidadEntity
                                    For Each xAttIncapacidad As XmlAttribute In Incapacidad.Attributes
                                        Select Case xAttIncapacidad.Name.ToLower
                                            Case "diasincapacidad"
                                                LocalIncapacidad.DiasIncapacidad = xAttIncapacidad.Value
                                            Case "tipoincapacidad"
                                                LocalIncapacidad.TipoIncapacidad = xAttIncapacidad.Value
                                            Case "importemonetario"
                                                LocalIncapacidad.ImporteMonetario = xAttIncapacidad.Value
                                        End Select
                                    Next
                                    ' Each Incapacidad adds one entry, so two children give a list
                                    ' of two in document order.
                                    LocalIncapacidades.Add(LocalIncapacidad)
                                End If
                            Next
                            Nomina.Incapacidades = LocalIncapacidades
                        End If
                    Next

                    ' The entity is added only after all six sections are parsed. Each section
                    ' writes a different property, so their sequence does not change the result.
                    listNomina.Add(Nomina)

                End If

            Next


            ' Returned even when empty. Only the missing-Any guard earlier produces Nothing.
            Return listNomina
        Catch ex As Exception
            ' Any failure, such as a late-binding error on Comprobante, a cast failure or a null
            ' member, is rethrown as a plain Exception. Its message carries the original message
            ' and stack trace text. The original type and inner exception are not attached, so
            ' callers can only catch Exception.
            Throw New Exception(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Function

End Class
End Namespace
