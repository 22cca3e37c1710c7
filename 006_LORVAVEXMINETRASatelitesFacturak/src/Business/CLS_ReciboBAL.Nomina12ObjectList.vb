' Converts the payroll complement nodes of an already deserialized CFDI comprobante into CFDLib
' Nomina12 entity objects, producing one NominaEntity for each nomina12:Nomina element found in
' Comprobante.Complemento.Any. The single function walks each Nomina element from the top down. It
' reads the Nomina's own attributes, then searches the element's descendants for the Emisor,
' Receptor, Percepciones, Deducciones, OtrosPagos and Incapacidades sections. Each section's
' entity and its child collections are built completely before the section is attached to the
' NominaEntity. Attributes are matched by their lowercased name and copied as raw text, and
' elements are matched by the literal qualified name with the "nomina12:" prefix. Only local
' variables are used, so nothing carries over from one call to the next.
Imports CFDlibSerializer.SerializerObject
Imports Procnasa
Imports System.Xml
Imports System.Xml.Schema
Imports LORVAVEX.MINETRA.DAL.cls_MinetraBD
Imports LORVAVEX.MINETRA.DAL.pkg_Generales
Imports LORVAVEX.MINETRA.Satelites.FacturaKCore.Business.clsGeneral
Imports CFDlib.Entities.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.cls_WSFactureClient
Imports CFDlibSerializer

Namespace Business
    Partial Public Class CLS_ReciboBAL


#Region "Complementos CFDI33"

