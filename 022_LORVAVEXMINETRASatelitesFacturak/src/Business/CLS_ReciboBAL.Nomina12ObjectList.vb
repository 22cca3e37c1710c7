' Turns the payroll complement XML inside a loaded `Comprobante` into `NominaEntity` objects, one
' per top-level `nomina12:Nomina` element found in `Complemento.Any`. `CreateNomina12Object_List`
' walks each Nomina element and reads its attributes. It then looks up each known child section by
' qualified tag name (Emisor, Receptor, Percepciones, Deducciones, OtrosPagos, Incapacidades) and
' copies that section's attributes into the matching CFDLib entity. Attribute names are compared
' after lower-casing, and attributes not listed in a `Select Case` are ignored. Any exception is
' rethrown as a plain `Exception` whose message carries the original message and stack trace.
Imports System.Collections.Generic
Imports System.Xml

Imports CFDLib.General

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.General
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Logistica

Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports CFDLib.Entities

Namespace Business

    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' The `Ds` argument is not read anywhere in this body; only `Comprobante` drives the
        ''' result. It returns Nothing when `Complemento.Any` is Nothing or empty, but an empty list
        ''' when `Any` has elements and none is named `nomina12:Nomina`, so callers must handle
        ''' both. A Nothing `Complemento` raises a `NullReferenceException`, which the `Catch` below
        ''' rewraps.
        ''' </summary>
        Private Function CreateNomina12Object_List(ByVal Ds As DataSet, ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)

            Try
                ' The list is built before the emptiness checks, but those early exits return
                ' Nothing rather than this empty list.
                Dim res As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)

                If Comprobante.Complemento.Any Is Nothing Then
                    Return Nothing
                End If

                If Comprobante.Complemento.Any.Count = 0 Then
                    Return Nothing
                End If

                ' Only the direct entries of `Any` are tested. A Nomina element nested deeper
                ' inside another complement element is not found. Two Nomina elements in `Any`
                ' give two entries in `res`, in document order.
                For Each el As XmlElement In Comprobante.Complemento.Any
                    ' The match is on the qualified name, prefix included. An element in the same
                    ' namespace written with another prefix, or with none, is skipped.
                    If el.Name = "nomina12:Nomina" Then
                        Dim nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

                        ' Every attribute section follows this pattern. The name is lower-cased so
                        ' `TipoNomina`, `tiponomina` and `TIPONOMINA` all land in the same
                        ' property. The value is assigned exactly as read from the XML. `ToLower`
                        ' uses the current culture, so under a culture with special casing rules a
                        ' name such as `IngresoAcumulable` may not lower-case to the listed key
                        ' and would be skipped.
                        For Each ChildNode As XmlAttribute In el.Attributes
                            Select Case ChildNode.Name.ToLower
                                Case "version"
                                    nomina.Version = ChildNode.Value
                                Case "tiponomina"
                                    nomina.TipoNomina = ChildNode.Value
                                Case "totalpercepciones"
                                    nomina.TotalPercepciones = ChildNode.Value
                                Case "totaldeducciones"
                                    nomina.TotalDeducciones = ChildNode.Value
                                Case "totalotrospagos"
                                    nomina.TotalOtrosPagos = ChildNode.Value
                                Case "numdiaspagados"
                                    nomina.NumDiasPagados = ChildNode.Value
                                Case "fechainicialpago"
                                    nomina.FechaInicialPago = ChildNode.Value
                                Case "fechafinalpago"
                                    nomina.FechaFinalPago = ChildNode.Value
                                Case "fechapago"
                                    nomina.FechaPago = ChildNode.Value
                            End Select
                        Next

                        ' `GetElementsByTagName` returns every descendant with this name, not just
                        ' direct children. If several Emisor elements exist, each overwrites
                        ' `nomina.Emisor`, and the last one in document order remains. With none,
                        ' `nomina.Emisor` keeps whatever the entity sets by default.
                        For Each ChildNode As XmlElement In el.GetElementsByTagName("nomina12:Emisor")
                            If ChildNode.Name = "nomina12:Emisor" Then
                                Dim tmp As New CFDLib.Entities.Complementos.Nomina12.EmisorEntity

                                For Each node As XmlAttribute In ChildNode.Attributes
                                    Select Case node.Name.ToLower
                                        Case "curp"
                                            tmp.Curp = node.Value
                                        Case "rfcpatronorigen"
                                            tmp.RfcPatronOrigen = node.Value
                                        Case "registropatronal"
                                            tmp.RegistroPatronal = node.Value
                                    End Select
                                Next

                                ' The EntidadSNCF attributes are parsed into a separate object
                                ' `tmp2`, and then copied field by field into the emisor's own
                                ' `EntidadSNCF` instance. So that instance must already exist on a
                                ' new `EmisorEntity`. With several EntidadSNCF elements, the
                                ' values of the last one remain.
                                For Each ChelLNode As XmlElement In ChildNode.GetElementsByTagName("nomina12:EntidadSNCF")
                                    If ChelLNode.Name <> "nomina12:EntidadSNCF" Then Continue For

                                    Dim tmp2 As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity

                                    For Each node As XmlAttribute In ChelLNode.Attributes
                                        Select Case node.Name.ToLower
                                            Case "origenrecurso"
                                                tmp2.OrigenRecurso = node.Value
                                            Case "montorecursopropio"
                                                tmp2.MontoRecursoPropio = node.Value
                                        End Select
                                    Next

                                    ' Only these two fields are copied. If an attribute was
                                    ' absent, its default in `tmp2` overwrites any earlier value
                                    ' in `tmp.EntidadSNCF`.
                                    tmp.EntidadSNCF.OrigenRecurso = tmp2.OrigenRecurso
                                    tmp.EntidadSNCF.MontoRecursoPropio = tmp2.MontoRecursoPropio
                                Next

                                ' Assigned inside the loop, so a later matching Emisor element
                                ' replaces this one.
                                nomina.Emisor = tmp
                            End If
                        Next

                        ' Same descendant lookup as Emisor: one `ReceptorEntity` is built per
                        ' Receptor element, and the last one is kept on `nomina.Receptor`.
                        For Each ChildNode As XmlElement In el.GetElementsByTagName("nomina12:Receptor")
                            If ChildNode.Name = "nomina12:Receptor" Then
                                Dim receptor As New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity

                                For Each node As XmlAttribute In ChildNode.Attributes

                                    Select Case node.Name.ToLower
                                        Case "curp"
                                            receptor.Curp = node.Value
                                        Case "numseguridadsocial"
                                            receptor.NumSeguridadSocial = node.Value
                                        Case "fechainiciorellaboral"
                                            receptor.FechaInicioRelLaboral = node.Value
                                        ' The key carries the diaeresis, as produced by
                                        ' lower-casing `Antigüedad`. A plain "antiguedad"
                                        ' attribute would fall through unmatched.
                                        Case "antigüedad"
                                            receptor.Antigüedad = node.Value
                                        Case "tipocontrato"
                                            receptor.TipoContrato = node.Value
                                        Case "sindicalizado"
                                            receptor.Sindicalizado = node.Value
                                        Case "tipojornada"
                                            receptor.TipoJornada = node.Value
                                        Case "tiporegimen"
                                            receptor.TipoRegimen = node.Value
                                        Case "numempleado"
                                            receptor.NumEmpleado = node.Value
                                        Case "departamento"
                                            receptor.Departamento = node.Value
                                        Case "puesto"
                                            receptor.Puesto = node.Value
                                        Case "riesgopuesto"
                                            receptor.RiesgoPuesto = node.Value
                                        Case "periodicidadpago"
                                            receptor.PeriodicidadPago = node.Value
                                        Case "banco"
                                            receptor.Banco = node.Value
                                        Case "cuentabancaria"
                                            receptor.CuentaBancaria = node.Value
                                        Case "salariobasecotapor"
                                            receptor.SalarioBaseCotApor = node.Value
                                        Case "salariodiariointegrado"
                                            receptor.SalarioDiarioIntegrado = node.Value
                                        Case "claveentfed"
                                            receptor.ClaveEntFed = node.Value
                                    End Select
                                Next

                                ' A fresh list is built for each Receptor, so subcontracting
                                ' entries from one Receptor never leak into another.
                                Dim SubContrataciones As New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                ' Each SubContratacion descendant adds one entry. For example, two
                                ' elements with `PorcentajeTiempo` 60 and 40 give a list of two,
                                ' in document order.
                                For Each ChildNode2 As XmlElement In ChildNode.GetElementsByTagName("nomina12:SubContratacion")
                                    If ChildNode2.Name <> "nomina12:SubContratacion" Then Continue For

                                    Dim tmp As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
                                    For Each node As XmlAttribute In ChildNode2.Attributes
                                        Select Case node.Name.ToLower
                                            Case "rfclabora"
                                                tmp.RfcLabora = node.Value
                                            Case "porcentajetiempo"
                                                tmp.PorcentajeTiempo = node.Value
                                        End Select
                                    Next
                                    SubContrataciones.Add(tmp)
                                Next
                                ' Always assigned, even when empty, so
                                ' `receptor.SubContrataciones` is never left unset after a
                                ' Receptor is parsed.
                                receptor.SubContrataciones = SubContrataciones

                                nomina.Receptor = receptor
                            End If
                        Next

                        ' One `PercepcionesEntity` is built per Percepciones element, and the last
                        ' one wins on `nomina.Percepciones`. Its `Percepciones` list is created
                        ' before any child is read, so it exists even when there are no Percepcion
                        ' children.
                        For Each ChildNode As XmlElement In el.GetElementsByTagName("nomina12:Percepciones")
                            If ChildNode.Name = "nomina12:Percepciones" Then
                                Dim Percepciones As New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity

                                Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)

                                For Each node As XmlAttribute In ChildNode.Attributes
                                    Select Case node.Name.ToLower
                                        Case "totalsueldos"
                                            Percepciones.TotalSueldos = node.Value
                                        Case "totalseparacionindemnizacion"
                                            Percepciones.TotalSeparacionIndemnizacion = node.Value
                                        Case "totaljubilacionpensionretiro"
                                            Percepciones.TotalJubilacionPensionRetiro = node.Value
                                        Case "totalgravado"
                                            Percepciones.TotalGravado = node.Value
                                        Case "totalexento"
                                            Percepciones.TotalExento = node.Value
                                    End Select
                                Next

                                ' The exact-name match separates `nomina12:Percepcion` from the
                                ' parent tag `nomina12:Percepciones`. Each match adds one
                                ' `PercepcionEntity`, in document order.
                                For Each ChildNode2 As XmlElement In ChildNode.GetElementsByTagName("nomina12:Percepcion")
                                    If ChildNode2.Name = "nomina12:Percepcion" Then
                                        Dim tmp As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity

                                        ' Created up front so `Add` below always has a list. A
                                        ' percepción with no HorasExtra children keeps an empty
                                        ' list instead of Nothing.
                                        tmp.HorasExtra = New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)

                                        For Each node As XmlAttribute In ChildNode2.Attributes
                                            Select Case node.Name.ToLower
                                                Case "tipopercepcion"
                                                    tmp.TipoPercepcion = node.Value
                                                Case "clave"
                                                    tmp.Clave = node.Value
                                                Case "concepto"
                                                    tmp.Concepto = node.Value
                                                Case "importegravado"
                                                    tmp.ImporteGravado = node.Value
                                                Case "importeexento"
                                                    tmp.ImporteExento = node.Value
                                            End Select
                                        Next

                                        ' AccionesOTitulos is single-valued on the entity. With
                                        ' several such descendants, only the last one's values
                                        ' remain on `tmp.AccionesOTitulos`.
                                        For Each ChildNode3 As XmlElement In ChildNode2.GetElementsByTagName("nomina12:AccionesOTitulos")
                                            If ChildNode3.Name = "nomina12:AccionesOTitulos" Then
                                                Dim tmp2 As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity

                                                For Each node As XmlAttribute In ChildNode3.Attributes
                                                    Select Case node.Name.ToLower
                                                        Case "valormercado"
                                                            tmp2.ValorMercado = node.Value
                                                        Case "precioalotorgarse"
                                                            tmp2.PrecioAlOtorgarse = node.Value
                                                    End Select
                                                Next

                                                tmp.AccionesOTitulos = tmp2
                                            End If
                                        Next

                                        ' Each HorasExtra element becomes its own entry. For
                                        ' example, a percepción with HorasExtra for 2 days and 1
                                        ' day yields a `HorasExtra` list of two items. The
                                        ' attribute also named `HorasExtra` is read into the
                                        ' item's own `HorasExtra` field.
                                        For Each ChildNode3 As XmlElement In ChildNode2.GetElementsByTagName("nomina12:HorasExtra")
                                            If ChildNode3.Name = "nomina12:HorasExtra" Then
                                                Dim tmp2 As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity

                                                For Each node As XmlAttribute In ChildNode3.Attributes
                                                    Select Case node.Name.ToLower
                                                        Case "dias"
                                                            tmp2.Dias = node.Value
                                                        Case "tipohoras"
                                                            tmp2.TipoHoras = node.Value
                                                        Case "horasextra"
                                                            tmp2.HorasExtra = node.Value
                                                        Case "importepagado"
                                                            tmp2.ImportePagado = node.Value
                                                    End Select
                                                Next
                                                ' The item is appended to the percepción being
                                                ' built, not to the parent Percepciones object.
                                                tmp.HorasExtra.Add(tmp2)
                                            End If
                                        Next
                                        ' The percepción is added only after its AccionesOTitulos
                                        ' and HorasExtra children have been attached.
                                        Percepciones.Percepciones.Add(tmp)
                                    End If
                                Next


                                ' Searched among all descendants of Percepciones; a single value
                                ' is kept, and the last match overwrites earlier ones.
                                For Each ChildNode2 As XmlElement In ChildNode.GetElementsByTagName("nomina12:JubilacionPensionRetiro")
                                    If ChildNode2.Name = "nomina12:JubilacionPensionRetiro" Then
                                        Dim tmp As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity

                                        For Each node As XmlAttribute In ChildNode2.Attributes
                                            Select Case node.Name.ToLower
                                                Case "totalunaexhibicion"
                                                    tmp.TotalUnaExhibicion = node.Value
                                                Case "totalparcialidad"
                                                    tmp.TotalParcialidad = node.Value
                                                Case "montodiario"
                                                    tmp.MontoDiario = node.Value
                                                Case "ingresoacumulable"
                                                    tmp.IngresoAcumulable = node.Value
                                                Case "ingresonoacumulable"
                                                    tmp.IngresoNoAcumulable = node.Value
                                            End Select
                                        Next
                                        Percepciones.JubilacionPensionRetiro = tmp
                                    End If
                                Next

                                ' Same single-value rule as JubilacionPensionRetiro: the last
                                ' SeparacionIndemnizacion found under Percepciones is the one
                                ' stored.
                                For Each ChildNode2 As XmlElement In ChildNode.GetElementsByTagName("nomina12:SeparacionIndemnizacion")
                                    If ChildNode2.Name = "nomina12:SeparacionIndemnizacion" Then
                                        Dim tmp As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity

                                        For Each node As XmlAttribute In ChildNode2.Attributes
                                            Select Case node.Name.ToLower
                                                Case "totalpagado"
                                                    tmp.TotalPagado = node.Value
                                                ' The key includes "ñ", matching `NumAñosServicio`
                                                ' after lower-casing. A spelling without it is
                                                ' ignored.
                                                Case "numañosservicio"
                                                    tmp.NumAñosServicio = node.Value
                                                Case "ultimosueldomensord"
                                                    tmp.UltimoSueldoMensOrd = node.Value
                                                Case "ingresoacumulable"
                                                    tmp.IngresoAcumulable = node.Value
                                                Case "ingresonoacumulable"
                                                    tmp.IngresoNoAcumulable = node.Value
                                            End Select
                                        Next
                                        Percepciones.SeparacionIndemnizacion = tmp
                                    End If
                                Next

                                ' Assigned inside the loop, so only the last Percepciones element
                                ' survives on `nomina`.
                                nomina.Percepciones = Percepciones
                            End If
                        Next

                        ' When the Nomina has no Deducciones element, `nomina.Deducciones` is
                        ' never assigned and keeps its default.
                        For Each ChildNode As XmlElement In el.GetElementsByTagName("nomina12:Deducciones")
                            If ChildNode.Name <> "nomina12:Deducciones" Then Continue For

                            Dim Deducciones As New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity
                            ' Initialised before reading children, so a Deducciones element with
                            ' no Deduccion children still gives an empty list.
                            Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)

                            For Each node As XmlAttribute In ChildNode.Attributes
                                Select Case node.Name.ToLower
                                    Case "totalotrasdeducciones"
                                        Deducciones.TotalOtrasDeducciones = node.Value
                                    Case "totalimpuestosretenidos"
                                        Deducciones.TotalImpuestosRetenidos = node.Value
                                End Select
                            Next

                            ' Exact-name match keeps `nomina12:Deduccion` distinct from
                            ' `nomina12:Deducciones`. Each Deduccion found adds one entry.
                            For Each ChildNode2 As XmlElement In ChildNode.GetElementsByTagName("nomina12:Deduccion")
                                If ChildNode2.Name = "nomina12:Deduccion" Then
                                    Dim tmp As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity

                                    For Each node As XmlAttribute In ChildNode2.Attributes
                                        Select Case node.Name.ToLower
                                            Case "tipodeduccion"
                                                tmp.TipoDeduccion = node.Value
                                            Case "clave"
                                                tmp.Clave = node.Value
                                            Case "concepto"
                                                tmp.Concepto = node.Value
                                            Case "importe"
                                                tmp.Importe = node.Value
                                        End Select
                                    Next
                                    Deducciones.Deducciones.Add(tmp)
                                End If
                            Next


                            ' Set per Deducciones element; a second Deducciones element would
                            ' replace the first one's list.
                            nomina.Deducciones = Deducciones
                        Next

                        ' OtrosPagos has no attributes read here. Only its OtroPago descendants
                        ' are collected, into a list built per OtrosPagos element.
                        For Each ChildNode As XmlElement In el.GetElementsByTagName("nomina12:OtrosPagos")
                            If ChildNode.Name <> "nomina12:OtrosPagos" Then Continue For

                            Dim OtroPago As New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)

                            ' Every OtroPago adds one entry, including one with no recognised
                            ' attributes, which is added with all fields at their defaults.
                            For Each ChildNode2 As XmlElement In ChildNode.GetElementsByTagName("nomina12:OtroPago")
                                If ChildNode2.Name <> "nomina12:OtroPago" Then Continue For

                                Dim tmp As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity

                                For Each node As XmlAttribute In ChildNode2.Attributes
                                    Select Case node.Name.ToLower
                                        Case "tipootropago"
                                            tmp.TipoOtroPago = node.Value
                                        Case "clave"
                                            tmp.Clave = node.Value
                                        Case "concepto"
                                            tmp.Concepto = node.Value
                                        Case "importe"
                                            tmp.Importe = node.Value
                                    End Select
                                Next

                                ' SubsidioAlEmpleo is single-valued on `OtroPagoEntity`, so only
                                ' the last matching descendant's `SubsidioCausado` is kept.
                                For Each ChildNode3 As XmlElement In ChildNode2.GetElementsByTagName("nomina12:SubsidioAlEmpleo")
                                    If ChildNode3.Name = "nomina12:SubsidioAlEmpleo" Then
                                        Dim tmp2 As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity

                                        For Each node As XmlAttribute In ChildNode3.Attributes
                                            Select Case node.Name.ToLower
                                                Case "subsidiocausado"
                                                    tmp2.SubsidioCausado = node.Value
                                            End Select
                                        Next
                                        tmp.SubsidioAlEmpleo = tmp2
                                    End If
                                Next


                                ' The "año" key relies on lower-casing `Año`; the last
                                ' CompensacionSaldosAFavor under this OtroPago is the one stored.
                                For Each ChildNode3 As XmlElement In ChildNode2.GetElementsByTagName("nomina12:CompensacionSaldosAFavor")
                                    If ChildNode3.Name = "nomina12:CompensacionSaldosAFavor" Then
                                        Dim tmp2 As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity

                                        For Each node As XmlAttribute In ChildNode3.Attributes
                                            Select Case node.Name.ToLower
                                                Case "saldoafavor"
                                                    tmp2.SaldoAFavor = node.Value
                                                Case "año"
                                                    tmp2.Año = node.Value
                                                Case "remanentesalfav"
                                                    tmp2.RemanenteSalFav = node.Value
                                            End Select
                                        Next
                                        tmp.CompensacionSaldosAFavor = tmp2
                                    End If
                                Next

                                ' Added after both optional child sections are parsed. When one is
                                ' absent, the matching property keeps its default.
                                OtroPago.Add(tmp)
                            Next

                            ' When no OtrosPagos element exists, this line never runs and
                            ' `nomina.OtrosPagos` stays at its default rather than an empty list.
                            nomina.OtrosPagos = OtroPago
                        Next

                        ' Same pattern as OtrosPagos: a list is created per Incapacidades element,
                        ' and the property is only set when such an element is present.
                        For Each ChildNode As XmlElement In el.GetElementsByTagName("nomina12:Incapacidades")
                            If ChildNode.Name <> "nomina12:Incapacidades" Then Continue For

                            Dim Incapacidad As New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)

                            ' Exact-name match keeps `nomina12:Incapacidad` distinct from
                            ' `nomina12:Incapacidades`. For example, three Incapacidad children
                            ' give a list of three entries.
                            For Each ChildNode2 As XmlElement In ChildNode.GetElementsByTagName("nomina12:Incapacidad")
                                If ChildNode2.Name <> "nomina12:Incapacidad" Then Continue For

                                Dim tmp As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity

                                For Each node As XmlAttribute In ChildNode2.Attributes
                                    Select Case node.Name.ToLower
                                        Case "diasincapacidad"
                                            tmp.DiasIncapacidad = node.Value
                                        Case "tipoincapacidad"
                                            tmp.TipoIncapacidad = node.Value
                                        Case "importemonetario"
                                            tmp.ImporteMonetario = node.Value
                                    End Select
                                Next
                                Incapacidad.Add(tmp)
                            Next

                            nomina.Incapacidades = Incapacidad
                        Next

                        ' The Nomina is appended only after all its sections have been read, so
                        ' list entries follow the order of the Nomina elements in `Any`.
                        res.Add(nomina)
                    End If
                Next

                ' At least one element was in `Any` to reach this point, but the list may still be
                ' empty if none of them is a `nomina12:Nomina` element.
                Return res

            Catch ex As Exception
                ' The new exception has no `InnerException` and a different type. Callers see only
                ' the combined text of the original message and stack trace, so they cannot catch
                ' by the original exception type.
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Function

    End Class

End Namespace
