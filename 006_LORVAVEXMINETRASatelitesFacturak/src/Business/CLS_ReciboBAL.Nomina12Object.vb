' Builds the Nomina12 payroll entity for a receipt from two sources. Tabular DataSet data supplies
' the top-level payroll values, deductions, incapacities and other payments. The Comprobante's XML
' complement elements supply the issuer, the receiver and the perceptions. CreateNomina12Object
' reads the DataSet first and then walks the complement elements, filling a single NominaEntity in
' place through a With block. FilasHijas helps it pair each OtroPago row with its nested rows.
' Absent columns or tables mostly leave properties at their defaults, but a missing Nomina table
' or a Deducciones table without Deduccion rows stops the build with an exception.
Imports System.Drawing.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports DevExpress.XtraEditors
Imports System.Xml
Imports CFDLib
Imports System.Web
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos
Imports System.Math
Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Ds must hold a Nomina table with at least one row, or an exception is raised. Comprobante
    ''' and its Complemento are dereferenced without a check, so both must be non-null. Only
    ''' Complemento.Any may be Nothing or empty, and in that case Emisor, Receptor and Percepciones
    ''' stay unset. Every failure inside leaves through the Catch at the end as a plain Exception.
    ''' </summary>
    Private Function CreateNomina12Object(ByVal Ds As DataSet, ByVal Comprobante As Comprobante) As CFDLib.Entities.Complementos.Nomina12.NominaEntity

        Try

            ' Everything below fills this one entity in place, and it is returned only from the
            ' success branch.
            Dim oNomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

            ' AndAlso short-circuits, so a Nothing Ds or a missing Nomina table is never indexed
            ' and falls through to the exception in the Else branch.
            If Ds IsNot Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then

                With oNomina

                    ' Only the first Nomina row is read, and any further rows are ignored. Each
                    ' scalar is copied only when its column exists, so a DataSet without, say, a
                    ' TotalOtrosPagos column leaves that property at the entity's default. Cell
                    ' values arrive as Object and are converted implicitly to each property's
                    ' type, and a value that cannot convert ends in the outer Catch.
                    If Ds.Tables("Nomina").Columns.Contains("Version") Then
                        .Version = Ds.Tables("Nomina").Rows(0).Item("Version")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("TipoNomina") Then
                        .TipoNomina = Ds.Tables("Nomina").Rows(0).Item("TipoNomina")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("TotalPercepciones") Then
                        .TotalPercepciones = Ds.Tables("Nomina").Rows(0).Item("TotalPercepciones")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("TotalDeducciones") Then
                        .TotalDeducciones = Ds.Tables("Nomina").Rows(0).Item("TotalDeducciones")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("TotalOtrosPagos") Then
                        .TotalOtrosPagos = Ds.Tables("Nomina").Rows(0).Item("TotalOtrosPagos")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") Then
                        .NumDiasPagados = Ds.Tables("Nomina").Rows(0).Item("NumDiasPagados")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") Then
                        .FechaInicialPago = Ds.Tables("Nomina").Rows(0).Item("FechaInicialPago")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") Then
                        .FechaFinalPago = Ds.Tables("Nomina").Rows(0).Item("FechaFinalPago")
                    End If

                    If Ds.Tables("Nomina").Columns.Contains("FechaPago") Then
                        .FechaPago = Ds.Tables("Nomina").Rows(0).Item("FechaPago")
                    End If
                    ' Deducciones is built only when its table has rows. An absent or empty
                    ' Deducciones table leaves .Deducciones unset and is not treated as an error.
                    If Ds.Tables.Contains("Deducciones") AndAlso Ds.Tables("Deducciones").Rows.Count > 0 Then

                        .Deducciones = New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity

                        ' The totals come from the first Deducciones row only.
                        If Ds.Tables("Deducciones").Columns.Contains("TotalImpuestosRetenidos") Then
                            .Deducciones.TotalImpuestosRetenidos = Ds.Tables("Deducciones").Rows(0).Item("TotalImpuestosRetenidos")
                        End If

                        If Ds.Tables("Deducciones").Columns.Contains("TotalOtrasDeducciones") Then
                            .Deducciones.TotalOtrasDeducciones = Ds.Tables("Deducciones").Rows(0).Item("TotalOtrasDeducciones")
                        End If

                        ' Every Deduccion row becomes one DeduccionEntity, in table order, without
                        ' pairing rows to a particular Deducciones parent row.
                        If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then
                            .Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)
                            For Each rowDeduccion As DataRow In Ds.Tables("Deduccion").Rows
                                Dim MyDeduccion As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity

                                If Ds.Tables("Deduccion").Columns.Contains("Clave") Then
                                    MyDeduccion.Clave = rowDeduccion.Item("Clave")
                                End If
                                If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then
                                    MyDeduccion.Concepto = rowDeduccion.Item("Concepto")
                                End If
                                If Ds.Tables("Deduccion").Columns.Contains("Importe") Then
                                    MyDeduccion.Importe = rowDeduccion.Item("Importe")
                                End If
                                If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then
                                    MyDeduccion.TipoDeduccion = rowDeduccion.Item("TipoDeduccion")
                                End If

                                .Deducciones.Deducciones.Add(MyDeduccion)
                            Next

                        Else
                            ' A Deducciones block with no Deduccion rows aborts the whole build.
                            ' Incapacidades and OtrosPagos are handled differently: when their
                            ' detail rows are missing they are simply skipped.
                            Throw New Exception("Este archivo no tiene nodo deduccion.")

                        End If

                    End If
                    ' Both the Incapacidades wrapper table and the Incapacidad table must exist,
                    ' but rows are counted only in Incapacidad. Without the wrapper table, detail
                    ' rows are ignored and .Incapacidades stays unset.
                    If Ds.Tables.Contains("Incapacidades") AndAlso Ds.Tables.Contains("Incapacidad") AndAlso Ds.Tables("Incapacidad").Rows.Count > 0 Then
                        .Incapacidades = New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                        ' All Incapacidad rows are appended in table order, none tied to a
                        ' specific Incapacidades parent row.
                        For Each rowIncapacidad As DataRow In Ds.Tables("Incapacidad").Rows
                            Dim MyIncapacidad As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity

                            If Ds.Tables("Incapacidad").Columns.Contains("ImporteMonetario") Then
                                MyIncapacidad.ImporteMonetario = rowIncapacidad.Item("ImporteMonetario")
                            End If

                            If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then
                                MyIncapacidad.DiasIncapacidad = rowIncapacidad.Item("DiasIncapacidad")
                            End If

                            If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then
                                MyIncapacidad.TipoIncapacidad = rowIncapacidad.Item("TipoIncapacidad")
                            End If

                            .Incapacidades.Add(MyIncapacidad)
                        Next
                    End If
                    ' As with Incapacidades, the OtrosPagos wrapper table only has to exist, while
                    ' the rows themselves come from OtroPago.
                    If Ds.Tables.Contains("OtrosPagos") AndAlso Ds.Tables.Contains("OtroPago") AndAlso Ds.Tables("OtroPago").Rows.Count > 0 Then
                        .OtrosPagos = New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                        For Each rowOtrosPagos As DataRow In Ds.Tables("OtroPago").Rows
                            Dim MyOtroPago As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity

                            If Ds.Tables("OtroPago").Columns.Contains("TipoOtroPago") Then
                                MyOtroPago.TipoOtroPago = rowOtrosPagos.Item("TipoOtroPago")
                            End If

                            If Ds.Tables("OtroPago").Columns.Contains("Clave") Then
                                MyOtroPago.Clave = rowOtrosPagos.Item("Clave")
                            End If

                            If Ds.Tables("OtroPago").Columns.Contains("Concepto") Then
                                MyOtroPago.Concepto = rowOtrosPagos.Item("Concepto")
                            End If

                            If Ds.Tables("OtroPago").Columns.Contains("Importe") Then
                                MyOtroPago.Importe = rowOtrosPagos.Item("Importe")
                            End If
                            ' SubsidioAlEmpleo rows are taken from the current OtroPago row through
                            ' the table relation when one exists.
                            If Ds.Tables.Contains("SubsidioAlEmpleo") Then
                                ' FilasHijas returns every row of SubsidioAlEmpleo when no
                                ' relation links it to OtroPago. Each matching row overwrites
                                ' MyOtroPago.SubsidioAlEmpleo, so the last one is kept. For
                                ' example, two matches with SubsidioCausado 100 and then 50 leave
                                ' 50 on this OtroPago. With no matching rows the property stays
                                ' unset.
                                For Each rowSubsidio As DataRow In FilasHijas(rowOtrosPagos, Ds.Tables("SubsidioAlEmpleo"))
                                    Dim MySubsidioAlEmpleo As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                    If Ds.Tables("SubsidioAlEmpleo").Columns.Contains("SubsidioCausado") Then
                                        MySubsidioAlEmpleo.SubsidioCausado = rowSubsidio.Item("SubsidioCausado")
                                    End If
                                    MyOtroPago.SubsidioAlEmpleo = MySubsidioAlEmpleo
                                Next
                            End If

                            ' As with SubsidioAlEmpleo, rows are matched to their parent OtroPago
                            ' through the table relation when one exists.
                            If Ds.Tables.Contains("CompensacionSaldosAFavor") Then
                                ' The same last-row-wins rule applies here. Two matching rows with
                                ' SaldoAFavor 300 and then 120 leave a CompensacionSaldosAFavor
                                ' whose SaldoAFavor is 120.
                                For Each rowCompensacion As DataRow In FilasHijas(rowOtrosPagos, Ds.Tables("CompensacionSaldosAFavor"))
                                    Dim MyCompensacionSaldosAFavor As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("SaldoAFavor") Then
                                        MyCompensacionSaldosAFavor.SaldoAFavor = rowCompensacion.Item("SaldoAFavor")
                                    End If

                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("Año") Then
                                        MyCompensacionSaldosAFavor.Año = rowCompensacion.Item("Año")
                                    End If
                                    If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("RemanenteSalFav") Then
                                        MyCompensacionSaldosAFavor.RemanenteSalFav = rowCompensacion.Item("RemanenteSalFav")
                                    End If
                                    MyOtroPago.CompensacionSaldosAFavor = MyCompensacionSaldosAFavor
                                Next
                            End If

                            ' The OtroPago is added only after both nested lookups, so the list
                            ' holds complete entries in OtroPago table order.
                            .OtrosPagos.Add(MyOtroPago)
                        Next
                    End If

                    ' When the complement list is Nothing or empty, Emisor, Receptor and
                    ' Percepciones stay unset and the entity built from the DataSet alone is
                    ' returned.
                    If Comprobante.Complemento.Any IsNot Nothing AndAlso Comprobante.Complemento.Any.Count > 0 Then


                        For Each Any As XmlElement In Comprobante.Complemento.Any

                            ' Matching uses the qualified name, so the element must carry exactly
                            ' the nomina12 prefix. If several such elements are present, each
                            ' overwrites the parts filled from the one before.
                            If Any.Name = "nomina12:Nomina" Then

                                ' GetElementsByTagName searches every descendant of the Nomina
                                ' element by qualified name, and only the first Emisor found is
                                ' used.
                                If Any.GetElementsByTagName("nomina12:Emisor").Count > 0 Then
                                    .Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                    Dim Nodo As XmlNode = Any.GetElementsByTagName("nomina12:Emisor").Item(0)
                                    ' The Emisor subtree is parsed again on its own as an XML
                                    ' fragment, so that DataSet.ReadXml can infer tables from it.
                                    ' The code then expects the Emisor attributes in the first
                                    ' inferred table and nested elements such as EntidadSNCF in
                                    ' tables named after them.
                                    Dim xmlr As New Xml.XmlTextReader(Nodo.OuterXml, XmlNodeType.Element, Nothing)
                                    Dim oDs As New DataSet
                                    oDs.ReadXml(xmlr)

                                    ' ReadXml may infer no table at all, so the count is checked.
                                    ' In that case .Emisor remains the empty EmisorEntity created
                                    ' above.
                                    If oDs.Tables.Count > 0 Then
                                        Dim oDt As New DataTable
                                        oDt = oDs.Tables(0)

                                        ' Each column is still guarded, because the first inferred
                                        ' table may lack the Emisor attributes. If there were
                                        ' several rows, later rows would overwrite earlier values.
                                        For Each rowEmisor As DataRow In oDt.Rows


                                            If oDt.Columns.Contains("RfcPatronOrigen") Then
                                                .Emisor.RfcPatronOrigen = rowEmisor.Item("RfcPatronOrigen")
                                            End If

                                            If oDt.Columns.Contains("Curp") Then
                                                .Emisor.Curp = rowEmisor.Item("Curp")
                                            End If

                                            If oDt.Columns.Contains("RegistroPatronal") Then
                                                .Emisor.RegistroPatronal = rowEmisor.Item("RegistroPatronal")
                                            End If

                                        Next

                                    End If

                                    ' EntidadSNCF is first set to an empty entity, so it is
                                    ' non-null even when the table has no rows. Each row then
                                    ' replaces it, leaving the values of the last row.
                                    If oDs.Tables.Contains("EntidadSNCF") Then
                                        .Emisor.EntidadSNCF = New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity
                                        For Each EntidadRow As DataRow In oDs.Tables("EntidadSNCF").Rows

                                            Dim MyEntidadSNCF As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity


                                            If oDs.Tables("EntidadSNCF").Columns.Contains("OrigenRecurso") Then
                                                MyEntidadSNCF.OrigenRecurso = EntidadRow.Item("OrigenRecurso")
                                            End If

                                            If oDs.Tables("EntidadSNCF").Columns.Contains("MontoRecursoPropio") Then
                                                MyEntidadSNCF.MontoRecursoPropio = EntidadRow.Item("MontoRecursoPropio")
                                            End If
                                            .Emisor.EntidadSNCF = MyEntidadSNCF

                                        Next
                                    End If

                                End If


                                ' The Receptor is parsed the same way as the Emisor. Here,
                                ' however, Tables(0) is read without a count check, so if
                                ' inference yields no table the resulting exception reaches the
                                ' outer Catch.
                                If Any.GetElementsByTagName("nomina12:Receptor").Count > 0 Then

                                    .Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity

                                    Dim Nodo As XmlNode = Any.GetElementsByTagName("nomina12:Receptor").Item(0)
                                    Dim xmlr As New Xml.XmlTextReader(Nodo.OuterXml, XmlNodeType.Element, Nothing)
                                    Dim oDs As New DataSet
                                    oDs.ReadXml(xmlr)

                                    Dim oDt As New DataTable
                                    oDt = oDs.Tables(0)

                                    ' Every Receptor attribute column is copied only when present,
                                    ' and if several rows existed the last row's values would
                                    ' remain.
                                    For Each rowReceptor As DataRow In oDt.Rows


                                        If oDt.Columns.Contains("ClaveEntFed") Then
                                            .Receptor.ClaveEntFed = rowReceptor.Item("ClaveEntFed")
                                        End If

                                        If oDt.Columns.Contains("SalarioDiarioIntegrado") Then
                                            .Receptor.SalarioDiarioIntegrado = rowReceptor.Item("SalarioDiarioIntegrado")
                                        End If

                                        If oDt.Columns.Contains("SalarioBaseCotApor") Then
                                            .Receptor.SalarioBaseCotApor = rowReceptor.Item("SalarioBaseCotApor")
                                        End If

                                        If oDt.Columns.Contains("Banco") Then
                                            .Receptor.Banco = rowReceptor.Item("Banco")
                                        End If

                                        If oDt.Columns.Contains("PeriodicidadPago") Then
                                            .Receptor.PeriodicidadPago = rowReceptor.Item("PeriodicidadPago")
                                        End If

                                        If oDt.Columns.Contains("RiesgoPuesto") Then
                                            .Receptor.RiesgoPuesto = rowReceptor.Item("RiesgoPuesto")
                                        End If

                                        If oDt.Columns.Contains("Puesto") Then
                                            .Receptor.Puesto = rowReceptor.Item("Puesto")
                                        End If

                                        If oDt.Columns.Contains("Departamento") Then
                                            .Receptor.Departamento = rowReceptor.Item("Departamento")
                                        End If

                                        If oDt.Columns.Contains("NumEmpleado") Then
                                            .Receptor.NumEmpleado = rowReceptor.Item("NumEmpleado")
                                        End If

                                        If oDt.Columns.Contains("TipoRegimen") Then
                                            .Receptor.TipoRegimen = rowReceptor.Item("TipoRegimen")
                                        End If

                                        If oDt.Columns.Contains("TipoJornada") Then
                                            .Receptor.TipoJornada = rowReceptor.Item("TipoJornada")
                                        End If

                                        If oDt.Columns.Contains("Sindicalizado") Then
                                            .Receptor.Sindicalizado = rowReceptor.Item("Sindicalizado")
                                        End If

                                        If oDt.Columns.Contains("TipoContrato") Then
                                            .Receptor.TipoContrato = rowReceptor.Item("TipoContrato")
                                        End If

                                        If oDt.Columns.Contains("Antigüedad") Then
                                            .Receptor.Antigüedad = rowReceptor.Item("Antigüedad")
                                        End If

                                        If oDt.Columns.Contains("FechaInicioRelLaboral") Then
                                            .Receptor.FechaInicioRelLaboral = rowReceptor.Item("FechaInicioRelLaboral")
                                        End If

                                        If oDt.Columns.Contains("NumSeguridadSocial") Then
                                            .Receptor.NumSeguridadSocial = rowReceptor.Item("NumSeguridadSocial")
                                        End If

                                        If oDt.Columns.Contains("Curp") Then
                                            .Receptor.Curp = rowReceptor.Item("Curp")
                                        End If

                                        If oDt.Columns.Contains("CuentaBancaria") Then
                                            .Receptor.CuentaBancaria = rowReceptor.Item("CuentaBancaria")
                                        End If

                                    Next

                                    ' Because oDs was built from this Receptor alone, every
                                    ' SubContratacion row in it belongs to this receiver and no
                                    ' parent matching is needed. The list stays unset when the
                                    ' table is absent and is empty when the table has no rows.
                                    If oDs.Tables.Contains("SubContratacion") Then
                                        .Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                        For Each SubcRow As DataRow In oDs.Tables("SubContratacion").Rows

                                            Dim MySubContratacion As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity

                                            If oDs.Tables("SubContratacion").Columns.Contains("RfcLabora") Then
                                                MySubContratacion.RfcLabora = SubcRow.Item("RfcLabora")
                                            End If

                                            If oDs.Tables("SubContratacion").Columns.Contains("PorcentajeTiempo") Then
                                                MySubContratacion.PorcentajeTiempo = SubcRow.Item("PorcentajeTiempo")
                                            End If

                                            .Receptor.SubContrataciones.Add(MySubContratacion)

                                        Next

                                    End If
                                End If


                                ' Percepciones is read straight from XML attributes instead of
                                ' through a DataSet, so its values are the raw attribute strings.
                                If Any.GetElementsByTagName("nomina12:Percepciones").Count > 0 Then

                                    .Percepciones = New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity

                                    Dim NodoPercepciones As XmlNode = Any.GetElementsByTagName("nomina12:Percepciones").Item(0)

                                    ' Attributes are matched by name, and unknown ones are
                                    ' ignored. Each string is converted implicitly to the
                                    ' property's type, and a value that cannot convert raises an
                                    ' error handled by the outer Catch.
                                    For Each itm As XmlAttribute In NodoPercepciones.Attributes

                                        Select Case itm.Name
                                            Case "TotalExento"
                                                .Percepciones.TotalExento = itm.Value
                                            Case "TotalGravado"
                                                .Percepciones.TotalGravado = itm.Value
                                            Case "TotalSueldos"
                                                .Percepciones.TotalSueldos = itm.Value
                                        End Select

                                    Next

                                    ' The Percepcion list is created whenever a Percepciones
                                    ' element exists, so it is empty rather than Nothing when no
                                    ' Percepcion follows. Because names must match exactly,
                                    ' nomina12:Percepciones itself is not picked up. Percepcion
                                    ' elements are gathered from anywhere under the Nomina
                                    ' element, not only from under the first Percepciones.
                                    .Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)
                                    For Each NodoPercepcion As XmlNode In Any.GetElementsByTagName("nomina12:Percepcion")
                                        Dim MyPercepcion As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity

                                        For Each itm As XmlAttribute In NodoPercepcion.Attributes

                                            Select Case itm.Name
                                                Case "Clave"
                                                    MyPercepcion.Clave = itm.Value
                                                Case "Concepto"
                                                    MyPercepcion.Concepto = itm.Value
                                                Case "ImporteExento"
                                                    MyPercepcion.ImporteExento = itm.Value
                                                Case "ImporteGravado"
                                                    MyPercepcion.ImporteGravado = itm.Value
                                                Case "TipoPercepcion"
                                                    MyPercepcion.TipoPercepcion = itm.Value
                                            End Select

                                        Next

                                        ' HorasExtra is taken only from direct child nodes of this
                                        ' Percepcion. The list is assigned even when empty, so
                                        ' every PercepcionEntity ends with a non-null HorasExtra
                                        ' list. For example, a Percepcion with two HorasExtra
                                        ' children yields two entries in document order.
                                        Dim oList As New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)
                                        For Each itm As XmlNode In NodoPercepcion.ChildNodes

                                            If itm.Name.ToString = "nomina12:HorasExtra" Then

                                                Dim MyHorasExtra As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity
                                                For Each y As XmlAttribute In itm.Attributes
                                                    Select Case y.Name
                                                        Case "TipoHoras"
                                                            MyHorasExtra.TipoHoras = y.Value
                                                        Case "Dias"
                                                            MyHorasExtra.Dias = y.Value
                                                        Case "HorasExtra"
                                                            MyHorasExtra.HorasExtra = y.Value
                                                        Case "ImportePagado"
                                                            MyHorasExtra.ImportePagado = y.Value
                                                    End Select
                                                Next
                                                oList.Add(MyHorasExtra)
                                            End If

                                        Next
                                        MyPercepcion.HorasExtra = oList

                                        ' A second pass over the same children handles
                                        ' AccionesOTitulos. If several appear the last one is
                                        ' kept, and with none the property stays unset.
                                        For Each itm As XmlNode In NodoPercepcion.ChildNodes
                                            If itm.Name.ToString = "nomina12:AccionesOTitulos" Then
                                                Dim MyAcciones As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity
                                                For Each y As XmlAttribute In itm.Attributes
                                                    Select Case y.Name
                                                        Case "ValorMercado"
                                                            MyAcciones.ValorMercado = y.Value
                                                        Case "PrecioAlOtorgarse"
                                                            MyAcciones.PrecioAlOtorgarse = y.Value
                                                    End Select
                                                Next
                                                MyPercepcion.AccionesOTitulos = MyAcciones
                                            End If

                                        Next

                                        .Percepciones.Percepciones.Add(MyPercepcion)
                                    Next

                                    ' JubilacionPensionRetiro is a single property, so with
                                    ' several such elements anywhere under the Nomina element the
                                    ' last one's values win. With none it stays unset.
                                    For Each NodoJubilacion As XmlNode In Any.GetElementsByTagName("nomina12:JubilacionPensionRetiro")

                                        Dim MyJubilacionPension As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity
                                        For Each itm As XmlAttribute In NodoJubilacion.Attributes

                                            Select Case itm.Name
                                                Case "TotalUnaExhibicion"
                                                    MyJubilacionPension.TotalUnaExhibicion = itm.Value
                                                Case "TotalParcialidad"
                                                    MyJubilacionPension.TotalParcialidad = itm.Value
                                                Case "MontoDiario"
                                                    MyJubilacionPension.MontoDiario = itm.Value
                                                Case "IngresoAcumulable"
                                                    MyJubilacionPension.IngresoAcumulable = itm.Value
                                                Case "IngresoNoAcumulable"
                                                    MyJubilacionPension.IngresoNoAcumulable = itm.Value
                                            End Select
                                        Next
                                        .Percepciones.JubilacionPensionRetiro = MyJubilacionPension
                                    Next

                                    ' SeparacionIndemnizacion follows the same rule: the last
                                    ' element found under the Nomina element wins, and with none
                                    ' the property stays unset.
                                    For Each Nodo As XmlNode In Any.GetElementsByTagName("nomina12:SeparacionIndemnizacion")
                                        Dim MySeparaInden As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity
                                        For Each itm As XmlAttribute In Nodo.Attributes

                                            Select Case itm.Name
                                                Case "NumAñosServicio"
                                                    MySeparaInden.NumAñosServicio = itm.Value
                                                Case "TotalPagado"
                                                    MySeparaInden.TotalPagado = itm.Value
                                                Case "UltimoSueldoMensOrd"
                                                    MySeparaInden.UltimoSueldoMensOrd = itm.Value
                                                Case "IngresoAcumulable"
                                                    MySeparaInden.IngresoAcumulable = itm.Value
                                                Case "IngresoNoAcumulable"
                                                    MySeparaInden.IngresoNoAcumulable = itm.Value
                                            End Select

                                        Next
                                        .Percepciones.SeparacionIndemnizacion = MySeparaInden
                                    Next

                                End If

                            End If

                        Next

                    End If
                End With

                Return oNomina
            Else
                ' Raised when Ds is Nothing, lacks a Nomina table, or has a Nomina table without
                ' rows. The Catch below wraps it like any other error.
                Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")

            End If


        Catch ex As Exception
            ' Every exception, including the ones thrown above, is replaced by a plain Exception.
            ' Its message is the original message, a CR LF pair and the original stack trace. The
            ' original type is lost and is not attached as InnerException, so callers can tell
            ' causes apart only by the message text.
            Throw New Exception(ex.Message & ControlChars.CrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows of childTable that belong to parentRow. If a DataRelation has parentRow's
    ''' own table as its parent, that relation's child rows are returned, which may be an empty
    ''' array. With no such relation, every row of childTable is returned regardless of parentRow.
    ''' For example, two OtroPago rows and three unrelated SubsidioAlEmpleo rows give each OtroPago
    ''' all three.
    ''' </summary>
    Private Function FilasHijas(ByVal parentRow As DataRow, ByVal childTable As DataTable) As DataRow()
        ' Only relations in which childTable is the child are scanned. The parent table is
        ' compared by reference with Is, and the first relation that matches is used.
        For Each rel As DataRelation In childTable.ParentRelations
            If rel.ParentTable Is parentRow.Table Then
                Return parentRow.GetChildRows(rel)
            End If
        Next
        ' Select with no filter returns all current rows of the table. Combined with the caller's
        ' last-row-wins assignment, each OtroPago then receives the values of the final row.
        Return childTable.Select()
    End Function

End Class
End Namespace
