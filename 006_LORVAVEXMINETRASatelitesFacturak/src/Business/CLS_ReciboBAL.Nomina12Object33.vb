' Builds a payroll complement entity from two sources: a DataSet holding the header totals and
' dates, deductions, incapacities and other payments, and the XML elements under the voucher's
' Complemento, which supply the Emisor, Receptor and Percepciones parts. CreateNomina12Object3_3
' reads the DataSet first, then looks through the voucher's complement elements for the payroll
' node and reparses or walks its children. FilasDeOtroPago picks the subsidy and
' balance-compensation rows that belong to one other-payment row. Any failure, including the
' method's own validation errors, reaches the caller as a plain Exception whose message carries
' the original message and stack trace.
Imports CFDLib
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.IO.Compression
Imports LORVAVEX.Servicios


Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Imports System.Xml


Imports System.Security.Cryptography
Imports System.Xml.Serialization

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net.Mail
Imports System.ServiceModel
Imports System.Xml.Linq


Imports System.Data.OracleClient
Imports LORVAVEX.Data
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Util

Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Comprobante is typed as Object, so Complemento and Any are resolved by late binding at
        ''' run time; an argument lacking them fails inside the Try and comes back wrapped. Ds must
        ''' contain a non-empty "Nomina" table or the method throws; every other table and column is
        ''' optional, and a missing one simply leaves the matching property at its default.
        ''' </summary>
        Public Function CreateNomina12Object3_3(ByVal Ds As DataSet, ByVal Comprobante As Object) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
            Try

                ' Populated in place through the With block below and returned only when no
                ' exception occurs.
                Dim oComplentoNomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

                ' Only row 0 of "Nomina" is ever read, so any extra rows in that table are
                ' ignored.
                If Ds IsNot Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then

                    With oComplentoNomina
                        ' Each column is checked before it is read, so a DataSet built from a
                        ' source without that attribute still works; the value itself is assigned
                        ' as stored, without the DBNull substitution used for the three totals.
                        If Ds.Tables("Nomina").Columns.Contains("Version") = True Then
                            .Version = Ds.Tables("Nomina").Rows(0)("Version")
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("TipoNomina") = True Then
                            .TipoNomina = Ds.Tables("Nomina").Rows(0)("TipoNomina")
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("TotalPercepciones") = True Then
                            ' A DBNull total becomes 0, so a row whose TotalPercepciones is null
                            ' yields TotalPercepciones = 0 rather than a conversion failure; the
                            ' same rule applies to TotalDeducciones and TotalOtrosPagos below.
                            .TotalPercepciones = If(Not IsDBNull(Ds.Tables("Nomina").Rows(0)("TotalPercepciones")), Ds.Tables("Nomina").Rows(0)("TotalPercepciones"), 0)
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("TotalDeducciones") = True Then
                            .TotalDeducciones = If(Not IsDBNull(Ds.Tables("Nomina").Rows(0)("TotalDeducciones")), Ds.Tables("Nomina").Rows(0)("TotalDeducciones"), 0)
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("TotalOtrosPagos") = True Then
                            .TotalOtrosPagos = If(Not IsDBNull(Ds.Tables("Nomina").Rows(0)("TotalOtrosPagos")), Ds.Tables("Nomina").Rows(0)("TotalOtrosPagos"), 0)
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") = True Then
                            ' Unlike the totals, NumDiasPagados and the three dates are copied
                            ' without a DBNull check, so a null in these columns is handed
                            ' straight to the property's conversion.
                            .NumDiasPagados = Ds.Tables("Nomina").Rows(0)("NumDiasPagados")
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") = True Then
                            .FechaInicialPago = Ds.Tables("Nomina").Rows(0)("FechaInicialPago")
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") = True Then
                            .FechaFinalPago = Ds.Tables("Nomina").Rows(0)("FechaFinalPago")
                        End If

                        If Ds.Tables("Nomina").Columns.Contains("FechaPago") = True Then
                            .FechaPago = Ds.Tables("Nomina").Rows(0)("FechaPago")
                        End If
                        'deducciones
                        If Ds.Tables.Contains("Deducciones") AndAlso Ds.Tables("Deducciones").Rows.Count > 0 Then
                            ' The Deducciones node is created only when its table has at least one
                            ' row, and its two totals come from row 0 only.
                            .Deducciones = New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity
                            With .Deducciones

                                If Ds.Tables("Deducciones").Columns.Contains("TotalImpuestosRetenidos") = True Then
                                    ' Copied without a DBNull check, like the dates above.
                                    .TotalImpuestosRetenidos = Ds.Tables("Deducciones").Rows(0)("TotalImpuestosRetenidos")
                                End If

                                If Ds.Tables("Deducciones").Columns.Contains("TotalOtrasDeducciones") = True Then
                                    .TotalOtrasDeducciones = Ds.Tables("Deducciones").Rows(0)("TotalOtrasDeducciones")
                                End If

                                ' Once a Deducciones row exists, at least one Deduccion row is
                                ' required; otherwise the exception below is raised, caught by the
                                ' outer handler and rethrown with a stack trace appended.
                                If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then

                                    ' Inside the With block this name refers to the list property
                                    ' of the DeduccionesEntity, not to the
                                    ' oComplentoNomina.Deducciones node itself.
                                    .Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)
                                    ' Every row of "Deduccion" is added to the single Deducciones
                                    ' node with no parent filtering, which matches a document
                                    ' holding one Deducciones element.
                                    For Each rowDeduccion As DataRow In Ds.Tables("Deduccion").Rows
                                        Dim oDeduccion As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity

                                        If Ds.Tables("Deduccion").Columns.Contains("Clave") = True Then
                                            oDeduccion.Clave = rowDeduccion("Clave")
                                        End If

                                        If Ds.Tables("Deduccion").Columns.Contains("Concepto") = True Then
                                            oDeduccion.Concepto = rowDeduccion("Concepto")
                                        End If

                                        If Ds.Tables("Deduccion").Columns.Contains("Importe") = True Then
                                            oDeduccion.Importe = rowDeduccion("Importe")
                                        End If

                                        If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") = True Then
                                            oDeduccion.TipoDeduccion = rowDeduccion("TipoDeduccion")
                                        End If


                                        ' Rows are added in table order, so the list keeps the
                                        ' order the rows were loaded in.
                                        .Deducciones.Add(oDeduccion)
                                    Next

                                Else
                                    ' Message text is part of what callers see, since the outer
                                    ' handler keeps ex.Message.
                                    Throw New Exception("Este archivo no tiene nodo deduccion.")
                                End If

                            End With

                        End If


                        'Incapacidades
                        If Ds.Tables.Contains("Incapacidades") AndAlso Ds.Tables.Contains("Incapacidad") AndAlso Ds.Tables("Incapacidad").Rows.Count > 0 Then
                            ' Both the container table "Incapacidades" and the item table must
                            ' exist, but only the item rows are read; the container's own columns
                            ' contribute nothing.
                            .Incapacidades = New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                            For Each rowIncapacidad As DataRow In Ds.Tables("Incapacidad").Rows
                                ' One entity per row; columns missing from the table leave that
                                ' field at its default.
                                Dim oIncapacidad As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity
                                If Ds.Tables("Incapacidad").Columns.Contains("ImporteMonetario") = True Then
                                    oIncapacidad.ImporteMonetario = rowIncapacidad("ImporteMonetario")
                                End If

                                If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") = True Then
                                    oIncapacidad.DiasIncapacidad = rowIncapacidad("DiasIncapacidad")
                                End If

                                If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") = True Then
                                    oIncapacidad.TipoIncapacidad = rowIncapacidad("TipoIncapacidad")
                                End If

                                ' All Incapacidad rows land in one list regardless of any parent
                                ' relation in the DataSet.
                                .Incapacidades.Add(oIncapacidad)
                            Next
                        End If

                        ' Same pattern as incapacities: the "OtrosPagos" table only has to exist,
                        ' and each "OtroPago" row becomes one list entry.
                        If Ds.Tables.Contains("OtrosPagos") AndAlso Ds.Tables.Contains("OtroPago") AndAlso Ds.Tables("OtroPago").Rows.Count > 0 Then
                            .OtrosPagos = New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                            For Each itemOtroPago As DataRow In Ds.Tables("OtroPago").Rows
                                ' A fresh entity per row so that nested subsidy or compensation
                                ' data from one row cannot carry over to the next.
                                Dim oOtroPago As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity
                                If Ds.Tables("OtroPago").Columns.Contains("TipoOtroPago") = True Then
                                    oOtroPago.TipoOtroPago = itemOtroPago("TipoOtroPago")
                                End If

                                If Ds.Tables("OtroPago").Columns.Contains("Clave") = True Then
                                    oOtroPago.Clave = itemOtroPago("Clave")
                                End If

                                If Ds.Tables("OtroPago").Columns.Contains("Concepto") = True Then
                                    oOtroPago.Concepto = itemOtroPago("Concepto")
                                End If

                                If Ds.Tables("OtroPago").Columns.Contains("Importe") = True Then
                                    oOtroPago.Importe = itemOtroPago("Importe")
                                End If

                                If Ds.Tables.Contains("SubsidioAlEmpleo") Then
                                    ' FilasDeOtroPago limits the rows to children of this OtroPago
                                    ' row when a DataRelation links the tables; without one it
                                    ' returns every subsidy row, so each other-payment would
                                    ' receive the same subsidy. Example: two OtroPago rows, no
                                    ' relation, one SubsidioAlEmpleo row: both payments get that
                                    ' subsidy.
                                    For Each itemSubsidio As DataRow In FilasDeOtroPago(Ds.Tables("SubsidioAlEmpleo"), itemOtroPago)
                                        ' Each matching row replaces the previous assignment at
                                        ' the end of the loop, so with several rows only the last
                                        ' one's SubsidioCausado survives.
                                        Dim oSubsidioAlEmpleo As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                        If Ds.Tables("SubsidioAlEmpleo").Columns.Contains("SubsidioCausado") = True Then
                                            oSubsidioAlEmpleo.SubsidioCausado = itemSubsidio("SubsidioCausado")
                                        End If
                                        ' A subsidy entity is attached even when the
                                        ' SubsidioCausado column is absent, leaving that field at
                                        ' its default.
                                        oOtroPago.SubsidioAlEmpleo = oSubsidioAlEmpleo
                                    Next
                                End If

                                ' Same row selection as the subsidy block: children of this
                                ' OtroPago row through a relation, or all rows of the table when
                                ' no relation exists.
                                If Ds.Tables.Contains("CompensacionSaldosAFavor") Then

                                    For Each itemCompensacion As DataRow In FilasDeOtroPago(Ds.Tables("CompensacionSaldosAFavor"), itemOtroPago)
                                        ' As with the subsidy, several matching rows overwrite
                                        ' each other and the last one wins.
                                        Dim oCompensacionSaldosAFavor As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                        If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("SaldoAFavor") = True Then
                                            oCompensacionSaldosAFavor.SaldoAFavor = itemCompensacion("SaldoAFavor")
                                        End If

                                        If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("Año") = True Then
                                            ' The column name contains "ñ", so the DataSet must
                                            ' have been built with that exact spelling for the
                                            ' year to be picked up.
                                            oCompensacionSaldosAFavor.Año = itemCompensacion("Año")
                                        End If

                                        If Ds.Tables("CompensacionSaldosAFavor").Columns.Contains("RemanenteSalFav") = True Then
                                            oCompensacionSaldosAFavor.RemanenteSalFav = itemCompensacion("RemanenteSalFav")
                                        End If

                                        ' Assigned per row inside the loop, which is why only the
                                        ' final matching row remains on oOtroPago.
                                        oOtroPago.CompensacionSaldosAFavor = oCompensacionSaldosAFavor

                                    Next


                                End If
                                ' Added after both nested parts are attached, so each list entry
                                ' is complete when it joins the list.
                                .OtrosPagos.Add(oOtroPago)
                            Next

                        End If


                        ' The voucher's complement content is read from the late-bound Any
                        ' collection; each entry is expected to be an XmlElement, and the cast in
                        ' the For Each fails at run time otherwise.
                        If Comprobante.Complemento.Any() IsNot Nothing AndAlso Comprobante.Complemento.Any.Count > 0 Then
                            For Each complemento As System.Xml.XmlElement In Comprobante.Complemento.Any()
                                ' The match is on the qualified name including the "nomina12"
                                ' prefix, so a payroll element written with another prefix is
                                ' skipped even if its namespace is the same.
                                If complemento.Name = "nomina12:Nomina" Then
                                    ' GetElementsByTagName searches every descendant by qualified
                                    ' name, and only the first Emisor found is used.
                                    If complemento.GetElementsByTagName("nomina12:Emisor").Count > 0 Then
                                        oComplentoNomina.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                        Dim complementoPago As System.Xml.XmlNode = complemento.GetElementsByTagName("nomina12:Emisor").Item(0)

                                        ' The element's markup is reparsed as a fragment and
                                        ' loaded into a DataSet, where ReadXml infers a table
                                        ' whose columns are the element's attributes and turns
                                        ' child elements such as EntidadSNCF into tables of their
                                        ' own.
                                        Dim readerComplemento As New XmlTextReader(complementoPago.OuterXml, XmlNodeType.Element, Nothing)
                                        Dim dsComplemento As New DataSet
                                        dsComplemento.ReadXml(readerComplemento)
                                        Dim dt As New DataTable
                                        ' Nothing converts to 0 in an Integer comparison, so this
                                        ' test reads as Tables.Count > 0.
                                        If dsComplemento.Tables.Count > Nothing Then

                                            ' The first inferred table is taken as the Emisor's
                                            ' attributes; child-element tables are read separately
                                            ' below.
                                            dt = dsComplemento.Tables(0)
                                            ' One Emisor element gives one row, so each property
                                            ' is set once; with more rows the last one would win.
                                            For Each rowCfdiRelacionado As DataRow In dt.Rows
                                                If dt.Columns.Contains("RfcPatronOrigen") Then
                                                    oComplentoNomina.Emisor.RfcPatronOrigen = rowCfdiRelacionado("RfcPatronOrigen")
                                                End If

                                                If dt.Columns.Contains("Curp") Then
                                                    oComplentoNomina.Emisor.Curp = rowCfdiRelacionado("Curp")
                                                End If

                                                If dt.Columns.Contains("RegistroPatronal") Then
                                                    oComplentoNomina.Emisor.RegistroPatronal = rowCfdiRelacionado("RegistroPatronal")
                                                End If
                                            Next


                                            ' The EntidadSNCF table exists only when that child
                                            ' element was present in the fragment.
                                            If dsComplemento.Tables.Contains("EntidadSNCF") Then
                                                oComplentoNomina.Emisor.EntidadSNCF = New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity
                                                For Each row As DataRow In dsComplemento.Tables("EntidadSNCF").Rows
                                                    ' A new entity per row replaces the one created just
                                                    ' above, so the stored value comes from the last
                                                    ' EntidadSNCF row.
                                                    Dim oEntidadSNCF As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity
                                                    If dsComplemento.Tables("EntidadSNCF").Columns.Contains("OrigenRecurso") Then
                                                        oEntidadSNCF.OrigenRecurso = row("OrigenRecurso")
                                                    End If

                                                    If dsComplemento.Tables("EntidadSNCF").Columns.Contains("MontoRecursoPropio") Then
                                                        oEntidadSNCF.MontoRecursoPropio = row("MontoRecursoPropio")
                                                    End If

                                                    oComplentoNomina.Emisor.EntidadSNCF = oEntidadSNCF
                                                Next

                                            End If

                                        End If
                                    End If

                                    ' Receptor follows the same reparse approach as Emisor: first
                                    ' matching descendant, fragment loaded into a DataSet,
                                    ' attributes read from the first table.
                                    If complemento.GetElementsByTagName("nomina12:Receptor").Count > 0 Then
                                        oComplentoNomina.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity

                                        Dim complementoPago As System.Xml.XmlNode = complemento.GetElementsByTagName("nomina12:Receptor").Item(0)

                                        Dim readerComplemento As New XmlTextReader(complementoPago.OuterXml, XmlNodeType.Element, Nothing)
                                        Dim dsComplemento As New DataSet
                                        dsComplemento.ReadXml(readerComplemento)
                                        Dim dt As New DataTable

                                        ' Again Count > Nothing means Count > 0.
                                        If dsComplemento.Tables.Count > Nothing Then
                                            dt = dsComplemento.Tables(0)
                                            ' Each column present on the Receptor row is copied as
                                            ' its raw value; absent attributes leave their
                                            ' properties unset.
                                            For Each rowReceptor As DataRow In dt.Rows
                                                If dt.Columns.Contains("ClaveEntFed") Then
                                                    oComplentoNomina.Receptor.ClaveEntFed = rowReceptor("ClaveEntFed")
                                                End If
                                                If dt.Columns.Contains("SalarioDiarioIntegrado") Then
                                                    oComplentoNomina.Receptor.SalarioDiarioIntegrado = rowReceptor("SalarioDiarioIntegrado")
                                                End If

                                                If dt.Columns.Contains("SalarioBaseCotApor") Then
                                                    oComplentoNomina.Receptor.SalarioBaseCotApor = rowReceptor("SalarioBaseCotApor")
                                                End If

                                                If dt.Columns.Contains("Banco") Then
                                                    oComplentoNomina.Receptor.Banco = rowReceptor("Banco")
                                                End If

                                                If dt.Columns.Contains("PeriodicidadPago") Then
                                                    oComplentoNomina.Receptor.PeriodicidadPago = rowReceptor("PeriodicidadPago")
                                                End If

                                                If dt.Columns.Contains("RiesgoPuesto") Then
                                                    oComplentoNomina.Receptor.RiesgoPuesto = rowReceptor("RiesgoPuesto")
                                                End If

                                                If dt.Columns.Contains("Puesto") Then
                                                    oComplentoNomina.Receptor.Puesto = rowReceptor("Puesto")
                                                End If

                                                If dt.Columns.Contains("Departamento") Then
                                                    oComplentoNomina.Receptor.Departamento = rowReceptor("Departamento")
                                                End If

                                                If dt.Columns.Contains("NumEmpleado") Then
                                                    oComplentoNomina.Receptor.NumEmpleado = rowReceptor("NumEmpleado")
                                                End If


                                                If dt.Columns.Contains("TipoRegimen") Then
                                                    oComplentoNomina.Receptor.TipoRegimen = rowReceptor("TipoRegimen")
                                                End If

                                                If dt.Columns.Contains("TipoJornada") Then
                                                    oComplentoNomina.Receptor.TipoJornada = rowReceptor("TipoJornada")
                                                End If

                                                If dt.Columns.Contains("Sindicalizado") Then
                                                    oComplentoNomina.Receptor.Sindicalizado = rowReceptor("Sindicalizado")
                                                End If

                                                If dt.Columns.Contains("TipoContrato") Then
                                                    oComplentoNomina.Receptor.TipoContrato = rowReceptor("TipoContrato")
                                                End If

                                                If dt.Columns.Contains("Antigüedad") Then
                                                    ' The column name includes "ü", so only data
                                                    ' inferred with that exact attribute spelling fills
                                                    ' Antigüedad.
                                                    oComplentoNomina.Receptor.Antigüedad = rowReceptor("Antigüedad")
                                                End If

                                                If dt.Columns.Contains("FechaInicioRelLaboral") Then
                                                    oComplentoNomina.Receptor.FechaInicioRelLaboral = rowReceptor("FechaInicioRelLaboral")
                                                End If

                                                If dt.Columns.Contains("NumSeguridadSocial") Then
                                                    oComplentoNomina.Receptor.NumSeguridadSocial = rowReceptor("NumSeguridadSocial")
                                                End If


                                                If dt.Columns.Contains("Curp") Then
                                                    oComplentoNomina.Receptor.Curp = rowReceptor("Curp")
                                                End If


                                                If dt.Columns.Contains("CuentaBancaria") Then
                                                    oComplentoNomina.Receptor.CuentaBancaria = rowReceptor("CuentaBancaria")
                                                End If

                                            Next

                                            ' Unlike EntidadSNCF, every SubContratacion row is
                                            ' kept, in document order, in a list.
                                            If dsComplemento.Tables.Contains("SubContratacion") Then
                                                oComplentoNomina.Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                                For Each row As DataRow In dsComplemento.Tables("SubContratacion").Rows
                                                    Dim oSubcontratacion As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity

                                                    If dsComplemento.Tables("SubContratacion").Columns.Contains("RfcLabora") Then
                                                        oSubcontratacion.RfcLabora = row("RfcLabora")
                                                    End If

                                                    If dsComplemento.Tables("SubContratacion").Columns.Contains("PorcentajeTiempo") Then
                                                        oSubcontratacion.PorcentajeTiempo = row("PorcentajeTiempo")
                                                    End If

                                                    ' Each subcontracting entry is appended, so several
                                                    ' RfcLabora/PorcentajeTiempo pairs are preserved.
                                                    oComplentoNomina.Receptor.SubContrataciones.Add(oSubcontratacion)
                                                Next
                                            End If

                                        End If


                                    End If

                                    ' Count > Nothing is Count > 0; Percepciones is read straight
                                    ' from the XML nodes instead of through a DataSet.
                                    If complemento.GetElementsByTagName("nomina12:Percepciones").Count > Nothing Then

                                        oComplentoNomina.Percepciones = New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity
                                        ' Item(Nothing) is Item(0), the first Percepciones
                                        ' descendant.
                                        Dim complementoPago As System.Xml.XmlNode = complemento.GetElementsByTagName("nomina12:Percepciones").Item(Nothing)

                                        ' Attribute values are strings assigned to the entity
                                        ' properties, so their conversion follows the property
                                        ' types; names not listed fall into Case Else and are
                                        ' ignored.
                                        For Each atributoPago As Xml.XmlAttribute In complementoPago.Attributes()
                                            Select Case atributoPago.Name

                                                Case "TotalExento"
                                                    oComplentoNomina.Percepciones.TotalExento = atributoPago.Value
                                                Case "TotalGravado"
                                                    oComplentoNomina.Percepciones.TotalGravado = atributoPago.Value
                                                Case "TotalSueldos"
                                                    oComplentoNomina.Percepciones.TotalSueldos = atributoPago.Value
                                                Case Else
                                            End Select
                                        Next

                                        'Percepcion

                                        oComplentoNomina.Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)
                                        ' The search runs over the whole payroll element, not just
                                        ' under the Percepciones node, so it collects every
                                        ' Percepcion descendant wherever it sits.
                                        For Each itemPercepcion As System.Xml.XmlNode In complemento.GetElementsByTagName("nomina12:Percepcion")

                                            Dim oPercepcion As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity

                                            ' Attributes are matched by local name as written,
                                            ' with no prefix on these names.
                                            For Each atributoPercepcion As Xml.XmlAttribute In itemPercepcion.Attributes()
                                                Select Case atributoPercepcion.Name
                                                    Case "Clave"
                                                        oPercepcion.Clave = atributoPercepcion.Value

                                                    Case "Concepto"
                                                        oPercepcion.Concepto = atributoPercepcion.Value

                                                    Case "ImporteExento"
                                                        oPercepcion.ImporteExento = atributoPercepcion.Value

                                                    Case "ImporteGravado"
                                                        oPercepcion.ImporteGravado = atributoPercepcion.Value

                                                    Case "TipoPercepcion"
                                                        oPercepcion.TipoPercepcion = atributoPercepcion.Value

                                                    Case Else
                                                End Select
                                            Next

                                            ' A list is created for every Percepcion, so
                                            ' HorasExtra is an empty list rather than Nothing when
                                            ' no overtime children exist.
                                            Dim listaHorasExtra As New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)
                                            ' Only direct children are scanned, and their names
                                            ' must carry the "nomina12" prefix to match.
                                            For Each ItemHoraExtra As System.Xml.XmlNode In itemPercepcion.ChildNodes
                                                If ItemHoraExtra.Name.ToString = "nomina12:HorasExtra" Then
                                                    Dim oHorasExtraEntity As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity
                                                    For Each atributoHoraExtra As Xml.XmlAttribute In ItemHoraExtra.Attributes()
                                                        Select Case atributoHoraExtra.Name
                                                            Case "TipoHoras"
                                                                oHorasExtraEntity.TipoHoras = atributoHoraExtra.Value

                                                            Case "Dias"
                                                                oHorasExtraEntity.Dias = atributoHoraExtra.Value

                                                            Case "HorasExtra"
                                                                oHorasExtraEntity.HorasExtra = atributoHoraExtra.Value

                                                            Case "ImportePagado"
                                                                oHorasExtraEntity.ImportePagado = atributoHoraExtra.Value

                                                            Case Else
                                                        End Select
                                                    Next

                                                    listaHorasExtra.Add(oHorasExtraEntity)

                                                End If

                                            Next

                                            ' Assigned after the scan so the entity always holds
                                            ' the list, filled or empty.
                                            oPercepcion.HorasExtra = listaHorasExtra


                                            ' A second pass over the same children picks out
                                            ' AccionesOTitulos; if several appear, the last one
                                            ' replaces the earlier ones.
                                            For Each ItemAccionesOTitulos As System.Xml.XmlNode In itemPercepcion.ChildNodes

                                                If ItemAccionesOTitulos.Name.ToString = "nomina12:AccionesOTitulos" Then
                                                    Dim oAccionesOTitulosEntity As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity
                                                    For Each atributoAccionesOTitulos As Xml.XmlAttribute In ItemAccionesOTitulos.Attributes()
                                                        Select Case atributoAccionesOTitulos.Name
                                                            Case "ValorMercado"
                                                                oAccionesOTitulosEntity.ValorMercado = atributoAccionesOTitulos.Value

                                                            Case "PrecioAlOtorgarse"
                                                                oAccionesOTitulosEntity.PrecioAlOtorgarse = atributoAccionesOTitulos.Value

                                                            Case Else
                                                        End Select
                                                    Next


                                                    oPercepcion.AccionesOTitulos = oAccionesOTitulosEntity

                                                End If

                                            Next

                                            ' Each Percepcion is added once, after its overtime
                                            ' list and shares data are attached.
                                            oComplentoNomina.Percepciones.Percepciones.Add(oPercepcion)

                                        Next

                                        'JubilacionPensionRetiro
                                        For Each itemJubilacionPension As System.Xml.XmlNode In complemento.GetElementsByTagName("nomina12:JubilacionPensionRetiro")

                                            ' Every JubilacionPensionRetiro descendant found
                                            ' builds a new entity and overwrites the property, so
                                            ' with more than one element only the last is kept.
                                            Dim oJubilacionPensionRetiroEntity As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity

                                            ' Unlisted attributes are ignored; listed ones take
                                            ' the attribute's string value through the property's
                                            ' type conversion.
                                            For Each atributoEntidadJubilacionPension As Xml.XmlAttribute In itemJubilacionPension.Attributes()
                                                Select Case atributoEntidadJubilacionPension.Name
                                                    Case "TotalUnaExhibicion"
                                                        oJubilacionPensionRetiroEntity.TotalUnaExhibicion = atributoEntidadJubilacionPension.Value

                                                    Case "TotalParcialidad"
                                                        oJubilacionPensionRetiroEntity.TotalParcialidad = atributoEntidadJubilacionPension.Value

                                                    Case "MontoDiario"
                                                        oJubilacionPensionRetiroEntity.MontoDiario = atributoEntidadJubilacionPension.Value

                                                    Case "IngresoAcumulable"
                                                        oJubilacionPensionRetiroEntity.IngresoAcumulable = atributoEntidadJubilacionPension.Value

                                                    Case "IngresoNoAcumulable"
                                                        oJubilacionPensionRetiroEntity.IngresoNoAcumulable = atributoEntidadJubilacionPension.Value

                                                    Case Else
                                                End Select
                                            Next

                                            ' Set inside the loop, which is why the final element
                                            ' found determines the stored value.
                                            oComplentoNomina.Percepciones.JubilacionPensionRetiro = oJubilacionPensionRetiroEntity
                                        Next


                                        'Separacion indemnizacion
                                        For Each itemSeparacionIndemnizacion As System.Xml.XmlNode In complemento.GetElementsByTagName("nomina12:SeparacionIndemnizacion")

                                            ' Same last-one-wins rule as the retirement block:
                                            ' each SeparacionIndemnizacion element found replaces
                                            ' the previous entity.
                                            Dim oSeparacionIndemnizacionEntity As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity

                                            For Each atributoSeparacionIndemnizacion As Xml.XmlAttribute In itemSeparacionIndemnizacion.Attributes()
                                                Select Case atributoSeparacionIndemnizacion.Name

                                                    Case "NumAñosServicio"
                                                        ' The attribute name contains "ñ"; an attribute
                                                        ' spelled differently falls into Case Else and is
                                                        ' dropped.
                                                        oSeparacionIndemnizacionEntity.NumAñosServicio = atributoSeparacionIndemnizacion.Value

                                                    Case "TotalPagado"
                                                        oSeparacionIndemnizacionEntity.TotalPagado = atributoSeparacionIndemnizacion.Value

                                                    Case "UltimoSueldoMensOrd"
                                                        oSeparacionIndemnizacionEntity.UltimoSueldoMensOrd = atributoSeparacionIndemnizacion.Value

                                                    Case "IngresoAcumulable"
                                                        oSeparacionIndemnizacionEntity.IngresoAcumulable = atributoSeparacionIndemnizacion.Value

                                                    Case "IngresoNoAcumulable"
                                                        oSeparacionIndemnizacionEntity.IngresoNoAcumulable = atributoSeparacionIndemnizacion.Value
                                                    Case Else
                                                End Select
                                            Next

                                            ' With no SeparacionIndemnizacion element, the loop
                                            ' never runs and this property stays unset.
                                            oComplentoNomina.Percepciones.SeparacionIndemnizacion = oSeparacionIndemnizacionEntity


                                        Next


                                    End If

                                End If

                            Next

                        End If
                    End With

                Else
                    ' Thrown inside the Try, so it is caught below and reaches the caller with the
                    ' stack trace appended to this message.
                    Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                End If

                ' Returned even when no payroll XML element matched, in which case only the
                ' DataSet-derived parts are filled.
                Return oComplentoNomina

            Catch ex As Exception
                ' Every exception, whatever its type, is replaced by a plain Exception whose
                ' message is the original message, a line break and the original stack trace; the
                ' original type and object are not passed on as InnerException.
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Returns the rows of tabla that are children of filaOtroPago through a relation to
        ''' its table. When no such relation exists, all rows of tabla are returned.
        ''' </summary>
        Private Function FilasDeOtroPago(ByVal tabla As DataTable, ByVal filaOtroPago As DataRow) As DataRow()
            ' ReadXml creates a parent relation for nested elements, so a SubsidioAlEmpleo table
            ' inferred under OtroPago has one whose parent table is OtroPago; the first relation
            ' with that parent decides which child rows come back.
            For Each relacion As DataRelation In tabla.ParentRelations
                If relacion.ParentTable Is filaOtroPago.Table Then
                    ' Returns only the rows linked to this specific OtroPago row, possibly none.
                    Return filaOtroPago.GetChildRows(relacion)
                End If
            Next
            ' Select with no filter returns every row of the table, in order, as an array.
            Return tabla.Select()
        End Function

    End Class
End Namespace