#Region "Complemento Nomina 1.2 parser"
        ''' <summary>
        ''' The result is built from the Comprobante's complement XML. It returns Nothing when
        ''' Complemento.Any is Nothing or empty. It returns an empty list when Any has content but
        ''' no nomina12:Nomina element. Otherwise it returns one entity per Nomina element, in
        ''' document order. For example, a complement holding a tfd:TimbreFiscalDigital element and
        ''' one nomina12:Nomina element yields a one-item list.
        ''' </summary>
        Private Function CreateNomina12Object_List(ByVal Ds As DataSet, ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
            Try
                Dim Nomina12NodeList As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
                Nomina12NodeList = New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
                ' Both guards return Nothing rather than an empty list, so callers must check for
                ' Nothing as well as for a zero count. Comprobante.Complemento itself is
                ' dereferenced here, so a comprobante with no Complemento raises an exception,
                ' which the Catch block rewraps.
                If Comprobante.Complemento.Any Is Nothing Then Return Nothing
                If Comprobante.Complemento.Any.Count = 0 Then Return Nothing
                ' Each entry of Any is cast to XmlElement as the loop advances. Only elements
                ' whose qualified name is exactly "nomina12:Nomina" are converted, so a Nomina
                ' element written with a different prefix for the same namespace is skipped.
                For Each Nodo As XmlElement In Comprobante.Complemento.Any
                    If Nodo.Name = "nomina12:Nomina" Then
                        ' A fresh entity is created for each Nomina element, so values from one
                        ' payroll cannot carry into the next list entry.
                        Dim nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

                        ' Attribute names are lowercased before matching. "TotalPercepciones" and
                        ' "totalPercepciones" therefore both land in the "totalpercepciones" case.
                        ' Attributes with no matching case, such as an xmlns declaration, fall
                        ' through the Select and are ignored. Values are assigned as the raw
                        ' attribute text, without parsing or range checks in this method.
                        For Each xat As XmlAttribute In Nodo.Attributes
                            Dim nomAttr As String = xat.Name.ToLower
                            Select Case nomAttr 'Attr
                                Case "version" : nomina.Version = xat.Value
                                Case "tiponomina" : nomina.TipoNomina = xat.Value
                                Case "totalpercepciones" : nomina.TotalPercepciones = xat.Value
                                Case "totaldeducciones" : nomina.TotalDeducciones = xat.Value
                                Case "totalotrospagos" : nomina.TotalOtrosPagos = xat.Value
                                Case "numdiaspagados" : nomina.NumDiasPagados = xat.Value
                                Case "fechainicialpago" : nomina.FechaInicialPago = xat.Value
                                Case "fechafinalpago" : nomina.FechaFinalPago = xat.Value
                                Case "fechapago" : nomina.FechaPago = xat.Value
                            End Select
                        Next

                        'EMISOR
                        For Each nodoEtiq As XmlElement In Nodo.GetElementsByTagName("nomina12:Emisor")
                            ' GetElementsByTagName searches every descendant of the Nomina
                            ' element, not only its direct children. If more than one Emisor
                            ' element is found, each pass replaces nomina.Emisor, so the last one
                            ' in document order is kept.
                            If nodoEtiq.Name = "nomina12:Emisor" Then
                                Dim emisor As New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                For Each xat As XmlAttribute In nodoEtiq.Attributes
                                    Dim nomAttr As String = xat.Name.ToLower
                                    Select Case nomAttr 'Attr
                                        Case "curp" : emisor.Curp = xat.Value
                                        Case "rfcpatronorigen" : emisor.RfcPatronOrigen = xat.Value
                                        Case "registropatronal" : emisor.RegistroPatronal = xat.Value
                                    End Select
                                Next
                                ' This search starts from the Emisor element, so only an
                                ' EntidadSNCF nested inside this Emisor is read here.
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:EntidadSNCF")
                                    If nodoEtiq2.Name = "nomina12:EntidadSNCF" Then
                                        Dim EntidadSNCF As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "origenrecurso" : EntidadSNCF.OrigenRecurso = xat.Value
                                                Case "montorecursopropio" : EntidadSNCF.MontoRecursoPropio = xat.Value
                                            End Select
                                        Next
                                        ' The values are first read into a temporary entity and
                                        ' then copied field by field into emisor.EntidadSNCF. That
                                        ' nested object must therefore already exist once
                                        ' EmisorEntity is constructed. If it is Nothing, this
                                        ' assignment throws and the Catch block rewraps the error.
                                        ' When several EntidadSNCF elements exist, the values of
                                        ' the last one win.
                                        emisor.EntidadSNCF.OrigenRecurso = EntidadSNCF.OrigenRecurso
                                        emisor.EntidadSNCF.MontoRecursoPropio = EntidadSNCF.MontoRecursoPropio
                                    End If
                                Next
                                ' The Emisor is attached only when an Emisor element exists.
                                ' Otherwise nomina.Emisor keeps whatever value a new NominaEntity
                                ' starts with.
                                nomina.Emisor = emisor
                            End If
                        Next

                        'RECEPTOR
                        For Each nodoEtiq As XmlElement In Nodo.GetElementsByTagName("nomina12:Receptor")
                            ' The Receptor uses the same descendant search as the Emisor, and the
                            ' last Receptor element found is the one that remains on nomina.
                            If nodoEtiq.Name = "nomina12:Receptor" Then
                                Dim receptor As New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                                For Each xat As XmlAttribute In nodoEtiq.Attributes
                                    Dim nomAttr As String = xat.Name.ToLower
                                    Select Case nomAttr 'Attr
                                        Case "curp" : receptor.Curp = xat.Value
                                        Case "numseguridadsocial" : receptor.NumSeguridadSocial = xat.Value
                                        Case "fechainiciorellaboral" : receptor.FechaInicioRelLaboral = xat.Value
                                        ' This case label contains a non-ASCII letter. The match
                                        ' relies on ToLower turning "Antigüedad" into "antigüedad"
                                        ' with the same ü character. The "numañosservicio" and
                                        ' "año" cases further down rely on this in the same way.
                                        Case "antigüedad" : receptor.Antigüedad = xat.Value
                                        Case "tipocontrato" : receptor.TipoContrato = xat.Value
                                        Case "sindicalizado" : receptor.Sindicalizado = xat.Value
                                        Case "tipojornada" : receptor.TipoJornada = xat.Value
                                        Case "tiporegimen" : receptor.TipoRegimen = xat.Value
                                        Case "numempleado" : receptor.NumEmpleado = xat.Value
                                        Case "departamento" : receptor.Departamento = xat.Value
                                        Case "puesto" : receptor.Puesto = xat.Value
                                        Case "riesgopuesto" : receptor.RiesgoPuesto = xat.Value
                                        Case "periodicidadpago" : receptor.PeriodicidadPago = xat.Value
                                        Case "banco" : receptor.Banco = xat.Value
                                        Case "cuentabancaria" : receptor.CuentaBancaria = xat.Value
                                        Case "salariobasecotapor" : receptor.SalarioBaseCotApor = xat.Value
                                        Case "salariodiariointegrado" : receptor.SalarioDiarioIntegrado = xat.Value
                                        Case "claveentfed" : receptor.ClaveEntFed = xat.Value
                                    End Select
                                Next

                                ' SUBCONTRATACION
                                Dim subContrataciones As New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                ' SubContratacion entries are gathered in document order. The list
                                ' is created for every Receptor, so receptor.SubContrataciones is
                                ' an empty list, not Nothing, when no SubContratacion element is
                                ' present. For example, two SubContratacion children with
                                ' PorcentajeTiempo 60 and 40 give a two-item list in that order.
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:SubContratacion")
                                    If nodoEtiq2.Name = "nomina12:SubContratacion" Then
                                        Dim subContra As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "rfclabora" : subContra.RfcLabora = xat.Value
                                                Case "porcentajetiempo" : subContra.PorcentajeTiempo = xat.Value
                                            End Select
                                        Next
                                        subContrataciones.Add(subContra)
                                    End If
                                Next
                                receptor.SubContrataciones = subContrataciones
                                ' The Receptor is stored only after its SubContrataciones list is
                                ' assigned, so the entity placed on nomina is already complete.
                                nomina.Receptor = receptor
                            End If
                        Next

                        'PERCEPCIONES
                        For Each nodoEtiq As XmlElement In Nodo.GetElementsByTagName("nomina12:Percepciones")
                            ' Percepciones uses the same descendant search; the last Percepciones
                            ' element found replaces any earlier one on nomina.
                            If nodoEtiq.Name = "nomina12:Percepciones" Then
                                Dim Percepciones As New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity
                                ' The child list is created before any Percepcion is read.
                                ' Percepciones.Percepciones is therefore an empty list rather than
                                ' Nothing when the section has no Percepcion elements, and the Add
                                ' below always has a list to append to.
                                Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)

                                For Each xat As XmlAttribute In nodoEtiq.Attributes
                                    Dim nomAttr As String = xat.Name.ToLower
                                    Select Case nomAttr 'Attr
                                        Case "totalsueldos" : Percepciones.TotalSueldos = xat.Value
                                        Case "totalseparacionindemnizacion" : Percepciones.TotalSeparacionIndemnizacion = xat.Value
                                        Case "totaljubilacionpensionretiro" : Percepciones.TotalJubilacionPensionRetiro = xat.Value
                                        Case "totalgravado" : Percepciones.TotalGravado = xat.Value
                                        Case "totalexento" : Percepciones.TotalExento = xat.Value
                                    End Select
                                Next

                                'PERCEPCION
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:Percepcion")
                                    ' Tag matching is exact, so the search for
                                    ' "nomina12:Percepcion" never returns the
                                    ' "nomina12:Percepciones" element. GetElementsByTagName also
                                    ' returns only descendants, never the element it is called on.
                                    If nodoEtiq2.Name = "nomina12:Percepcion" Then
                                        Dim perception As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity
                                        ' A HorasExtra list is created for each percepcion before
                                        ' its children are read. The Add below never meets
                                        ' Nothing, and a Percepcion without overtime ends up with
                                        ' an empty list.
                                        perception.HorasExtra = New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "tipopercepcion" : perception.TipoPercepcion = xat.Value
                                                Case "clave" : perception.Clave = xat.Value
                                                Case "concepto" : perception.Concepto = xat.Value
                                                Case "importegravado" : perception.ImporteGravado = xat.Value
                                                Case "importeexento" : perception.ImporteExento = xat.Value
                                            End Select
                                        Next
                                        'Hijos de percepcion
                                        For Each nodoEtiq3 As XmlElement In nodoEtiq2.GetElementsByTagName("nomina12:AccionesOTitulos")
                                            ' AccionesOTitulos is held as a single object. If
                                            ' several appear under one Percepcion, the last
                                            ' replaces the earlier ones. When none is present,
                                            ' perception.AccionesOTitulos is not assigned by this
                                            ' method.
                                            If nodoEtiq3.Name = "nomina12:AccionesOTitulos" Then
                                                Dim AccionesOTItulos As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity
                                                For Each xat As XmlAttribute In nodoEtiq3.Attributes
                                                    Dim nomAttr As String = xat.Name.ToLower
                                                    Select Case nomAttr 'Attr
                                                        Case "valormercado" : AccionesOTItulos.ValorMercado = xat.Value
                                                        Case "precioalotorgarse" : AccionesOTItulos.PrecioAlOtorgarse = xat.Value
                                                    End Select
                                                Next
                                                perception.AccionesOTitulos = AccionesOTItulos
                                            End If
                                        Next

                                        For Each nodoEtiq4 As XmlElement In nodoEtiq2.GetElementsByTagName("nomina12:HorasExtra")
                                            ' Each HorasExtra element adds one entry, in document
                                            ' order. For example, a Percepcion with two HorasExtra
                                            ' children, Dias 2 and Dias 1, ends with a two-item
                                            ' list holding Dias 2 first and then Dias 1.
                                            If nodoEtiq4.Name = "nomina12:HorasExtra" Then
                                                Dim horasExtra As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity
                                                For Each xat As XmlAttribute In nodoEtiq4.Attributes
                                                    Dim nomAttr As String = xat.Name.ToLower
                                                    Select Case nomAttr 'Attr
                                                        Case "dias" : horasExtra.Dias = xat.Value
                                                        Case "tipohoras" : horasExtra.TipoHoras = xat.Value
                                                        ' This reads the attribute named HorasExtra on the
                                                        ' HorasExtra element. GetElementsByTagName returns
                                                        ' elements only, so the element search above is not
                                                        ' affected by this attribute name.
                                                        Case "horasextra" : horasExtra.HorasExtra = xat.Value
                                                        Case "importepagado" : horasExtra.ImportePagado = xat.Value
                                                    End Select
                                                Next
                                                perception.HorasExtra.Add(horasExtra)
                                            End If
                                        Next
                                        ' The percepcion is added only after its AccionesOTitulos
                                        ' and HorasExtra children are read. For example, two
                                        ' Percepcion elements where only the first has one
                                        ' HorasExtra give a two-item list: the first entry has one
                                        ' HorasExtra entry and the second has an empty list.
                                        Percepciones.Percepciones.Add(perception)
                                    End If
                                Next

                                'JUBILACION PENSION RETIRO
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:JubilacionPensionRetiro")
                                    ' JubilacionPensionRetiro is searched among all descendants of
                                    ' Percepciones and stored as a single object, so the last
                                    ' match wins. When the element is absent, the property is not
                                    ' assigned here.
                                    If nodoEtiq2.Name = "nomina12:JubilacionPensionRetiro" Then
                                        Dim jpr As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "totalunaexhibicion" : jpr.TotalUnaExhibicion = xat.Value
                                                Case "totalparcialidad" : jpr.TotalParcialidad = xat.Value
                                                Case "montodiario" : jpr.MontoDiario = xat.Value
                                                ' "ingresoacumulable" and "ingresonoacumulable" also
                                                ' appear in the SeparacionIndemnizacion block below.
                                                ' Each Select reads only its own element's
                                                ' attributes, so the same attribute name feeds
                                                ' different entities without conflict.
                                                Case "ingresoacumulable" : jpr.IngresoAcumulable = xat.Value
                                                Case "ingresonoacumulable" : jpr.IngresoNoAcumulable = xat.Value
                                            End Select
                                        Next
                                        Percepciones.JubilacionPensionRetiro = jpr
                                    End If
                                Next

                                'SEPARACION INDEMNIZACION
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:SeparacionIndemnizacion")
                                    ' SeparacionIndemnizacion follows the same single-object,
                                    ' last-match-wins rule as JubilacionPensionRetiro.
                                    If nodoEtiq2.Name = "nomina12:SeparacionIndemnizacion" Then
                                        Dim si As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "totalpagado" : si.TotalPagado = xat.Value
                                                Case "numañosservicio" : si.NumAñosServicio = xat.Value
                                                Case "ultimosueldomensord" : si.UltimoSueldoMensOrd = xat.Value
                                                Case "ingresoacumulable" : si.IngresoAcumulable = xat.Value
                                                Case "ingresonoacumulable" : si.IngresoNoAcumulable = xat.Value
                                            End Select
                                        Next
                                        Percepciones.SeparacionIndemnizacion = si
                                    End If
                                Next
                                ' Percepciones is attached only after its Percepcion list and both
                                ' optional sub-sections have been filled in.
                                nomina.Percepciones = Percepciones
                            End If
                        Next

                        'DEDUCCIONES
                        For Each nodoEtiq As XmlElement In Nodo.GetElementsByTagName("nomina12:Deducciones")
                            ' Deducciones is located and replaced in the same way as Percepciones;
                            ' the last Deducciones element found is kept.
                            If nodoEtiq.Name = "nomina12:Deducciones" Then
                                Dim Deducciones As New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity
                                ' The Deduccion list starts empty before any child is read, so a
                                ' Deducciones element with no Deduccion children still yields a
                                ' non-Nothing list.
                                Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)

                                For Each xat As XmlAttribute In nodoEtiq.Attributes
                                    Dim nomAttr As String = xat.Name.ToLower
                                    Select Case nomAttr 'Attr
                                        Case "totalotrasdeducciones" : Deducciones.TotalOtrasDeducciones = xat.Value
                                        Case "totalimpuestosretenidos" : Deducciones.TotalImpuestosRetenidos = xat.Value
                                    End Select
                                Next

                                'DEDUCCION
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:Deduccion")
                                    ' Exact name matching keeps the parent "nomina12:Deducciones"
                                    ' element out of these results.
                                    If nodoEtiq2.Name = "nomina12:Deduccion" Then
                                        Dim deduccion As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "tipodeduccion" : deduccion.TipoDeduccion = xat.Value
                                                Case "clave" : deduccion.Clave = xat.Value
                                                Case "concepto" : deduccion.Concepto = xat.Value
                                                Case "importe" : deduccion.Importe = xat.Value
                                            End Select
                                        Next
                                        ' Deducciones are appended in document order, one entry
                                        ' for each Deduccion element.
                                        Deducciones.Deducciones.Add(deduccion)
                                    End If
                                Next
                                nomina.Deducciones = Deducciones
                            End If
                        Next

                        'OTROSPAGOS
                        For Each nodoEtiq As XmlElement In Nodo.GetElementsByTagName("nomina12:OtrosPagos")
                            ' Unlike Percepciones and Deducciones, this section has no wrapper
                            ' entity. The OtroPago children go straight into a List that is
                            ' assigned to nomina.OtrosPagos, and attributes on the OtrosPagos
                            ' element itself are not read.
                            If nodoEtiq.Name = "nomina12:OtrosPagos" Then
                                Dim OtrosPagos As New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:OtroPago")
                                    If nodoEtiq2.Name = "nomina12:OtroPago" Then
                                        Dim OtroPago As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "tipootropago" : OtroPago.TipoOtroPago = xat.Value
                                                Case "clave" : OtroPago.Clave = xat.Value
                                                Case "concepto" : OtroPago.Concepto = xat.Value
                                                Case "importe" : OtroPago.Importe = xat.Value
                                            End Select
                                        Next

                                        'SUBSIDIO AL EMPLEO
                                        For Each nodoEtiq4 As XmlElement In nodoEtiq2.GetElementsByTagName("nomina12:SubsidioAlEmpleo")
                                            ' SubsidioAlEmpleo is searched only inside the current
                                            ' OtroPago and stored as one object, so the last match
                                            ' wins. It is not assigned when absent.
                                            If nodoEtiq4.Name = "nomina12:SubsidioAlEmpleo" Then
                                                Dim SubsidioAlEmpleo As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                                For Each xat As XmlAttribute In nodoEtiq4.Attributes
                                                    Dim nomAttr As String = xat.Name.ToLower
                                                    Select Case nomAttr 'Attr
                                                        Case "subsidiocausado" : SubsidioAlEmpleo.SubsidioCausado = xat.Value
                                                    End Select
                                                Next
                                                OtroPago.SubsidioAlEmpleo = SubsidioAlEmpleo
                                            End If
                                        Next
                                        'COMPENSACION SALDOS A FAVOR
                                        For Each nodoEtiq4 As XmlElement In nodoEtiq2.GetElementsByTagName("nomina12:CompensacionSaldosAFavor")
                                            ' CompensacionSaldosAFavor follows the same
                                            ' per-OtroPago, last-match-wins rule as
                                            ' SubsidioAlEmpleo.
                                            If nodoEtiq4.Name = "nomina12:CompensacionSaldosAFavor" Then
                                                Dim CompSaldAFav As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                                For Each xat As XmlAttribute In nodoEtiq4.Attributes
                                                    Dim nomAttr As String = xat.Name.ToLower
                                                    Select Case nomAttr 'Attr
                                                        Case "saldoafavor" : CompSaldAFav.SaldoAFavor = xat.Value
                                                        Case "año" : CompSaldAFav.Año = xat.Value
                                                        Case "remanentesalfav" : CompSaldAFav.RemanenteSalFav = xat.Value
                                                    End Select
                                                Next
                                                OtroPago.CompensacionSaldosAFavor = CompSaldAFav
                                            End If
                                        Next
                                        ' The OtroPago is appended only after both of its optional
                                        ' child elements have been read.
                                        OtrosPagos.Add(OtroPago)
                                    End If
                                Next
                                ' If several OtrosPagos elements exist, each builds its own list,
                                ' and the last one replaces the earlier ones on nomina.
                                nomina.OtrosPagos = OtrosPagos
                            End If
                        Next

                        'INCAPACIDAD
                        For Each nodoEtiq As XmlElement In Nodo.GetElementsByTagName("nomina12:Incapacidades")
                            ' Incapacidades is handled like OtrosPagos: there is no wrapper entity
                            ' and no attributes are read from the Incapacidades element. The
                            ' children form a plain list in document order.
                            If nodoEtiq.Name = "nomina12:Incapacidades" Then
                                Dim incapacidades As New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                                For Each nodoEtiq2 As XmlElement In nodoEtiq.GetElementsByTagName("nomina12:Incapacidad")
                                    If nodoEtiq2.Name = "nomina12:Incapacidad" Then
                                        Dim incapacidad As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity
                                        For Each xat As XmlAttribute In nodoEtiq2.Attributes
                                            Dim nomAttr As String = xat.Name.ToLower
                                            Select Case nomAttr 'Attr
                                                Case "diasincapacidad" : incapacidad.DiasIncapacidad = xat.Value
                                                Case "tipoincapacidad" : incapacidad.TipoIncapacidad = xat.Value
                                                Case "importemonetario" : incapacidad.ImporteMonetario = xat.Value
                                            End Select
                                        Next
                                        ' There is one entry for each Incapacidad element. For
                                        ' example, two children with DiasIncapacidad 3 and 1 give
                                        ' a two-item list in that order.
                                        incapacidades.Add(incapacidad)
                                    End If
                                Next
                                nomina.Incapacidades = incapacidades
                            End If
                        Next

                        ' The nomina is added even when some sections were missing, and those
                        ' sections stay unassigned on the entity.
                        Nomina12NodeList.Add(nomina)
                    End If

                Next
                ' This may be an empty list when Any held elements but none was named
                ' nomina12:Nomina.
                Return Nomina12NodeList
            Catch ex As Exception
                ' Any exception raised in the method, from a cast, a null reference or an
                ' assignment, is replaced by a new plain Exception. Its message is the original
                ' message, a line break and then the original stack trace. The original exception
                ' type is not preserved and no InnerException is attached, so callers can only
                ' catch the general Exception type.
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Function
#End Region
#End Region

    End Class
End Namespace
