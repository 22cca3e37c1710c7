' Reads a CFDI 4.0 XML file that carries a payments complement and stores its payment data through
' the payment-complement data layer. The method strips the Addenda and keeps the payment nodes. It
' loads the resulting XML into a DataSet whose tables are inferred from the element names, and it
' deserializes the original file a second time to read the issuer and receiver RFC. It then walks
' the inferred tables from parent to child: totals first, then each Pago, then the Pago's related
' documents and taxes, and then the withholdings and transfers under each tax. Each insert returns
' an id that becomes the OperacionId of the child rows saved after it, so a parent must be written
' before its children.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Library.Security.Encryption
Imports LORVAVEX.MINETRA.Library.Security.Encryption.SecurerStringGenerator
Imports CFDLib
Imports CFDlibSerializer.Entities.Cfd33
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business

    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Saves the payment data of the CFDI at FileName under operation id and returns Nothing.
        ''' All the output goes through the Save and Insert calls. A non-empty BookName is resolved
        ''' to a book id that tags the totals and payment rows. IdOperation replaces id on payment
        ''' rows only when the class's CfdDirection is Received. Is_eFact_ReceivedCFD is passed
        ''' unchanged to every Insert call.
        ''' </summary>
        Public Function Save4_0Pagos(ByVal FileName As String, ByVal id As Integer, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False, Optional ByVal BookName As String = "", Optional IdOperation As Integer = 0) As String
            Dim oComplementosPagos As New CLS_ComplementosPagosInfo()
            Dim oPago As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago
            Dim oRegistro As New CLS_ComplementosPagosBAL() With {.ConnectionString = Me.ConnectionString}
            Dim IdOper As Integer = 0
            Dim IdOperImp As Integer = 0
            Dim oComprobante As New CLS_ComprobanteInfo()
            Dim oListaPagos As New List(Of CLS_Pago)
            Dim oFila As New CLS_Pago
            Dim oDoctoRelacionado As New CLS_DoctoRelacionado
            Dim oListaDoctosRelacionados As New List(Of CLS_DoctoRelacionado)
            Dim Bookid As Integer = 0
            ' An empty BookName leaves Bookid at 0. The totals then store BookId 0, and
            ' ComprobanteId and ComprobanteBookId are not set on the payments.
            If Not String.IsNullOrEmpty(BookName) Then
                Dim vBloqBal = New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}
                Bookid = vBloqBal.GetBookId(BookName)
            End If

            'asignamos el contenido del cfdi al cls_comprobante
            oComprobante.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
            'Eliminamos el nodo de Addenda
            Dim oAddendaBal As New BusinessLayer.CLS_AddendaBAL()
            ' Works on the XML text held in oComprobante.CFDXML. Both the Addenda removal and the
            ' payment-node step below must happen before that text is copied into arrCdfi.
            oAddendaBal.RemoveAddendaNode(oComprobante)
            'CONSERVAMOS LOS NODOS RELACIONADOS CON LOS PAGOS
            Dim oIO As New CLS_IoXMLBAL
            ' The DataSet below sees only the nodes that ConservarPagos leaves in CFDXML. The
            ' table names read later (Totales, Pago, DoctoRelacionado, Impuestos, Retenciones,
            ' Retencion, Traslados, Traslado) must match element names left in that text.
            oIO.ConservarPagos(oComprobante)

            'Obtenemos la infromación del CFDi para el llenado de la tabla
            Dim arrCdfi As String = oComprobante.CFDXML
            ' Reads the filtered text rather than the file. oCfdi40 below is deserialized from the
            ' file on disk as it stands.
            Dim oStringReader As New IO.StringReader(arrCdfi)
            Dim oDatasetCFDi As New DataSet()
            Dim oTotalPagoInfo As CLS_TotalesPagoInfo
            ' With no schema loaded, ReadXml infers one. Each element name becomes a table and its
            ' attributes become columns. Nested elements get generated parent-key columns such as
            ' Pago_Id, Impuestos_Id, Retenciones_Id and Traslados_Id, and the loops below compare
            ' these to pair children with their parent row. An attribute missing from one element
            ' but present on another becomes DBNull, and its ToString is an empty string.
            oDatasetCFDi.ReadXml(oStringReader)
            'obtenemos la información del comprobante
            Dim oCfdi40 As CFDlibSerializer.Entities.Cfd40.Comprobante = CFDlibSerializer.Serializer.V40.DeserializeFromFile(FileName)

            'Obtenemos la información del TotalPago y Lo guardamos
            If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("Totales") AndAlso oDatasetCFDi.Tables("Totales").Rows.Count > 0 Then
                ' Only the first Totales row is read. Each column is copied only when the inferred
                ' schema has it, so an attribute absent from every Totales element leaves that
                ' property at its default.
                oTotalPagoInfo = New CLS_TotalesPagoInfo()
                Dim oTotalPago As New BusinessLayer.CLS_TotalesPagoBAL()
                'Obtenemos la información del TotalPago
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalRetencionesIVA").ToString Then
                    oTotalPagoInfo.TotalRetencionesIVA = oDatasetCFDi.Tables("Totales").Rows(0)("TotalRetencionesIVA").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalRetencionesISR").ToString Then
                    oTotalPagoInfo.TotalRetencionesISR = oDatasetCFDi.Tables("Totales").Rows(0)("TotalRetencionesISR").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalRetencionesIEPS").ToString Then
                    oTotalPagoInfo.TotalRetencionesIEPS = oDatasetCFDi.Tables("Totales").Rows(0)("TotalRetencionesIEPS").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA16").ToString Then
                    oTotalPagoInfo.TotalTrasladosBaseIVA16 = oDatasetCFDi.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA16").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA8").ToString Then
                    oTotalPagoInfo.TotalTrasladosBaseIVA8 = oDatasetCFDi.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA8").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA0").ToString Then
                    oTotalPagoInfo.TotalTrasladosBaseIVA0 = oDatasetCFDi.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA0").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVAExento").ToString Then
                    oTotalPagoInfo.TotalTrasladosBaseIVAExento = oDatasetCFDi.Tables("Totales").Rows(0)("TotalTrasladosBaseIVAExento").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA16").ToString Then
                    oTotalPagoInfo.TotalTrasladosImpuestoIVA16 = oDatasetCFDi.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA16").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA8").ToString Then
                    oTotalPagoInfo.TotalTrasladosImpuestoIVA8 = oDatasetCFDi.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA8").ToString
                End If
                If oDatasetCFDi.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA0").ToString Then
                    oTotalPagoInfo.TotalTrasladosImpuestoIVA0 = oDatasetCFDi.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA0").ToString
                End If
                'cuando CFDI sea la version 4.0 este nodo se deja obligatorio
                If oDatasetCFDi.Tables("Totales").Columns.Contains("MontoTotalPagos").ToString Then
                    ' Copied as text like the other totals. If the column exists but this element
                    ' lacks the attribute, the stored value is an empty string.
                    oTotalPagoInfo.MontoTotalPagos = oDatasetCFDi.Tables("Totales").Rows(0)("MontoTotalPagos").ToString
                End If
                ' The totals are keyed by the caller's id and the book id rather than by a Pago
                ' insert, so they are saved once, before any payment row.
                oTotalPagoInfo.BookId = Bookid
                oTotalPagoInfo.OperacionId = id
                oTotalPago.Save(oTotalPagoInfo)
            End If

            'Obtenemos la información del Pago
            If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("Pago") AndAlso oDatasetCFDi.Tables("Pago").Rows.Count > 0 Then
                ' One payment record is inserted per Pago row, in document order. oFila is the
                ' same object on every pass, so a field keeps the previous row's value unless it
                ' is reassigned here.
                For Each Row As DataRow In oDatasetCFDi.Tables("Pago").Rows
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                        oFila.FechaPago = Row("FechaPago").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                        oFila.FormaDePagoP = Row("FormaDePagoP").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                        oFila.MonedaP = Row("MonedaP").ToString()
                    End If
                    ' Reassigns FormaDePagoP after the plain copy above. An empty value becomes 0,
                    ' and any other text is stored as read.
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                        oFila.FormaDePagoP = IIf(Row("FormaDePagoP").ToString() = "", 0, Row("FormaDePagoP").ToString())
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("Monto").ToString Then
                        ' Same empty-to-0 rule: a Monto of "" gives 0, while "250.00" is passed to
                        ' the property as the text "250.00".
                        oFila.Monto = IIf(Row("Monto").ToString() = "", 0, Row("Monto").ToString())
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("NumOperacion").ToString Then
                        oFila.NumOperacion = Row("NumOperacion").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then
                        oFila.RfcEmisorCtaOrd = Row("RfcEmisorCtaOrd").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then
                        oFila.NomBancoOrdExt = Row("NomBancoOrdExt").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then
                        oFila.CtaOrdenante = Row("CtaOrdenante").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then
                        oFila.RfcEmisorCtaBen = Row("RfcEmisorCtaBen").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then
                        oFila.CtaBeneficiario = Row("CtaBeneficiario").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then
                        oFila.TipoCadPago = Row("TipoCadPago").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("CertPago").ToString Then
                        oFila.CertPago = Row("CertPago").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("CadPago").ToString Then
                        oFila.CadPago = Row("CadPago").ToString()
                    End If
                    If oDatasetCFDi.Tables("Pago").Columns.Contains("SelloPago").ToString Then
                        oFila.SelloPago = Row("SelloPago").ToString()
                    End If

                    ' By default the payment belongs to the caller's id and to the issuer's RFC
                    ' from the deserialized 4.0 comprobante.
                    oFila.OperacionId = id
                    oFila.RFC = oCfdi40.Emisor.Rfc

                    ' CfdDirection is a member of this class set outside the method. For received
                    ' CFDIs, the receiver's RFC and the IdOperation argument replace the issuer's
                    ' RFC and id. With the default IdOperation of 0, the payment gets OperacionId
                    ' 0.
                    If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.Received Then
                        oFila.RFC = oCfdi40.Receptor.Rfc
                        oFila.OperacionId = IdOperation
                    End If

                    ' Only a resolved book (Bookid above 0) ties the payment to the comprobante id
                    ' and book id, both stored as strings. For example, id 57 and Bookid 3 give
                    ' "57" and "3".
                    If Bookid > 0 Then
                        oFila.ComprobanteId = CStr(id)
                        oFila.ComprobanteBookId = CStr(Bookid)
                    End If
                    ' The id returned by Insert2 is the parent key for every DoctoRelacionado and
                    ' Impuestos row saved for this Pago.
                    IdOper = oRegistro.Insert2(oFila, Is_eFact_ReceivedCFD)

                    ' Every DoctoRelacionado row is scanned for each Pago and kept only when its
                    ' Pago_Id equals the current Pago's. With 3 payments and 10 documents, the
                    ' comparison runs 30 times.
                    If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("DoctoRelacionado") AndAlso oDatasetCFDi.Tables("DoctoRelacionado").Rows.Count > 0 Then
                        For Each Row2 As DataRow In oDatasetCFDi.Tables("DoctoRelacionado").Rows
                            ' Both sides are compared as text. The Pago and DoctoRelacionado
                            ' tables must both carry a Pago_Id column, which ReadXml generates
                            ' when DoctoRelacionado elements are nested inside Pago. If the column
                            ' is missing, the row indexer throws an ArgumentException.
                            If Row2("Pago_Id").ToString = Row("Pago_Id").ToString Then
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                    oDoctoRelacionado.IdDocumento = Row2("IdDocumento").ToString()
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                    oDoctoRelacionado.Serie = Row2("Serie").ToString()
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                    oDoctoRelacionado.Folio = Row2("Folio").ToString()
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                    oDoctoRelacionado.MonedaDR = Row2("MonedaDR").ToString()
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                    oDoctoRelacionado.NumParcialidad = Row2("NumParcialidad").ToString()
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                    ' The amounts follow the empty-to-0 rule, and other text is
                                    ' passed as read. For example, ImpSaldoAnt "1000.00",
                                    ' ImpPagado "400.00" and ImpSaldoInsoluto "600.00" arrive as
                                    ' those three strings.
                                    oDoctoRelacionado.ImpSaldoAnt = IIf(Row2("ImpSaldoAnt").ToString() = "", 0, Row2("ImpSaldoAnt").ToString())
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                    oDoctoRelacionado.ImpPagado = IIf(Row2("ImpPagado").ToString() = "", 0, Row2("ImpPagado").ToString())
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                    oDoctoRelacionado.ImpSaldoInsoluto = IIf(Row2("ImpSaldoInsoluto").ToString() = "", 0, Row2("ImpSaldoInsoluto").ToString())
                                End If

                                ' Unlike the fields above, a non-empty ObjetoImpDR or
                                ' EquivalenciaDR is assigned as the raw cell object rather than
                                ' its ToString text.
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("ObjetoImpDR").ToString Then
                                    oDoctoRelacionado.ObjetoImpDR = IIf(Row2("ObjetoImpDR").ToString() = "", 0, Row2("ObjetoImpDR"))
                                End If
                                If oDatasetCFDi.Tables("DoctoRelacionado").Columns.Contains("EquivalenciaDR").ToString Then
                                    oDoctoRelacionado.EquivalenciaDR = IIf(Row2("EquivalenciaDR").ToString() = "", 0, Row2("EquivalenciaDR"))
                                End If
                                ' Links the document to the Pago record just inserted.
                                ' oDoctoRelacionado is one object reused for every matching row
                                ' and is overwritten field by field before each Insert3.
                                oDoctoRelacionado.OperacionId = IdOper
                                oRegistro.Insert3(oDoctoRelacionado, Is_eFact_ReceivedCFD)
                            End If
                        Next
                    End If

                    'Obtenemos la información de los Impuestos
                    If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("Impuestos") AndAlso oDatasetCFDi.Tables("Impuestos").Rows.Count > 0 Then
                        ' One CLS_Impuestos object serves all matching Impuestos rows of this
                        ' Pago. Its OperacionId is the Pago record id from Insert2.
                        Dim oImpuesto As New CLS_Impuestos()
                        For Each Row3 As DataRow In oDatasetCFDi.Tables("Impuestos").Rows
                            ' Matches taxes to the current Pago by comparing Pago_Id as text. The
                            ' Impuestos table must carry that generated column for the lookup to
                            ' succeed.
                            If Row3("Pago_Id").ToString = Row("Pago_Id").ToString Then
                                If oDatasetCFDi.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then
                                    oImpuesto.TotalImpuestosRetenidos = IIf(Row3("TotalImpuestosRetenidos").ToString() = "", 0, Row3("TotalImpuestosRetenidos").ToString())
                                End If

                                If oDatasetCFDi.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then
                                    oImpuesto.TotalImpuestosTrasladados = IIf(Row3("TotalImpuestosTrasladados").ToString() = "", 0, Row3("TotalImpuestosTrasladados").ToString())
                                End If
                                oImpuesto.OperacionId = IdOper

                                ' Insert4's return value becomes the parent key for the Retencion
                                ' and Traslado rows of this tax block, so it must run before the
                                ' nested loops below.
                                IdOperImp = oRegistro.Insert4(oImpuesto, Is_eFact_ReceivedCFD)

                                ' Withholdings sit two levels down. A Retenciones row matches this
                                ' tax by Impuestos_Id, and each Retencion row then matches that
                                ' Retenciones row by Retenciones_Id.
                                If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("Retenciones") AndAlso oDatasetCFDi.Tables("Retenciones").Rows.Count > 0 Then
                                    For Each RowRetenciones As DataRow In oDatasetCFDi.Tables("Retenciones").Rows
                                        If RowRetenciones("Impuestos_Id").ToString() = Row3("Impuestos_Id").ToString Then
                                            If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("Retencion") AndAlso oDatasetCFDi.Tables("Retencion").Rows.Count > 0 Then
                                                ' A new CLS_Retencion is created per matching
                                                ' Retenciones row and reused for each Retencion
                                                ' inside it.
                                                Dim oRetenciones As New CLS_Retencion()
                                                For Each RowRetencion As DataRow In oDatasetCFDi.Tables("Retencion").Rows
                                                    If RowRetencion("Retenciones_Id").ToString() = RowRetenciones("Retenciones_Id").ToString() Then
                                                        If oDatasetCFDi.Tables("Retencion").Columns.Contains("Impuesto").ToString Then
                                                            oRetenciones.Impuesto = RowRetencion("Impuesto").ToString()
                                                        End If
                                                        If oDatasetCFDi.Tables("Retencion").Columns.Contains("Importe").ToString Then
                                                            ' Importe uses the empty-to-0 rule. Impuesto above
                                                            ' is kept as its raw text.
                                                            oRetenciones.Importe = IIf(RowRetencion("Importe").ToString() = "", 0, RowRetencion("Importe").ToString())
                                                        End If
                                                        ' Withholdings are attached to the tax record from
                                                        ' Insert4, not to the Pago. IdOperImp here is the
                                                        ' value returned for the current Row3.
                                                        oRetenciones.OperacionId = IdOperImp
                                                        oRegistro.Insert5(oRetenciones, Is_eFact_ReceivedCFD)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                                ' Transfers follow the same walk as withholdings. A Traslados row
                                ' matches by Impuestos_Id, a Traslado row then matches by
                                ' Traslados_Id, and every match is saved under IdOperImp.
                                If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("Traslados") AndAlso oDatasetCFDi.Tables("Traslados").Rows.Count > 0 Then

                                    For Each rowT As DataRow In oDatasetCFDi.Tables("Traslados").Rows
                                        If rowT("Impuestos_Id").ToString() = Row3("Impuestos_Id").ToString Then

                                            If Not oDatasetCFDi Is Nothing AndAlso oDatasetCFDi.Tables.Contains("Traslado") AndAlso oDatasetCFDi.Tables("Traslado").Rows.Count > 0 Then
                                                Dim oTraslados As New CLS_Traslado()

                                                For Each Rowtraslado As DataRow In oDatasetCFDi.Tables("Traslado").Rows
                                                    ' For example, a Traslados row whose Traslados_Id is
                                                    ' 0 pairs only with Traslado rows whose Traslados_Id
                                                    ' text is also "0". Traslado rows belonging to other
                                                    ' Traslados blocks are skipped.
                                                    If Rowtraslado("Traslados_Id").ToString() = rowT("Traslados_Id").ToString() Then

                                                        If oDatasetCFDi.Tables("Traslado").Columns.Contains("Impuesto").ToString Then
                                                            oTraslados.Impuesto = Rowtraslado("Impuesto").ToString()
                                                        End If
                                                        If oDatasetCFDi.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then
                                                            oTraslados.TipoFactor = Rowtraslado("TipoFactor").ToString()
                                                        End If
                                                        If oDatasetCFDi.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then
                                                            ' TasaOCuota and Importe become 0 when empty, while
                                                            ' Impuesto and TipoFactor above are copied as text.
                                                            oTraslados.TasaOCuota = IIf(Rowtraslado("TasaOCuota").ToString() = "", 0, Rowtraslado("TasaOCuota").ToString())
                                                        End If
                                                        If oDatasetCFDi.Tables("Traslado").Columns.Contains("Importe").ToString Then
                                                            oTraslados.Importe = IIf(Rowtraslado("Importe").ToString() = "", 0, Rowtraslado("Importe").ToString())
                                                        End If

                                                        ' IdOperImp still holds the id from the Insert4 of
                                                        ' the enclosing Row3, because it is reassigned only
                                                        ' at that insert.
                                                        oTraslados.OperacionId = IdOperImp
                                                        oRegistro.Insert6(oTraslados, Is_eFact_ReceivedCFD)
                                                    End If
                                                Next
                                            End If

                                        End If
                                    Next

                                End If

                            End If
                        Next
                    End If
                Next
            End If
            ' The method returns Nothing after the last insert. Its results are the records
            ' written through oTotalPago.Save and oRegistro's Insert calls.
            Return Nothing
        End Function

    End Class
End Namespace
