' Checks a pre-invoice before further processing and, for a few fixed issuer RFCs, takes its next
' folio from the operation's control number. EsPrefacturaValida rebuilds the subtotal, taxes and
' discount from the detail lines, then compares them with the header subtotal and, for relation
' type "01", with the amounts of the related documents read from the data layer.
' GetModificacionesEspecialesXCliente writes into the folio object it is given and returns
' nothing.
Imports CFDLib.Entities
Imports CFDLib.Functions.Secure
Imports CFDLib.Functions.Other
Imports CFDLib.ClientServer
Imports CFDLib.Tools
Imports CFDLib.Namespaces.v40
Imports CFDLib.Functions.XML
Imports CFDLib.Namespaces.v33
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.Entities
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak
Namespace BusinessLayer

    Partial Public Class CLS_OperacionCartaPorte_BAL

        ''' <summary>
        ''' Valida la informacion de la prefactura
        ''' </summary>
        Public Function EsPrefacturaValida(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
            ' Every failure, including the validation exceptions thrown here, reaches the Catch
            ' below. The function therefore either returns True or throws; it never returns False.
            Try
                If OperacionInfo.TipoComprobante Is Nothing Then Throw New Exception("No especificó el tipo de operación de la prefactura.")
                If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then Throw New Exception("Su prefactura no tiene conceptos [Detalle].")

                'Validar que concuerden los totales del encabezado (impuestos, subtotal, total) con 
                'la informacion del detalle.
                Dim mSubtotal As Decimal = 0
                Dim mImpuestoTrasladadoGrabadoTotal As Decimal = 0
                ' ISH and local retained taxes come from the header, rounded to two decimals. They
                ' are used only in the related-documents total.
                Dim mISHImporte As Decimal = Math.Round(OperacionInfo.ISHImporte, 2)
                Dim mImpLocRetenidoImporte As Decimal = Math.Round(OperacionInfo.ImpLocRetenidoImporte, 2)
                Dim mImpuestoTrasladadoTotal As Decimal = 0
                Dim mImpuestoRetenidoTotal As Decimal = 0
                Dim mDescuentoTotal As Decimal = 0
                ' Lines flagged ExcluirDelCFD add nothing to the sums and also skip the product
                ' key check.
                For Each OperacionDetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                    If OperacionDetalleInfo.ExcluirDelCFD = False Then
                        mSubtotal += OperacionDetalleInfo.Importe
                        mImpuestoTrasladadoGrabadoTotal += OperacionDetalleInfo.IvaImporte 'solo IVA grabado
                        ' Transferred tax is IVA plus IEPS, and retained tax is retained IEPS plus
                        ' ISR plus IVA.
                        mImpuestoTrasladadoTotal += (OperacionDetalleInfo.IvaImporte + OperacionDetalleInfo.IepsImporte)
                        mImpuestoRetenidoTotal += OperacionDetalleInfo.IepsRetImporte + OperacionDetalleInfo.ISRRetImporte + OperacionDetalleInfo.IVARetImporte
                        mDescuentoTotal += OperacionDetalleInfo.DescuentoImporte
                    End If

                    'Validar las claves de productos para la version 3.3
                    If OperacionInfo.Version = "3.3" Then
                        ' The version is compared as the exact text "3.3", so any other value
                        ' skips the product key check.
                        If OperacionDetalleInfo.ExcluirDelCFD = False AndAlso String.IsNullOrEmpty(OperacionDetalleInfo.Identificacion) Then Throw New Exception(String.Format("El producto {0} no tiene clave de producto", OperacionDetalleInfo.Descripcion))
                    End If

                Next

                'Validacion 1: Subtotal
                If OperacionInfo.TipoComprobante.TipoOperacion <> TipoOperacion.Traslado Then
                    ' Traslado operations skip this check. The tolerance is 0.09 either way: a
                    ' header of 100.00 against detail lines summing to 100.05 passes, while a sum
                    ' of 100.10 fails.
                    Dim mSubTotalDifs As Decimal = Math.Abs(mSubtotal - OperacionInfo.Subtotal)

                    If mSubTotalDifs > 0.09 Then Throw New Exception(String.Format("El subtotal calculado por conceptos [Detalle] no cuadra con el Subtotal especificado en el encabezado de la prefactura ({0}).", mSubTotalDifs))
                End If

                'Validacion 2: Documentos Relacionados
                'Solo aplica cuando se capturaron Documentos Relacionados
                If OperacionInfo.TipoRelacionCFDIRelacionado = "01" AndAlso Not String.IsNullOrWhiteSpace(OperacionInfo.UUIDCFDIRelacionado) Then
                    ' Related documents are loaded by the operation's BookId and Id. An empty or
                    ' null result skips the comparison.
                    Dim mOperacionDocumentoRelacionInfoArr = New CLS_DocumentoRelacionBAL().GetDocumentoRelacionTable(OperacionInfo.BookId, OperacionInfo.Id)
                    If mOperacionDocumentoRelacionInfoArr IsNot Nothing AndAlso mOperacionDocumentoRelacionInfoArr.Count > 0 Then
                        Dim mSumaMontosDocRel As Double = 0
                        For Each DocRelInfo In mOperacionDocumentoRelacionInfoArr
                            mSumaMontosDocRel += DocRelInfo.Monto
                        Next

                        ' The total is subtotal + transferred − retained + ISH − local retained −
                        ' discount, rounded to two decimals. For example, 1000 + 160 − 40 + 0 − 0
                        ' − 20 = 1100.
                        Dim mTotalPre As Double = CDbl(Math.Round(((mSubtotal + mImpuestoTrasladadoTotal - mImpuestoRetenidoTotal + mISHImporte - mImpLocRetenidoImporte) - mDescuentoTotal), 2))
                        ' The difference is signed. With a total of 1100, related amounts of
                        ' 1099.80 give 0.20 and raise, while 1100.50 gives −0.50 and passes.
                        Dim mDiefMontoDocRel As Double = mTotalPre - Math.Round(mSumaMontosDocRel, 2)
                        If mDiefMontoDocRel > 0.09 Then Throw New Exception(String.Format("El total de la prefactura {0} no cuadra con la suma de los montos de los Documentos Relacionados {1}. Favor de editar la prefactura o los Documentos Relacionados", mTotalPre, mSumaMontosDocRel))
                    End If
                End If

                Return True
            Catch ex As Exception
                ' The message is prefixed with the method name and echoed to the console before
                ' being rethrown with the original exception as inner.
                Dim mParams As String = String.Format("EsPrefacturaValida: {0}", ex.Message)
                Console.WriteLine(mParams)
                Throw New Exception(mParams, ex)
            End Try
        End Function


        ''' <summary>
        ''' Sets NextFolio from the control number for the listed issuer RFCs. Any other issuer
        ''' leaves mLorvavexFolios unchanged.
        ''' </summary>
        Private Sub GetModificacionesEspecialesXCliente(ByVal RFCEmisor As String, ByVal Serie As String, ByVal mLorvavexFolios As CFDLib.Entities.FoliosEntity, ByVal OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo)
            'Asignar el número de control como folio e ID de la prefactura, si el cliente asi lo requiere
            Dim mCliente1RFC As String = "ABC010101AB1"
            Dim mCliente2RFC As String = "DEF020202DE2"
            Dim mCliente3RFC As String = "GHI030303GH3"
            Dim mCliente4RFC As String = "JKL040404JK4"


            ' The issuer is compared after trimming and uppercasing, so spacing and case do not
            ' matter.
            Select Case RFCEmisor.Trim.ToUpper
                Case mCliente1RFC
                    ' For each series, the first characters of the control number, as many as the
                    ' series has letters, are dropped and Val reads the leading number. For
                    ' example, "F1234" becomes 1234 and "CRF0045" becomes 45.
                    Select Case Serie.Trim.ToUpper
                        Case "F"
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(1))
                        Case "CRF"
                            mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(3))
                        Case Else
                            ' Any other series assigns the control number as it stands, without
                            ' parsing.
                            mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                    End Select
                Case mCliente2RFC
                    Select Case Serie.Trim.ToUpper
                        Case "V"
                            ' The same rule applies to the second issuer's series. V strips 1
                            ' character, NCV strips 3, MV strips 2 and CRMV strips 4, so
                            ' "CRMV0100" becomes 100.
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
                Case mCliente3RFC, mCliente4RFC
                    ' This branch alone checks for a missing operation or a blank control number;
                    ' in either case the folio stays unchanged.
                    If OperacionInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(OperacionInfo.NumeroControl) Then
                        Try
                            mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                        Catch ex As Exception
                            ' A failed assignment is reported with the control number in the
                            ' message, and the original exception is not attached.
                            Throw New Exception(String.Format("No fue posible asignar el número de control como folio siguiente. Número de control: ""{0}""", OperacionInfo.NumeroControl))
                        End Try
                    End If
            End Select
        End Sub

    End Class
End Namespace
