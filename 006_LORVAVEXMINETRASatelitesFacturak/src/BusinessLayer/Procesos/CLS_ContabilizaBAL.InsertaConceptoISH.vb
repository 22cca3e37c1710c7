' Builds the detail lines of an accounting entry from a stamped invoice and returns each one as a
' CLS_PolizaInfo for the caller to save. Product concepts become credits, the customer total or
' discount becomes the charge line, and the local retained tax and lodging tax get their own
' lines. Every builder follows the same steps: tag the line "FAC", look up the account description
' with CLS_CuentaContableBAL, and copy folio, dates and amounts from the invoice DataRow. For
' status "C" it switches the tags to "CAN", swaps debit and credit and uses the cancellation date.
' The builders share the class's IdCapturaContable, versPoliza and ConfigGralCxCInfo.
Imports CFDLib
Imports CrystalDecisions.[Shared]
Imports CrystalDecisions.CrystalReports.Engine
Imports DevExpress.Utils
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.BusinessLayer
Imports LORVAVEX.MINETRA.BusinessLayer.Compiere_Bal
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Cxc
Imports LORVAVEX.PROCNASA
Imports ThoughtWorks.QRCode.Codec
Imports CFDLibSerializer.Utils
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Cxp
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CxC
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CxP
Imports DevExpress.Office.DocumentFormatInfo
Imports CFDI.CFDILib
Imports CFDI.CFDILib.CFDV33


Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL

#Region " Insert Policy Concept "

        ''' <summary>
        ''' Obtiene la informacion, para insertarla en la tabla PolizaDetalle.
        ''' </summary>
        Protected Overridable Function Inserta_Concepto(ByVal StatusFactura As String,
                                                        ByVal rowFactura As DataRow,
                                                        ByVal rowConcepto As DataRow,
                                                        ByVal numMovto As Integer,
                                                        ByVal FolioPoliza As Int64,
                                                        Optional ByVal CveConceptoServicio As String = "") As Object
            Try
                Dim newRegDetInfo As New CLS_PolizaInfo
                ' The concept row's product key drives everything else: account, department and
                ' description all come from the catalog row that ObtenProducto finds for it.
                Dim claveProd As String = rowConcepto.Item("ClaveProducto")
                Dim rowProducto As DataRow = ObtenProducto(claveProd)

                ' An unknown product raises an error rather than posting a line with no account.
                If rowProducto IsNot Nothing Then
                    With newRegDetInfo
                        .CveBusqueda1 = "FAC"
                        .CveBusqueda2 = "FAC"
                        .Estatus = "P"
                        .CveCtaContable = rowProducto.Item("CveCtaContable").ToString.Trim
                        .CveDepartamento = rowProducto.Item("CveDeptoContable").ToString.Trim

                        ' When a service concept is given, the department comes from the product's
                        ' "Departamento" column instead of "CveDeptoContable".
                        If Not String.IsNullOrWhiteSpace(CveConceptoServicio) Then _
                            .CveDepartamento = rowProducto.Item("Departamento").ToString.Trim


                        .EstatusDet = 0
                        .SerieReferencia = rowFactura.Item("FolioSerie")

                        'Obtenemos la descripcion de la cuenta
                        Dim oCuentaContableBal As New CLS_CuentaContableBAL
                        Dim oCuentaContableInfo As CLS_CuentaContableInfo

                        ' The description shown on the line comes from the accounting catalog, not
                        ' from the product.
                        oCuentaContableInfo = oCuentaContableBal.GetCuentaInfo(.CveCtaContable)

                        .DescripCuenta = oCuentaContableInfo.Descripcion

                        ' For series "A", folio 123 and product "P01", the reference starts
                        ' "FAC/A123 P01/" followed by the trimmed product description, with 150
                        ' passed to StringLimit.
                        .ReferenciaMovto = StringLimit("FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & claveProd & "/" & rowProducto.Item("Descripcion").ToString.Trim, 150, Nothing)
                        .FechaPoliza = rowFactura.Item("FechaTimbrado")
                        .FechaMovto = Now
                        .FolioPoliza = 0
                        .NumPoliza = CStr(rowFactura.Item("FolioNumber"))
                        .IdCapturaContable = IdCapturaContable
                        .NumMovimiento = numMovto
                        .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(CveConceptoServicio), CveConceptoServicio, "")

                        .Cargo = 0
                        ' A normal invoice credits the concept amount, rounded to cents, to the
                        ' product's account.
                        .Credito = Math.Round(rowConcepto.Item("Importe"), 2)


                        ' Only an uppercase "C" counts as cancelled here, unlike the
                        ' case-insensitive check in InsertaCargoCtaBaja.
                        If StatusFactura = "C" Then
                            .CveBusqueda1 = "CAN"
                            .CveBusqueda2 = "CAN"
                            .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & claveProd & "/" & rowProducto.Item("Descripcion").ToString.Trim, 150, Nothing)
                            .FechaPoliza = rowFactura.Item("CancelledOnSAT")
                            ' Reversing a cancelled invoice moves the same amount to the debit
                            ' side.
                            .Cargo = Math.Round(rowConcepto.Item("Importe"), 2)
                            .Credito = 0
                        End If

                        .NumReferencia = CStr(rowFactura.Item("FolioNumber"))
                        .ReferPoliza = ""
                        ' Month and year are taken after the cancellation override, so a cancelled
                        ' line falls in the period of the SAT cancellation date, not the stamping
                        ' date.
                        .MesProceso = .FechaPoliza.Month
                        .AnioProceso = .FechaPoliza.Year
                    End With
                Else
                    Throw New Exception(String.Format("No se encontró el producto con clave {0} en el catálogo de productos", claveProd))
                End If

                Return newRegDetInfo
            Catch ex As Exception
                ' Any failure, including a missing product, is rethrown with only its message and
                ' a method prefix.
                Throw New Exception(String.Format("inserta_Concepto:  {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el row del producto de busqueda
        ''' </summary>
        Public Shared Function ObtenProducto(ByVal cveProducto As String) As DataRow
            Dim rowProducto As DataRow = Nothing

            Try
                ' Null becomes an empty key, and single quotes are doubled so the key stays one
                ' literal: O'BR gives Clave = 'O''BR'.
                Dim filtro As String = String.Format("Clave = '{0}'", If(cveProducto, "").Replace("'", "''"))
                Dim oProductoDT As New CLS_BookDataset("eProduct", filtro)

                ' If several products match, only the first row is used; no match returns Nothing.
                If oProductoDT.HeaderTable IsNot Nothing AndAlso oProductoDT.HeaderTable.Rows.Count > 0 Then
                    rowProducto = oProductoDT.HeaderTable.Rows(0)
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return rowProducto
        End Function

