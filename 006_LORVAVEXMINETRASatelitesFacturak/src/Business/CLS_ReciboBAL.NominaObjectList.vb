' Turns the payroll complement of a parsed Comprobante into NominaEntity objects: each
' nomina:Nomina element among Complemento.Any becomes one entity, in the order the elements
' appear. Its attributes are copied by lowercased name, so matching ignores case and unrecognised
' attributes are dropped. Nested Deducciones, Percepciones and Incapacidades groups and HorasExtra
' rows are then read from the element's descendants and attached as child entities. The result is
' Nothing when there are no complement elements, and an empty list when elements exist but none is
' a payroll element. Any exception is rethrown as a plain Exception carrying the original message
' and stack trace.
Imports System.Xml
Imports CFDLib.Entities

Imports EntityObjects = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business

    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Comprobante and its Complemento must be non-Nothing; a missing one raises a
        ''' NullReferenceException inside the Try, which reaches the caller as the wrapped Exception
        ''' built in the Catch.
        ''' </summary>
        Public Function CreateNominaObject_List(ByVal FileName As String, ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of CFDLib.Entities.NominaEntity)

            Try
                Dim NominaList As New List(Of CFDLib.Entities.NominaEntity)
                ' Nothing is returned both when Any is Nothing and when it is empty, so callers
                ' must check for Nothing rather than for an empty list; an empty list only comes
                ' back after the loop below finds no payroll element.
                If Comprobante.Complemento.Any Is Nothing Then
                    Return Nothing
                Else
                    If Comprobante.Complemento.Any.Count = 0 Then
                        Return Nothing
                    End If
                End If

                For Each AnyElement As XmlElement In Comprobante.Complemento.Any
                    ' Name is the qualified name, so the comparison relies on the prefix being
                    ' exactly nomina; an element in the same namespace under another prefix is not
                    ' matched. Complements with any other name are skipped.
                    If AnyElement.Name = "nomina:Nomina" Then
                        Dim Nomina As New NominaEntity
                        For Each Attribute As XmlAttribute In AnyElement.Attributes
                            ' Lowercasing lets FechaPago, fechapago or FECHAPAGO all reach the
                            ' same case; values are assigned as the raw attribute strings, and any
                            ' attribute not listed, including namespace declarations, falls
                            ' through the Select untouched.
                            Select Case Attribute.Name.ToLower

                                Case "version"
                                    Nomina.Version = Attribute.Value

                                Case "antiguedad"
                                    Nomina.Antiguedad = Attribute.Value

                                Case "banco"
                                    Nomina.Banco = Attribute.Value

                                Case "clabe"
                                    Nomina.Clabe = Attribute.Value

                                Case "curp"
                                    Nomina.Curp = Attribute.Value

                                Case "departamento"
                                    Nomina.Departamento = Attribute.Value

                                Case "fechafinalpago"
                                    Nomina.FechaFinalPago = Attribute.Value

                                Case "fechainicialpago"
                                    Nomina.FechaInicialPago = Attribute.Value

                                Case "fechainiciorellaboral"
                                    Nomina.FechaInicioRelLaboral = Attribute.Value

                                Case "fechapago"
                                    Nomina.FechaPago = Attribute.Value

                                Case "numdiaspagados"
                                    Nomina.NumDiasPagados = Attribute.Value

                                Case "numempleado"
                                    Nomina.NumEmpleado = Attribute.Value

                                Case "numseguridadsocial"
                                    Nomina.NumSeguridadSocial = Attribute.Value

                                Case "periodicidadpago"
                                    Nomina.PeriodicidadPago = Attribute.Value

                                Case "puesto"
                                    Nomina.Puesto = Attribute.Value

                                Case "registropatronal"
                                    Nomina.RegistroPatronal = Attribute.Value

                                Case "riesgopuesto"
                                    Nomina.RiesgoPuesto = Attribute.Value

                                Case "salariobasecotapor"
                                    Nomina.SalarioBaseCotApoor = Attribute.Value

                                Case "salariodiariointegrado"
                                    Nomina.SalarioDiarioIntegrado = Attribute.Value

                                Case "tipocontrato"
                                    Nomina.TipoContrato = Attribute.Value

                                Case "tipojornada"
                                    Nomina.TipoJornada = Attribute.Value

                                Case "tiporegimen"
                                    Nomina.TipoRegimen = Attribute.Value

                            End Select
                        Next

                        ' GetElementsByTagName searches all descendants, not only direct children,
                        ' and matches on the qualified name. If the payroll element holds more
                        ' than one Deducciones group, each pass replaces Nomina.DeduccionesEntity,
                        ' so the last one in document order is kept; with none, the property is
                        ' not set here.
                        For Each Deducciones As XmlElement In AnyElement.GetElementsByTagName("nomina:Deducciones")
                            If Deducciones.Name = "nomina:Deducciones" Then
                                Dim DeduccionesEntity As New CFDLib.Entities.DeduccionesEntity
                                ' Creating the list before reading the rows means a Deducciones
                                ' element with no Deduccion rows yields an empty list rather than
                                ' Nothing.
                                DeduccionesEntity.DeduccionEntity = New List(Of CFDLib.Entities.DeduccionEntity)
                                For Each attribute As XmlAttribute In Deducciones.Attributes
                                    Select Case attribute.Name.ToLower
                                        Case "totalexento"
                                            DeduccionesEntity.TotalExento = attribute.Value
                                        Case "totalgravado"
                                            DeduccionesEntity.TotalGravado = attribute.Value
                                    End Select
                                Next
                                ' The search is scoped to this group, so rows are appended in
                                ' document order and none are taken from a sibling group.
                                For Each Deduccion As XmlElement In Deducciones.GetElementsByTagName("nomina:Deduccion")
                                    If Deduccion.Name = "nomina:Deduccion" Then
                                        Dim DeduccionEntity As New CFDLib.Entities.DeduccionEntity
                                        For Each attribute As XmlAttribute In Deduccion.Attributes
                                            Select Case attribute.Name.ToLower
                                                Case "clave"
                                                    DeduccionEntity.Clave = attribute.Value
                                                Case "concepto"
                                                    DeduccionEntity.Concepto = attribute.Value
                                                Case "importeexento"
                                                    DeduccionEntity.ImporteExento = attribute.Value
                                                Case "importegravado"
                                                    DeduccionEntity.ImporteGravado = attribute.Value
                                                Case "tipodeduccion"
                                                    DeduccionEntity.TipoDeduccion = attribute.Value
                                            End Select
                                        Next
                                        DeduccionesEntity.DeduccionEntity.Add(DeduccionEntity)

                                    End If
                                Next
                                Nomina.DeduccionesEntity = DeduccionesEntity
                            End If
                        Next

                        ' Same pattern as the deductions: a descendant search, totals copied from
                        ' the group's own attributes, and the last group winning when several
                        ' exist.
                        For Each Percepciones As XmlElement In AnyElement.GetElementsByTagName("nomina:Percepciones")
                            If Percepciones.Name = "nomina:Percepciones" Then
                                Dim PercepcionesEntity As New CFDLib.Entities.PercepcionesEntity
                                ' Initialised before the rows are read so a group with no
                                ' Percepcion rows still carries an empty PersepcionEntity list.
                                PercepcionesEntity.PersepcionEntity = New List(Of CFDLib.Entities.PercepcionEntity)
                                For Each attribute As XmlAttribute In Percepciones.Attributes
                                    Select Case attribute.Name.ToLower
                                        Case "totalexento"
                                            PercepcionesEntity.TotalExento = attribute.Value
                                        Case "totalgravado"
                                            PercepcionesEntity.TotalGravado = attribute.Value
                                    End Select
                                Next
                                For Each Percepcion As XmlElement In Percepciones.GetElementsByTagName("nomina:Percepcion")
                                    If Percepcion.Name = "nomina:Percepcion" Then
                                        Dim PercepcionEntity As New CFDLib.Entities.PercepcionEntity
                                        For Each attribute As XmlAttribute In Percepcion.Attributes
                                            Select Case attribute.Name.ToLower
                                                Case "clave"
                                                    PercepcionEntity.Clave = attribute.Value
                                                Case "concepto"
                                                    PercepcionEntity.Concepto = attribute.Value
                                                Case "importeexento"
                                                    PercepcionEntity.ImporteExento = attribute.Value
                                                Case "importegravado"
                                                    PercepcionEntity.ImporteGravado = attribute.Value
                                                Case "tipopercepcion"
                                                    PercepcionEntity.TipoPercepcion = attribute.Value

                                            End Select
                                        Next
                                        PercepcionesEntity.PersepcionEntity.Add(PercepcionEntity)

                                    End If
                                Next
                                Nomina.PercepcionesEntity = PercepcionesEntity
                            End If
                        Next

                        ' Incapacidades has no totals of its own; only its Incapacidad rows are
                        ' read. A fresh list is built per group and assigned even when empty, and
                        ' a later group replaces an earlier one.
                        For Each Incapacidades As XmlElement In AnyElement.GetElementsByTagName("nomina:Incapacidades")
                            If Incapacidades.Name = "nomina:Incapacidades" Then
                                Dim IncapacidadList As New List(Of CFDLib.Entities.IncapacidadEntity)
                                For Each Incapacidad As XmlElement In Incapacidades.GetElementsByTagName("nomina:Incapacidad")
                                    If Incapacidad.Name = "nomina:Incapacidad" Then
                                        Dim IncapacidadEntity As New CFDLib.Entities.IncapacidadEntity
                                        For Each attribute As XmlAttribute In Incapacidad.Attributes
                                            Select Case attribute.Name.ToLower
                                                Case "descuento"
                                                    IncapacidadEntity.Descuento = attribute.Value
                                                Case "diasincapacidad"
                                                    IncapacidadEntity.DiasIncapacidad = attribute.Value
                                                Case "tipoincapacidad"
                                                    IncapacidadEntity.TipoIncapacidad = attribute.Value
                                            End Select
                                        Next
                                        IncapacidadList.Add(IncapacidadEntity)
                                    End If
                                Next
                                Nomina.IncapacidadEntity = IncapacidadList
                            End If
                        Next

                        ' Unlike the other groups, HorasExtra rows are gathered from every
                        ' descendant of the payroll element, whatever their parent, into this one
                        ' list.
                        Dim HorasExtraList As New List(Of CFDLib.Entities.HoraExtraEntity)
                        For Each HorasExtra As XmlElement In AnyElement.GetElementsByTagName("nomina:HorasExtra")
                            If HorasExtra.Name = "nomina:HorasExtra" Then
                                Dim HorasExtraEntity As New CFDLib.Entities.HoraExtraEntity
                                For Each attribute As XmlAttribute In HorasExtra.Attributes
                                    Select Case attribute.Name.ToLower
                                        Case "dias"
                                            ' Dias is parsed as a Decimal first so values written
                                            ' with decimals are accepted; Convert.ToInt32 then
                                            ' rounds to the nearest integer with ties to even,
                                            ' e.g. "2.0" gives 2, "2.5" gives 2 and "3.5" gives 4.
                                            ' A non-numeric value throws and ends the whole call
                                            ' through the Catch.
                                            HorasExtraEntity.Dias = Convert.ToInt32(CDec(attribute.Value))
                                        Case "horasextra"
                                            HorasExtraEntity.HorasExtra = attribute.Value
                                        Case "importepagado"
                                            HorasExtraEntity.ImportePagado = attribute.Value
                                        Case "tipohoras"
                                            HorasExtraEntity.TipoHoras = attribute.Value
                                    End Select
                                Next
                                HorasExtraList.Add(HorasExtraEntity)
                            End If
                        Next

                        ' The property is assigned only when at least one row was found, so a
                        ' payroll without overtime leaves it at the entity's default rather than
                        ' an empty list, unlike Incapacidades.
                        If HorasExtraList.Count > 0 Then
                            Nomina.HorasExtraEntity = HorasExtraList
                        End If

                        ' Every matched payroll element is added, even one with no child groups at
                        ' all.
                        NominaList.Add(Nomina)
                    End If
                Next
                Return NominaList
            Catch ex As Exception
                ' Any failure, including a NullReferenceException or a format error, reaches the
                ' caller as a plain Exception; the original type is not kept and it is not
                ' attached as InnerException, only its message and stack trace text joined by a
                ' line break.
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try

        End Function
    End Class
End Namespace
