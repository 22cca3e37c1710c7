' Builds accounting journal lines (CLS_PolizaInfo objects) from invoice data rows, without saving
' them: a credit line per invoice concept, a charge line for the whole invoice total or discount,
' and lines for lodging tax, local duty tax, retained ISR and retained IVA. Each builder starts
' from a new object with "FAC" search keys and pending status "P", and reads the account
' description through CLS_CuentaContableBAL.GetCuentaInfo. When the invoice status is "C" it
' switches the keys to "CAN", swaps the debit and credit side and takes the cancellation date.
' Every line is stamped with the class's IdCapturaContable value. ConfigGralCxCInfo must be
' assigned before InsertaCargoCtaBaja runs.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL


    ''' <summary>
    ''' Read only by InsertaCargoCtaBaja to choose how foreign-currency totals are converted; if it
    ''' is still Nothing there, the dereference throws and surfaces as an "inserta_Cargo:" error.
    ''' </summary>
    Public Property ConfigGralCxCInfo() As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo

    'Inserta concepto
    Protected Function Inserta_Concepto(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal rowConcepto As DataRow, ByVal numMovto As Integer, ByVal FolioPoliza As Long, Optional CveConceptoServicio As String = "")
        ' Returns the line untyped (Object) for the caller to collect. The product's accounting
        ' account and department come from the eProduct catalog via ObtenProducto, and the
        ' concept's "Importe" goes to credit, or to debit on cancellation. FolioPoliza on the line
        ' is always 0 here.
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            Dim cveProd As String = rowConcepto("ClaveProducto")
            Dim rowProducto As DataRow = ObtenProducto(cveProd)
            ' A product key absent from the catalog is an error, not a skipped concept; the caller
            ' sees "inserta_Concepto:  No se encontró el producto…".
            If rowProducto IsNot Nothing Then
                With PolizaInfo
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    .Estatus = "P"
                    .CveCtaContable = rowProducto.Item("CveCtaContable").ToString.Trim
                    .CveDepartamento = rowProducto.Item("CveDeptoContable").ToString.Trim
                    ' A service concept key moves the department from the product's
                    ' "CveDeptoContable" column to its "Departamento" column.
                    If Not String.IsNullOrWhiteSpace(CveConceptoServicio) Then
                        .CveDepartamento = rowProducto.Item("Departamento").ToString.Trim
                    End If
                    .EstatusDet = 0
                    .SerieReferencia = rowFactura.Item("FolioSerie")
                    Dim Cuenta As New CLS_CuentaContableBAL
                    Dim CuentaInfo As CLS_CuentaContableInfo = Cuenta.GetCuentaInfo(.CveCtaContable)
                    .DescripCuenta = CuentaInfo.Descripcion
                    ' Example: series "A", number 123, product "P01" described "HOSPEDAJE" gives
                    ' "FAC/A123 P01/HOSPEDAJE", passed through Funciones.StringLimit with a limit
                    ' of 150.
                    .ReferenciaMovto = Funciones.StringLimit("FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & cveProd & "/" & rowProducto.Item("Descripcion").ToString.Trim, 150, Nothing)
                    .FechaPoliza = CDate(rowFactura.Item("FechaTimbrado"))
                    .FechaMovto = Now
                    .FolioPoliza = 0
                    .NumPoliza = rowFactura.Item("FolioNumber")
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = numMovto
                    .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(CveConceptoServicio), CveConceptoServicio, "")
                    .Cargo = 0

                    ' For an active invoice the concept amount is a credit and Cargo stays 0.
                    .Credito = rowConcepto.Item("Importe")

                    ' This status check is case-sensitive, so only an upper-case "C" takes the
                    ' cancellation path, unlike the case-insensitive String.Compare used in
                    ' InsertaCargoCtaBaja.
                    If StatusFactura = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                        .ReferenciaMovto = Funciones.StringLimit("CANCELA FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & cveProd & "/" & rowProducto.Item("Descripcion").ToString.Trim, 150, Nothing)
                        ' Concept lines take the date from "CancelledOnSAT", while the tax lines
                        ' below use "CancelledOn".
                        .FechaPoliza = CDate(rowFactura.Item("CancelledOnSAT"))
                        .Cargo = rowConcepto.Item("Importe")
                        .Credito = 0
                    End If
                    .NumReferencia = rowFactura.Item("FolioNumber")
                    .ReferPoliza = ""
                    ' Period month and year are taken after the cancellation branch, so a
                    ' cancelled invoice stamped in one month and cancelled the next is filed under
                    ' the cancellation month.
                    .MesProceso = .FechaPoliza.Month
                    .AnioProceso = .FechaPoliza.Year
                End With
            Else
                Throw New Exception($"No se encontró el producto con clave {cveProd} en el catálogo de productos")
            End If

            Return PolizaInfo
        Catch ex As Exception
            ' Every failure, including the missing-product one, is rewrapped with the method
            ' prefix, so only the message text survives, not the original exception type.
            Throw New Exception($"inserta_Concepto:  {ex.Message}")
        End Try

    End Function
    ''' <summary>
    ''' Obtiene el producto por su clave
    ''' </summary>
    ''' <param name="cveProducto"></param>
    ''' <returns></returns>
    Public Shared Function ObtenProducto(ByVal cveProducto As String) As DataRow
        Dim rowResultado As DataRow = Nothing
        Try
            ' Single quotes are doubled so the key can sit inside the filter literal: O'NEIL
            ' becomes Clave = 'O''NEIL'. A Nothing key becomes an empty-string filter.
            Dim Filtro As String = $"Clave = '{If(cveProducto, "").Replace("'", "''")}'"
            Dim Produccion As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", Filtro)
            ' Only the first matching row is used; no rows or no header table leaves the result
            ' Nothing, which Inserta_Concepto turns into an error.
            If Produccion.HeaderTable IsNot Nothing AndAlso Produccion.HeaderTable.Rows.Count > 0 Then
                rowResultado = Produccion.HeaderTable.Rows(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return rowResultado
    End Function

    Private Function InsertaCargoCtaBaja(ByVal TipoMovto As String, ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String, ByVal FolioPoliza As Long, Optional ByVal CveDepartamentoContable As String = "", Optional ConceptoServicio As String = "", Optional ByVal FHAFacturaOriginalRefact As Date = Nothing) As CLS_PolizaInfo
        ' Builds the single charge line for the whole invoice: TipoMovto "F" uses the invoice
        ' total and "D" the discount. Any other TipoMovto leaves the reference and NumReferencia
        ' unset, unless the cancellation branch later sets the reference. The department falls
        ' back to "50" when none is given.
        Try
            Dim Cargo_ As New CLS_PolizaInfo

            With Cargo_
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"


                .Estatus = "P"
                .CveCtaContable = CveCtaContable
                .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                .EstatusDet = 0

                Dim Cuenta As New CLS_CuentaContableBAL
                Dim CuentaInfo As CLS_CuentaContableInfo = Cuenta.GetCuentaInfo(CveCtaContable)

                .DescripCuenta = CuentaInfo.Descripcion
                ' Trimmed and upper-cased, so " f " and "F" behave the same; only the "F" case
                ' also sets NumReferencia and TipoMovimiento.
                Select Case TipoMovto.Trim.ToUpper
                    Case "F"
                        .ReferenciaMovto = Funciones.StringLimit("FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                        .NumReferencia = rowFactura.Item("FolioNumber")
                        .TipoMovimiento = "F"
                    Case "D"
                        Cargo_.ReferenciaMovto = Funciones.StringLimit("DESCUENTO FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & rowFactura.Item("NombreComercial"), 150, Nothing)
                End Select

                .FechaPoliza = CDate(rowFactura.Item("FechaTimbrado"))

                ' Case-insensitive, so "c" also counts as cancelled; the cancellation reference
                ' replaces the one built above for both "F" and "D".
                If String.Compare(StatusFactura, "C", True) = 0 Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .ReferenciaMovto = Funciones.StringLimit("CANCELA FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & rowFactura.Item("NombreComercial"), 150, Nothing)
                    .FechaPoliza = CDate(rowFactura.Item("CancelledOnSAT"))
                End If

                .FechaMovto = Now

                ' A Date parameter left at Nothing equals Date.MinValue, so the comparison holds
                ' when no re-invoicing date is passed and "InvoiceDate" is used; a passed date
                ' overrides it.
                .FechaDocumento = If(FHAFacturaOriginalRefact = Nothing, rowFactura.Item("InvoiceDate"), FHAFacturaOriginalRefact)

                ' Unlike the other builders, this line carries the FolioPoliza passed in instead
                ' of 0.
                .FolioPoliza = FolioPoliza
                .NumPoliza = rowFactura.Item("FolioNumber")
                .SerieReferencia = rowFactura.Item("FolioSerie").ToString.Trim
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(ConceptoServicio), ConceptoServicio, "")
                Dim importe As Double = 0
                importe = rowFactura.Item("TotalAPagar")

                ' IIf evaluates both branches, but only the chosen one is assigned: a DBNull
                ' currency becomes "" and a DBNull parity becomes 0.
                Dim moneda As String = IIf(IsDBNull(rowFactura.Item("Moneda")), "", rowFactura.Item("Moneda"))
                Dim paridad As Double = IIf(IsDBNull(rowFactura.Item("Paridad")), 0, rowFactura.Item("Paridad"))


                ' With the flag at "S", only USD totals are converted into dollars: 1,850.00 at
                ' parity 18.5 becomes 100.00. Other currencies keep the stored total.
                If ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "S" Then
                    If moneda = "USD" Then
                        importe = importe / paridad
                    End If
                Else
                    ' Without the flag, any non-"MXN" total is brought to a two-decimal foreign
                    ' amount and back: 1,000.00 / 18.5 = 54.054… rounds to 54.05, and 54.05 × 18.5
                    ' = 999.925 is kept. An empty currency is also not "MXN".
                    If moneda <> "MXN" Then
                        importe = importe / paridad
                        importe = Math.Round(importe, 2)
                        importe = importe * paridad
                    End If
                End If
                .Moneda = moneda
                .Paridad = paridad


                ' Only the cancellation path assigns amounts in this method: Credito is zeroed and
                ' Cargo takes the converted total for "F" or the raw "Descuento" for "D".
                If String.Compare(StatusFactura, "C", True) = 0 Then
                    Cargo_.Credito = 0
                    Select Case TipoMovto.Trim.ToUpper
                        Case "F"
                            .Cargo = importe
                        Case "D"
                            ' The discount is taken unconverted, even when the total above was
                            ' adjusted for currency.
                            .Cargo = rowFactura.Item("Descuento")
                    End Select
                End If

                .ReferPoliza = ""
                .RFCxml = rowFactura.Item("RFC").ToString.Trim
                .UUIDxml = rowFactura.Item("UUID").ToString.Trim
                ' MontoXML receives the converted total for both "F" and "D" movements.
                .MontoXML = importe
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
                ' The UUID is trimmed before the lookup, matching the value stored in UUIDxml.
                .IdZalrevik = GetIdZalrevikComprobante(rowFactura.Item("UUID").ToString.Trim)
            End With

            Return Cargo_
        Catch ex As Exception
            Throw New Exception($"inserta_Cargo: {ex.Message}")
        End Try

    End Function


    ''' <summary>
    ''' Calcula linea de ISH
    ''' </summary>
    ''' <param name="StatusFactura"></param>
    ''' <param name="rowFactura"></param>
    ''' <param name="cuenta_ISH"></param>
    ''' <returns></returns>
    Public Function Inserta_ISH(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ISH As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
        ' Builds the lodging-tax line on the given account, with department fixed at "50" and
        ' NumReferencia 0. The caller supplies the policy date. "ISHimporte" is credited, or
        ' debited on cancellation. The type is returned as Object.
        Try
            Dim ISH As New CLS_PolizaInfo

            With ISH
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"


                .Estatus = "P"
                .CveCtaContable = cuenta_ISH
                .CveDepartamento = "50"
                .EstatusDet = 0

                Dim Cuenta As New CLS_CuentaContableBAL
                Dim CuentaInfo As CLS_CuentaContableInfo = Cuenta.GetCuentaInfo(cuenta_ISH)

                .DescripCuenta = CuentaInfo.Descripcion
                .ReferenciaMovto = Funciones.StringLimit("IMPUESTO SOBRE HOSPEDAJE " & " FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                ' The caller's date is used unless the invoice is cancelled, in which case
                ' "CancelledOn" replaces it.
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = CDate(rowFactura.Item("InvoiceDate"))
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item("FolioNumber")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .Cargo = 0
                ' An active invoice credits the tax collected; the cancellation branch reverses it
                ' to a debit of the same amount.
                .Credito = rowFactura.Item("ISHimporte")
                If StatusFactura = "C" Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .Cargo = rowFactura.Item("ISHimporte")
                    .Credito = 0
                    .FechaPoliza = CDate(rowFactura.Item("CancelledOn"))
                End If

                .NumReferencia = 0
                .ReferPoliza = ""
                ' Computed after the branch, so the period follows the cancellation date for
                ' status "C".
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With

            Return ISH

        Catch ex As Exception
            ' Rewrapped with the method prefix, so a missing column or a bad date shows as
            ' "inserta_ISH: …".
            Throw New Exception("inserta_ISH: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Calcula linea de Impuesto por derecho
    ''' </summary>
    ''' <param name="cuenta_ImpDerecho"></param>
    ''' <param name="rowFactura"></param>
    ''' <param name="StatusFactura"></param>
    ''' <returns></returns>
    Public Function Inserta_ImpDerecho(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ImpDerecho As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
        ' Same structure as Inserta_ISH, for the local duty tax held in "ImpLocTrasladoImporte": a
        ' credit for an active invoice and a debit with date "CancelledOn" for status "C". The
        ' period is taken after the branch.
        Try
            Dim Imp_Derecho As New CLS_PolizaInfo

            With Imp_Derecho
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"
                .Estatus = "P"
                .CveCtaContable = cuenta_ImpDerecho
                .CveDepartamento = "50"
                .EstatusDet = 0

                Dim Cuenta As New CLS_CuentaContableBAL
                Dim CuentaInfo As CLS_CuentaContableInfo = Cuenta.GetCuentaInfo(cuenta_ImpDerecho)
                .DescripCuenta = CuentaInfo.Descripcion
                .ReferenciaMovto = Funciones.StringLimit("IMPUESTO LOCAL DERECHO " & " FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = CDate(rowFactura.Item("InvoiceDate"))
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item("FolioNumber")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .Cargo = 0
                ' A DBNull in this column fails the numeric assignment and surfaces as an
                ' "inserta_ImpDerecho:" error.
                .Credito = rowFactura.Item("ImpLocTrasladoImporte")
                .NumReferencia = 0
                .ReferPoliza = ""
                If StatusFactura = "C" Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .Cargo = rowFactura.Item("ImpLocTrasladoImporte")
                    .Credito = 0
                    .FechaPoliza = CDate(rowFactura.Item("CancelledOn"))
                End If
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With

            Return Imp_Derecho

        Catch ex As Exception
            Throw New Exception("inserta_ImpDerecho:    " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Calcula linea de ISR
    ''' </summary>
    ''' <param name="StatusFactura"></param>
    ''' <param name="rowFactura"></param>
    ''' <param name="cuenta_ISR"></param>
    ''' <param name="FhaPoliza"></param>
    ''' <param name="FolioPoliza"></param>
    ''' <returns></returns>
    Public Function Inserta_ISR(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ISR As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
        ' Builds the retained ISR line. The direction is the reverse of the collected-tax lines:
        ' "RetencionISR" is a debit for an active invoice and becomes a credit on cancellation,
        ' dated by "CancelledOn".
        Try
            Dim ISR As New CLS_PolizaInfo

            With ISR
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"
                .Estatus = "P"
                .CveCtaContable = cuenta_ISR
                .CveDepartamento = "50"
                .EstatusDet = 0

                Dim Cuenta As New CLS_CuentaContableBAL
                Dim CuentaInfo As CLS_CuentaContableInfo = Cuenta.GetCuentaInfo(cuenta_ISR)
                .DescripCuenta = CuentaInfo.Descripcion
                .ReferenciaMovto = Funciones.StringLimit("IMPUESTO SOBRE RENTA " & " FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = CDate(rowFactura.Item("InvoiceDate"))
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item("FolioNumber")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                ' Retentions are debits because the customer withholds them from what it pays.
                .Cargo = rowFactura.Item("RetencionISR")
                .Credito = 0
                If StatusFactura = "C" Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .Cargo = 0
                    .Credito = rowFactura.Item("RetencionISR")
                    .FechaPoliza = CDate(rowFactura.Item("CancelledOn"))
                End If

                .NumReferencia = 0
                .ReferPoliza = ""
                ' The period follows the cancellation date when the status is "C", as in the other
                ' builders.
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return ISR
        Catch ex As Exception
            Throw New Exception("inserta_ISR: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Calcula linea de IVA Retenido
    ''' </summary>
    ''' <param name="StatusFactura"></param>
    ''' <param name="rowFactura"></param>
    ''' <param name="cuenta_IVARetenido"></param>
    ''' <param name="FhaPoliza"></param>
    ''' <param name="FolioPoliza"></param>
    ''' <returns></returns>
    Public Function Inserta_IVARetenido(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_IVARetenido As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
        ' Same pattern as Inserta_ISR for "RetencionIVA": a debit normally and a credit on
        ' cancellation, using the caller's date or "CancelledOn".
        Try
            Dim IVARetenido As New CLS_PolizaInfo

            With IVARetenido
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"
                .Estatus = "P"
                .CveCtaContable = cuenta_IVARetenido
                .CveDepartamento = "50"
                .EstatusDet = 0

                Dim Cuenta As New CLS_CuentaContableBAL
                Dim CuentaInfo As CLS_CuentaContableInfo = Cuenta.GetCuentaInfo(cuenta_IVARetenido)
                .DescripCuenta = CuentaInfo.Descripcion
                .ReferenciaMovto = Funciones.StringLimit("Retencion IVA" & " FAC/" & rowFactura.Item("FolioSerie") & rowFactura.Item("FolioNumber") & " " & rowFactura.Item("NombreComercial"), 150, Nothing)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = CDate(rowFactura.Item("InvoiceDate"))
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item("FolioNumber")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .Cargo = rowFactura.Item("RetencionIVA")
                .Credito = 0
                If StatusFactura = "C" Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .Cargo = 0
                    ' The cancellation branch moves the full retained amount from debit to credit
                    ' and zeroes the debit.
                    .Credito = rowFactura.Item("RetencionIVA")
                    .FechaPoliza = CDate(rowFactura.Item("CancelledOn"))
                End If
                .NumReferencia = 0
                .ReferPoliza = ""
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            ' Returned unsaved; persisting the line is left to whoever collects the results of
            ' these builders.
            Return IVARetenido
        Catch ex As Exception
            Throw New Exception("inserta_IVARetenido: " + ex.Message)
        End Try
    End Function


End Class
End Namespace
