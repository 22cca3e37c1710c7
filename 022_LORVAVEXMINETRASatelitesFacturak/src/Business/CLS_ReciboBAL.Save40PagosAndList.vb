' Loads a payment XML and writes its totals, payments, related documents and tax breakdowns to the
' database through the complement-payments business layer, and separately saves payroll receipts
' read from an XML file as book datasets. Save4_0Pagos parses the XML into an inferred DataSet and
' walks it from the top down. Each parent is inserted first, and the id it returns becomes the
' OperacionId of its children: Pago, then DoctoRelacionado and Impuestos, then Retencion and
' Traslado. Child rows are matched to their parent through the *_Id columns that DataSet inference
' adds for nested elements. Save4_0_List pairs each nómina entity with the Nomina row at the same
' position, picks the 1.2 or 1.1 path from that row's Version attribute, and uses the class's
' Transaction when one is set.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Parses one payment XML and inserts its data as a parent/child tree. FileName is a path
        ''' when esArchivo is True and the XML text itself when it is False. The id is stored as
        ''' OperacionId on the totals and on every Pago row. The return value is Nothing on every
        ''' path, so callers learn about failures only through exceptions from parsing, conversion
        ''' or the inserts.
        ''' </summary>
        Public Function Save4_0Pagos(ByVal FileName As String, ByVal id As Integer, ByVal ConexionDataBase As String, ByVal esArchivo As Boolean) As String
            Dim FiscalObj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            FiscalObj.ConnectionString = ConexionDataBase
            Dim CPInfo As New CLS_ComplementosPagosInfo
            Dim PagoInfo As New CLS_Pago
            Dim BalCP As New CLS_ComplementosPagosBAL
            ' IdPago holds the id returned by the latest Pago insert, and Idimpuestos holds the
            ' latest Impuestos insert. They become the OperacionId of the children inserted right
            ' after them, so they must be set before those children are processed.
            Dim IdPago As Int32 = 0
            Dim Idimpuestos As Integer = 0
            Dim Comprobante As New CLS_ComprobanteInfo
            Dim ListaPagos As List(Of Entity.CLS_Pago) = New List(Of Entity.CLS_Pago)

            ' A single Pago instance is created here and reused for every Pago row. Each row
            ' overwrites only the fields whose columns exist, and the object is then passed to
            ' Insert2 once per row.
            Dim Pago As New Entity.CLS_Pago
            ' Like Pago, this one DoctoRelacionado instance is reused for every matching row and
            ' re-inserted each time through Insert3.
            Dim DRelacionado As New CLS_DoctoRelacionado
            Dim ListaDRelacionados As New List(Of CLS_DoctoRelacionado)

            ' The esArchivo flag decides whether FileName is read from disk or taken as the XML
            ' content.
            If (esArchivo) Then
                Comprobante.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
            Else
                Comprobante.CFDXML = FileName
            End If


            Dim addBal = New CLS_AddendaBAL
            ' These calls run before the StringReader below takes CFDXML, so any change they make
            ' to Comprobante.CFDXML is what gets parsed into the DataSet.
            addBal.RemoveAddendaNode(Comprobante)
            Dim bal = New CLS_IoXMLBAL
            bal.ConservarPagos(Comprobante)

            Dim sr As New StringReader(Comprobante.CFDXML)
            Dim ds As New DataSet

            ' ReadXml infers the schema. Each complex element name becomes a table and attributes
            ' become columns, and nested elements get a parent key column. For example, the first
            ' and second Pago rows get Pago_Id 0 and 1, and each DoctoRelacionado row under the
            ' second Pago carries Pago_Id 1. All the matching below relies on these generated
            ' keys.
            ds.ReadXml(sr)

            'Totales
            If (Not ds Is Nothing) Then
                ' The payment totals are saved once per document, before any Pago row, and only
                ' when a Totales element was parsed.
                If (ds.Tables.Contains("Totales")) Then

                    If ds.Tables("Totales").Rows.Count > 0 Then

                        ' Only row 0 of Totales is read, so a second Totales element would be
                        ' ignored.
                        Dim TotalesPagoEntity As New CLS_TotalesPagoInfo
                        Dim TotalesPagoBAL As New CLS_TotalesPagoBAL With {.ConnectionString = ConexionDataBase}

                        ' A total is copied only when its attribute appeared somewhere in the XML
                        ' and so produced a column. Contains returns a Boolean whose ToString
                        ' gives "True" or "False", and VB converts that string back to Boolean for
                        ' the If. CDec then parses the cell text.
                        If (ds.Tables("Totales").Columns.Contains("TotalRetencionesIVA").ToString) Then
                            TotalesPagoEntity.TotalRetencionesIVA = CDec(ds.Tables("Totales").Rows(0)("TotalRetencionesIVA").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalRetencionesISR").ToString) Then
                            TotalesPagoEntity.TotalRetencionesISR = CDec(ds.Tables("Totales").Rows(0)("TotalRetencionesISR").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalRetencionesIEPS").ToString) Then
                            TotalesPagoEntity.TotalRetencionesIEPS = CDec(ds.Tables("Totales").Rows(0)("TotalRetencionesIEPS").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA16").ToString) Then
                            TotalesPagoEntity.TotalTrasladosBaseIVA16 = CDec(ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA16").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA8").ToString) Then
                            TotalesPagoEntity.TotalTrasladosBaseIVA8 = CDec(ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA8").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA0").ToString) Then
                            TotalesPagoEntity.TotalTrasladosBaseIVA0 = CDec(ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA0").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVAExento").ToString) Then
                            TotalesPagoEntity.TotalTrasladosBaseIVAExento = CDec(ds.Tables("Totales").Rows(0)("TotalTrasladosBaseIVAExento").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA16").ToString) Then
                            TotalesPagoEntity.TotalTrasladosImpuestoIVA16 = CDec(ds.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA16").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA8").ToString) Then
                            TotalesPagoEntity.TotalTrasladosImpuestoIVA8 = CDec(ds.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA8").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA0").ToString) Then
                            TotalesPagoEntity.TotalTrasladosImpuestoIVA0 = CDec(ds.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA0").ToString)
                        End If
                        If (ds.Tables("Totales").Columns.Contains("MontoTotalPagos").ToString) Then
                            TotalesPagoEntity.MontoTotalPagos = CDec(ds.Tables("Totales").Rows(0)("MontoTotalPagos").ToString)
                        End If

                        ' The totals are tied to the caller's operation id, not to any payment id.
                        TotalesPagoEntity.OperacionId = id
                        ' This runs before the Pago loop, so the totals are stored even if a later
                        ' payment insert throws.
                        TotalesPagoBAL.Save(TotalesPagoEntity)
                    End If
                End If
            End If

            'Pagos
            If Not ds Is Nothing Then
                If ds.Tables.Contains("Pago") Then

                    If ds.Tables("Pago").Rows.Count > 0 Then

                        ' Each Pago row produces one Insert2 call followed by its own related
                        ' documents and taxes. A payment's whole subtree is therefore written
                        ' before the next payment starts.
                        For Each dr As DataRow In ds.Tables("Pago").Rows

                            If (ds.Tables("Pago").Columns.Contains("FechaPago").ToString) Then
                                Pago.FechaPago = dr("FechaPago").ToString
                            End If
                            ' FormaDePagoP is assigned twice. The second assignment below
                            ' supersedes this one and turns an empty value into 0.
                            If (ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString) Then
                                Pago.FormaDePagoP = dr("FormaDePagoP").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("MonedaP").ToString) Then
                                Pago.MonedaP = dr("MonedaP").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString) Then
                                ' IIf evaluates both branches and returns an Object. An empty cell
                                ' yields the integer 0, and otherwise the text, for example "03",
                                ' is converted implicitly to the property's type.
                                Pago.FormaDePagoP = IIf(dr("FormaDePagoP").ToString = "", 0, dr("FormaDePagoP").ToString)
                            End If
                            If (ds.Tables("Pago").Columns.Contains("Monto").ToString) Then
                                ' An empty or missing Monto becomes 0. A value such as "1500.50"
                                ' is passed as text and converted when assigned.
                                Pago.Monto = IIf(dr("Monto").ToString = "", 0, dr("Monto").ToString)
                            End If
                            If (ds.Tables("Pago").Columns.Contains("NumOperacion").ToString) Then
                                Pago.NumOperacion = dr("NumOperacion").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString) Then
                                Pago.RfcEmisorCtaOrd = dr("RfcEmisorCtaOrd").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString) Then
                                Pago.NomBancoOrdExt = dr("NomBancoOrdExt").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("CtaOrdenante").ToString) Then
                                Pago.CtaOrdenante = dr("CtaOrdenante").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString) Then
                                Pago.RfcEmisorCtaBen = dr("RfcEmisorCtaBen").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString) Then
                                Pago.CtaBeneficiario = dr("CtaBeneficiario").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("TipoCadPago").ToString) Then
                                Pago.TipoCadPago = dr("TipoCadPago").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("CertPago").ToString) Then
                                Pago.CertPago = dr("CertPago").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("CadPago").ToString) Then
                                Pago.CadPago = dr("CadPago").ToString
                            End If
                            If (ds.Tables("Pago").Columns.Contains("SelloPago").ToString) Then
                                Pago.SelloPago = dr("SelloPago").ToString
                            End If

                            Pago.OperacionId = id
                            ' The RFC comes from the first Emisor row. The document must therefore
                            ' contain an Emisor element with an Rfc attribute, or this line
                            ' throws.
                            Pago.RFC = ds.Tables("Emisor").Rows(0)("Rfc")
                            ' The id returned here is the parent key for this payment's related
                            ' documents and Impuestos rows.
                            IdPago = BalCP.Insert2(Pago, ConexionDataBase)

                            'Documentos Relacionados
                            'cfdi:Pagos/pago10:Pago/pago10:DoctoRelacionado
                            If ds IsNot Nothing Then
                                If ds.Tables.Contains("DoctoRelacionado") Then

                                    If ds.Tables("DoctoRelacionado").Rows.Count > 0 Then

                                        For Each drDR As DataRow In ds.Tables("DoctoRelacionado").Rows

                                            ' Related documents are matched to the current payment
                                            ' by their generated Pago_Id. With payments 0 and 1, a
                                            ' DoctoRelacionado whose Pago_Id is 1 is skipped while
                                            ' payment 0 is processed and inserted only on the
                                            ' second pass.
                                            If drDR("Pago_Id").ToString = dr("Pago_Id").ToString Then

                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString) Then
                                                    DRelacionado.IdDocumento = drDR("IdDocumento").ToString
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString) Then
                                                    DRelacionado.Serie = drDR("Serie").ToString
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString) Then
                                                    DRelacionado.Folio = drDR("Folio").ToString
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString) Then
                                                    DRelacionado.MonedaDR = drDR("MonedaDR").ToString
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString) Then
                                                    ' NumParcialidad is copied as text with no
                                                    ' empty-value default, unlike the amount fields
                                                    ' below.
                                                    DRelacionado.NumParcialidad = drDR("NumParcialidad").ToString
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString) Then
                                                    ' Each amount that is missing from the cell is
                                                    ' stored as 0 rather than left unset, so the insert
                                                    ' always gets a number for it.
                                                    DRelacionado.ImpSaldoAnt = IIf(drDR("ImpSaldoAnt").ToString = "", 0, drDR("ImpSaldoAnt").ToString)
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString) Then
                                                    DRelacionado.ImpPagado = IIf(drDR("ImpPagado").ToString = "", 0, drDR("ImpPagado").ToString)
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString) Then
                                                    DRelacionado.ImpSaldoInsoluto = IIf(drDR("ImpSaldoInsoluto").ToString = "", 0, drDR("ImpSaldoInsoluto").ToString)
                                                End If

                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("ObjetoImpDR").ToString) Then
                                                    ' Unlike the other fields, the non-empty branch here
                                                    ' passes the raw cell object rather than its text.
                                                    ' Conversion is left to the property's type.
                                                    DRelacionado.ObjetoImpDR = IIf(drDR("ObjetoImpDR").ToString = "", 0, drDR("ObjetoImpDR"))
                                                End If
                                                If (ds.Tables("DoctoRelacionado").Columns.Contains("EquivalenciaDR").ToString) Then
                                                    DRelacionado.EquivalenciaDR = IIf(drDR("EquivalenciaDR").ToString = "", 0, drDR("EquivalenciaDR"))
                                                End If

                                                ' The related document is linked to the payment row
                                                ' just inserted, through IdPago, and not to the
                                                ' operation id.
                                                DRelacionado.OperacionId = IdPago
                                                ' The returned id is not used afterward. Each
                                                ' matching row simply results in one insert.
                                                Dim idDrel As Int32 = BalCP.Insert3(DRelacionado, ConexionDataBase)

                                            End If
                                        Next
                                    End If
                                End If
                            End If


                            'Total Impuestos
                            If Not ds Is Nothing Then
                                If ds.Tables.Contains("Impuestos") Then

                                    If ds.Tables("Impuestos").Rows.Count > 0 Then

                                        ' One Impuestos instance is created per payment and reused
                                        ' for every Impuestos row that matches that payment.
                                        Dim CLS_Impuestos As New CLS_Impuestos
                                        For Each drI As DataRow In ds.Tables("Impuestos").Rows

                                            ' Tax summaries are filtered by Pago_Id in the same
                                            ' way as the related documents, so each payment stores
                                            ' only its own Impuestos rows.
                                            If drI("Pago_Id").ToString = dr("Pago_Id").ToString Then

                                                If (ds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString) Then
                                                    ' An empty retained or transferred total becomes 0.
                                                    CLS_Impuestos.TotalImpuestosRetenidos = IIf(drI("TotalImpuestosRetenidos").ToString = "", 0, drI("TotalImpuestosRetenidos").ToString)
                                                End If
                                                If (ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString) Then
                                                    CLS_Impuestos.TotalImpuestosTrasladados = IIf(drI("TotalImpuestosTrasladados").ToString = "", 0, drI("TotalImpuestosTrasladados").ToString)
                                                End If

                                                ' The tax summary belongs to the current payment row
                                                ' through IdPago.
                                                CLS_Impuestos.OperacionId = IdPago
                                                ' Idimpuestos is the parent key for the Retencion
                                                ' and Traslado detail rows below. It must be
                                                ' assigned before those loops run.
                                                Idimpuestos = BalCP.Insert4(CLS_Impuestos, ConexionDataBase)

                                                'Retenciones
                                                If Not ds Is Nothing Then
                                                    If ds.Tables.Contains("Retenciones") Then

                                                        If ds.Tables("Retenciones").Rows.Count > 0 Then

                                                            For Each drR As DataRow In ds.Tables("Retenciones").Rows
                                                                ' Retentions form two levels. A Retenciones
                                                                ' container row belongs to this tax summary through
                                                                ' Impuestos_Id, and each Retencion detail belongs to
                                                                ' a container through Retenciones_Id. Only details
                                                                ' reached through both matches are inserted.
                                                                If drR("Impuestos_Id").ToString = drI("Impuestos_Id").ToString Then
                                                                    'Detalle Retencion
                                                                    If Not ds Is Nothing Then
                                                                        If ds.Tables.Contains("Retencion") Then

                                                                            If ds.Tables("Retencion").Rows.Count > 0 Then

                                                                                ' One Retencion instance is reused for every
                                                                                ' matching detail row of this container.
                                                                                Dim CLS_Retenciones As New CLS_Retencion

                                                                                For Each drRD As DataRow In ds.Tables("Retencion").Rows

                                                                                    ' For example, if the container has Retenciones_Id
                                                                                    ' 0, then only Retencion rows whose Retenciones_Id
                                                                                    ' is 0 are saved for it.
                                                                                    If drRD("Retenciones_Id").ToString = drR("Retenciones_Id").ToString Then

                                                                                        If (ds.Tables("Retencion").Columns.Contains("Impuesto").ToString) Then
                                                                                            CLS_Retenciones.Impuesto = drRD("Impuesto").ToString
                                                                                        End If
                                                                                        If (ds.Tables("Retencion").Columns.Contains("Importe").ToString) Then
                                                                                            ' An empty Importe becomes 0. Impuesto is stored as
                                                                                            ' text exactly as it was read.
                                                                                            CLS_Retenciones.Importe = IIf(drRD("Importe").ToString = "", 0, drRD("Importe").ToString)
                                                                                        End If
                                                                                        ' Retention details hang from the Impuestos row
                                                                                        ' inserted above, not from the container, because
                                                                                        ' the container itself is never stored.
                                                                                        CLS_Retenciones.OperacionId = Idimpuestos
                                                                                        ' There is one insert per matching detail row, and
                                                                                        ' the returned id is not used afterward.
                                                                                        Dim idRet As Int32 = BalCP.Insert5(CLS_Retenciones, ConexionDataBase)
                                                                                    End If

                                                                                Next

                                                                            End If

                                                                        End If
                                                                    End If

                                                                End If
                                                            Next

                                                        End If

                                                    End If
                                                End If

                                                'Traslados
                                                If Not ds Is Nothing Then
                                                    ' Transfers follow the same two-level pattern as
                                                    ' retentions: a Traslados container is matched by
                                                    ' Impuestos_Id, and its Traslado details by
                                                    ' Traslados_Id.
                                                    If ds.Tables.Contains("Traslados") Then

                                                        If ds.Tables("Traslados").Rows.Count > 0 Then

                                                            For Each drT As DataRow In ds.Tables("Traslados").Rows
                                                                ' The container row is used only to reach its
                                                                ' details and is never inserted itself.
                                                                If drT("Impuestos_Id").ToString = drI("Impuestos_Id").ToString Then
                                                                    'Detalle Traslado
                                                                    If Not ds Is Nothing Then
                                                                        If ds.Tables.Contains("Traslado") Then

                                                                            If ds.Tables("Traslado").Rows.Count > 0 Then

                                                                                ' One Traslado instance is reused for every detail
                                                                                ' row that belongs to this container.
                                                                                Dim CLS_Tras As New CLS_Traslado

                                                                                For Each drTD As DataRow In ds.Tables("Traslado").Rows

                                                                                    ' For example, the Traslados container with
                                                                                    ' Traslados_Id 2 contributes only the Traslado rows
                                                                                    ' whose Traslados_Id is 2.
                                                                                    If drTD("Traslados_Id").ToString = drT("Traslados_Id").ToString Then

                                                                                        If (ds.Tables("Traslado").Columns.Contains("Impuesto").ToString) Then
                                                                                            CLS_Tras.Impuesto = drTD("Impuesto").ToString

                                                                                        End If
                                                                                        If (ds.Tables("Traslado").Columns.Contains("TipoFactor").ToString) Then
                                                                                            CLS_Tras.TipoFactor = drTD("TipoFactor").ToString

                                                                                        End If
                                                                                        If (ds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString) Then
                                                                                            ' An empty TasaOCuota or Importe becomes 0, so a
                                                                                            ' detail with no rate is stored with a zero rate.
                                                                                            CLS_Tras.TasaOCuota = IIf(drTD("TasaOCuota").ToString = "", 0, drTD("TasaOCuota").ToString)

                                                                                        End If
                                                                                        If (ds.Tables("Traslado").Columns.Contains("Importe").ToString) Then
                                                                                            CLS_Tras.Importe = IIf(drTD("Importe").ToString = "", 0, drTD("Importe").ToString)

                                                                                        End If

                                                                                        ' Like the retentions, transfer details are linked
                                                                                        ' to the Impuestos row id.
                                                                                        CLS_Tras.OperacionId = Idimpuestos
                                                                                        ' There is one insert per matching detail row.
                                                                                        Dim idTras As Int32 = BalCP.Insert6(CLS_Tras, ConexionDataBase)
                                                                                    End If

                                                                                Next

                                                                            End If

                                                                        End If
                                                                    End If

                                                                End If
                                                            Next

                                                        End If

                                                    End If
                                                End If

                                            End If

                                        Next

                                    End If

                                End If
                            End If


                        Next
                    End If


                End If
            End If
            ' The function returns Nothing even after a successful run, and nothing in it reports
            ' how many rows were stored.
            Return Nothing
        End Function

        ''' <summary>
        ''' Saves one book dataset per payroll entity in Nominas. FileName is read as an XML file
        ''' path. The ByRef outputs report the payroll version and collect the ClaveNomina of each
        ''' saved 1.2 header. The function returns a ClaveNomina only on the 1.1 path and otherwise
        ''' returns Nothing.
        ''' </summary>
        Public Function Save4_0_List(ByVal FileName As String, ByVal Nominas As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity),
                                     ByVal Comprobante As CFDlibSerializer.Entities.Cfd40.Comprobante, ByRef ListCveNomina As List(Of String), ByRef versionNomina As String, ByVal UUID As String) As String

            ' An empty or null FileName skips all work, so the ByRef outputs are left as the
            ' caller passed them.
            If Not String.IsNullOrEmpty(FileName) Then


                ' The index pairs each entity with a Nomina row and also serves as the UUID
                ' suffix. It advances only after a header is saved, so an entity that produces no
                ' header leaves the next entity on the same row.
                Dim index As Integer = 0
                ' The original UUID is kept here because the UUID parameter is overwritten for
                ' later entities.
                Dim nominaUuId As String = UUID
                Dim ds As New DataSet

                ' Unlike Save4_0Pagos, this reads from the file path rather than from XML text.
                ds.ReadXml(FileName)

                ' The loop relies on Nominas being in the same order as the Nomina elements in the
                ' file. Rows.Item(index) throws when index reaches the number of Nomina rows.
                For Each x As CFDLib.Entities.Complementos.Nomina12.NominaEntity In Nominas


                    If (Not ds Is Nothing) Then
                        If (ds.Tables.Contains("Nomina")) Then
                            If ds.Tables("Nomina").Rows.Count > 0 Then
                                If (ds.Tables("Nomina").Columns.Contains("Version")) Then
                                    ' The version is read from the row at the current index. Any
                                    ' value other than "1.2", including an empty one, takes the
                                    ' 1.1 branch.
                                    If ds.Tables("Nomina").Rows.Item(index)("Version").ToString = "1.2" Then
                                        versionNomina = "1.2"
                                        If index > 0 Then
                                            ' The first entity keeps the original UUID and later
                                            ' ones get the index appended. With UUID "ABC", the
                                            ' entities saved as index 0, 1 and 2 use "ABC", "ABC1"
                                            ' and "ABC2".
                                            UUID = String.Format("{0}{1}", nominaUuId, index)  'cambio de nomina  20AGO2023
                                        End If


                                        ' The shared Comprobante is mutated for each entity before
                                        ' its dataset is built. With percepciones 1000, otros
                                        ' pagos 200 and deducciones 150, Total becomes 1050.
                                        Comprobante.Total = x.TotalPercepciones + x.TotalOtrosPagos - x.TotalDeducciones ' 28MAY2024

                                        ' SubTotal excludes deductions, so the same example gives
                                        ' 1200.
                                        Comprobante.SubTotal = x.TotalPercepciones + x.TotalOtrosPagos ' 06JUN2024

                                        ' The dataset is built from the file, the current entity,
                                        ' the adjusted Comprobante and the per-entity UUID.
                                        Dim bookDs As CLS_BookDataset = GetNomina12BookDataSet4_0_List(FileName, x, Comprobante, UUID)

                                        ' An empty or missing header means nothing is saved, the
                                        ' index stays unchanged and no key is recorded.
                                        If Not bookDs Is Nothing AndAlso bookDs.HeaderTable.Rows.Count > 0 Then

                                            ' When a transaction is set, the update joins it so
                                            ' the caller can commit or roll back all the payrolls
                                            ' together. Otherwise each update runs on its own.
                                            If Me.Transaction Is Nothing Then
                                                bookDs.Update()
                                                index += 1
                                            Else
                                                bookDs.Update(Me.Transaction)
                                                index += 1
                                            End If
                                            'Registro la nómina para adignarle el satId
                                            ListCveNomina.Add(bookDs.HeaderTable.Rows.Item(0).Item(Me.FieldName.ClaveNomina))
                                        End If
                                    Else
                                        ' For 1.1 the loop entity is not used, and only the first
                                        ' entity that yields a header is saved, because the Return
                                        ' below leaves the loop.
                                        versionNomina = "1.1"
                                        Dim bookDs As CLS_BookDataset = GetNominaBookDataSet4_0(FileName, Comprobante, UUID)
                                        If Not bookDs Is Nothing AndAlso bookDs.HeaderTable.Rows.Count > 0 Then
                                            If Me.Transaction Is Nothing Then
                                                bookDs.Update()
                                            Else
                                                ' The update uses the same transaction choice as in
                                                ' the 1.2 branch.
                                                bookDs.Update(Me.Transaction)
                                            End If
                                            '30JUL2024
                                            Return bookDs.HeaderTable.Rows.Item(0).Item(Me.FieldName.ClaveNomina)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
            End If

            ' This is reached when FileName is empty, when no Nomina table or Version column
            ' exists, or after all 1.2 entities are processed. Their keys come back through
            ' ListCveNomina instead of the return value.
            Return Nothing
        End Function

    End Class
End Namespace
