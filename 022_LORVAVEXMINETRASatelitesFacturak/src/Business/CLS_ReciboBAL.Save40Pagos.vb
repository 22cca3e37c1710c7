' Imports the payment data of a version 4.0 comprobante XML file into the database and ties it to
' a caller-supplied operation id and, optionally, a book. The file text is read, its addenda node
' is removed, and the text is passed through ConservarPagos. The resulting text is then parsed by
' DataSet.ReadXml, whose inferred tables (Totales, Pago, DoctoRelacionado, Impuestos,
' Retenciones/Retencion, Traslados/Traslado) are walked from parent to child. Each insert returns
' an id that becomes the OperacionId of the rows beneath it. So a Pago must be stored before its
' related documents and taxes, and an Impuestos row before its Retencion and Traslado rows.
Imports ConfDB = LORVAVEX.MINETRA.CoreFoundation.MinetraDbConfiguration
Imports MinetraDB = LORVAVEX.MINETRA.CoreFoundation.MinetraDataBase
Imports DA = LORVAVEX.MINETRA.CoreFoundation.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.DOCUMENT.Entity
Imports LORVAVEX.MINETRA.DOCUMENT.DataLayer
Imports LORVAVEX.MINETRA.DOCUMENT.BusinessLayer
Imports LORVAVEX.MinetraBAL
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.TXT
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business

    Partial Public Class CLS_ReciboBAL
