' Builds a payroll complement entity (NominaEntity) from two sources: a DataSet with header
' totals, deductions, disabilities and other payments, and the XML complement elements of a parsed
' Comprobante, from which the issuer, receiver and earnings are read. The DataSet part runs first
' and fills the entity inside a With block. The XML part then looks for nomina12:Nomina elements
' and fills Emisor, Receptor and Percepciones, either by loading a fragment into a scratch DataSet
' or by walking the attributes directly. A field is copied only when its column or attribute is
' present; otherwise the property stays as the new entity had it. Every failure leaves the method
' as a plain Exception that carries the original message and stack trace.
Imports System.Xml
Imports CFDLib.Entities.Complementos.Nomina12
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Namespace Business
Partial Public Class CLS_ReciboBAL
    ''' <summary>
    ''' Requires Ds to hold a non-empty "Nomina" table and Comprobante to have a Complemento. Only
    ''' the first Nomina row supplies the header, and any further rows are ignored. The result is
    ''' either a filled entity or a thrown Exception, so the caller never gets Nothing back.
    ''' </summary>
    Private Function CreateNomina12Object(ByVal Ds As DataSet, ByVal Comprobante As Comprobante) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        Try
            ' This one instance is filled by both the DataSet section and the XML section, and the
            ' same instance is returned.
            Dim obj As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

            ' The conditions short-circuit, so a null Ds, a missing "Nomina" table or an empty one
            ' skips all mapping and goes to the throw in the Else branch.
            If Not Ds Is Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then

                With obj
                    ' Each column is checked before it is read, so a DataSet without a column such
                    ' as TotalOtrosPagos still maps and leaves that property unset. Cell values
                    ' are Objects and are converted implicitly to the property types on
                    ' assignment.
                    If Ds.Tables("Nomina").Columns.Contains("Version") Then .Version = Ds.Tables("Nomina").Rows(0)("Version")
                    If Ds.Tables("Nomina").Columns.Contains("TipoNomina") Then .TipoNomina = Ds.Tables("Nomina").Rows(0)("TipoNomina")
                    If Ds.Tables("Nomina").Columns.Contains("TotalPercepciones") Then .TotalPercepciones = Ds.Tables("Nomina").Rows(0)("TotalPercepciones")
                    If Ds.Tables("Nomina").Columns.Contains("TotalDeducciones") Then .TotalDeducciones = Ds.Tables("Nomina").Rows(0)("TotalDeducciones")
                    If Ds.Tables("Nomina").Columns.Contains("TotalOtrosPagos") Then .TotalOtrosPagos = Ds.Tables("Nomina").Rows(0)("TotalOtrosPagos")
                    If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") Then .NumDiasPagados = Ds.Tables("Nomina").Rows(0)("NumDiasPagados")
                    If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") Then .FechaInicialPago = Ds.Tables("Nomina").Rows(0)("FechaInicialPago")
                    If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") Then .FechaFinalPago = Ds.Tables("Nomina").Rows(0)("FechaFinalPago")
                    If Ds.Tables("Nomina").Columns.Contains("FechaPago") Then .FechaPago = Ds.Tables("Nomina").Rows(0)("FechaPago")

                    ' The deductions section is optional as a whole. Once a non-empty Deducciones
                    ' table exists, though, a non-empty Deduccion table becomes mandatory and its
                    ' absence raises the exception further down.
                    If Ds.Tables.Contains("Deducciones") AndAlso Ds.Tables("Deducciones").Rows.Count > 0 Then
                        ' The two totals come from row 0 of Deducciones only, in the same way as
                        ' the header.
                        .Deducciones = New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity

                        If Ds.Tables("Deducciones").Columns.Contains("TotalImpuestosRetenidos") Then .Deducciones.TotalImpuestosRetenidos = Ds.Tables("Deducciones").Rows(0)("TotalImpuestosRetenidos")
                        If Ds.Tables("Deducciones").Columns.Contains("TotalOtrasDeducciones") Then .Deducciones.TotalOtrasDeducciones = Ds.Tables("Deducciones").Rows(0)("TotalOtrasDeducciones")

                        If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then
                            .Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)

                            ' Every Deduccion row is appended, with no matching to a parent
                            ' Deducciones row. Because only one Deducciones row is ever read, all
                            ' deductions end up under that single container.
                            For Each row As DataRow In Ds.Tables("Deduccion").Rows
                                Dim deduccion As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity

                                If Ds.Tables("Deduccion").Columns.Contains("Clave") Then deduccion.Clave = row("Clave")
                                If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then deduccion.Concepto = row("Concepto")
                                If Ds.Tables("Deduccion").Columns.Contains("Importe") Then deduccion.Importe = row("Importe")
                                If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then deduccion.TipoDeduccion = row("TipoDeduccion")

                                .Deducciones.Deducciones.Add(deduccion)
                            Next
                        Else
                            ' This is raised inside the Try, so the caller receives it rewrapped
                            ' by the Catch, with the stack trace appended to this message.
                            Throw New Exception("Este archivo no tiene nodo deduccion.")
                        End If
                    End If

                    ' Both the container table Incapacidades and the item table Incapacidad must
                    ' exist. Items come only from Incapacidad, and no column of the container is
                    ' read. If either table is missing, or Incapacidad has no rows, the
                    ' Incapacidades property is left untouched.
                    If Ds.Tables.Contains("Incapacidades") AndAlso Ds.Tables.Contains("Incapacidad") AndAlso Ds.Tables("Incapacidad").Rows.Count > 0 Then
                        .Incapacidades = New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)

                        For Each row As DataRow In Ds.Tables("Incapacidad").Rows
                            Dim incapacidades As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity

                            If Ds.Tables("Incapacidad").Columns.Contains("ImporteMonetario") Then incapacidades.ImporteMonetario = row("ImporteMonetario")
                            If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then incapacidades.DiasIncapacidad = row("DiasIncapacidad")
                            If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then incapacidades.TipoIncapacidad = row("TipoIncapacidad")

                            .Incapacidades.Add(incapacidades)
                        Next
                    End If

                    ' This uses the same container/item pattern as incapacidades: each OtroPago
                    ' row becomes one entity, and its subsidy and balance-compensation children
                    ' are attached before the entity is added to the list.
                    If Ds.Tables.Contains("OtrosPagos") AndAlso Ds.Tables.Contains("OtroPago") AndAlso Ds.Tables("OtroPago").Rows.Count > 0 Then

                        .OtrosPagos = New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)

                        For Each row As DataRow In Ds.Tables("OtroPago").Rows
                            Dim otrospagos As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity

                            If Ds.Tables("OtroPago").Columns.Contains("TipoOtroPago") Then otrospagos.TipoOtroPago = row("TipoOtroPago")
                            If Ds.Tables("OtroPago").Columns.Contains("Clave") Then otrospagos.Clave = row("Clave")
                            If Ds.Tables("OtroPago").Columns.Contains("Concepto") Then otrospagos.Concepto = row("Concepto")
                            If Ds.Tables("OtroPago").Columns.Contains("Importe") Then otrospagos.Importe = row("Importe")

                            ' Only the SubsidioAlEmpleo rows of this OtroPago are read; with
                            ' several, each replaces the previous one.
                            If Ds.Tables.Contains("SubsidioAlEmpleo") Then
                                ' FilasDeOtroPago receives the child table and the current
                                ' OtroPago row, and supplies the rows to read. A fresh
                                ' SubsidioAlEmpleoEntity is built for each of them.
                                For Each row2 As DataRow In FilasDeOtroPago(Ds.Tables("SubsidioAlEmpleo"), row)
                                    Dim sae As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                    ' SubsidioCausado is the only field copied. If that column is
                                    ' absent, an empty entity still replaces any earlier one.
                                    If Ds.Tables("SubsidioAlEmpleo").Columns.Contains("SubsidioCausado") Then sae.SubsidioCausado = row2("SubsidioCausado")

                                    otrospagos.SubsidioAlEmpleo = sae
                                Next
                            End If

                            ' As with the subsidy, only the CompensacionSaldosAFavor rows of
                            ' this OtroPago are read.
                            If Ds.Tables.Contains("CompensacionSaldosAFavor") Then
                                For Each row2 As DataRow In FilasDeOtroPago(Ds.Tables("CompensacionSaldosAFavor"), row)
                                    Dim saf As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                    ' The three columns are optional independently, so a row
                                    ' missing, for example, RemanenteSalFav yields an entity with
                                    ' only the other two set.
                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("SaldoAFavor") Then saf.SaldoAFavor = row2("SaldoAFavor")
                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("Año") Then saf.Año = row2("Año")
                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("RemanenteSalFav") Then saf.RemanenteSalFav = row2("RemanenteSalFav")

                                    otrospagos.CompensacionSaldosAFavor = saf
                                Next
                            End If

                            ' The entity is added only after both child loops finish, so the
                            ' subsidy and compensation it carries are the ones left by the last
                            ' matching rows.
                            .OtrosPagos.Add(otrospagos)
                        Next
                    End If

                    ' Comprobante.Complemento itself must be set; only its Any collection is
                    ' tested here. With no elements, the result holds only the DataSet data, and
                    ' Emisor, Receptor and Percepciones stay unset.
                    If Comprobante.Complemento.Any IsNot Nothing AndAlso Comprobante.Complemento.Any.Count > 0 Then

                        For Each element As XmlElement In Comprobante.Complemento.Any

                            ' The match uses the qualified name including the "nomina12" prefix,
                            ' so the same element written with another prefix is not recognised.
                            ' If there are several matching elements, each later one overwrites
                            ' Emisor, Receptor and Percepciones.
                            If element.Name = "nomina12:Nomina" Then

                                ' GetElementsByTagName searches all descendants of the Nomina
                                ' element by qualified name. Only the first Emisor found is used.
                                If element.GetElementsByTagName("nomina12:Emisor").Count > 0 Then
                                    obj.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity

                                    Dim Data As XmlNode = element.GetElementsByTagName("nomina12:Emisor").Item(0)
                                    ' The reader parses the Emisor element's OuterXml on its own
                                    ' as a fragment. ReadXml then infers tables from it: when
                                    ' Emisor carries attributes, they become columns of its table,
                                    ' and a nested EntidadSNCF element becomes a separate table.
                                    ' Tables and columns are named by local names, which is why
                                    ' the lookups below omit the prefix.
                                    Dim xmlRead As New XmlTextReader(Data.OuterXml, XmlNodeType.Element, Nothing)
                                    Dim EmisorDS As New DataSet

                                    EmisorDS.ReadXml(xmlRead)

                                    ' Tables(0) is taken to be the Emisor table. The loop assigns
                                    ' the same properties for each row, so if there were more than
                                    ' one row the last row's values would remain.
                                    If EmisorDS.Tables.Count > 0 Then
                                        Dim tbl As New DataTable
                                        tbl = EmisorDS.Tables(0)

                                        For Each row As DataRow In tbl.Rows
                                            If tbl.Columns.Contains("RfcPatronOrigen") Then obj.Emisor.RfcPatronOrigen = row("RfcPatronOrigen")
                                            If tbl.Columns.Contains("Curp") Then obj.Emisor.Curp = row("Curp")
                                            If tbl.Columns.Contains("RegistroPatronal") Then obj.Emisor.RegistroPatronal = row("RegistroPatronal")
                                        Next
                                    End If

                                    ' The EntidadSNCF table exists only when the fragment had that
                                    ' child element. The empty entity created first is replaced
                                    ' once per row, so the last row wins; with zero rows the empty
                                    ' entity remains.
                                    If EmisorDS.Tables.Contains("EntidadSNCF") Then
                                        obj.Emisor.EntidadSNCF = New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity

                                        For Each row As DataRow In EmisorDS.Tables("EntidadSNCF").Rows

                                            Dim sncf As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity

                                            If EmisorDS.Tables("EntidadSNCF").Columns.Contains("OrigenRecurso") Then sncf.OrigenRecurso = row("OrigenRecurso")
                                            If EmisorDS.Tables("EntidadSNCF").Columns.Contains("MontoRecursoPropio") Then sncf.MontoRecursoPropio = row("MontoRecursoPropio")

                                            obj.Emisor.EntidadSNCF = sncf
                                        Next
                                    End If
                                End If

                                If element.GetElementsByTagName("nomina12:Receptor").Count > 0 Then
                                    obj.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity

                                    Dim Data As XmlNode = element.GetElementsByTagName("nomina12:Receptor").Item(0)
                                    ' The Receptor element is loaded the same way as Emisor, so
                                    ' its nested SubContratacion elements form their own table.
                                    Dim xmlRead As New XmlTextReader(Data.OuterXml, XmlNodeType.Element, Nothing)
                                    Dim ReceptorDS As New DataSet

                                    ReceptorDS.ReadXml(xmlRead)

                                    Dim tbl As New DataTable
                                    ' Tables(0) is read here without the count check used for
                                    ' Emisor. A fragment that yields no table throws at this point
                                    ' and leaves through the Catch.
                                    tbl = ReceptorDS.Tables(0)

                                    ' The rule is the same as for Emisor: the last row's values
                                    ' remain. Column names must match the attribute names exactly,
                                    ' including the non-ASCII "Antigüedad".
                                    For Each row As DataRow In tbl.Rows
                                        If tbl.Columns.Contains("ClaveEntFed") Then obj.Receptor.ClaveEntFed = row("ClaveEntFed")
                                        If tbl.Columns.Contains("SalarioDiarioIntegrado") Then obj.Receptor.SalarioDiarioIntegrado = row("SalarioDiarioIntegrado")
                                        If tbl.Columns.Contains("SalarioBaseCotApor") Then obj.Receptor.SalarioBaseCotApor = row("SalarioBaseCotApor")
                                        If tbl.Columns.Contains("Banco") Then obj.Receptor.Banco = row("Banco")
                                        If tbl.Columns.Contains("PeriodicidadPago") Then obj.Receptor.PeriodicidadPago = row("PeriodicidadPago")
                                        If tbl.Columns.Contains("RiesgoPuesto") Then obj.Receptor.RiesgoPuesto = row("RiesgoPuesto")
                                        If tbl.Columns.Contains("Puesto") Then obj.Receptor.Puesto = row("Puesto")
                                        If tbl.Columns.Contains("Departamento") Then obj.Receptor.Departamento = row("Departamento")
                                        If tbl.Columns.Contains("NumEmpleado") Then obj.Receptor.NumEmpleado = row("NumEmpleado")
                                        If tbl.Columns.Contains("TipoRegimen") Then obj.Receptor.TipoRegimen = row("TipoRegimen")
                                        If tbl.Columns.Contains("TipoJornada") Then obj.Receptor.TipoJornada = row("TipoJornada")
                                        If tbl.Columns.Contains("Sindicalizado") Then obj.Receptor.Sindicalizado = row("Sindicalizado")
                                        If tbl.Columns.Contains("TipoContrato") Then obj.Receptor.TipoContrato = row("TipoContrato")
                                        If tbl.Columns.Contains("Antigüedad") Then obj.Receptor.Antigüedad = row("Antigüedad")
                                        If tbl.Columns.Contains("FechaInicioRelLaboral") Then obj.Receptor.FechaInicioRelLaboral = row("FechaInicioRelLaboral")
                                        If tbl.Columns.Contains("NumSeguridadSocial") Then obj.Receptor.NumSeguridadSocial = row("NumSeguridadSocial")
                                        If tbl.Columns.Contains("Curp") Then obj.Receptor.Curp = row("Curp")
                                        If tbl.Columns.Contains("CuentaBancaria") Then obj.Receptor.CuentaBancaria = row("CuentaBancaria")
                                    Next

                                    ' Every SubContratacion row is appended to a new list, so
                                    ' unlike EntidadSNCF all entries are kept, in document order.
                                    If ReceptorDS.Tables.Contains("SubContratacion") Then

                                        obj.Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)

                                        For Each row As DataRow In ReceptorDS.Tables("SubContratacion").Rows

                                            Dim subContratacion As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity

                                            If ReceptorDS.Tables("SubContratacion").Columns.Contains("RfcLabora") Then subContratacion.RfcLabora = row("RfcLabora")
                                            If ReceptorDS.Tables("SubContratacion").Columns.Contains("PorcentajeTiempo") Then subContratacion.PorcentajeTiempo = row("PorcentajeTiempo")

                                            obj.Receptor.SubContrataciones.Add(subContratacion)
                                        Next
                                    End If

                                End If

                                ' Percepciones is read straight from the XmlNode's attributes
                                ' rather than through a DataSet. The attributes are unprefixed, so
                                ' their Name equals the plain attribute name. Attributes not
                                ' listed in the Select Case are ignored.
                                If element.GetElementsByTagName("nomina12:Percepciones").Count > 0 Then
                                    obj.Percepciones = New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity

                                    Dim percepcionesNode As XmlNode = element.GetElementsByTagName("nomina12:Percepciones").Item(0)

                                    For Each attr As XmlAttribute In percepcionesNode.Attributes

                                        Select Case attr.Name
                                            Case "TotalExento"
                                                obj.Percepciones.TotalExento = attr.Value
                                            Case "TotalGravado"
                                                obj.Percepciones.TotalGravado = attr.Value
                                            Case "TotalSueldos"
                                                obj.Percepciones.TotalSueldos = attr.Value
                                        End Select

                                    Next

                                    ' The list is created even when no Percepcion nodes exist, so
                                    ' Percepciones.Percepciones is never Nothing once Percepciones
                                    ' has been set.
                                    obj.Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)

                                    ' The search starts from the Nomina element, not from the
                                    ' Percepciones node, so every Percepcion anywhere inside this
                                    ' Nomina is collected. The exact qualified name does not match
                                    ' "nomina12:Percepciones" itself.
                                    For Each node As XmlNode In element.GetElementsByTagName("nomina12:Percepcion")
                                        Dim percepcion As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity

                                        For Each attr As XmlAttribute In node.Attributes
                                            Select Case attr.Name
                                                Case "Clave"
                                                    percepcion.Clave = attr.Value
                                                Case "Concepto"
                                                    percepcion.Concepto = attr.Value
                                                Case "ImporteExento"
                                                    percepcion.ImporteExento = attr.Value
                                                Case "ImporteGravado"
                                                    percepcion.ImporteGravado = attr.Value
                                                Case "TipoPercepcion"
                                                    percepcion.TipoPercepcion = attr.Value
                                            End Select
                                        Next

                                        ' Only direct children of this Percepcion are checked for
                                        ' HorasExtra, so overtime entries belonging to other
                                        ' percepciones are not mixed in.
                                        Dim horasextraList As New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)

                                        For Each child_node As XmlNode In node.ChildNodes
                                            If child_node.Name.ToString = "nomina12:HorasExtra" Then

                                                Dim horasextra As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity
                                                For Each attr As XmlAttribute In child_node.Attributes
                                                    Select Case attr.Name
                                                        Case "TipoHoras"
                                                            horasextra.TipoHoras = attr.Value
                                                        Case "Dias"
                                                            horasextra.Dias = attr.Value
                                                        Case "HorasExtra"
                                                            horasextra.HorasExtra = attr.Value
                                                        Case "ImportePagado"
                                                            horasextra.ImportePagado = attr.Value
                                                    End Select
                                                Next

                                                horasextraList.Add(horasextra)

                                            End If
                                        Next

                                        ' The list is assigned even when it is empty, so
                                        ' HorasExtra is never Nothing on a percepcion built here.
                                        percepcion.HorasExtra = horasextraList

                                        'OPCIONAL
                                        For Each child_node As XmlNode In node.ChildNodes
                                            ' This is a second pass over the same direct children.
                                            ' If more than one AccionesOTitulos element appears,
                                            ' the last one assigned wins; if none appears, the
                                            ' property is left unset.
                                            If child_node.Name.ToString = "nomina12:AccionesOTitulos" Then

                                                Dim accionestitulos As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity

                                                For Each attr As XmlAttribute In child_node.Attributes
                                                    Select Case attr.Name
                                                        Case "ValorMercado"
                                                            accionestitulos.ValorMercado = attr.Value
                                                        Case "PrecioAlOtorgarse"
                                                            accionestitulos.PrecioAlOtorgarse = attr.Value
                                                    End Select
                                                Next

                                                percepcion.AccionesOTitulos = accionestitulos

                                            End If
                                        Next

                                        obj.Percepciones.Percepciones.Add(percepcion)
                                    Next

                                    'OPCIONAL
                                    For Each node As XmlNode In element.GetElementsByTagName("nomina12:JubilacionPensionRetiro")

                                        ' JubilacionPensionRetiro elements are searched across the
                                        ' whole Nomina element, but only when a Percepciones
                                        ' element was found. Each match replaces the previous one,
                                        ' so with several matches the last one remains.
                                        Dim jubilacionpensionretiro As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity

                                        For Each attr As XmlAttribute In node.Attributes
                                            Select Case attr.Name
                                                Case "TotalUnaExhibicion"
                                                    jubilacionpensionretiro.TotalUnaExhibicion = attr.Value
                                                Case "TotalParcialidad"
                                                    jubilacionpensionretiro.TotalParcialidad = attr.Value
                                                Case "MontoDiario"
                                                    jubilacionpensionretiro.MontoDiario = attr.Value
                                                Case "IngresoAcumulable"
                                                    jubilacionpensionretiro.IngresoAcumulable = attr.Value
                                                Case "IngresoNoAcumulable"
                                                    jubilacionpensionretiro.IngresoNoAcumulable = attr.Value
                                            End Select
                                        Next

                                        obj.Percepciones.JubilacionPensionRetiro = jubilacionpensionretiro

                                    Next

                                    'OPCIONAL
                                    For Each node As XmlNode In element.GetElementsByTagName("nomina12:SeparacionIndemnizacion")

                                        ' The handling is the same as for JubilacionPensionRetiro:
                                        ' the last match wins. The attribute name
                                        ' "NumAñosServicio" contains a non-ASCII letter and must
                                        ' match the document exactly.
                                        Dim separacionIndemnizacion As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity

                                        For Each attr As XmlAttribute In node.Attributes
                                            Select Case attr.Name
                                                Case "NumAñosServicio"
                                                    separacionIndemnizacion.NumAñosServicio = attr.Value
                                                Case "TotalPagado"
                                                    separacionIndemnizacion.TotalPagado = attr.Value
                                                Case "UltimoSueldoMensOrd"
                                                    separacionIndemnizacion.UltimoSueldoMensOrd = attr.Value
                                                Case "IngresoAcumulable"
                                                    separacionIndemnizacion.IngresoAcumulable = attr.Value
                                                Case "IngresoNoAcumulable"
                                                    separacionIndemnizacion.IngresoNoAcumulable = attr.Value
                                            End Select
                                        Next

                                        obj.Percepciones.SeparacionIndemnizacion = separacionIndemnizacion

                                    Next
                                End If
                            End If
                        Next

                    End If


                End With
                ' The returned entity always carries the DataSet header; the deduction,
                ' disability, other-payment and XML-based parts are present only where their
                ' sources were found.
                Return obj
            Else
                ' Like the deduction error, this message reaches the caller through the Catch,
                ' with a stack trace appended.
                Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
            End If
        Catch ex As Exception
            ' Every exception, including the ones this method throws itself, is replaced by a
            ' plain Exception whose message is the original message, a new line and the original
            ' stack trace. Neither the original exception type nor an InnerException is kept, so
            ' callers can only catch Exception and must read the message to tell the causes apart.
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function
End Class
End Namespace
