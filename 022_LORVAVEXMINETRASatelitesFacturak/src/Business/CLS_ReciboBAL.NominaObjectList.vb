' Converts the payroll complement of a parsed cfdv3_2.Comprobante into a list of NominaEntity
' objects. CreateNominaObject_List walks the raw XML elements in Comprobante.Complemento.Any. For
' each nomina:Nomina element, it copies that element's attributes into a NominaEntity, then builds
' the deductions, perceptions, incapacities and overtime children from the element's descendants.
' Attribute names are matched case-insensitively through ToLower, while element names must match
' their exact prefixed form. No state is kept between calls, and any failure is raised again as a
' plain Exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityDao
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDLib.Entities
Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Returns one NominaEntity per nomina:Nomina element, in document order. The list is empty
        ''' when the complement holds only other elements, but Nothing is returned when the
        ''' complement has no elements at all, so callers must check for both.
        ''' </summary>
        Public Function CreateNominaObject_List(FileName As String, Comprobante As cfdv3_2.Comprobante) As List(Of NominaEntity)
            Try

                Dim Nominas As List(Of NominaEntity) = New List(Of NominaEntity)

                ' An absent or empty Any array gives Nothing rather than an empty list.
                ' Complemento itself is dereferenced here, so a Comprobante without it raises an
                ' error that the Catch below wraps again.
                If Comprobante.Complemento.Any Is Nothing OrElse Comprobante.Complemento.Any.Count = 0 Then
                    Return Nothing
                End If

                ' Each entry is one top-level complement element, and only the payroll ones are
                ' turned into entities.
                For Each element As Xml.XmlElement In Comprobante.Complemento.Any


                    ' The comparison is exact and case-sensitive on the qualified name. It matches
                    ' only when the document binds the payroll namespace to the prefix nomina, so
                    ' an element written with another prefix is skipped.
                    If element.Name = "nomina:Nomina" Then
                        Dim Nomina As NominaEntity = New NominaEntity
                        ' Attributes whose lowercased name matches no case are ignored. Each value
                        ' is assigned as the raw attribute text, so a missing attribute leaves
                        ' that property at whatever NominaEntity starts with.
                        For Each elementAtribute As Xml.XmlAttribute In element.Attributes
                            Select Case elementAtribute.Name.ToLower
                                Case "version"
                                    Nomina.Version = elementAtribute.Value

                                Case "antiguedad"
                                    Nomina.Antiguedad = elementAtribute.Value


                                Case "banco"
                                    Nomina.Banco = elementAtribute.Value


                                Case "clabe"
                                    Nomina.Clabe = elementAtribute.Value


                                Case "curp"
                                    Nomina.Curp = elementAtribute.Value


                                Case "departamento"
                                    Nomina.Departamento = elementAtribute.Value


                                Case "fechafinalpago"
                                    Nomina.FechaFinalPago = elementAtribute.Value


                                Case "fechainicialpago"
                                    Nomina.FechaInicialPago = elementAtribute.Value


                                Case "fechainiciorellaboral"
                                    Nomina.FechaInicioRelLaboral = elementAtribute.Value


                                Case "fechapago"
                                    Nomina.FechaPago = elementAtribute.Value


                                Case "numdiaspagados"
                                    Nomina.NumDiasPagados = elementAtribute.Value


                                Case "numempleado"
                                    Nomina.NumEmpleado = elementAtribute.Value


                                Case "numseguridadsocial"
                                    Nomina.NumSeguridadSocial = elementAtribute.Value


                                Case "periodicidadpago"
                                    Nomina.PeriodicidadPago = elementAtribute.Value


                                Case "puesto"
                                    Nomina.Puesto = elementAtribute.Value


                                Case "registropatronal"
                                    Nomina.RegistroPatronal = elementAtribute.Value


                                Case "riesgopuesto"
                                    Nomina.RiesgoPuesto = elementAtribute.Value


                                Case "salariobasecotapor"
                                    ' The attribute salariobasecotapor feeds the property
                                    ' SalarioBaseCotApoor. Renaming either side breaks this
                                    ' mapping silently, because unmatched attributes fall through
                                    ' the Select without error.
                                    Nomina.SalarioBaseCotApoor = elementAtribute.Value


                                Case "salariodiariointegrado"
                                    Nomina.SalarioDiarioIntegrado = elementAtribute.Value


                                Case "tipocontrato"
                                    Nomina.TipoContrato = elementAtribute.Value


                                Case "tipojornada"
                                    Nomina.TipoJornada = elementAtribute.Value

                                Case "tiporegimen"
                                    Nomina.TipoRegimen = elementAtribute.Value

                            End Select
                        Next


                        ' GetElementsByTagName searches all descendants, not only direct children.
                        ' If more than one Deducciones element is found, each one builds a fresh
                        ' DeduccionesEntity, and the last one assigned below replaces the earlier
                        ' ones.
                        For Each element1 As Xml.XmlElement In element.GetElementsByTagName("nomina:Deducciones")
                            If element1.Name = "nomina:Deducciones" Then
                                Dim DeduccionesEntity As DeduccionesEntity = New DeduccionesEntity
                                ' The list is created before any Deduccion is read, so a
                                ' Deducciones element with no children still yields an entity with
                                ' an empty list rather than Nothing.
                                DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)
                                For Each element1Atribute As Xml.XmlAttribute In element1.Attributes
                                    Select Case element1Atribute.Name.ToLower
                                        Case "totalexento"
                                            DeduccionesEntity.TotalExento = element1Atribute.Value

                                        Case "totalgravado"
                                            DeduccionesEntity.TotalGravado = element1Atribute.Value

                                    End Select
                                Next

                                ' Searching inside element1 rather than the whole Nomina node
                                ' keeps each Deduccion attached to its own Deducciones container.
                                For Each element2 As Xml.XmlElement In element1.GetElementsByTagName("nomina:Deduccion")
                                    If element2.Name = "nomina:Deduccion" Then
                                        Dim DeduccionEntity As DeduccionEntity = New DeduccionEntity
                                        For Each element2Atribute As Xml.XmlAttribute In element2.Attributes
                                            Select Case element2Atribute.Name.ToLower
                                                Case "clave"
                                                    DeduccionEntity.Clave = element2Atribute.Value

                                                Case "concepto"
                                                    DeduccionEntity.Concepto = element2Atribute.Value

                                                Case "importeexento"
                                                    DeduccionEntity.ImporteExento = element2Atribute.Value

                                                Case "importegravado"
                                                    DeduccionEntity.ImporteGravado = element2Atribute.Value

                                                Case "tipodeduccion"
                                                    DeduccionEntity.TipoDeduccion = element2Atribute.Value

                                            End Select
                                        Next

                                        DeduccionesEntity.DeduccionEntity.Add(DeduccionEntity)
                                    End If
                                Next
                                ' Set only when a Deducciones element exists; otherwise the
                                ' property keeps the NominaEntity default.
                                Nomina.DeduccionesEntity = DeduccionesEntity
                            End If
                        Next

                        ' Perceptions follow the deductions pattern: container totals first, then
                        ' one PercepcionEntity per nomina:Percepcion descendant. The last
                        ' container found replaces any earlier one.
                        For Each element1 As Xml.XmlElement In element.GetElementsByTagName("nomina:Percepciones")
                            If element1.Name = "nomina:Percepciones" Then
                                Dim PercepcionesEntity As PercepcionesEntity = New PercepcionesEntity
                                ' Created before the children are read, so an empty Percepciones
                                ' container yields an empty PersepcionEntity list.
                                PercepcionesEntity.PersepcionEntity = New List(Of PercepcionEntity)
                                For Each element1Atribute As Xml.XmlAttribute In element1.Attributes
                                    Select Case element1Atribute.Name.ToLower
                                        Case "totalexento"
                                            PercepcionesEntity.TotalExento = element1Atribute.Value

                                        Case "totalgravado"
                                            PercepcionesEntity.TotalGravado = element1Atribute.Value

                                    End Select
                                Next

                                For Each element2 As Xml.XmlElement In element1.GetElementsByTagName("nomina:Percepcion")
                                    If element2.Name = "nomina:Percepcion" Then
                                        Dim PercepcionEntity As PercepcionEntity = New PercepcionEntity
                                        For Each element2Atribute As Xml.XmlAttribute In element2.Attributes
                                            Select Case element2Atribute.Name.ToLower
                                                Case "clave"
                                                    PercepcionEntity.Clave = element2Atribute.Value

                                                Case "concepto"
                                                    PercepcionEntity.Concepto = element2Atribute.Value

                                                Case "importeexento"
                                                    PercepcionEntity.ImporteExento = element2Atribute.Value

                                                Case "importegravado"
                                                    PercepcionEntity.ImporteGravado = element2Atribute.Value

                                                Case "tipopercepcion"
                                                    PercepcionEntity.TipoPercepcion = element2Atribute.Value

                                            End Select
                                        Next

                                        PercepcionesEntity.PersepcionEntity.Add(PercepcionEntity)
                                    End If
                                Next
                                ' Set only when a Percepciones element exists, so a payroll node
                                ' without one leaves the property at its default.
                                Nomina.PercepcionesEntity = PercepcionesEntity
                            End If
                        Next

                        ' No attributes are read from the Incapacidades container itself; only its
                        ' nomina:Incapacidad descendants are mapped.
                        For Each element1 As Xml.XmlElement In element.GetElementsByTagName("nomina:Incapacidades")
                            If element1.Name = "nomina:Incapacidades" Then

                                Dim IncapacidadesEntity As List(Of IncapacidadEntity) = New List(Of IncapacidadEntity)
                                For Each element2 As Xml.XmlElement In element1.GetElementsByTagName("nomina:Incapacidad")
                                    If element2.Name = "nomina:Incapacidad" Then
                                        Dim IncapacidadEntity As IncapacidadEntity = New IncapacidadEntity
                                        For Each element2Atribute As Xml.XmlAttribute In element2.Attributes
                                            Select Case element2Atribute.Name.ToLower
                                                Case "descuento"
                                                    IncapacidadEntity.Descuento = element2Atribute.Value

                                                Case "diasincapacidad"
                                                    IncapacidadEntity.DiasIncapacidad = element2Atribute.Value

                                                Case "tipoincapacidad"
                                                    IncapacidadEntity.TipoIncapacidad = element2Atribute.Value

                                            End Select
                                        Next

                                        IncapacidadesEntity.Add(IncapacidadEntity)
                                    End If
                                Next
                                ' A present but empty Incapacidades element still assigns an empty
                                ' list here. Overtime below is handled differently and leaves its
                                ' property untouched when nothing is found.
                                Nomina.IncapacidadEntity = IncapacidadesEntity
                            End If
                        Next


                        ' A new list is built for every Nomina node, and it is kept only if it
                        ' ends up non-empty.
                        Dim HorasExtrasEntity As List(Of HoraExtraEntity) = New List(Of HoraExtraEntity)
                        ' HorasExtra is searched across the whole Nomina node, so entries are
                        ' collected wherever they sit among its descendants, including inside
                        ' Percepcion elements.
                        For Each element1 As Xml.XmlElement In element.GetElementsByTagName("nomina:HorasExtra")
                            If element1.Name = "nomina:HorasExtra" Then
                                Dim HoraExtraEntity As HoraExtraEntity = New HoraExtraEntity
                                For Each element1Atribute As Xml.XmlAttribute In element1.Attributes
                                    Select Case element1Atribute.Name.ToLower
                                        Case "dias"
                                            ' Dias is parsed through Decimal, so a value written
                                            ' with decimals such as "2.0" still converts. CDec
                                            ' parses using the current culture. Convert.ToInt32 on
                                            ' a Decimal rounds to the nearest integer, with ties
                                            ' going to the even number, so "2.5" becomes 2 and
                                            ' "3.5" becomes 4. A non-numeric value throws and ends
                                            ' up in the Catch.
                                            HoraExtraEntity.Dias = Convert.ToInt32(CDec(element1Atribute.Value))

                                        Case "horasextra"
                                            HoraExtraEntity.HorasExtra = element1Atribute.Value

                                        Case "importepagado"
                                            HoraExtraEntity.ImportePagado = element1Atribute.Value

                                        Case "tipohoras"
                                            HoraExtraEntity.TipoHoras = element1Atribute.Value

                                    End Select
                                Next

                                ' One entry is added per HorasExtra element, even if none of its
                                ' attributes matched a case.
                                HorasExtrasEntity.Add(HoraExtraEntity)
                            End If
                        Next

                        ' Assigned only when at least one entry exists, so with no overtime the
                        ' property keeps its default instead of holding an empty list.
                        If HorasExtrasEntity.Count > 0 Then
                            Nomina.HorasExtraEntity = HorasExtrasEntity
                        End If


                        ' Added even when none of its attributes or children matched, so every
                        ' payroll element gives exactly one entry.
                        Nominas.Add(Nomina)
                    End If
                Next
                ' The list holds only payroll entries. Other complement elements in Any contribute
                ' nothing and cause no error.
                Return Nominas
            Catch ex As Exception
                ' The new Exception carries the original message and stack trace joined as text.
                ' The original exception type is not kept and is not set as InnerException, so
                ' callers can only catch Exception and must read the message for details.
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Function

    End Class
End Namespace
