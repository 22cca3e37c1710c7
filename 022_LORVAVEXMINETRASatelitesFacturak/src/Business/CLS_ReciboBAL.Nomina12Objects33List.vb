' Turns the payroll complements found in an invoice's Complemento.Any collection into a list of
' Nomina12 NominaEntity objects by walking the XML by hand. The method visits each complement
' element and keeps only those named exactly "nomina12:Nomina". For each match it fills one entity
' from the element's own attributes, then from the Emisor, Receptor, Percepciones, Deducciones,
' OtrosPagos and Incapacidades sections, in that order. Attribute names are compared lowercased,
' while element names are compared exactly, prefix included. Numeric and date attributes are
' converted with CDec, CInt and CDate as they are read, and any failure is rethrown as a plain
' Exception that carries the original message and stack trace.
Imports System.Xml
Imports CFDLib
Imports CFDLib.Classes.GlobalStructures
Imports CFDLib.Entities
Imports CFDLib.Entities.Comprobante

Namespace Business
Partial Public Class CLS_ReciboBAL
    ''' <summary>
    ''' Comprobante is declared As Object, so Comprobante.Complemento.Any is resolved by late
    ''' binding at run time. The call works with any object that exposes a Complemento with an Any
    ''' collection of XmlElement items, and fails inside the Try if it doesn't. Returns Nothing when
    ''' Any is Nothing, an empty list when Any holds no "nomina12:Nomina" element, and otherwise one
    ''' entity per matching element in the order they appear.
    ''' </summary>
    Public Function CreateNomina12Object3_3_List(Ds As DataSet, Comprobante As Object) As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
        ' Everything runs inside this Try, including the late-bound member lookups and every type
        ' conversion, so any error reaches the Catch at the end of the method.
        Try
            ' Gains one entity per nomina12:Nomina element. It is filled only inside the matching
            ' branch, so other complements leave no entry.
            Dim result As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
            ' Returning Nothing here, rather than the empty result list, lets a caller tell "no
            ' complements at all" apart from "complements present but none of them payroll".
            ' Callers therefore have to check for Nothing before iterating the result.
            If Comprobante.Complemento.Any Is Nothing Then
                'Para CFDI 3.3
                Return Nothing
            End If

            ' Each item is cast to XmlElement as it is read. Example: an Any holding one other
            ' complement element and one nomina12:Nomina element yields a list with a single
            ' entity; two payroll elements yield two entities in document order.
            For Each Complemento As XmlElement In Comprobante.Complemento.Any
                ' The comparison is case-sensitive and uses the qualified name, so the element
                ' must carry exactly the "nomina12" prefix. The same element written under another
                ' prefix is skipped.
                If Complemento.Name = "nomina12:Nomina" Then
                    'Recorrido de complemento.
                    Dim Nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

                    'Atributos
                    For Each PARAMETRO As XmlAttribute In Complemento.Attributes
                        ' Attribute names are lowercased before matching, so "TotalPercepciones"
                        ' and "totalpercepciones" reach the same case. Attributes not listed here
                        ' are ignored without error.
                        Select Case PARAMETRO.Name.ToLower
                            Case "version"
                                Nomina.Version = PARAMETRO.Value
                            Case "tiponomina"
                                Nomina.TipoNomina = PARAMETRO.Value
                            Case "totalpercepciones"
                                ' CDec parses using the current culture and throws on empty or
                                ' non-numeric text. For example, "1500.50" gives 1500.50 where the
                                ' period is the decimal separator. A throw here aborts the whole
                                ' list, not just this complement.
                                Nomina.TotalPercepciones = CDec(PARAMETRO.Value)
                            Case "totaldeducciones"
                                Nomina.TotalDeducciones = CDec(PARAMETRO.Value)
                            Case "totalotrospagos"
                                Nomina.TotalOtrosPagos = CDec(PARAMETRO.Value)
                            Case "numdiaspagados"
                                Nomina.NumDiasPagados = CDec(PARAMETRO.Value)
                            Case "fechainicialpago"
                                ' CDate follows the current culture's date rules as well. An
                                ' unparseable value throws and ends the whole call through the
                                ' Catch.
                                Nomina.FechaInicialPago = CDate(PARAMETRO.Value)
                            Case "fechafinalpago"
                                Nomina.FechaFinalPago = CDate(PARAMETRO.Value)
                            Case "fechapago"
                                Nomina.FechaPago = CDate(PARAMETRO.Value)

                        End Select
                    Next
                    'Fin Atributos 

                    'Elementos hijos
                    For Each ELEMENTO As XmlElement In Complemento.GetElementsByTagName("nomina12:Emisor")
                        ' GetElementsByTagName searches all descendants of the complement, not
                        ' only its direct children, and it matches the same qualified name, so
                        ' this Select Case always takes its single branch. If more than one Emisor
                        ' is found, each overwrites Nomina.Emisor and the last in document order
                        ' wins.
                        Select Case ELEMENTO.Name
                            Case "nomina12:Emisor"

                                Dim EmisorEntity As New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                ' Emisor attributes are matched with an If chain instead of Select
                                ' Case, but the effect is the same: names are lowercased and
                                ' unmatched ones are skipped.
                                For Each PARAMETRO As XmlAttribute In ELEMENTO.Attributes
                                    If PARAMETRO.Name.ToLower = "curp" Then
                                        EmisorEntity.Curp = PARAMETRO.Value
                                    ElseIf PARAMETRO.Name.ToLower = "rfcpatronorigen" Then
                                        EmisorEntity.RfcPatronOrigen = PARAMETRO.Value
                                    ElseIf PARAMETRO.Name.ToLower = "registropatronal" Then
                                        EmisorEntity.RegistroPatronal = PARAMETRO.Value
                                    End If
                                Next
                                ' EntidadSNCF is found at any depth below this Emisor. With
                                ' several, each pass overwrites the values copied below, leaving
                                ' those of the last one.
                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:EntidadSNCF")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:EntidadSNCF"
                                            Dim EntidadSNCFEntity As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity
                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                If PARAMETRO.Name.ToLower = "origenrecurso" Then
                                                    EntidadSNCFEntity.OrigenRecurso = PARAMETRO.Value
                                                ElseIf PARAMETRO.Name.ToLower = "montorecursopropio" Then
                                                    EntidadSNCFEntity.MontoRecursoPropio = PARAMETRO.Value
                                                End If
                                            Next
                                            ' The parsed values are copied field by field into the
                                            ' EntidadSNCF object that EmisorEntity already holds,
                                            ' instead of assigning the new entity, so this relies
                                            ' on EmisorEntity providing that object. When no
                                            ' EntidadSNCF element exists these lines never run,
                                            ' and that object keeps its initial values.
                                            EmisorEntity.EntidadSNCF.OrigenRecurso = EntidadSNCFEntity.OrigenRecurso
                                            EmisorEntity.EntidadSNCF.MontoRecursoPropio = EntidadSNCFEntity.MontoRecursoPropio
                                    End Select

                                Next
                                ' Nomina.Emisor is set only when an Emisor element exists;
                                ' otherwise it keeps whatever a new NominaEntity holds.
                                Nomina.Emisor = EmisorEntity

                        End Select
                    Next
                    ' Uses the same descendant search and last-one-wins behaviour as Emisor: each
                    ' Receptor found replaces Nomina.Receptor.
                    For Each ELEMENTO As XmlElement In Complemento.GetElementsByTagName("nomina12:Receptor")
                        Select Case ELEMENTO.Name
                            Case "nomina12:Receptor"
                                Dim ReceptorEntity As New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                                For Each PARAMETRO As XmlAttribute In ELEMENTO.Attributes
                                    Select Case PARAMETRO.Name.ToLower
                                        Case "curp"
                                            ReceptorEntity.Curp = PARAMETRO.Value
                                        Case "numseguridadsocial"
                                            ReceptorEntity.NumSeguridadSocial = PARAMETRO.Value
                                        Case "fechainiciorellaboral"
                                            ' FechaInicioRelLaboral and the other text fields here
                                            ' are assigned from the raw attribute string. Of the
                                            ' Receptor attributes, only the two salary amounts go
                                            ' through CDec. The "antigüedad" case matches only
                                            ' when the attribute name is spelled with the ü.
                                            ReceptorEntity.FechaInicioRelLaboral = PARAMETRO.Value
                                        Case "antigüedad"
                                            ReceptorEntity.Antigüedad = PARAMETRO.Value
                                        Case "tipocontrato"
                                            ReceptorEntity.TipoContrato = PARAMETRO.Value
                                        Case "sindicalizado"
                                            ReceptorEntity.Sindicalizado = PARAMETRO.Value
                                        Case "tipojornada"
                                            ReceptorEntity.TipoJornada = PARAMETRO.Value
                                        Case "tiporegimen"
                                            ReceptorEntity.TipoRegimen = PARAMETRO.Value
                                        Case "numempleado"
                                            ReceptorEntity.NumEmpleado = PARAMETRO.Value
                                        Case "departamento"
                                            ReceptorEntity.Departamento = PARAMETRO.Value
                                        Case "puesto"
                                            ReceptorEntity.Puesto = PARAMETRO.Value
                                        Case "riesgopuesto"
                                            ReceptorEntity.RiesgoPuesto = PARAMETRO.Value
                                        Case "periodicidadpago"
                                            ReceptorEntity.PeriodicidadPago = PARAMETRO.Value
                                        Case "banco"
                                            ReceptorEntity.Banco = PARAMETRO.Value
                                        Case "cuentabancaria"
                                            ReceptorEntity.CuentaBancaria = PARAMETRO.Value
                                        Case "salariobasecotapor"
                                            ReceptorEntity.SalarioBaseCotApor = CDec(PARAMETRO.Value)
                                        Case "salariodiariointegrado"
                                            ReceptorEntity.SalarioDiarioIntegrado = CDec(PARAMETRO.Value)
                                        Case "claveentfed"
                                            ReceptorEntity.ClaveEntFed = PARAMETRO.Value
                                    End Select
                                Next
                                ' A fresh list is made for each Receptor, and it is assigned to
                                ' SubContrataciones after the loop. So the property ends up as an
                                ' empty list, not Nothing, when the Receptor has no
                                ' SubContratacion children.
                                Dim SubContratacionEntityList As New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:SubContratacion")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:SubContratacion"
                                            Dim SubContratacionEntity As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity

                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                Select Case PARAMETRO.Name.ToLower

                                                    Case "rfclabora"
                                                        SubContratacionEntity.RfcLabora = PARAMETRO.Value
                                                    Case "porcentajetiempo"
                                                        ' Converted with CDec, so "50" becomes 50 and an
                                                        ' empty value throws.
                                                        SubContratacionEntity.PorcentajeTiempo = CDec(PARAMETRO.Value)

                                                End Select
                                            Next

                                            SubContratacionEntityList.Add(SubContratacionEntity)
                                    End Select
                                Next
                                ReceptorEntity.SubContrataciones = SubContratacionEntityList

                                Nomina.Receptor = ReceptorEntity
                        End Select
                    Next
                    ' Each Percepciones section builds a new PercepcionesEntity with its own list
                    ' and then replaces Nomina.Percepciones at the end, so with several sections
                    ' the last one wins.
                    For Each ELEMENTO As XmlElement In Complemento.GetElementsByTagName("nomina12:Percepciones")
                        Select Case ELEMENTO.Name
                            Case "nomina12:Percepciones"
                                Dim percepcionesEntity As New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity

                                ' The list is created before any Percepcion is read, so the Add
                                ' calls below always have a target, and a section with no
                                ' Percepcion children still ends up with an empty list.
                                percepcionesEntity.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)

                                For Each PARAMETRO As XmlAttribute In ELEMENTO.Attributes
                                    Select Case PARAMETRO.Name.ToLower
                                        Case "totalsueldos"
                                            percepcionesEntity.TotalSueldos = CDec(PARAMETRO.Value)
                                        Case "totalseparacionindemnizacion"
                                            percepcionesEntity.TotalSeparacionIndemnizacion = CDec(PARAMETRO.Value)
                                        Case "totaljubilacionpensionretiro"
                                            percepcionesEntity.TotalJubilacionPensionRetiro = CDec(PARAMETRO.Value)
                                        Case "totalgravado"
                                            percepcionesEntity.TotalGravado = CDec(PARAMETRO.Value)
                                        Case "totalexento"
                                            percepcionesEntity.TotalExento = CDec(PARAMETRO.Value)
                                    End Select
                                Next
                                ' Exact qualified-name matching keeps "nomina12:Percepcion" from
                                ' also matching the parent "nomina12:Percepciones". The search
                                ' still covers all descendants of this section.
                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:Percepcion")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:Percepcion"
                                            Dim PercepcionEntity As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity
                                            ' HorasExtra is set to an empty list before the
                                            ' attributes are read. A Percepcion with no HorasExtra
                                            ' children therefore carries an empty list, and the
                                            ' Add below has somewhere to go.
                                            PercepcionEntity.HorasExtra = New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)
                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                Select Case PARAMETRO.Name.ToLower
                                                    Case "tipopercepcion"
                                                        PercepcionEntity.TipoPercepcion = PARAMETRO.Value
                                                    Case "clave"
                                                        PercepcionEntity.Clave = PARAMETRO.Value
                                                    Case "concepto"
                                                        PercepcionEntity.Concepto = PARAMETRO.Value
                                                    Case "importegravado"
                                                        ' ImporteGravado and ImporteExento are assigned from
                                                        ' the raw attribute text, unlike the section totals
                                                        ' above, which go through CDec.
                                                        PercepcionEntity.ImporteGravado = PARAMETRO.Value
                                                    Case "importeexento"
                                                        PercepcionEntity.ImporteExento = PARAMETRO.Value
                                                End Select

                                            Next
                                            ' At most one AccionesOTitulos entity is kept per
                                            ' Percepcion: each match overwrites
                                            ' PercepcionEntity.AccionesOTitulos. Without a match,
                                            ' the property is not touched here.
                                            For Each ELEMENTO_2 As XmlElement In ELEMENTO_1.GetElementsByTagName("nomina12:AccionesOTitulos")
                                                Select Case ELEMENTO_2.Name
                                                    Case "nomina12:AccionesOTitulos"
                                                        Dim AccionesOTitulosEntity As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity
                                                        For Each PARAMETRO As XmlAttribute In ELEMENTO_2.Attributes
                                                            Select Case PARAMETRO.Name.ToLower
                                                                Case "valormercado"
                                                                    AccionesOTitulosEntity.ValorMercado = PARAMETRO.Value
                                                                Case "precioalotorgarse"
                                                                    AccionesOTitulosEntity.PrecioAlOtorgarse = PARAMETRO.Value
                                                            End Select
                                                        Next
                                                        PercepcionEntity.AccionesOTitulos = AccionesOTitulosEntity
                                                End Select
                                            Next
                                            ' Every HorasExtra element under this Percepcion adds
                                            ' one entry, in document order; two HorasExtra
                                            ' children give a list of two. The four attributes are
                                            ' stored as raw strings.
                                            For Each ELEMENTO_3 As XmlElement In ELEMENTO_1.GetElementsByTagName("nomina12:HorasExtra")
                                                Select Case ELEMENTO_3.Name
                                                    Case "nomina12:HorasExtra"
                                                        Dim HorasExtraEntity As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity
                                                        For Each PARAMETRO As XmlAttribute In ELEMENTO_3.Attributes
                                                            Select Case PARAMETRO.Name.ToLower
                                                                Case "dias"
                                                                    HorasExtraEntity.Dias = PARAMETRO.Value
                                                                Case "tipohoras"
                                                                    HorasExtraEntity.TipoHoras = PARAMETRO.Value
                                                                Case "horasextra"
                                                                    HorasExtraEntity.HorasExtra = PARAMETRO.Value
                                                                Case "importepagado"
                                                                    HorasExtraEntity.ImportePagado = PARAMETRO.Value
                                                            End Select
                                                        Next
                                                        PercepcionEntity.HorasExtra.Add(HorasExtraEntity)
                                                End Select
                                            Next

                                            ' The Percepcion is added only after its
                                            ' AccionesOTitulos and HorasExtra have been attached,
                                            ' so the list holds complete entries.
                                            percepcionesEntity.Percepciones.Add(PercepcionEntity)
                                    End Select
                                Next

                                ' JubilacionPensionRetiro and SeparacionIndemnizacion are looked
                                ' up among all descendants of the Percepciones section. Each match
                                ' overwrites the previous one on percepcionesEntity, so only the
                                ' last survives. All their amounts go through CDec.
                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:JubilacionPensionRetiro")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:JubilacionPensionRetiro"
                                            Dim JubilacionPensionRetiroEntity As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity
                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                Select Case PARAMETRO.Name.ToLower
                                                    Case "totalunaexhibicion"
                                                        JubilacionPensionRetiroEntity.TotalUnaExhibicion = CDec(PARAMETRO.Value)
                                                    Case "totalparcialidad"
                                                        JubilacionPensionRetiroEntity.TotalParcialidad = CDec(PARAMETRO.Value)
                                                    Case "montodiario"
                                                        JubilacionPensionRetiroEntity.MontoDiario = CDec(PARAMETRO.Value)
                                                    Case "ingresoacumulable"
                                                        JubilacionPensionRetiroEntity.IngresoAcumulable = CDec(PARAMETRO.Value)
                                                    Case "ingresonoacumulable"
                                                        JubilacionPensionRetiroEntity.IngresoNoAcumulable = CDec(PARAMETRO.Value)
                                                End Select
                                            Next
                                            percepcionesEntity.JubilacionPensionRetiro = JubilacionPensionRetiroEntity
                                    End Select
                                Next

                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:SeparacionIndemnizacion")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:SeparacionIndemnizacion"
                                            Dim SeparacionIndemnizacionEntity As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity
                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                Select Case PARAMETRO.Name.ToLower
                                                    Case "totalpagado"
                                                        SeparacionIndemnizacionEntity.TotalPagado = CDec(PARAMETRO.Value)
                                                    Case "numañosservicio"
                                                        ' CInt rounds non-integer text to the nearest even
                                                        ' number, so "2.5" gives 2 and "3.5" gives 4. It
                                                        ' throws on empty or non-numeric text. The
                                                        ' "numañosservicio" case matches only the name
                                                        ' spelled with ñ.
                                                        SeparacionIndemnizacionEntity.NumAñosServicio = CInt(PARAMETRO.Value)
                                                    Case "ultimosueldomensord"
                                                        SeparacionIndemnizacionEntity.UltimoSueldoMensOrd = CDec(PARAMETRO.Value)
                                                    Case "ingresoacumulable"
                                                        SeparacionIndemnizacionEntity.IngresoAcumulable = CDec(PARAMETRO.Value)
                                                    Case "ingresonoacumulable"
                                                        SeparacionIndemnizacionEntity.IngresoNoAcumulable = CDec(PARAMETRO.Value)
                                                End Select
                                            Next
                                            percepcionesEntity.SeparacionIndemnizacion = SeparacionIndemnizacionEntity
                                    End Select
                                Next
                                ' The section is attached only after its Percepcion list and
                                ' optional sub-elements are complete.
                                Nomina.Percepciones = percepcionesEntity
                        End Select
                    Next
                    ' Deducciones follows the same pattern as Percepciones: a new entity with a
                    ' pre-created list, totals converted with CDec, and the last section found
                    ' replacing Nomina.Deducciones.
                    For Each ELEMENTO As XmlElement In Complemento.GetElementsByTagName("nomina12:Deducciones")
                        Select Case ELEMENTO.Name
                            Case "nomina12:Deducciones"
                                Dim deduccionesEntity As New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity
                                deduccionesEntity.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)
                                For Each PARAMETRO As XmlAttribute In ELEMENTO.Attributes
                                    Select Case PARAMETRO.Name.ToLower
                                        Case "totalotrasdeducciones"
                                            deduccionesEntity.TotalOtrasDeducciones = CDec(PARAMETRO.Value)
                                        Case "totalimpuestosretenidos"
                                            deduccionesEntity.TotalImpuestosRetenidos = CDec(PARAMETRO.Value)
                                    End Select
                                Next
                                ' Each Deduccion adds one entry in document order. Importe and the
                                ' other fields are kept as raw attribute text.
                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:Deduccion")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:Deduccion"
                                            Dim DeduccionEntity As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity
                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                Select Case PARAMETRO.Name.ToLower
                                                    Case "tipodeduccion"
                                                        DeduccionEntity.TipoDeduccion = PARAMETRO.Value
                                                    Case "clave"
                                                        DeduccionEntity.Clave = PARAMETRO.Value
                                                    Case "concepto"
                                                        DeduccionEntity.Concepto = PARAMETRO.Value
                                                    Case "importe"
                                                        DeduccionEntity.Importe = PARAMETRO.Value
                                                End Select
                                            Next
                                            deduccionesEntity.Deducciones.Add(DeduccionEntity)
                                    End Select
                                Next

                                Nomina.Deducciones = deduccionesEntity
                        End Select
                    Next
                    ' The attributes of OtrosPagos itself are not read; only its OtroPago children
                    ' matter. They are collected into a local list that becomes Nomina.OtrosPagos,
                    ' so a section with no OtroPago children yields an empty list.
                    For Each ELEMENTO As XmlElement In Complemento.GetElementsByTagName("nomina12:OtrosPagos")
                        Select Case ELEMENTO.Name
                            Case "nomina12:OtrosPagos"

                                Dim otrosPagos As New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:OtroPago")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:OtroPago"
                                            Dim OtroPagoEntity As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity
                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                Select Case PARAMETRO.Name.ToLower
                                                    Case "tipootropago"
                                                        OtroPagoEntity.TipoOtroPago = PARAMETRO.Value
                                                    Case "clave"
                                                        OtroPagoEntity.Clave = PARAMETRO.Value
                                                    Case "concepto"
                                                        OtroPagoEntity.Concepto = PARAMETRO.Value
                                                    Case "importe"
                                                        OtroPagoEntity.Importe = PARAMETRO.Value
                                                End Select
                                            Next

                                            ' SubsidioAlEmpleo and CompensacionSaldosAFavor are
                                            ' each optional under an OtroPago. When several of one
                                            ' kind appear, the last overwrites the earlier ones on
                                            ' OtroPagoEntity.
                                            For Each ELEMENTO_2 As XmlElement In ELEMENTO_1.GetElementsByTagName("nomina12:SubsidioAlEmpleo")
                                                Select Case ELEMENTO_2.Name
                                                    Case "nomina12:SubsidioAlEmpleo"
                                                        Dim SubsidioAlEmpleoEntity As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity

                                                        For Each PARAMETRO As XmlAttribute In ELEMENTO_2.Attributes
                                                            Select Case PARAMETRO.Name.ToLower
                                                                Case "subsidiocausado"
                                                                    SubsidioAlEmpleoEntity.SubsidioCausado = CDec(PARAMETRO.Value)
                                                            End Select
                                                        Next
                                                        OtroPagoEntity.SubsidioAlEmpleo = SubsidioAlEmpleoEntity 'asignamos a OtroPagoEntity

                                                End Select
                                            Next

                                            For Each ELEMENTO_2 As XmlElement In ELEMENTO_1.GetElementsByTagName("nomina12:CompensacionSaldosAFavor")
                                                Select Case ELEMENTO_2.Name
                                                    Case "nomina12:CompensacionSaldosAFavor"
                                                        Dim compensacionEntity As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                                        For Each PARAMETRO As XmlAttribute In ELEMENTO_2.Attributes
                                                            Select Case PARAMETRO.Name.ToLower
                                                                Case "saldoafavor"
                                                                    ' Only RemanenteSalFav goes through CDec;
                                                                    ' SaldoAFavor and Año are stored from the raw
                                                                    ' attribute text. The "año" case matches only the
                                                                    ' name spelled with ñ.
                                                                    compensacionEntity.SaldoAFavor = PARAMETRO.Value
                                                                Case "año"
                                                                    compensacionEntity.Año = PARAMETRO.Value
                                                                Case "remanentesalfav"
                                                                    compensacionEntity.RemanenteSalFav = CDec(PARAMETRO.Value)
                                                            End Select
                                                        Next
                                                        OtroPagoEntity.CompensacionSaldosAFavor = compensacionEntity
                                                End Select
                                            Next

                                            ' Each OtroPago is added once its optional children
                                            ' are attached, which keeps document order.
                                            otrosPagos.Add(OtroPagoEntity)
                                    End Select
                                Next
                                Nomina.OtrosPagos = otrosPagos
                        End Select
                    Next
                    ' Incapacidades mirrors OtrosPagos: the section's own attributes are not read,
                    ' and each Incapacidad child becomes one entry in a new list assigned to
                    ' Nomina.Incapacidades.
                    For Each ELEMENTO As XmlElement In Complemento.GetElementsByTagName("nomina12:Incapacidades")
                        Select Case ELEMENTO.Name
                            Case "nomina12:Incapacidades"
                                Dim incapacidades As New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                                For Each ELEMENTO_1 As XmlElement In ELEMENTO.GetElementsByTagName("nomina12:Incapacidad")
                                    Select Case ELEMENTO_1.Name
                                        Case "nomina12:Incapacidad"
                                            Dim IncapacidadEntity As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity
                                            For Each PARAMETRO As XmlAttribute In ELEMENTO_1.Attributes
                                                Select Case PARAMETRO.Name.ToLower
                                                    Case "diasincapacidad"
                                                        ' CInt rounds fractional day counts to the nearest
                                                        ' even number and throws on empty text.
                                                        ' ImporteMonetario goes through CDec instead.
                                                        IncapacidadEntity.DiasIncapacidad = CInt(PARAMETRO.Value)
                                                    Case "tipoincapacidad"
                                                        IncapacidadEntity.TipoIncapacidad = PARAMETRO.Value
                                                    Case "importemonetario"
                                                        IncapacidadEntity.ImporteMonetario = CDec(PARAMETRO.Value)
                                                End Select
                                            Next
                                            incapacidades.Add(IncapacidadEntity)
                                    End Select
                                Next
                                Nomina.Incapacidades = incapacidades
                        End Select
                    Next

                    ' The entity is added even when some sections were absent. Those properties
                    ' keep the values a new NominaEntity starts with, while each section that is
                    ' present is replaced with a freshly built object.
                    result.Add(Nomina)
                End If
            Next

            ' Reached only when Any was not Nothing. The list may be empty if no complement
            ' carried the nomina12:Nomina name.
            Return result
        Catch ex As Exception

            ' Any failure is rethrown here as a plain Exception, whether it is a late-binding
            ' error on Comprobante, a failed CDec, CDate or CInt conversion, or an item in Any
            ' that is not an XmlElement. The new message is the original message, a line break and
            ' the original stack trace. Callers see only that combined text and receive no partial
            ' list.
            Throw New Exception(ex.Message + vbNewLine + ex.StackTrace)
        End Try
        'FIN 3.3
    End Function
End Class
End Namespace