#Region "Comprobantes 4.0"
        ''' <summary>
        ''' Saves the payment totals, then each payment with its related documents and tax
        ''' breakdown, inserting rows in parent-before-child order so every child can carry its
        ''' parent's new id; the String result is never filled in.
        ''' </summary>
        Public Function Save4_0Pagos(ByVal FileName As System.String,
                                     ByVal id As System.Int32,
                                     Optional ByVal Is_eFact_ReceivedCFD As Boolean = False,
                                     Optional ByVal BookName As String = "") As String
            Dim oEstDocPagosInfo As New CLS_ComplementosPagosInfo
            Dim oDocumentosPagadosInfo As New CLS_Pago
            ' One business object performs every payment-level insert (Insert2 to Insert6), all
            ' sharing this instance's connection string.
            Dim ComplementosPagosBAL As New CLS_ComplementosPagosBAL With {.ConnectionString = Me.ConnectionString}
            Dim Addenda_Bal As CLS_AddendaBAL
            Dim Io_XML As CLS_IoXMLBAL
            Dim readStream As System.IO.StringReader
            Dim ds_cfd As DataSet
            Dim oCFD As CFDlibSerializer.Entities.Cfd40.Comprobante
            ' Book id for the optional BookName; it stays 0 when no book name is given, and that 0
            ' is what the totals record receives and what stops the payment rows from being linked
            ' to a book.
            Dim dtmp As Integer
            Dim sql_conf_bloq As CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq

            Dim nComprobanteInfo As New CLS_ComprobanteInfo()
            Dim pagos As List(Of CLS_Pago) = New List(Of CLS_Pago)
            Dim detPagos As New CLS_Pago
            Dim docRela As New CLS_DoctoRelacionado
            Dim docRela_lista As New List(Of CLS_DoctoRelacionado)
            ' Id returned by Insert2 for the current Pago row, used as OperacionId for that
            ' payment's related documents and Impuestos rows.
            Dim Pagos_Id As Integer
            ' Id returned by Insert4 for the current Impuestos row, used as OperacionId for its
            ' Retencion and Traslado rows.
            Dim Impuestos_Id As Integer

            ' The book lookup only runs for a non-empty name, so an empty or Nothing BookName
            ' leaves dtmp at 0.
            If Not String.IsNullOrEmpty(BookName) Then
                sql_conf_bloq = New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
                dtmp = sql_conf_bloq.GetBookId(BookName)
            End If

            ' The raw file text goes into CFDXML, which is the text the addenda removal and
            ' ConservarPagos work on before parsing.
            nComprobanteInfo.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)

            Addenda_Bal = New CLS_AddendaBAL
            Addenda_Bal.RemoveAddendaNode(nComprobanteInfo)

            Io_XML = New CLS_IoXMLBAL
            ' The DataSet below parses CFDXML as RemoveAddendaNode and ConservarPagos leave it,
            ' not the file on disk.
            Io_XML.ConservarPagos(nComprobanteInfo)
            readStream = New System.IO.StringReader(nComprobanteInfo.CFDXML)
            ds_cfd = New DataSet()
            ' ReadXml infers one table per element name and adds generated <Parent>_Id columns to
            ' nested elements; the joins below depend on those columns (Pago_Id, Impuestos_Id,
            ' Retenciones_Id, Traslados_Id).
            ds_cfd.ReadXml(readStream)

            ' The typed comprobante is read from the original file rather than the edited text and
            ' is used only for the issuer RFC stamped on each payment.
            oCFD = CFDlibSerializer.Serializer.V40.DeserializeFromFile(FileName)

            If ds_cfd IsNot Nothing Then
                If ds_cfd.Tables.Contains("Totales") Then
                    ' Only the first Totales row is read, so at most one totals record is saved
                    ' per file.
                    If ds_cfd.Tables("Totales").Rows.Count > 0 Then
                        Dim oComplemento As EntityObjects.CLS_TotalesPagoInfo = New EntityObjects.CLS_TotalesPagoInfo
                        Dim sqlComplement As BusinessLayer.CLS_TotalesPagoBAL = New BusinessLayer.CLS_TotalesPagoBAL
                        ' Contains returns a Boolean that ToString turns into "True" or "False",
                        ' which the If converts back to a Boolean, so each total is copied only
                        ' when its column exists and is otherwise left unset.
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalRetencionesIVA").ToString Then
                            oComplemento.TotalRetencionesIVA = ds_cfd.Tables("Totales").Rows(0)("TotalRetencionesIVA").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalRetencionesISR").ToString Then
                            oComplemento.TotalRetencionesISR = ds_cfd.Tables("Totales").Rows(0)("TotalRetencionesISR").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalRetencionesIEPS").ToString Then
                            oComplemento.TotalRetencionesIEPS = ds_cfd.Tables("Totales").Rows(0)("TotalRetencionesIEPS").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA16").ToString Then
                            oComplemento.TotalTrasladosBaseIVA16 = ds_cfd.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA16").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA8").ToString Then
                            oComplemento.TotalTrasladosBaseIVA8 = ds_cfd.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA8").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVA0").ToString Then
                            oComplemento.TotalTrasladosBaseIVA0 = ds_cfd.Tables("Totales").Rows(0)("TotalTrasladosBaseIVA0").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalTrasladosBaseIVAExento").ToString Then
                            oComplemento.TotalTrasladosBaseIVAExento = ds_cfd.Tables("Totales").Rows(0)("TotalTrasladosBaseIVAExento").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA16").ToString Then
                            oComplemento.TotalTrasladosImpuestoIVA16 = ds_cfd.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA16").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA8").ToString Then
                            oComplemento.TotalTrasladosImpuestoIVA8 = ds_cfd.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA8").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("TotalTrasladosImpuestoIVA0").ToString Then
                            oComplemento.TotalTrasladosImpuestoIVA0 = ds_cfd.Tables("Totales").Rows(0)("TotalTrasladosImpuestoIVA0").ToString()
                        End If
                        If ds_cfd.Tables("Totales").Columns.Contains("MontoTotalPagos").ToString Then
                            oComplemento.MontoTotalPagos = ds_cfd.Tables("Totales").Rows(0)("MontoTotalPagos").ToString()
                        End If
                        ' With no book name, dtmp is 0 and the totals are saved with BookId 0,
                        ' linked only through the operation id.
                        oComplemento.BookId = dtmp
                        oComplemento.OperacionId = id
                        sqlComplement.Save(oComplemento)
                    End If
                End If
            End If

            If ds_cfd IsNot Nothing Then
                If ds_cfd.Tables.Contains("Pago") Then
                    If ds_cfd.Tables("Pago").Rows.Count > 0 Then
                        ' Each Pago row produces one Insert2 call, immediately followed by the
                        ' inserts for its own related documents and taxes, so all of one payment's
                        ' data is written before the next payment starts.
                        For Each oRow As DataRow In ds_cfd.Tables("Pago").Rows
                            ' The same detPagos object is reused for every Pago row; each property
                            ' is overwritten only when its column exists in the table.
                            If ds_cfd.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                                detPagos.FechaPago = oRow("FechaPago").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                                detPagos.FormaDePagoP = oRow("FormaDePagoP").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                                detPagos.MonedaP = oRow("MonedaP").ToString()
                            End If
                            ' FormaDePagoP is assigned a second time: an empty value is replaced
                            ' by 0, while a non-empty value such as "03" simply overwrites the
                            ' earlier assignment with the same text.
                            If ds_cfd.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                                detPagos.FormaDePagoP = IIf(oRow("FormaDePagoP").ToString() = "", 0, oRow("FormaDePagoP").ToString())
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("Monto").ToString Then
                                ' An empty Monto becomes 0; any other text is assigned as read,
                                ' leaving conversion to the property's type.
                                detPagos.Monto = IIf(oRow("Monto").ToString() = "", 0, oRow("Monto").ToString())
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("NumOperacion").ToString Then
                                detPagos.NumOperacion = oRow("NumOperacion").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then
                                detPagos.RfcEmisorCtaOrd = oRow("RfcEmisorCtaOrd").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then
                                detPagos.NomBancoOrdExt = oRow("NomBancoOrdExt").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then
                                detPagos.CtaOrdenante = oRow("CtaOrdenante").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then
                                detPagos.RfcEmisorCtaBen = oRow("RfcEmisorCtaBen").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then
                                detPagos.CtaBeneficiario = oRow("CtaBeneficiario").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then
                                detPagos.TipoCadPago = oRow("TipoCadPago").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("CertPago").ToString Then
                                detPagos.CertPago = oRow("CertPago").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("CadPago").ToString Then
                                detPagos.CadPago = oRow("CadPago").ToString()
                            End If
                            If ds_cfd.Tables("Pago").Columns.Contains("SelloPago").ToString Then
                                detPagos.SelloPago = oRow("SelloPago").ToString()
                            End If

                            ' Every payment row carries the caller's operation id, whether or not
                            ' a book was found.
                            detPagos.OperacionId = id
                            ' The issuer RFC comes from the typed comprobante, so a file without
                            ' an Emisor element would fail here.
                            detPagos.RFC = oCFD.Emisor.Rfc

                            ' The comprobante and book link is set only when the book lookup
                            ' returned a positive id; otherwise these properties are not assigned
                            ' by this method.
                            If (dtmp > 0) Then
                                detPagos.ComprobanteId = id
                                detPagos.ComprobanteBookId = dtmp
                            End If

                            ' The returned id is the parent key for this payment's
                            ' DoctoRelacionado and Impuestos inserts below, so this call must come
                            ' first.
                            Pagos_Id = ComplementosPagosBAL.Insert2(detPagos, Is_eFact_ReceivedCFD)

                            If ds_cfd IsNot Nothing Then
                                If ds_cfd.Tables.Contains("DoctoRelacionado") Then
                                    If ds_cfd.Tables("DoctoRelacionado").Rows.Count > 0 Then
                                        For Each drDR As DataRow In ds_cfd.Tables("DoctoRelacionado").Rows
                                            ' Child rows are matched to the current payment
                                            ' through the inferred Pago_Id keys compared as text.
                                            ' For example, with two Pago elements the rows get
                                            ' Pago_Id 0 and 1, and a DoctoRelacionado nested in
                                            ' the second one carries Pago_Id "1". Every
                                            ' DoctoRelacionado row is scanned for every payment.
                                            If drDR("Pago_Id").ToString() = oRow("Pago_Id").ToString() Then
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                                    docRela.IdDocumento = drDR("IdDocumento").ToString()
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                                    docRela.Serie = drDR("Serie").ToString()
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                                    docRela.Folio = drDR("Folio").ToString()
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                                    docRela.MonedaDR = drDR("MonedaDR").ToString()
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                                    docRela.NumParcialidad = drDR("NumParcialidad").ToString()
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                                    ' Empty amounts in the related document
                                                    ' (ImpSaldoAnt, ImpPagado, ImpSaldoInsoluto) are
                                                    ' stored as 0 rather than as empty text.
                                                    docRela.ImpSaldoAnt = IIf(drDR("ImpSaldoAnt").ToString() = "", 0, drDR("ImpSaldoAnt").ToString())
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                                    docRela.ImpPagado = IIf(drDR("ImpPagado").ToString() = "", 0, drDR("ImpPagado").ToString())
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                                    docRela.ImpSaldoInsoluto = IIf(drDR("ImpSaldoInsoluto").ToString() = "", 0, drDR("ImpSaldoInsoluto").ToString())
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("ObjetoImpDR").ToString Then
                                                    ' For ObjetoImpDR and EquivalenciaDR, an empty value
                                                    ' becomes 0; otherwise the raw column value is
                                                    ' assigned instead of its string form.
                                                    docRela.ObjetoImpDR = IIf(drDR("ObjetoImpDR").ToString() = "", 0, drDR("ObjetoImpDR"))
                                                End If
                                                If ds_cfd.Tables("DoctoRelacionado").Columns.Contains("EquivalenciaDR").ToString Then
                                                    docRela.EquivalenciaDR = IIf(drDR("EquivalenciaDR").ToString() = "", 0, drDR("EquivalenciaDR"))
                                                End If

                                                ' The related document is linked to the payment row
                                                ' just inserted, not to the caller's operation id.
                                                docRela.OperacionId = Pagos_Id

                                                ' One docRela object is reused for every matching
                                                ' row; each insert receives its current property
                                                ' values.
                                                Dim DoctoRelacionadoId As Integer = ComplementosPagosBAL.Insert3(docRela, Is_eFact_ReceivedCFD)
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                            If ds_cfd IsNot Nothing Then
                                If ds_cfd.Tables.Contains("Impuestos") Then
                                    If ds_cfd.Tables("Impuestos").Rows.Count > 0 Then
                                        ' A single CLS_Impuestos object serves every Impuestos row
                                        ' that belongs to this payment, and only the properties
                                        ' whose columns exist are refreshed for each row.
                                        Dim Impuestos As New CLS_Impuestos
                                        For Each dtimp As DataRow In ds_cfd.Tables("Impuestos").Rows
                                            ' Only Impuestos rows nested in the current Pago are
                                            ' stored, using the same Pago_Id matching as the
                                            ' related documents.
                                            If dtimp("Pago_Id").ToString() = oRow("Pago_Id").ToString() Then
                                                If ds_cfd.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString Then
                                                    ' Empty tax totals become 0 before assignment.
                                                    Impuestos.TotalImpuestosRetenidos = IIf(dtimp("TotalImpuestosRetenidos").ToString() = "", 0, dtimp("TotalImpuestosRetenidos").ToString())
                                                End If
                                                If ds_cfd.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString Then
                                                    Impuestos.TotalImpuestosTrasladados = IIf(dtimp("TotalImpuestosTrasladados").ToString() = "", 0, dtimp("TotalImpuestosTrasladados").ToString())
                                                End If
                                                ' The tax summary is parented by the payment id from
                                                ' Insert2.
                                                Impuestos.OperacionId = Pagos_Id

                                                ' The returned id is the parent key for the
                                                ' Retencion and Traslado rows that follow, so they
                                                ' can only be inserted after this call.
                                                Impuestos_Id = ComplementosPagosBAL.Insert4(Impuestos, Is_eFact_ReceivedCFD)

                                                If ds_cfd IsNot Nothing Then
                                                    If ds_cfd.Tables.Contains("Retenciones") Then
                                                        If ds_cfd.Tables("Retenciones").Rows.Count > 0 Then
                                                            For Each dtRet As DataRow In ds_cfd.Tables("Retenciones").Rows
                                                                ' The retentions sit two levels deep: a Retenciones
                                                                ' wrapper row is tied to this Impuestos row by
                                                                ' Impuestos_Id, and its Retencion entries are tied
                                                                ' to the wrapper by Retenciones_Id.
                                                                If dtRet("Impuestos_Id").ToString() = dtimp("Impuestos_Id").ToString() Then
                                                                    If ds_cfd IsNot Nothing Then
                                                                        If ds_cfd.Tables.Contains("Retencion") Then
                                                                            If ds_cfd.Tables("Retencion").Rows.Count > 0 Then
                                                                                ' Reused for every matching Retencion row of this
                                                                                ' wrapper; Impuesto is copied as text and Importe is
                                                                                ' defaulted to 0 when empty.
                                                                                Dim Retencions As New CLS_Retencion

                                                                                For Each dtr As DataRow In ds_cfd.Tables("Retencion").Rows

                                                                                    ' Only Retencion entries nested in the current
                                                                                    ' wrapper are inserted; entries from other wrappers
                                                                                    ' are skipped.
                                                                                    If dtr("Retenciones_Id").ToString() = dtRet("Retenciones_Id").ToString() Then

                                                                                        If ds_cfd.Tables("Retencion").Columns.Contains("Impuesto").ToString Then
                                                                                            Retencions.Impuesto = dtr("Impuesto").ToString()
                                                                                        End If

                                                                                        If ds_cfd.Tables("Retencion").Columns.Contains("Importe").ToString Then
                                                                                            Retencions.Importe = IIf(dtr("Importe").ToString() = "", 0, dtr("Importe").ToString())
                                                                                        End If
                                                                                        ' Each retention is parented by the Impuestos id
                                                                                        ' from Insert4, not by the payment id.
                                                                                        Retencions.OperacionId = Impuestos_Id

                                                                                        Dim retenciones_Id As Integer = ComplementosPagosBAL.Insert5(Retencions, Is_eFact_ReceivedCFD)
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

                                                If ds_cfd IsNot Nothing Then
                                                    If ds_cfd.Tables.Contains("Traslados") Then
                                                        If ds_cfd.Tables("Traslados").Rows.Count > 0 Then
                                                            For Each dtTraslado As DataRow In ds_cfd.Tables("Traslados").Rows
                                                                ' Transfers follow the same two-level pattern: a
                                                                ' Traslados wrapper matched by Impuestos_Id, then
                                                                ' its Traslado entries matched by Traslados_Id.
                                                                If dtTraslado("Impuestos_Id").ToString() = dtimp("Impuestos_Id").ToString() Then
                                                                    If ds_cfd IsNot Nothing Then
                                                                        If ds_cfd.Tables.Contains("Traslado") Then
                                                                            If ds_cfd.Tables("Traslado").Rows.Count > 0 Then
                                                                                ' Reused for every matching Traslado row; each row
                                                                                ' overwrites Impuesto, TipoFactor, TasaOCuota and
                                                                                ' Importe when those columns exist.
                                                                                Dim Traslado As New CLS_Traslado
                                                                                For Each dtr As DataRow In ds_cfd.Tables("Traslado").Rows

                                                                                    If dtr("Traslados_Id").ToString() = dtTraslado("Traslados_Id").ToString() Then

                                                                                        If ds_cfd.Tables("Traslado").Columns.Contains("Impuesto").ToString Then
                                                                                            Traslado.Impuesto = dtr("Impuesto").ToString()
                                                                                        End If

                                                                                        If ds_cfd.Tables("Traslado").Columns.Contains("TipoFactor").ToString Then
                                                                                            Traslado.TipoFactor = dtr("TipoFactor").ToString()
                                                                                        End If

                                                                                        If ds_cfd.Tables("Traslado").Columns.Contains("TasaOCuota").ToString Then
                                                                                            ' An empty TasaOCuota is stored as 0, the same
                                                                                            ' default used when Importe is empty.
                                                                                            Traslado.TasaOCuota = IIf(dtr("TasaOCuota").ToString() = "", 0, dtr("TasaOCuota").ToString())
                                                                                        End If

                                                                                        If ds_cfd.Tables("Traslado").Columns.Contains("Importe").ToString Then
                                                                                            Traslado.Importe = IIf(dtr("Importe").ToString() = "", 0, dtr("Importe").ToString())
                                                                                        End If

                                                                                        ' Transfers hang off the tax summary id, like the
                                                                                        ' retentions above.
                                                                                        Traslado.OperacionId = Impuestos_Id
                                                                                        Dim Traslados_Id As Integer = ComplementosPagosBAL.Insert6(Traslado, Is_eFact_ReceivedCFD)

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
            ' The only return statement, so callers always receive Nothing and learn of failures
            ' only through exceptions raised during reading, parsing or inserting.
            Return Nothing
        End Function
#End Region
    End Class
End Namespace
