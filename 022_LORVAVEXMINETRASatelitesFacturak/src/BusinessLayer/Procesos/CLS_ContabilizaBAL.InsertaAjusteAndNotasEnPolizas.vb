' Builds single accounting-entry rows (CLS_PolizaInfo) from an invoice or credit-note DataRow, and
' checks whether a credit note or its cancellation is already posted in the ePoliza book. The
' builders cover a tip line, a customer credit or charge line, and a balancing adjustment line.
' Each builder starts with FAC search keys and switches them to CAN when the status is "C". Each
' also copies the account description from CLS_CuentaContableBAL and derives MesProceso and
' AnioProceso from the final FechaPoliza. Inserta_Ajuste must run after the other movements are
' built, because it offsets their net. The validators query ePoliza through CLS_BookDataset and,
' when a match is found, write its folio back into the document and save it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL

    ''' <summary>
    ''' Posts the invoice's Propina as a credit on cuenta_Propina, with department fixed at "50".
    ''' The status test here is case-sensitive, so only an uppercase "C" turns the line into a
    ''' cancellation.
    ''' </summary>
    Public Function Inserta_PropinaFront(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_Propina As String, ByVal FhaPoliza As Date, FolioPoliza As Int64)
        Try
            Dim rPoliza As New CLS_PolizaInfo
            With rPoliza
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"
                .Estatus = "P"
                .CveCtaContable = cuenta_Propina
                .CveDepartamento = "50"
                .EstatusDet = 0

                Dim ObjCuenta As New CLS_CuentaContableBAL
                Dim objCta As CLS_CuentaContableInfo = ObjCuenta.GetCuentaInfo(cuenta_Propina)
                .DescripCuenta = objCta.Descripcion

                .ReferenciaMovto = Funciones.StringLimit("PROPINA FRONT FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = CDate(rowFactura("InvoiceDate"))
                .FolioPoliza = 0
                .NumPoliza = CStr(rowFactura("FolioNumber"))
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .Cargo = 0
                .Credito = rowFactura("Propina")
                ' A cancellation reverses the tip: the same amount moves to Cargo, and the policy
                ' date becomes CancelledOn instead of FhaPoliza.
                If StatusFactura = "C" Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .Cargo = rowFactura("Propina")
                    .Credito = 0
                    .FechaPoliza = rowFactura("CancelledOn")
                End If
                .NumReferencia = 0
                .ReferPoliza = ""

                ' This runs after the cancellation branch, so a cancelled entry lands in the
                ' period of CancelledOn. For example, with FhaPoliza in March and CancelledOn in
                ' May, MesProceso is 5.
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return rPoliza
        Catch ex As Exception
            ' Rewraps the error with a method prefix, so only the message text survives and not
            ' the inner exception.
            Throw New Exception("inserta_PropinaFront:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inserta Línea de Crédito ó un Cargo al Cliente de una Factura
    ''' </summary>
    ''' <param name="TipoMovto">Puede ser:
    ''' F = Inserta el movimiento del Crédito de la Factura al Cliente.
    '''  D = Inserta el movimiento del Descuento.
    '''  </param>
    Private Function InsertaCreditoDevengarOrden(ByVal TipoMovto As String, ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String, Optional ByVal CveDepartamentoContable As String = "",
                                                 Optional ByVal ConceptoServicio As String = "") As CLS_PolizaInfo
        ' Only "F" and "D" are recognised, after trimming and upper-casing. Any other TipoMovto
        ' gets no reference text and no amount from either Select.
        Try
            Dim rPoliza As New CLS_PolizaInfo
            With rPoliza
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"
                .Estatus = "P"
                .CveCtaContable = CveCtaContable
                ' A blank or whitespace department falls back to "50".
                .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                .EstatusDet = 0

                Dim ObjCuenta As New CLS_CuentaContableBAL
                Dim objCta As CLS_CuentaContableInfo = ObjCuenta.GetCuentaInfo(CveCtaContable)
                .DescripCuenta = objCta.Descripcion

                Select Case TipoMovto.Trim.ToUpper
                    Case "F"
                        .ReferenciaMovto = Funciones.StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                        ' Only "F" rows get NumReferencia and TipoMovimiento. The "D" branch sets
                        ' the reference text and nothing else.
                        .NumReferencia = CStr(rowFactura("FolioNumber"))
                        .TipoMovimiento = "F"
                    Case "D"
                        rPoliza.ReferenciaMovto = Funciones.StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)
                End Select

                ' The policy date comes from the stamping date, or from the SAT cancellation date
                ' when cancelled. Unlike Inserta_PropinaFront, this status comparison ignores
                ' case.
                .FechaPoliza = CDate(rowFactura("FechaTimbrado"))
                If String.Compare(StatusFactura, "C", True) = 0 Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    ' For cancellations, this reference replaces the F/D text set above. No space
                    ' is put between folio and trade name here.
                    .ReferenciaMovto = Funciones.StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)
                    .FechaPoliza = CDate(rowFactura("CancelledOnSAT"))
                End If
                .FechaMovto = Now
                .FechaDocumento = CDate(rowFactura("InvoiceDate"))
                .FolioPoliza = 0
                .NumPoliza = CStr(rowFactura("FolioNumber"))
                .SerieReferencia = rowFactura("FolioSerie").ToString.Trim
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(ConceptoServicio), ConceptoServicio, "")
                Dim MontoMovimientoRef As Double = 0
                ' TotalAPagar is the basis for the "F" amount. "D" lines use Descuento instead,
                ' and that amount gets no currency conversion.
                MontoMovimientoRef = CDbl(rowFactura("TotalAPagar"))
                'Monto y Moneda pasan en la referencia
                Dim MonedaMovimientoRef As String = CStr(IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda")))
                ' A missing Paridad counts as 0.
                Dim ParidadMovimientoRef As Double = CDbl(IIf(IsDBNull(rowFactura("Paridad")), 0, rowFactura("Paridad")))

                ' With complementary-entry mode "S", a USD invoice is turned back into dollars.
                ' For example, 1,850 / 18.5 gives 100. Otherwise, any currency other than "MXN" (a
                ' blank Moneda included) is rounded in foreign currency and then converted back.
                ' For example, 1,000 / 18.3 = 54.6448, which rounds to 54.64 and times 18.3 gives
                ' 999.912.
                If (Me.ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "S") Then
                    'SI LA MONEDA DEL XML FUE EN DLLS ENTONCES SE DEBE DE COLOCAR EN LA POLIZA EL MONTO EN DLLS PUES ESA INFORMACION ES LA QUE LLEVA EL XML
                    'La moneda es DOLARES, regresamos el Monto a dolares para colocarlo en la referencia
                    If MonedaMovimientoRef = "USD" Then
                        MontoMovimientoRef = MontoMovimientoRef / ParidadMovimientoRef
                    End If
                Else
                    'Se generan los dolares tomando en cuenta la paridad de la factura
                    If MonedaMovimientoRef <> "MXN" Then
                        MontoMovimientoRef = Math.Round(MontoMovimientoRef / ParidadMovimientoRef, 2)
                        MontoMovimientoRef = MontoMovimientoRef * ParidadMovimientoRef
                    End If
                End If

                .Moneda = MonedaMovimientoRef
                .Paridad = ParidadMovimientoRef

                ' A normal invoice credits the customer account and a cancelled one charges it.
                ' The amount not used is set to zero explicitly.
                If String.Compare(StatusFactura, "C", True) <> 0 Then
                    rPoliza.Cargo = 0
                    Select Case TipoMovto.Trim.ToUpper
                        Case "F"
                            .Credito = MontoMovimientoRef
                        Case "D"
                            .Credito = CDbl(rowFactura("Descuento"))
                    End Select
                Else
                    rPoliza.Credito = 0
                    Select Case TipoMovto.Trim.ToUpper
                        Case "F"
                            .Cargo = MontoMovimientoRef
                        Case "D"
                            .Cargo = CDbl(rowFactura("Descuento"))
                    End Select
                End If
                .ReferPoliza = ""
                ' MontoXML receives the same converted amount as the movement, so under USD
                ' complementary mode it is in dollars.
                .RFCxml = rowFactura("RFC").ToString.Trim
                .UUIDxml = rowFactura("UUID").ToString.Trim
                .MontoXML = MontoMovimientoRef

                ' Taken from FechaPoliza after the cancellation override, so cancelled lines use
                ' the CancelledOnSAT month and year.
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return rPoliza
        Catch ex As Exception
            ' The message prefix reads "inserta_Cargo" and not this method's name.
            Throw New Exception(String.Format("inserta_Cargo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds the line that balances a policy: it sums Cargo and Credito over Movtos and puts the
    ''' difference on the opposite side. For example, charges of 1,000 and credits of 998.50 give a
    ''' credit of 1.50. Equal totals or an empty list give zero on both sides.
    ''' </summary>
    Public Function Inserta_Ajuste(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_Ajuste As String, ByVal FhaPoliza As Date, Movtos As List(Of CLS_PolizaInfo))
        Try
            Dim rPoliza As New CLS_PolizaInfo
            With rPoliza
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"
                .Estatus = "P"
                .CveCtaContable = cuenta_Ajuste
                .CveDepartamento = "50"
                .EstatusDet = 0

                Dim ObjCuenta As New CLS_CuentaContableBAL
                Dim objCta As CLS_CuentaContableInfo = ObjCuenta.GetCuentaInfo(cuenta_Ajuste)
                .DescripCuenta = objCta.Descripcion

                .ReferenciaMovto = Funciones.StringLimit("AJUSTE FRONT FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = CDate(rowFactura("InvoiceDate"))
                ' A cancellation changes only the keys and the date. The amounts are not swapped,
                ' because they come from Movtos, which already carry the cancellation's sides.
                If StatusFactura = "C" Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .FechaPoliza = rowFactura("CancelledOn")
                End If
                .FolioPoliza = 0
                .NumPoliza = CStr(rowFactura("FolioNumber"))
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                Dim Cargos As Double = 0
                Dim Creditos As Double = 0
                ' Movtos must already hold every other movement of the same policy. Any line added
                ' after this call is left out of the balance.
                For Each dr As CLS_PolizaInfo In Movtos
                    Cargos = Cargos + dr.Cargo
                    Creditos = Creditos + dr.Credito
                Next
                If Cargos > Creditos Then
                    .Cargo = 0
                    .Credito = Cargos - Creditos
                Else
                    .Cargo = Creditos - Cargos
                    .Credito = 0
                End If
                .NumReferencia = 0
                .ReferPoliza = ""

                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return rPoliza
        Catch ex As Exception
            Throw New Exception("inserta_Ajuste: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string when the credit note may be posted, or a message explaining why not.
    ''' It reads only the first header row. The duplicate check comes before the period check, so an
    ''' already-posted note is reported even if its date is out of period.
    ''' </summary>
    Private Function ValidaExiste_NotaEnPolizas(ByVal NotaBookDocument As CLS_Book_Document) As String
        Dim Msg As String = ""
        Try
            Dim rowFactura As DataRow = NotaBookDocument.dtEnc.Rows(0)
            Dim FolioFactura As String = rowFactura.Item("FolioNumber")
            Dim rowExistenEnPolizas As DataRow = Me.ExisteNotaDeCreditoEnPolizas(FolioFactura)
            If Not rowExistenEnPolizas Is Nothing Then
                Dim NumPoliza As String = rowExistenEnPolizas("NumPoliza").ToString.Trim
                Dim MesProceso As String = rowExistenEnPolizas("MesProceso").ToString.Trim
                Dim FolioPoliza As String = rowExistenEnPolizas("FolioPoliza").ToString.Trim

                Msg = "Nota de Crédito ya existe en la Póliza: " & NumPoliza & " en el Mes: " & MesProceso & " Folio: " & FolioPoliza

                'Colocar el Folio de la Poliza en el documento de Nota de credito de la Factura.
                Dim cxcFolioPoliza As String = rowFactura("cxcFolioPoliza").ToString.Trim
                ' The found folio is written into the note only when its cxcFolioPoliza is blank,
                ' and Save persists that change before the message is returned.
                If String.IsNullOrEmpty(cxcFolioPoliza) Then
                    NotaBookDocument.dtEnc.Rows(0)("cxcFolioPoliza") = FolioPoliza
                    NotaBookDocument.Save()
                End If

                Return Msg
            End If

            Dim InvoiceDate As Date = rowFactura("InvoiceDate")
            Dim Mes As Integer = Month(InvoiceDate)
            Dim Anio As Integer = Year(InvoiceDate)
            ' Compares against the first day of the current process month. With MesProceso 4, a
            ' note dated in March is rejected, while April or any later month passes.
            If InvoiceDate < New Date(Me.AnioProceso, Me.MesProceso, 1) Then
                Msg = "Fecha de la Nota de Crédito es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:" & CStr(Me.MesProceso) & " y Anio: " & CStr(Me.AnioProceso) & " )"
                Return Msg
            End If

            Return Msg
        Catch ex As Exception
            Throw New Exception(String.Format("ValidaExiste_NotaEnPolizas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Finds an existing credit-note policy row by folio, with TipoMovimiento "D" and search key
    ''' FAC. Single quotes are doubled, and a Nothing folio becomes an empty string. It returns the
    ''' first matching header row, or Nothing.
    ''' </summary>
    Public Shared Function ExisteNotaDeCreditoEnPolizas(ByVal FolioFactura As String) As DataRow
        Dim dr As DataRow = Nothing
        Try
            Dim strWhere As String = String.Format("NumReferencia='{0}' AND TipoMovimiento = 'D' AND CveBusqueda1 = 'FAC'", If(FolioFactura, "").Replace("'", "''"))
            Dim dtsBook As New CLS_BookDataset("ePoliza", strWhere)
            If Not dtsBook.HeaderTable Is Nothing AndAlso dtsBook.HeaderTable.Rows.Count > 0 Then
                dr = dtsBook.HeaderTable.Rows(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return dr
    End Function

    ''' <summary>
    ''' Same flow as ValidaExiste_NotaEnPolizas, but for a cancelled note. It first trusts the
    ''' cancellation folio already stored on the document, and only then queries ePoliza. Its period
    ''' check uses CancelledOnSAT.
    ''' </summary>
    Private Function ValidaExisteCancelacionDeNotaEnPolizas(ByVal NotaBookDocument As CLS_Book_Document) As String
        Dim Msg As String = ""
        Try
            Dim rowFactura As DataRow = NotaBookDocument.dtEnc.Rows(0)
            Dim cxcFolioPolizaCanc As String = rowFactura("cxcFolioPolizaCanc").ToString.Trim
            ' This is a text comparison, not a numeric one. Any value sorting after "0", such as
            ' "15" or "00", counts as already posted, while a blank value or "0" falls through to
            ' the lookup.
            If cxcFolioPolizaCanc > "0" Then
                Msg = "Cancelación ya existe en la Póliza: " & cxcFolioPolizaCanc
                Return Msg
            End If

            Dim FolioFactura As String = rowFactura.Item("FolioNumber")
            Dim rowExistenEnPolizas As DataRow = Me.ExisteNotaDeCreditoCanceladaEnPolizas(FolioFactura)
            If Not rowExistenEnPolizas Is Nothing Then
                Dim NumPoliza As String = rowExistenEnPolizas("NumPoliza").ToString.Trim
                Dim MesProceso As String = rowExistenEnPolizas("MesProceso").ToString.Trim
                Dim FolioPoliza As String = rowExistenEnPolizas("FolioPoliza").ToString.Trim

                Msg = "Cancelación ya existe en la Póliza: " & NumPoliza & " en el Mes: " & MesProceso & " Folio: " & FolioPoliza

                ' Values sorting after "0" have already returned above, so this back-fill writes
                ' only when the stored value is blank. A stored "0" is left as it is.
                If String.IsNullOrEmpty(cxcFolioPolizaCanc) Then
                    NotaBookDocument.dtEnc.Rows(0)("cxcFolioPolizaCanc") = FolioPoliza
                    NotaBookDocument.Save()
                End If

                Return Msg
            End If

            ' Despite the variable name, the date checked here is the SAT cancellation date, not
            ' the invoice date.
            Dim InvoiceDate As Date = rowFactura("CancelledOnSAT")
            Dim Mes As Integer = Month(InvoiceDate)
            Dim Anio As Integer = Year(InvoiceDate)
            If InvoiceDate < New Date(Me.AnioProceso, Me.MesProceso, 1) Then
                Msg = "Fecha de la Cancelación es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:" & CStr(Me.MesProceso) & " y Anio: " & CStr(Me.AnioProceso) & " )"
                Return Msg
            End If

            Return Msg
        Catch ex As Exception
            Throw New Exception(String.Format("ValidaExiste_CancelacionDeNotaEnPolizas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same query as ExisteNotaDeCreditoEnPolizas but with search key CAN. Unlike that method, it
    ''' is an instance member rather than Shared.
    ''' </summary>
    Public Function ExisteNotaDeCreditoCanceladaEnPolizas(ByVal FolioFactura As String) As DataRow
        Dim dr As DataRow = Nothing
        Try
            Dim strWhere As String = String.Format("NumReferencia='{0}' AND CveBusqueda1 = 'CAN' AND TipoMovimiento = 'D'", If(FolioFactura, "").Replace("'", "''"))
            Dim dtsBook As New CLS_BookDataset("ePoliza", strWhere)
            If Not dtsBook.HeaderTable Is Nothing AndAlso dtsBook.HeaderTable.Rows.Count > 0 Then
                dr = dtsBook.HeaderTable.Rows(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return dr
    End Function
End Class
End Namespace
