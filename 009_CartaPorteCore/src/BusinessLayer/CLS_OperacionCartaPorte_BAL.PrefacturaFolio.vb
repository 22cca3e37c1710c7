' Validates a prefactura's header against its concept lines, and derives the next folio from the
' control number for specific issuer RFCs. EsPrefacturaValida either returns True or throws, and
' every failure message is prefixed with the method name. GetModificacionesEspecialesXCliente
' writes into the FoliosEntity passed in, so the caller sees the change on that object. Neither
' method keeps state between calls.
Imports LORVAVEX.MINETRA.Satelites.Facturak

Namespace BusinessLayer
    Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "OPERACION CARTA PORTE"

#Region "Validaciones"

#Region "Prefactura"
        ''' <summary>
        ''' Throws on the first rule that fails and never returns False, so callers must treat an
        ''' exception as "invalid". Totals are accumulated only from concepts that are not excluded
        ''' from the CFD.
        ''' </summary>
        Public Function EsPrefacturaValida(OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo) As Boolean
            Try
                If OperacionInfo.TipoComprobante Is Nothing Then
                    Throw New Exception("No especificó el tipo de operación de la prefactura.")
                End If

                If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then
                    Throw New Exception("Su prefactura no tiene conceptos [Detalle].")
                End If

                Dim SubtotalPorConceptos As Decimal = 0
                Dim IvaPorConceptos As Decimal = 0
                ' ISH and local retention are rounded here, but concept amounts are summed
                ' unrounded and only the final total is rounded.
                Dim IshPosteriormentePagado As Decimal = Math.Round(OperacionInfo.ISHImporte, 2)
                Dim ImpLocRetenidoImporte As Decimal = Math.Round(OperacionInfo.ImpLocRetenidoImporte, 2)
                Dim TotalImpuestosTrasladados As Decimal = 0
                Dim TotalImpuestosRetenidos As Decimal = 0
                Dim TotalDescuentos As Decimal = 0

                'Calculamos el subtotal por conceptos para comprobar posteriormente si coincide con el subtotal que tiene la prefactura
                For Each detalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                    ' Excluded concepts add nothing to any total and also skip the product-key
                    ' check below.
                    If detalle.ExcluirDelCFD = False Then
                        SubtotalPorConceptos += detalle.Importe
                        IvaPorConceptos += detalle.IvaImporte
                        TotalImpuestosTrasladados += (detalle.IvaImporte + detalle.IepsImporte)
                        TotalImpuestosRetenidos += (detalle.IEPSRetImporte + detalle.ISRRetImporte + detalle.IvaRetImporte)
                        TotalDescuentos += detalle.DescuentoImporte
                    End If

                    ' Under version "3.3", every included concept must carry an Identificacion.
                    ' The first one without it stops validation and is reported by its
                    ' Descripcion.
                    If OperacionInfo.Version = "3.3" Then
                        If detalle.ExcluirDelCFD = False Then
                            If String.IsNullOrEmpty(detalle.Identificacion) Then
                                Throw New Exception(String.Format("El producto {0} no tiene clave de producto", detalle.Descripcion))
                            End If
                        End If
                    End If
                Next

                'Validamos que el Subtotal (encabezado) de la prefactura cuadre con el subtotal calculado comparado con la suma de los conceptos
                If OperacionInfo.TipoComprobante.TipoOperacion <> TipoOperacion.Translado Then
                    ' Translado operations skip this check, so their header Subtotal is never
                    ' compared.
                    Dim dif As Decimal = Math.Abs(SubtotalPorConceptos - OperacionInfo.Subtotal)
                    ' The tolerance is inclusive. A difference of 0.09 passes and 0.10 throws.
                    If dif > 0.09 Then
                        Throw New Exception(String.Format("El subtotal calculado por conceptos [Detalle] no cuadra con el Subtotal especificado en el encabezado de la prefactura ({0}).", dif))
                    End If
                End If

                ' The check runs only when the relation type is "01" and a related UUID is
                ' present. It also needs at least one stored related document for this BookId and
                ' Id; otherwise it is skipped silently.
                If OperacionInfo.TipoRelacionCFDIRelacionado = "01" Then
                    If Not String.IsNullOrWhiteSpace(OperacionInfo.UUIDCFDIRelacionado) Then
                        Dim DR_BAL As New CLS_DocumentoRelacionBAL
                        Dim DocumentosRelacionados As List(Of CLS_DocumentoRelacionInfo) = DR_BAL.GetDocumentoRelacionTable(OperacionInfo.BookId, OperacionInfo.Id)
                        If DocumentosRelacionados IsNot Nothing AndAlso DocumentosRelacionados.Count > 0 Then
                            Dim SumaMontos As Double = 0
                            For Each DR As CLS_DocumentoRelacionInfo In DocumentosRelacionados
                                SumaMontos += DR.Monto
                            Next

                            ' Example: subtotal 100, IVA 16, retentions 4, ISH 0, local retention
                            ' 0 and discounts 10 give 100 + 16 − 4 − 10 = 102.00.
                            Dim TotalDeLaPrefactura As Double = Math.Round(SubtotalPorConceptos + TotalImpuestosTrasladados - TotalImpuestosRetenidos + IshPosteriormentePagado - ImpLocRetenidoImporte - TotalDescuentos, 2)
                            Dim dif As Double = (TotalDeLaPrefactura - Math.Round(SumaMontos, 2))
                            ' Only a total that exceeds the summed amounts fails. A total of
                            ' 102.00 against amounts of 101.90 throws, while amounts of 103.00
                            ' give −1.00 and pass.
                            If dif > 0.09 Then
                                Throw New Exception(String.Format("El total de la prefactura {0} no cuadra con la suma de los montos de los Documentos Relacionados {1}. Favor de editar la prefactura o los Documentos Relacionados", TotalDeLaPrefactura, SumaMontos))
                            End If
                        End If
                    End If
                End If

                Return True
            Catch ex As Exception
                ' Message prefixed with the method name; the inner exception is kept for the
                ' original stack.
                Dim msg As String = String.Format("EsPrefacturaValida: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg, ex)
            End Try
        End Function
#End Region

#End Region

#Region "Generación de Folio"
        ''' <summary>
        ''' Derives NextFolio from the numeric part of NumeroControl for a fixed set of issuer RFCs.
        ''' Any other RFC leaves the folios entity unchanged.
        ''' </summary>
        Private Sub GetModificacionesEspecialesXCliente(ByVal RFCEmisor As String, ByVal Serie As String, ByVal mLorvavexFolios As CFDLib.Entities.FoliosEntity, ByVal OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo)
            Dim CRF As String = "VPA920617QZ3"
            Dim VLC As String = "VAL840709GC2"
            Dim VDE As String = "VDE920306EX0"
            Dim ASY As String = "ASY150122859"

            ' RFC and series are trimmed and upper-cased before matching, so " crf " matches
            ' "CRF".
            Select Case RFCEmisor.Trim().ToUpper
                Case CRF
                    Select Case Serie.Trim().ToUpper
                        Case "F"
                            ' The Substring length equals the series prefix length. With series
                            ' "F" and control "F45", Substring(1) gives "45", and Val returns 45.
                            ' Val reads leading digits and yields 0 if there are none.
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(1))
                        Case "CRF"
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(3))
                        Case Else
                            ' For unlisted series, the whole control number string is assigned
                            ' directly and converted implicitly to NextFolio's type.
                            mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                    End Select
                Case VLC
                    Select Case Serie.Trim().ToUpper
                        Case "V"
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(1))
                        Case "NCV"
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(3))
                        Case "MV"
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(2))
                        Case "CRMV"
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(4))
                        Case Else
                            mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                    End Select
                Case VDE, ASY
                    ' For these two RFCs, a missing or blank control number leaves NextFolio as it
                    ' was. A failed assignment is rethrown with the control number in the message.
                    If OperacionInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(OperacionInfo.NumeroControl) Then
                        Try
                            mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                        Catch ex As Exception
                            Throw New Exception(String.Format("No fue posible asignar el número de control como folio siguiente. Número de control: ""{0}""", OperacionInfo.NumeroControl))
                        End Try
                    End If
            End Select
        End Sub
#End Region

#End Region

    End Class
End Namespace
