' Builds a Nomina12 complement entity for a receipt from two sources: a DataSet whose tables are
' named after the complement's nodes, and the XML elements held in the voucher's Complemento.Any
' list. The header totals and dates, Deducciones, Incapacidades and OtrosPagos come from the
' DataSet tables. Emisor, Receptor and Percepciones come from the first matching descendants of
' each nomina12:Nomina element. OtrosPagos rows are paired with their SubsidioAlEmpleo and
' CompensacionSaldosAFavor rows through the private FilasDeOtroPago helper. Every failure,
' including the method's own validation errors, leaves as a plain Exception whose message carries
' the original message and stack trace.
Imports System.Xml.Serialization
Imports System.Configuration.ConfigurationManager
Imports LORVAVEX.MINETRA.Logic.Catalogs
Imports LORVAVEX.MINETRA.Entities.Catalogs
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports ThoughtWorks.QRCode.Codec
Imports LORVAVEX.MINETRA.Core
Imports System.Transactions
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Enums
Imports System.Xml
Imports CFDLib.Entities.Enums
Imports CFDLib.Entities
Imports System.Security
Imports System.Security.Claims
Imports Cryptography
Imports CFDLib
Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Comprobante is typed Object, so Complemento and Any are resolved by late binding at run
    ''' time. The DataSet is read first and the XML second, and each part writes different members
    ''' of the entity. The method returns the filled entity or throws. It never returns Nothing,
    ''' because a DataSet without a non-empty Nomina table goes to the Else branch and throws.
    ''' </summary>
    Public Function CreateNomina12Object3_3(ByVal Ds As DataSet, Comprobante As Object) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        Try
            Dim nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity
            ' Only the first row of the Nomina table is read, so extra rows are ignored. Every
            ' header field below is set only when its column exists, which leaves absent columns
            ' at the entity's defaults.
            If Ds IsNot Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then

                With nomina
                    ' Version, TipoNomina, NumDiasPagados and the three dates are copied without a
                    ' DBNull check. A null cell is handed to the property as is, and any
                    ' conversion error that results surfaces through the catch at the end.
                    If Ds.Tables("Nomina").Columns.Contains("Version") Then
                        .Version = Ds.Tables("Nomina").Rows(0)("Version")
                    End If


                    If Ds.Tables("Nomina").Columns.Contains("TipoNomina") Then
                        .TipoNomina = Ds.Tables("Nomina").Rows(0)("TipoNomina")
                    End If

                    ' The three totals fall back to 0 when the cell is DBNull. For example, a row
                    ' with TotalPercepciones 1500 and a null TotalOtrosPagos yields 1500 and 0,
                    ' not an error.
                    If Ds.Tables("Nomina").Columns.Contains("TotalPercepciones") Then
                        .TotalPercepciones = If(Not IsDBNull(Ds.Tables("Nomina").Rows(0)("TotalPercepciones")), Ds.Tables("Nomina").Rows(0)("TotalPercepciones"), 0)
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("TotalDeducciones") Then
                        .TotalDeducciones = If(Not IsDBNull(Ds.Tables("Nomina").Rows(0)("TotalDeducciones")), Ds.Tables("Nomina").Rows(0)("TotalDeducciones"), 0)
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("TotalOtrosPagos") Then
                        .TotalOtrosPagos = If(Not IsDBNull(Ds.Tables("Nomina").Rows(0)("TotalOtrosPagos")), Ds.Tables("Nomina").Rows(0)("TotalOtrosPagos"), 0)
                    End If


                    If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") Then
                        .NumDiasPagados = Ds.Tables("Nomina").Rows(0)("NumDiasPagados")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") Then
                        .FechaInicialPago = Ds.Tables("Nomina").Rows(0)("FechaInicialPago")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") Then
                        .FechaFinalPago = Ds.Tables("Nomina").Rows(0)("FechaFinalPago")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("FechaPago") Then
                        .FechaPago = Ds.Tables("Nomina").Rows(0)("FechaPago")
                    End If

                    ' A Deducciones header is built only when its table has at least one row. Its
                    ' two totals come from that table's first row, again with no DBNull fallback.
                    If Ds.Tables.Contains("Deducciones") AndAlso Ds.Tables("Deducciones").Rows.Count > 0 Then
                        .Deducciones = New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity

                        If Ds.Tables("Deducciones").Columns.Contains("TotalImpuestosRetenidos") Then
                            .Deducciones.TotalImpuestosRetenidos = Ds.Tables("Deducciones").Rows(0)("TotalImpuestosRetenidos")
                        End If

                        If Ds.Tables("Deducciones").Columns.Contains("TotalOtrasDeducciones") Then
                            .Deducciones.TotalOtrasDeducciones = Ds.Tables("Deducciones").Rows(0)("TotalOtrasDeducciones")
                        End If


                        ' Once a Deducciones header exists, at least one Deduccion row is
                        ' required. Otherwise the Else branch throws and the whole conversion
                        ' fails, not only this section.
                        If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then
                            .Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)

                            ' Every Deduccion row in the table is added, whatever parent it
                            ' belongs to, which fits the single-Nomina layout read from row 0
                            ' above.
                            For Each Row As DataRow In Ds.Tables("Deduccion").Rows
                                Dim deduccion As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity

                                If Ds.Tables("Deduccion").Columns.Contains("Clave") Then
                                    deduccion.Clave = Row("Clave")
                                End If

                                If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then
                                    deduccion.Concepto = Row("Concepto")
                                End If

                                If Ds.Tables("Deduccion").Columns.Contains("Importe") Then
                                    deduccion.Importe = Row("Importe")
                                End If

                                If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then
                                    deduccion.TipoDeduccion = Row("TipoDeduccion")
                                End If

                                .Deducciones.Deducciones.Add(deduccion)
                            Next

                        Else
                            ' This message is later wrapped by the catch block together with the
                            ' stack trace, so callers see it as the first line of the final
                            ' message.
                            Throw New Exception("Este archivo no tiene nodo deduccion.")
                        End If
                    End If

                    ' Both the Incapacidades container table and the Incapacidad table must exist,
                    ' and only the latter needs rows. If either table is missing, the
                    ' Incapacidades list stays unset rather than empty.
                    If Ds.Tables.Contains("Incapacidades") AndAlso Ds.Tables.Contains("Incapacidad") AndAlso Ds.Tables("Incapacidad").Rows.Count > 0 Then
                        .Incapacidades = New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                        ' Each Incapacidad row becomes one entity. The row is not matched to a
                        ' parent, so all rows of the table are collected.
                        For Each Row As DataRow In Ds.Tables("Incapacidad").Rows
                            Dim incapacidad As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity

                            If Ds.Tables("Incapacidad").Columns.Contains("ImporteMonetario") Then
                                incapacidad.ImporteMonetario = Row("ImporteMonetario")
                            End If

                            If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then
                                incapacidad.DiasIncapacidad = Row("DiasIncapacidad")
                            End If

                            If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then
                                incapacidad.TipoIncapacidad = Row("TipoIncapacidad")
                            End If

                            .Incapacidades.Add(incapacidad)
                        Next

                    End If

                    ' OtrosPagos follows the same rule: the container table must exist, and only
                    ' OtroPago rows are turned into entities.
                    If Ds.Tables.Contains("OtrosPagos") AndAlso Ds.Tables.Contains("OtroPago") AndAlso Ds.Tables("OtroPago").Rows.Count > 0 Then
                        .OtrosPagos = New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                        For Each Row As DataRow In Ds.Tables("OtroPago").Rows
                            Dim otroPago As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity

                            If Ds.Tables("OtroPago").Columns.Contains("TipoOtroPago") Then
                                otroPago.TipoOtroPago = Row("TipoOtroPago")
                            End If

                            If Ds.Tables("OtroPago").Columns.Contains("Clave") Then
                                otroPago.Clave = Row("Clave")
                            End If

                            If Ds.Tables("OtroPago").Columns.Contains("Concepto") Then
                                otroPago.Concepto = Row("Concepto")
                            End If

                            If Ds.Tables("OtroPago").Columns.Contains("Importe") Then
                                otroPago.Importe = Row("Importe")
                            End If

                            ' SubsidioAlEmpleo is a single property, so when FilasDeOtroPago
                            ' returns several rows each iteration replaces the previous one and
                            ' the last row wins. With no rows, the property stays unset.
                            If Ds.Tables.Contains("SubsidioAlEmpleo") Then
                                ' Passing the current OtroPago row lets the helper pick only the
                                ' child rows linked to it. For example, two OtroPago rows each get
                                ' their own subsidy row when a parent relation exists, but both
                                ' get the table's last row when no relation exists.
                                For Each rowSub As DataRow In FilasDeOtroPago(Ds.Tables("SubsidioAlEmpleo"), Row)
                                    Dim subsidioEmp As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                    If Ds.Tables("SubsidioAlEmpleo").Columns.Contains("SubsidioCausado") Then
                                        subsidioEmp.SubsidioCausado = rowSub("SubsidioCausado")
                                    End If
                                    ' The assignment sits inside the loop, so the value kept is
                                    ' that of the last matching row.
                                    otroPago.SubsidioAlEmpleo = subsidioEmp
                                Next
                            End If

                            ' CompensacionSaldosAFavor uses the same pairing and last-row-wins
                            ' rule as SubsidioAlEmpleo above.
                            If Ds.Tables.Contains("CompensacionSaldosAFavor") Then
                                For Each rowComp As DataRow In FilasDeOtroPago(Ds.Tables("CompensacionSaldosAFavor"), Row)
                                    Dim compEmp As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("SaldoAFavor") Then
                                        compEmp.SaldoAFavor = rowComp("SaldoAFavor")
                                    End If

                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("Año") Then
                                        compEmp.Año = rowComp("Año")
                                    End If

                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("RemanenteSalFav") Then
                                        compEmp.RemanenteSalFav = rowComp("RemanenteSalFav")
                                    End If
                                    ' As with the subsidy, only the last matching compensation row
                                    ' remains on the OtroPago.
                                    otroPago.CompensacionSaldosAFavor = compEmp
                                Next
                            End If
                            ' The OtroPago is added even when neither nested table is present, so
                            ' its nested members can stay unset.
                            .OtrosPagos.Add(otroPago)
                        Next

                    End If


                    ' Any is checked for Nothing and for a non-zero Count before it is enumerated.
                    ' Without this check, a voucher with no complements would make the For Each
                    ' below fail.
                    If Comprobante.Complemento.Any IsNot Nothing AndAlso Comprobante.Complemento.Any.Count > 0 Then


                        ' Each item is cast to XmlElement as it is enumerated, so a non-element
                        ' entry in Any would raise a cast error that ends up in the catch.
                        For Each nodo As XmlElement In Comprobante.Complemento.Any
                            ' The match is on the qualified name, so it depends on the prefix
                            ' being exactly nomina12. If several such elements exist, later ones
                            ' overwrite what earlier ones set.
                            If nodo.Name = "nomina12:Nomina" Then


                                ' GetElementsByTagName searches all descendants by qualified name,
                                ' and only the first Emisor found is used.
                                If nodo.GetElementsByTagName("nomina12:Emisor").Count > 0 Then
                                    nomina.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                    Dim xmlNode As XmlNode = nodo.GetElementsByTagName("nomina12:Emisor").Item(0)

                                    ' The element's outer XML is parsed as a standalone fragment.
                                    ' ReadXml can then infer tables from its attributes and nested
                                    ' elements without building entities by hand.
                                    Dim xmlReader As New XmlTextReader(xmlNode.OuterXml, XmlNodeType.Element, Nothing)
                                    Dim dsConfig As New DataSet
                                    ' The inferred DataSet is local to this block and is rebuilt
                                    ' for each Emisor, so tables from other nodes cannot leak in.
                                    dsConfig.ReadXml(xmlReader)

                                    Dim datatableEmisor As DataTable
                                    datatableEmisor = New DataTable
                                    ' When inference yields no tables, the Emisor entity stays
                                    ' with all members unset but is still kept on the result.
                                    If dsConfig.Tables.Count > 0 Then
                                        datatableEmisor = dsConfig.Tables(0)


                                        ' The first inferred table is read as the Emisor data. Its
                                        ' columns are copied row by row, so with several rows the
                                        ' last one's values remain.
                                        For Each Row As DataRow In datatableEmisor.Rows
                                            If datatableEmisor.Columns.Contains("RfcPatronOrigen") Then
                                                nomina.Emisor.RfcPatronOrigen = Row("RfcPatronOrigen")
                                            End If

                                            If datatableEmisor.Columns.Contains("Curp") Then
                                                nomina.Emisor.Curp = Row("Curp")
                                            End If

                                            If datatableEmisor.Columns.Contains("RegistroPatronal") Then
                                                nomina.Emisor.RegistroPatronal = Row("RegistroPatronal")
                                            End If

                                        Next

                                        ' EntidadSNCF is looked up by table name in the same
                                        ' inferred DataSet, because nested elements become their
                                        ' own tables.
                                        If dsConfig.Tables.Contains("EntidadSNCF") Then
                                            ' The instance created here is replaced inside the
                                            ' loop whenever the table has rows, and it survives
                                            ' only when the table is empty.
                                            nomina.Emisor.EntidadSNCF = New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity

                                            For Each rowEnt As DataRow In dsConfig.Tables("EntidadSNCF").Rows
                                                Dim ent As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity

                                                If dsConfig.Tables("EntidadSNCF").Columns.Contains("OrigenRecurso") Then
                                                    ent.OrigenRecurso = rowEnt("OrigenRecurso")
                                                End If


                                                If dsConfig.Tables("EntidadSNCF").Columns.Contains("MontoRecursoPropio") Then
                                                    ent.MontoRecursoPropio = rowEnt("MontoRecursoPropio")
                                                End If
                                                ' Only one EntidadSNCF is kept, which is the one
                                                ' built from the last row.
                                                nomina.Emisor.EntidadSNCF = ent
                                            Next
                                        End If
                                    End If


                                End If

                                ' Receptor is read the same way as Emisor: first descendant,
                                ' fragment parsed into a fresh DataSet, first table taken as its
                                ' attributes.
                                If nodo.GetElementsByTagName("nomina12:Receptor").Count > 0 Then
                                    nomina.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                                    Dim xmlNode As XmlNode = nodo.GetElementsByTagName("nomina12:Receptor").Item(0)

                                    Dim xmlReader As New XmlTextReader(xmlNode.OuterXml, XmlNodeType.Element, Nothing)
                                    Dim dsConfig As New DataSet
                                    dsConfig.ReadXml(xmlReader)

                                    Dim datatableReceptor As DataTable
                                    datatableReceptor = New DataTable
                                    ' An empty inference leaves a Receptor with no members set. It
                                    ' is still assigned, so callers cannot rely on Receptor being
                                    ' Nothing when data is absent.
                                    If dsConfig.Tables.Count > 0 Then
                                        datatableReceptor = dsConfig.Tables(0)

                                        ' All Receptor fields are optional here: each is copied
                                        ' only when its column was inferred, so attributes missing
                                        ' from the XML leave entity defaults.
                                        For Each Row As DataRow In datatableReceptor.Rows
                                            If datatableReceptor.Columns.Contains("ClaveEntFed") Then
                                                nomina.Receptor.ClaveEntFed = Row("ClaveEntFed")
                                            End If

                                            If datatableReceptor.Columns.Contains("SalarioDiarioIntegrado") Then
                                                nomina.Receptor.SalarioDiarioIntegrado = Row("SalarioDiarioIntegrado")
                                            End If

                                            If datatableReceptor.Columns.Contains("SalarioBaseCotApor") Then
                                                nomina.Receptor.SalarioBaseCotApor = Row("SalarioBaseCotApor")
                                            End If

                                            If datatableReceptor.Columns.Contains("Banco") Then
                                                nomina.Receptor.Banco = Row("Banco")
                                            End If

                                            If datatableReceptor.Columns.Contains("PeriodicidadPago") Then
                                                nomina.Receptor.PeriodicidadPago = Row("PeriodicidadPago")
                                            End If

                                            If datatableReceptor.Columns.Contains("RiesgoPuesto") Then
                                                nomina.Receptor.RiesgoPuesto = Row("RiesgoPuesto")
                                            End If

                                            If datatableReceptor.Columns.Contains("Puesto") Then
                                                nomina.Receptor.Puesto = Row("Puesto")
                                            End If

                                            If datatableReceptor.Columns.Contains("Departamento") Then
                                                nomina.Receptor.Departamento = Row("Departamento")
                                            End If

                                            If datatableReceptor.Columns.Contains("NumEmpleado") Then
                                                nomina.Receptor.NumEmpleado = Row("NumEmpleado")
                                            End If

                                            If datatableReceptor.Columns.Contains("TipoRegimen") Then
                                                nomina.Receptor.TipoRegimen = Row("TipoRegimen")
                                            End If

                                            If datatableReceptor.Columns.Contains("TipoJornada") Then
                                                nomina.Receptor.TipoJornada = Row("TipoJornada")
                                            End If

                                            If datatableReceptor.Columns.Contains("Sindicalizado") Then
                                                nomina.Receptor.Sindicalizado = Row("Sindicalizado")
                                            End If

                                            If datatableReceptor.Columns.Contains("TipoContrato") Then
                                                nomina.Receptor.TipoContrato = Row("TipoContrato")
                                            End If

                                            If datatableReceptor.Columns.Contains("Antigüedad") Then
                                                nomina.Receptor.Antigüedad = Row("Antigüedad")
                                            End If

                                            If datatableReceptor.Columns.Contains("FechaInicioRelLaboral") Then
                                                nomina.Receptor.FechaInicioRelLaboral = Row("FechaInicioRelLaboral")
                                            End If

                                            If datatableReceptor.Columns.Contains("NumSeguridadSocial") Then
                                                nomina.Receptor.NumSeguridadSocial = Row("NumSeguridadSocial")
                                            End If

                                            If datatableReceptor.Columns.Contains("Curp") Then
                                                nomina.Receptor.Curp = Row("Curp")
                                            End If

                                            If datatableReceptor.Columns.Contains("CuentaBancaria") Then
                                                nomina.Receptor.CuentaBancaria = Row("CuentaBancaria")
                                            End If
                                        Next

                                        ' Unlike EntidadSNCF, SubContratacion is a list, and every
                                        ' inferred row is added in document order.
                                        If dsConfig.Tables.Contains("SubContratacion") Then
                                            nomina.Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                            For Each rowSubC As DataRow In dsConfig.Tables("SubContratacion").Rows
                                                Dim subc As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity

                                                If dsConfig.Tables("SubContratacion").Columns.Contains("RfcLabora") Then
                                                    subc.RfcLabora = rowSubC("RfcLabora")
                                                End If

                                                If dsConfig.Tables("SubContratacion").Columns.Contains("PorcentajeTiempo") Then
                                                    subc.PorcentajeTiempo = rowSubC("PorcentajeTiempo")
                                                End If

                                                nomina.Receptor.SubContrataciones.Add(subc)

                                            Next
                                        End If


                                    End If
                                End If


                                ' Percepciones is read straight from the XML attributes rather
                                ' than through a DataSet, so nested Percepcion elements stay in
                                ' their original order.
                                If nodo.GetElementsByTagName("nomina12:Percepciones").Count > 0 Then
                                    nomina.Percepciones = New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity

                                    Dim xmlnodo As XmlNode = nodo.GetElementsByTagName("nomina12:Percepciones").Item(0)


                                    ' Attribute names not listed in the Select Case are ignored.
                                    ' Values arrive as strings and are converted by the property
                                    ' assignment.
                                    For Each attribute As XmlAttribute In xmlnodo.Attributes
                                        Select Case attribute.Name
                                            Case "TotalExento"
                                                nomina.Percepciones.TotalExento = attribute.Value
                                            Case "TotalGravado"
                                                nomina.Percepciones.TotalGravado = attribute.Value
                                            Case "TotalSueldos"
                                                nomina.Percepciones.TotalSueldos = attribute.Value
                                        End Select
                                    Next
                                    ' The list is created before the loop, so it is empty rather
                                    ' than Nothing when no Percepcion elements exist.
                                    nomina.Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)

                                    ' This search starts from the Nomina element, not from the
                                    ' Percepciones node, so it collects every Percepcion
                                    ' descendant under the Nomina.
                                    For Each Nodoxml As XmlNode In nodo.GetElementsByTagName("nomina12:Percepcion")

                                        Dim percepcion As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity


                                        For Each attribute As XmlAttribute In Nodoxml.Attributes
                                            Select Case attribute.Name
                                                Case "Clave"
                                                    percepcion.Clave = attribute.Value
                                                Case "Concepto"
                                                    percepcion.Concepto = attribute.Value
                                                Case "ImporteExento"
                                                    percepcion.ImporteExento = attribute.Value
                                                Case "ImporteGravado"
                                                    percepcion.ImporteGravado = attribute.Value
                                                Case "TipoPercepcion"
                                                    percepcion.TipoPercepcion = attribute.Value
                                            End Select
                                        Next


                                        Dim horasExtrasElements As New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)
                                        ' Only direct children are scanned here, so HorasExtra
                                        ' elements belonging to other Percepcion nodes are not
                                        ' picked up.
                                        For Each Element As XmlNode In Nodoxml.ChildNodes
                                            If Element.Name.ToString() = "nomina12:HorasExtra" Then
                                                Dim horEx As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity

                                                For Each att As XmlAttribute In Element.Attributes
                                                    Select Case att.Name
                                                        Case "TipoHoras"
                                                            horEx.TipoHoras = att.Value
                                                        Case "Dias"
                                                            horEx.Dias = att.Value
                                                        Case "HorasExtra"
                                                            horEx.HorasExtra = att.Value
                                                        Case "ImportePagado"
                                                            horEx.ImportePagado = att.Value
                                                    End Select
                                                Next

                                                horasExtrasElements.Add(horEx)
                                            End If
                                        Next

                                        ' The list is always assigned, even when empty, so every
                                        ' Percepcion carries a non-null HorasExtra collection.
                                        percepcion.HorasExtra = horasExtrasElements

                                        ' This second pass over the same children picks out
                                        ' AccionesOTitulos. As the member is single, a later
                                        ' element replaces an earlier one.
                                        For Each Element As XmlNode In Nodoxml.ChildNodes
                                            If Element.Name.ToString() = "nomina12:AccionesOTitulos" Then
                                                Dim accOTi As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity

                                                For Each att As XmlAttribute In Element.Attributes
                                                    Select Case att.Name
                                                        Case "ValorMercado"
                                                            accOTi.ValorMercado = att.Value
                                                        Case "PrecioAlOtorgarse"
                                                            accOTi.PrecioAlOtorgarse = att.Value
                                                    End Select
                                                Next

                                                ' When no AccionesOTitulos child exists, the
                                                ' property is left untouched.
                                                percepcion.AccionesOTitulos = accOTi

                                            End If

                                        Next


                                        nomina.Percepciones.Percepciones.Add(percepcion)
                                    Next

                                    ' This search also runs from the Nomina element. Each match
                                    ' overwrites the single JubilacionPensionRetiro member, so
                                    ' only the last one found is kept.
                                    For Each Nodoxml As XmlNode In nodo.GetElementsByTagName("nomina12:JubilacionPensionRetiro")
                                        Dim jubPenEl As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity

                                        For Each attribute As XmlAttribute In Nodoxml.Attributes
                                            Select Case attribute.Name
                                                Case "TotalUnaExhibicion"
                                                    jubPenEl.TotalUnaExhibicion = attribute.Value
                                                Case "TotalParcialidad"
                                                    jubPenEl.TotalParcialidad = attribute.Value
                                                Case "MontoDiario"
                                                    jubPenEl.MontoDiario = attribute.Value
                                                Case "IngresoAcumulable"
                                                    jubPenEl.IngresoAcumulable = attribute.Value
                                                Case "IngresoNoAcumulable"
                                                    jubPenEl.IngresoNoAcumulable = attribute.Value
                                            End Select
                                        Next

                                        ' Assigned only when at least one element is found, so the
                                        ' member stays unset when the XML has none.
                                        nomina.Percepciones.JubilacionPensionRetiro = jubPenEl
                                    Next

                                    ' SeparacionIndemnizacion follows the same whole-Nomina search
                                    ' and last-match-wins rule as JubilacionPensionRetiro.
                                    For Each Nodoxml As XmlNode In nodo.GetElementsByTagName("nomina12:SeparacionIndemnizacion")
                                        Dim sepIndEl As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity

                                        For Each attribute As XmlAttribute In Nodoxml.Attributes
                                            Select Case attribute.Name
                                                Case "NumAñosServicio"
                                                    sepIndEl.NumAñosServicio = attribute.Value
                                                Case "TotalPagado"
                                                    sepIndEl.TotalPagado = attribute.Value
                                                Case "UltimoSueldoMensOrd"
                                                    sepIndEl.UltimoSueldoMensOrd = attribute.Value
                                                Case "IngresoAcumulable"
                                                    sepIndEl.IngresoAcumulable = attribute.Value
                                                Case "IngresoNoAcumulable"
                                                    sepIndEl.IngresoNoAcumulable = attribute.Value
                                            End Select
                                        Next

                                        ' The last SeparacionIndemnizacion found replaces any
                                        ' earlier one.
                                        nomina.Percepciones.SeparacionIndemnizacion = sepIndEl
                                    Next

                                End If

                            End If

                        Next
                    End If
                End With

                ' By this point the result holds the DataSet-derived sections plus whatever the
                ' matching XML nodes supplied.
                Return nomina

            Else
                ' This exception is raised inside the Try, so it too is caught below and rewrapped
                ' with its stack trace.
                Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
            End If
        Catch ex As Exception
            ' The new Exception keeps only the text: the original message followed by the stack
            ' trace on a new line. The original exception type and InnerException are not carried
            ' over.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows of tabla that are children of filaOtroPago through a relation to
    ''' its table. When no such relation exists, all rows of tabla are returned.
    ''' </summary>
    Private Function FilasDeOtroPago(ByVal tabla As DataTable, ByVal filaOtroPago As DataRow) As DataRow()
        ' The first parent relation whose parent table is the OtroPago row's own table is used.
        ' Relations of this kind link nested XML elements when ReadXml infers a schema.
        For Each relacion As DataRelation In tabla.ParentRelations
            If relacion.ParentTable Is filaOtroPago.Table Then
                ' GetChildRows returns only the rows linked to this OtroPago, possibly an empty
                ' array, in which case the caller sets nothing.
                Return filaOtroPago.GetChildRows(relacion)
            End If
        Next
        ' Select with no filter returns every row of the table. Without a relation, each OtroPago
        ' therefore sees all rows, and the caller keeps the last one.
        Return tabla.Select()
    End Function

End Class
End Namespace