#End Region

#Region " Insert Head Policy "
        Private Function InsertaCargoCtaBaja(ByVal TipoMovto As String, ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String, ByVal FolioPoliza As Int64, Optional ByVal CveDepartamentoContable As String = "", Optional ByVal ConceptoServicio As String = "", Optional ByVal FHAFacturaOriginalRefact As Date = Nothing) As CLS_PolizaInfo
            Try
                Dim pInfo As New CLS_PolizaInfo

                With pInfo
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    .Estatus = "P"
                    .CveCtaContable = CveCtaContable
                    If Not String.IsNullOrWhiteSpace(CveDepartamentoContable) Then
                        .CveDepartamento = CveDepartamentoContable
                    Else
                        ' Department "50" is used when the caller gives no accounting department.
                        .CveDepartamento = "50"
                    End If
                    .EstatusDet = 0
                    'Obtenemos la descripcion de la cuenta
                    Dim oCuentaContableBal As New CLS_CuentaContableBAL
                    Dim oCuentaContableInfo As CLS_CuentaContableInfo
                    oCuentaContableInfo = oCuentaContableBal.GetCuentaInfo(CveCtaContable)
                    .DescripCuenta = oCuentaContableInfo.Descripcion
                    ' "F" builds the invoice-total line and sets its reference number and type.
                    ' "D" builds the discount line and sets only its reference.
                    Select Case TipoMovto.Trim.ToUpper
                        Case "F"
                            .ReferenciaMovto = StringLimit("FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                            .NumReferencia = CStr(rowFactura.Item("FolioNumber"))
                            .TipoMovimiento = "F"
                        Case "D"
                            pInfo.ReferenciaMovto = StringLimit("DESCUENTO FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & rowFactura.Item("NombreComercial"), 150, Nothing)
                    End Select
                    .FechaPoliza = rowFactura.Item("FechaTimbrado")

                    If String.Compare(StatusFactura, "C", True) = 0 Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"

                        ' The cancellation reference replaces whichever reference the movement
                        ' type set above.
                        .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & rowFactura.Item("NombreComercial"), 150, Nothing)
                        .FechaPoliza = rowFactura.Item("CancelledOnSAT")
                    End If

                    .FechaMovto = Now
                    ' An omitted date parameter equals Date's default value, so the invoice's own
                    ' date is used unless a re-invoiced original date is passed.
                    .FechaDocumento = If(FHAFacturaOriginalRefact = Nothing, rowFactura.Item("InvoiceDate"), FHAFacturaOriginalRefact)
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = CStr(rowFactura.Item("FolioNumber"))
                    .SerieReferencia = rowFactura.Item("FolioSerie").ToString.Trim
                    .IdCapturaContable = IdCapturaContable
                    ' This line is always movement 1, whereas concept lines take their number from
                    ' the caller.
                    .NumMovimiento = 1
                    .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(ConceptoServicio), ConceptoServicio, "")
                    Dim Importe As Double = 0
                    Dim Moneda As String
                    Dim Tc As Double
                    Importe = rowFactura.Item("TotalAPagar")
                    ' A null currency becomes an empty string and a null exchange rate becomes 0.
                    Moneda = IIf(IsDBNull(rowFactura.Item("Moneda")), "", rowFactura.Item("Moneda"))
                    Tc = IIf(IsDBNull(rowFactura.Item("Paridad")), 0, rowFactura.Item("Paridad"))
                    ' With the complementary-entry setting "S", USD totals are converted to
                    ' dollars: 1160 at rate 20 gives 58.00. Other currencies keep the amount as
                    ' stored.
                    If ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "S" Then
                        If Moneda = "USD" Then
                            Importe = Importe / Tc
                        End If
                    Else
                        ' Without that setting, MXN passes through unchanged. Any other value,
                        ' including an empty currency, is rounded through the foreign amount: 1000
                        ' at 17.3 gives 57.80, then 999.94.
                        If Moneda = "MXN" Then

                        Else
                            Importe = Math.Round(Importe / Tc, 2)
                            Importe = Importe * Tc
                        End If
                    End If
                    ' The result is rounded to cents whichever branch ran.
                    Importe = Math.Round(Importe, 2)

                    .Moneda = Moneda
                    .Paridad = Tc

                    ' Only cancelled invoices get an amount here: the converted total for "F", or
                    ' the rounded "Descuento" for "D"; credit is zeroed.
                    If String.Compare(StatusFactura, "C", True) = 0 Then
                        pInfo.Credito = 0
                        Select Case TipoMovto.Trim.ToUpper
                            Case "F"
                                .Cargo = Importe
                            Case "D"
                                .Cargo = Math.Round(rowFactura.Item("Descuento"), 2)
                        End Select
                    End If

                    .ReferPoliza = ""
                    .RFCxml = rowFactura.Item("RFC").ToString.Trim
                    .UUIDxml = rowFactura.Item("UUID").ToString.Trim
                    ' The XML amount is the converted and rounded total, not the raw
                    ' "TotalAPagar".
                    .MontoXML = Importe

                    .MesProceso = .FechaPoliza.Month
                    .AnioProceso = .FechaPoliza.Year
                    ' The ID is looked up from the invoice's trimmed UUID.
                    .IdZalrevik = GetIdZalrevikComprobante(rowFactura.Item("UUID").ToString.Trim)
                End With

                Return pInfo

            Catch ex As Exception
                Throw New Exception(String.Format("inserta_Cargo: {0}", ex.Message))
            End Try

        End Function
        ''' <summary>
        ''' Builds the local retained tax line. It debits "ImpLocRetenidoImporte" to the given
        ''' account under department "50", and a cancelled invoice moves the amount to the credit
        ''' side.
        ''' </summary>
        Public Function Inserta_ImpLocRet(ByVal StatusFactura As String,
                                           ByVal rowFactura As DataRow,
                                           ByVal cuenta_ImpLocRet As String,
                                           ByVal FhaPoliza As DateTime) As Object
            Try
                Dim newRegDetInfo As New CLS_PolizaInfo

                With newRegDetInfo
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    .Estatus = "P"
                    .CveCtaContable = cuenta_ImpLocRet
                    .CveDepartamento = "50"
                    .EstatusDet = 0
                    'Obtenemos la descripcion de la cuenta
                    Dim oCuentaContableBal As New CLS_CuentaContableBAL
                    Dim oCuentaContableInfo As CLS_CuentaContableInfo
                    oCuentaContableInfo = oCuentaContableBal.GetCuentaInfo(cuenta_ImpLocRet)
                    .DescripCuenta = oCuentaContableInfo.Descripcion

                    .ReferenciaMovto = StringLimit("IMPUESTO LOCAL RETENIDO  FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                    ' The posting date comes from the caller rather than from the invoice's
                    ' stamping date.
                    .FechaPoliza = FhaPoliza
                    .FechaMovto = Now
                    .FechaDocumento = rowFactura.Item("InvoiceDate")
                    .FolioPoliza = 0
                    .NumPoliza = CStr(rowFactura.Item("FolioNumber"))
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 1
                    .Cargo = Math.Round(rowFactura.Item("ImpLocRetenidoImporte"), 2)
                    .Credito = 0
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    ' The entry version is copied from the class's shared versPoliza.
                    .versPoliza = versPoliza
                    If StatusFactura = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                        .Cargo = 0
                        .Credito = Math.Round(rowFactura.Item("ImpLocRetenidoImporte"), 2)
                        ' Cancellation takes "CancelledOn", not the "CancelledOnSAT" used by the
                        ' concept and charge lines, so the period can differ between lines of the
                        ' same invoice.
                        .FechaPoliza = rowFactura.Item("CancelledOn")
                    End If

                    ' The period is derived after the cancellation override, as in the other
                    ' builders.
                    .MesProceso = .FechaPoliza.Month
                    .AnioProceso = .FechaPoliza.Year
                End With

                Return newRegDetInfo

            Catch ex As Exception
                Throw New Exception("inserta_ImpDerecho:    " & ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Regresa el detalle de cargo del ISH 
        ''' </summary>
        ''' <returns>Objeto poliza</returns>
        Public Function Inserta_ISH(ByVal StatusFactura As String,
                                                          ByVal rowFactura As DataRow,
                                                          ByVal cuenta_ISH As String,
                                                          ByVal FhaPoliza As DateTime, ByVal FolioPoliza As Int64) As Object
            Try
                Dim newRegDetInfo As New CLS_PolizaInfo

                With newRegDetInfo
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    .Estatus = "P"
                    .CveCtaContable = cuenta_ISH
                    .CveDepartamento = "50"
                    .EstatusDet = 0

                    'Obtenemos la descripcion de la cuenta
                    Dim oCuentaContableBal As New CLS_CuentaContableBAL
                    Dim oCuentaContableInfo As CLS_CuentaContableInfo
                    oCuentaContableInfo = oCuentaContableBal.GetCuentaInfo(cuenta_ISH)
                    .DescripCuenta = oCuentaContableInfo.Descripcion

                    .ReferenciaMovto = StringLimit("IMPUESTO SOBRE HOSPEDAJE  FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                    .FechaPoliza = FhaPoliza
                    .FechaMovto = Now
                    .FechaDocumento = rowFactura.Item("InvoiceDate")
                    ' FolioPoliza is set to 0 here regardless of the parameter passed in.
                    .FolioPoliza = 0
                    .NumPoliza = CStr(rowFactura.Item("FolioNumber"))
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 1
                    .Cargo = 0
                    .Credito = Math.Round(rowFactura.Item("ISHimporte"), 2)

                    ' As with the concepts, only an uppercase "C" triggers the reversal, which
                    ' debits the tax and dates the line with "CancelledOn".
                    If StatusFactura = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                        .Cargo = Math.Round(rowFactura.Item("ISHimporte"), 2)
                        .Credito = 0
                        .FechaPoliza = rowFactura.Item("CancelledOn")
                    End If

                    .NumReferencia = 0
                    .ReferPoliza = ""
                    ' Month and year follow the final FechaPoliza, so a cancelled ISH line lands
                    ' in the cancellation period.
                    .MesProceso = .FechaPoliza.Month
                    .AnioProceso = .FechaPoliza.Year
                End With

                Return newRegDetInfo

            Catch ex As Exception
                Throw New Exception("inserta_ISH: " & ex.Message)
            End Try
        End Function
#End Region
    End Class
End Namespace
