' Posts an invoice or its cancellation as accounting entries for a customer, adding extra entries
' when the invoice currency is not MXN. ContabilizaFactura drives the flow. It loads
' configuration, runs validations that each return an error text or an empty string, and finds the
' customer row through ObtenCliente. It then builds a list of CLS_PolizaInfo lines, saves them
' through CLS_PolizaBAL and writes the returned folio back into the invoice document. Validation
' problems come back as message strings, while missing rows and bad data surface as exceptions.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.PROCNASA.Funciones
Namespace BusinessLayer.Procesos.DorlaTix

    ''' <summary>
    ''' Gets the posting state used below (ConfigGralCxCInfo, IdCapturaContable, versPoliza,
    ''' ConnectionString) from its base class, because none of these members is declared here.
    ''' </summary>
    Public Class CLS_ContabilizaBAL
        Inherits LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL

#Region "Constructor"

        ''' <summary>
        ''' Does nothing itself; the base class's parameterless constructor runs implicitly.
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Maps the first matching customer row to a CLS_ClientInfo through CLS_ClientDAL, and
        ''' throws when no row matches.
        ''' </summary>
        Public Function GetClient(RFC As String, nombreComercial As String) As CLS_ClientInfo
            Dim entidad As CLS_ClientInfo = Nothing

            Try
                ' ObtenCliente already throws when nothing matches, so the Else branch below is
                ' reached only if it returns an empty array.
                Dim Rows() As DataRow = ObtenCliente(RFC, nombreComercial)

                If Rows IsNot Nothing AndAlso Rows.Count > 0 Then
                    Dim Provider As New CLS_ClientDAL
                    entidad = Provider.GetClient(Rows(0))
                Else
                    Throw New Exception("No encontré el registro deseado")
                End If
            Catch ex As Exception
                ' Every failure, including "not found", is rethrown as a plain Exception with a
                ' "Client.GetEntityObject:" prefix and echoed to the console first.
                Dim msg As String = String.Format("Client.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return entidad
        End Function

        ''' <summary>
        ''' Returns every eClient header row whose RFC and NombreComercial both match exactly and
        ''' whose num_Doc is positive; it throws instead of returning an empty result.
        ''' </summary>
        Private Function ObtenCliente(rfcFactura As String, nombreComercial As String) As DataRow()
            Dim Rows() As DataRow

            Try
                ' Single quotes are doubled before being placed in the filter, so a name such as
                ' O'Brien becomes O''Brien and the filter text stays well formed.
                Dim Dataset As New CLS_BookDataset("eClient", String.Format("RFC = '{0}' and NombreComercial = '{1}' and num_Doc > 0", Replace(rfcFactura, "'", "''"), Replace(nombreComercial, "'", "''")))

                If Dataset.HeaderTable IsNot Nothing AndAlso Dataset.HeaderTable.Rows.Count > 0 Then
                    ' Select with no arguments returns all rows of the loaded table; callers use
                    ' only element 0, so the first duplicate customer wins.
                    Rows = Dataset.HeaderTable.Select
                Else
                    Throw New Exception("No encontré el registro deseado")
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return Rows
        End Function

        ''' <summary>
        ''' Returns only the trimmed foreign-currency account (CtaMonedaExtran) of the first
        ''' matching customer; the other two columns are read but not returned.
        ''' </summary>
        Public Function ObtenClienteCveCtaContableMonedaExtranjera(rfcFactura As String, nombreComercial As String) As String
            Dim CveCtaContable As String = ""
            Dim CtaMonedaExtran As Object = ""
            Dim CtaComplementar As Object = ""
            Try
                ' Throws through ObtenCliente when the customer does not exist, so the Nothing
                ' check below never sees an empty lookup.
                Dim Rows() As DataRow = ObtenCliente(rfcFactura, nombreComercial)

                If Rows IsNot Nothing Then
                    CveCtaContable = Rows(0).Item("CveCtaContable").ToString().Trim()
                    CtaMonedaExtran = Rows(0).Item("CtaMonedaExtran").ToString().Trim()
                    CtaComplementar = Rows(0).Item("CtaComplementar").ToString().Trim()
                End If
                Return CtaMonedaExtran

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Checks the two foreign-currency accounts in a fixed order and returns the first missing
        ''' one's message, or an empty string when both are set; it does not check the accounts
        ''' against the catalogue.
        ''' </summary>
        Public Function ValidaCuentasConfiguradasDolares(rfcFactura As String, nombreComercial As String) As String
            Try

                Dim Rows() As DataRow = ObtenCliente(rfcFactura, nombreComercial)

                Dim CveCtaContable As String = ""
                Dim CtaMonedaExtran As Object = ""
                Dim CtaComplementar As Object = ""


                If Rows IsNot Nothing Then
                    CveCtaContable = Rows(0).Item("CveCtaContable").ToString().Trim()
                    CtaMonedaExtran = Rows(0).Item("CtaMonedaExtran").ToString().Trim()
                    CtaComplementar = Rows(0).Item("CtaComplementar").ToString().Trim()
                End If

                ' The values are trimmed strings held in Object variables, so a value made only of
                ' spaces counts as not configured.
                If CtaMonedaExtran = "" Then
                    Return "El cliente no tiene configurada Cuenta de: CveCtaMonedaExtranjera"
                End If

                If CtaComplementar = "" Then
                    Return "El cliente no tiene configurada Cuenta de: CveCtaComplementaria_MEXT"
                End If

                Return ""

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns a message string when a check fails, or "&lt;SI&gt; Importada Folio: n" after
        ''' saving. StatusFactura "F" posts an invoice and "C" posts its cancellation. Any other
        ''' value skips the duplicate checks, the date-dependent tax lines and the folio write-back.
        ''' </summary>
        Public Overrides Function ContabilizaFactura(ByVal StatusFactura As String, ByVal FacturaBookDocument As CLS_Book_Document) As String
            Try

                '1. Validaciones
                '2. Mover cargo del cliente y descuento
                '3. Agrupar cuentas de impuestos
                '4. insertar asientos en polizas

                Dim ComprobanteInfo As DataRow = FacturaBookDocument.dtEnc.Rows(0)

                ' Configuration is loaded lazily, only when it is absent or has no positive Id,
                ' and later steps read account keys from it without further checks.
                If ConfigGralCxCInfo Is Nothing OrElse ConfigGralCxCInfo.Id <= 0 Then
                    CargaConfiguracionGeneralCxC()
                End If

                CargaMesAñoProceso()
                ' IdCapturaContable must be set before any Inserta builder runs, because each
                ' builder copies it into its line.
                IdCapturaContable = ObtenIdCapturaDePoliza()


                '*******************************************
                '   [1.] VALIDACIONES
                '   No procesar, si ya fue importada la FAC o la CAN 
                If StatusFactura = "F" Then

                    Dim Cadena = ValidaExiste_FacturaEnPolizas(FacturaBookDocument)
                    If Cadena <> "" Then Return Cadena

                End If
                If StatusFactura = "C" Then

                    Dim Cadena = ValidaExiste_CancelacionDeFacturaEnPolizas(FacturaBookDocument)
                    If Cadena <> "" Then Return Cadena

                End If

                '_________________________________
                '   [4.] VALIDACIONES DE DATOS PREVIOS
                Dim StrRes As String

                ' Each check returns an empty string on success, and the first non-empty message
                ' ends the method without posting anything.
                StrRes = Valida_Descuentos(ComprobanteInfo)
                If StrRes <> "" Then Return StrRes

                StrRes = Valida_ISH(ComprobanteInfo)
                If StrRes <> "" Then Return StrRes

                StrRes = Valida_ISR(FacturaBookDocument)
                If StrRes <> "" Then Return StrRes

                StrRes = Valida_PropinaFront(ComprobanteInfo)
                If StrRes <> "" Then Return StrRes

                StrRes = Valida_CuentaAjuste()
                If StrRes <> "" Then Return StrRes

                StrRes = Valida_ImpDerecho(ComprobanteInfo)
                If StrRes <> "" Then Return StrRes


                '   [5.1.] Valida cuentas contables asignadas al cliente...
                Dim Moneda As String = IIf(IsDBNull(ComprobanteInfo.Item("Moneda")), "", ComprobanteInfo.Item("Moneda")).ToString.ToUpper

                ' Moneda is null-safe and upper-cased. Only MXN checks the client's peso account
                ' here; any other currency checks the foreign accounts below.
                If Moneda = "MXN" Then
                    StrRes = Valida_CuentaCliente(ComprobanteInfo)
                    If StrRes <> "" Then Return StrRes
                End If

                ' Loads the eConfigGral book to read the general complementary bank account; this
                ' check runs whatever the invoice currency.
                Dim BookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim Book = BookBal.GetBook("eConfigGral")
                Dim FacturaBookDoc As New CLS_Book_Document(Book)
                FacturaBookDoc.SetNumDocto(Nothing)

                ' ********************************
                ' Validar la cuenta de bancos complementaria por moneda extranjera, cuando es moneda extranjera
                Dim ctaMonedaExtrComplementaria As String = FacturaBookDoc.dtEnc.Rows(0).Item("GSMCtaBancosCom").ToString().Trim()

                StrRes = ValidaCuentasGeneralComplementaria(ctaMonedaExtrComplementaria)
                If StrRes <> "" Then Return StrRes

                ' Direct casts from the header row: a DBNull RFC or NombreComercial throws here
                ' instead of producing a message.
                Dim RFC As String = ComprobanteInfo.Item("RFC")
                Dim nombreComercial As String = ComprobanteInfo.Item("nombreComercial")

                ' Throws if the customer is not found, for MXN and foreign invoices alike, so a
                ' missing customer aborts posting with an exception.
                Dim Rows() As DataRow = ObtenCliente(RFC, nombreComercial)

                Dim CveCtaContable As String = ""
                Dim CtaMonedaExtran As Object = ""
                Dim CtaComplementar As Object = ""


                If Rows IsNot Nothing Then
                    CveCtaContable = Rows(0).Item("CveCtaContable").ToString().Trim()
                    CtaMonedaExtran = Rows(0).Item("CtaMonedaExtran").ToString().Trim()
                    CtaComplementar = Rows(0).Item("CtaComplementar").ToString().Trim()
                End If

                ' Both foreign accounts must be set, exist and be level 8 before a non-MXN invoice
                ' is posted.
                If Moneda <> "MXN" Then

                    ' A non-MXN invoice needs both foreign accounts set, present in the catalogue
                    ' and at level 8; the first failing rule is returned.
                    If CtaMonedaExtran = "" Then
                        Return "El cliente no tiene configurada Cuenta de: CveCtaMonedaExtranjera"
                    End If

                    If CtaComplementar = "" Then
                        Return "El cliente no tiene configurada Cuenta de: CveCtaComplementaria_MEXT"

                    Else
                        StrRes = ValidaCuentasDolaresCliente(CtaMonedaExtran)
                        If StrRes <> "" Then Return StrRes

                        StrRes = ValidaCuentasDolaresCliente(CtaComplementar)
                        If StrRes <> "" Then Return StrRes

                    End If

                End If

                '   [7.] Valida los conceptos de la Factura
                StrRes = valida_ConceptosFactura(ComprobanteInfo("num_Doc"))
                If StrRes <> "" Then Return StrRes

                '********************************************
                '   [8.] GENERACION DE ASIENTOS EN POLIZAS
                Dim PolizaInfo_List As New List(Of CLS_PolizaInfo)
                Dim mesCreacion As Integer = Month(ComprobanteInfo.Item("InvoiceDate"))
                Dim añoCreacion As Integer = Year(ComprobanteInfo.Item("InvoiceDate"))
                Dim NumCargo As Double = 0
                Dim NumDescuento As Double = 0
                Dim NextPolizaFolio As Integer = ComprobanteInfo.Item("FolioNumber")

                '   [8.1.] CARGO -CLIENTE EXtranjero  (por TOTAL A PAGAR o Factura)
                If Moneda = "MXN" Then
                    ' MXN invoices charge the full amount to the customer's peso account, while
                    ' other currencies get the two lines below instead.
                    PolizaInfo_List.Add(InsertaCargo(TipoMovto:="F", StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, CveCtaContable:=CveCtaContable, FolioPoliza:=NextPolizaFolio))
                End If

                If Moneda <> "MXN" Then
                    PolizaInfo_List.Add(InsertaMovtoCargoClienteMonedaExtranejera(TipoMovto:="F", StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, CveCtaContable:=CtaMonedaExtran, nextPolizaFolio:=NextPolizaFolio))

                    '   [8.6.1] Inserta movimiento de Cargo cliente cuenta Complementaria
                    If Moneda <> "MXN" Then

                        PolizaInfo_List.Add(insertaMovto_Cargo_ClienteComplentaria(TipoMovto:="F", StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, CveCtaContable:=CtaComplementar, nextPolizaFolio:=NextPolizaFolio))
                    End If
                End If

                '   [8.2.] ABONO: 14010001 IVA 16%
                PolizaInfo_List.Add(Inserta_IVA(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, CveCtaIVA:=IIf(ComprobanteInfo("numIVA") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), FolioPoliza:=NextPolizaFolio))

                '   [8.3.] CONCEPTOS
                Dim ConceptosDataRows() As DataRow = FacturaBookDocument.dtDet.Select
                Dim PolizaConserto As CLS_PolizaInfo

                If ConceptosDataRows IsNot Nothing AndAlso ConceptosDataRows.Length > 0 Then ' Hay Conceptos
                    ' Concept movements are numbered from 3 upward, and the counter advances only
                    ' for concepts that are actually posted.
                    Dim numAsiento As Integer = 3
                    For Each Dr As DataRow In ConceptosDataRows
                        '   2021-04-29 new filtra conceptos que no se usan en CFD!!!!!!!
                        Dim ExcluirDelCFD As Boolean = False

                        ' The trimmed text is converted to Boolean, so "True" or a nonzero number
                        ' excludes the concept; a DBNull value keeps it included.
                        If Not IsDBNull(Dr.Item("ExcluirDelCFD")) Then ExcluirDelCFD = Dr.Item("ExcluirDelCFD").ToString().Trim()

                        If Not ExcluirDelCFD Then

                            PolizaConserto = Inserta_Concepto(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, rowConcepto:=Dr, numMovto:=numAsiento, FolioPoliza:=NextPolizaFolio)
                            PolizaInfo_List.Add(PolizaConserto)
                            numAsiento += 1

                        End If

                    Next

                End If

                '   [8.4.] DESCUENTOS:
                NumDescuento = IIf(IsDBNull(ComprobanteInfo("Descuento")), 0, ComprobanteInfo("Descuento"))
                ' The Double is used as a condition, so any nonzero discount adds one discount
                ' line on the configured discount account.
                If NumDescuento Then PolizaInfo_List.Add(InsertaCargo(TipoMovto:="D", StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, CveCtaContable:=ConfigGralCxCInfo.CveCtaDescuento, FolioPoliza:=NextPolizaFolio))

                '   [8.5.] ABONO: 22010002 INPUESTO SOBRE HOSPEDAJE
                Dim NumISH As Double = IIf(IsDBNull(ComprobanteInfo("ISHimporte")), 0, ComprobanteInfo("ISHimporte"))
                If NumISH <> 0 Then
                    ' Each tax, retention or tip line is dated with InvoiceDate for an invoice and
                    ' CancelledOn for a cancellation.
                    If StatusFactura = "F" Then PolizaInfo_List.Add(Inserta_ISH(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_ISH:=ConfigGralCxCInfo.CveCtaISH, FhaPoliza:=ComprobanteInfo("InvoiceDate"), FolioPoliza:=NextPolizaFolio))
                    If StatusFactura = "C" Then PolizaInfo_List.Add(Inserta_ISH(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_ISH:=ConfigGralCxCInfo.CveCtaISH, FhaPoliza:=ComprobanteInfo("CancelledOn"), FolioPoliza:=NextPolizaFolio))
                End If

                '   [8.6.] ABONO: IMPUESTO SOBRE DERECHO APLICACIÓN
                Dim NumImpDerecho As Double = IIf(IsDBNull(ComprobanteInfo("ImpLocTrasladoImporte")), 0, ComprobanteInfo("ImpLocTrasladoImporte"))
                If NumImpDerecho <> 0 Then

                    If StatusFactura = "F" Then PolizaInfo_List.Add(Inserta_ImpDerecho(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_ImpDerecho:=ConfigGralCxCInfo.CveCtaImpDerecho, FhaPoliza:=ComprobanteInfo("InvoiceDate"), FolioPoliza:=NextPolizaFolio))
                    If StatusFactura = "C" Then PolizaInfo_List.Add(Inserta_ImpDerecho(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_ImpDerecho:=ConfigGralCxCInfo.CveCtaImpDerecho, FhaPoliza:=ComprobanteInfo("CancelledOn"), FolioPoliza:=NextPolizaFolio))

                End If

                '   [8.7.] RETENCIONES
                Dim importeISR As Double = IIf(IsDBNull(ComprobanteInfo("RetencionISR")), 0, ComprobanteInfo("RetencionISR"))
                If importeISR <> 0 Then

                    If StatusFactura = "F" Then PolizaInfo_List.Add(Inserta_ISR(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_ISR:=ConfigGralCxCInfo.CveCtaISR, FhaPoliza:=ComprobanteInfo("InvoiceDate"), FolioPoliza:=NextPolizaFolio))
                    If StatusFactura = "C" Then PolizaInfo_List.Add(Inserta_ISR(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_ISR:=ConfigGralCxCInfo.CveCtaISR, FhaPoliza:=ComprobanteInfo("CancelledOn"), FolioPoliza:=NextPolizaFolio))

                End If

                '   [8.8.] INSERTA PROPINA
                Dim NumPropina As Double = IIf(IsDBNull(ComprobanteInfo("Propina")), 0, ComprobanteInfo("Propina"))
                If NumPropina <> 0 Then

                    If StatusFactura = "F" Then PolizaInfo_List.Add(Inserta_PropinaFront(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_Propina:=ConfigGralCxCInfo.CveCtaPropinaFront, FhaPoliza:=ComprobanteInfo("InvoiceDate"), FolioPoliza:=NextPolizaFolio))
                    If StatusFactura = "C" Then PolizaInfo_List.Add(Inserta_PropinaFront(StatusFactura:=StatusFactura, rowFactura:=ComprobanteInfo, cuenta_Propina:=ConfigGralCxCInfo.CveCtaPropinaFront, FhaPoliza:=ComprobanteInfo("CancelledOn"), FolioPoliza:=NextPolizaFolio))

                End If

                '********************************************
                '   [99.] Inserta las polizas calculadas... (fecha, abono o cargo y clave contable)

                Dim PolizaBAL As New CLS_PolizaBAL
                PolizaBAL.ConnectionString = ConnectionString

                ' Saves all lines as one posting and returns the assigned folio; every line built
                ' above must be in the list before this call.
                Dim FolioPoliza As Integer = PolizaBAL.Save(PolizaInfo_List, Nothing)

                If StatusFactura = "F" Then

                    If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                        FacturaBookDocument.dtEnc.Rows(0).Item("cxcFolioPoliza") = FolioPoliza
                        FacturaBookDocument.Save()
                    End If

                    ' ComprobanteInfo is the same DataRow as dtEnc.Rows(0), so this sets the value
                    ' again in memory without saving.
                    ComprobanteInfo.Item("cxcFolioPoliza") = FolioPoliza
                End If

                If StatusFactura = "C" Then

                    If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                        FacturaBookDocument.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = FolioPoliza
                        FacturaBookDocument.Save()
                    End If

                    ComprobanteInfo.Item("cxcFolioPolizaCanc") = FolioPoliza
                End If

                Dim Result = "<SI> Importada Folio: " & FolioPoliza

                Return Result

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Requires the configured key to exist in the chart of accounts with a positive Id and to
        ''' be level 8, and returns the matching message otherwise.
        ''' </summary>
        Private Function ValidaCuentasGeneralComplementaria(CveCtaContable As String) As Object
            Try
                Dim CtaBAL As New CLS_CuentaContableBAL

                Dim Ctainfo As CLS_CuentaContableInfo = CtaBAL.GetCuentaInfo(CveCtaContable)

                If Ctainfo IsNot Nothing AndAlso Ctainfo.Id > 0 Then

                    ' An existing account at any level other than 8 is rejected; a missing or
                    ' zero-Id lookup falls to the Else branch.
                    If Not Ctainfo.Nivel = 8 Then Return "Cuenta configurada GSMCveCtaBancos_ComplementariaMExt [" & CveCtaContable & "], en book eConfigGral, no es de Nivel 8 en el Catalogo de Cuentas"
                Else
                    Return "Cuenta configurada GSMCveCtaBancos_ComplementariaMExt [" & CveCtaContable & "], en book eConfigGral, no existe en el Catalogo de Cuentas"
                End If

                Return ""
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Applies the same existence and level-8 rules to one of the customer's foreign-currency
        ''' accounts.
        ''' </summary>
        Public Function ValidaCuentasDolaresCliente(CveCtaContable As String) As Object
            Try

                Dim CtaBAL As New CLS_CuentaContableBAL

                Dim Ctainfo As CLS_CuentaContableInfo = CtaBAL.GetCuentaInfo(CveCtaContable)

                If Ctainfo IsNot Nothing AndAlso Ctainfo.Id > 0 Then

                    If Not Ctainfo.Nivel = 8 Then Return "Una de las cuentas contables de Moneda Extranjera, configurada en este Cliente [" & CveCtaContable & "], no es de Nivel 8 en el Catalogo de Cuentas"
                Else
                    Return "Una de las cuentas contables de Moneda Extranjera, configurada en este Cliente [" & CveCtaContable & "], no existe en el Catalogo de Cuentas"
                End If

                Return ""

            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "Validaciones"
        ''' <summary>
        ''' Builds the customer charge line in the invoice currency. The peso total is GranTotal
        ''' when that column exists and is nonzero, else TotalAPagar, or TotalAPagar plus Propina
        ''' when there is a tip, and it is divided by Paridad.
        ''' </summary>
        Private Function InsertaMovtoCargoClienteMonedaExtranejera(TipoMovto As String, StatusFactura As String, rowFactura As DataRow, CveCtaContable As String, nextPolizaFolio As Integer) As CLS_PolizaInfo
            Try
                Dim PolizaInfo As New CLS_PolizaInfo

                With PolizaInfo
                    ' Search keys are FAC for invoices and CAN for cancellations.
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    If StatusFactura = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If
                    .Estatus = "P"
                    .CveCtaContable = CveCtaContable
                    .CveDepartamento = "50"
                    .EstatusDet = 0

                    Dim CtaBal As New CLS_CuentaContableBAL
                    Dim CtaInfo As CLS_CuentaContableInfo = CtaBal.GetCuentaInfo(CveCtaContable)
                    ' Reads Descripcion from the lookup result directly, so the account is
                    ' expected to exist; the validations in ContabilizaFactura check this first.
                    .DescripCuenta = CtaInfo.Descripcion

                    ' References are capped at 150 characters by StringLimit; for a cancellation
                    ' the CANCELA text below replaces whichever reference was set here.
                    If TipoMovto = "F" Then .ReferenciaMovto = StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150)
                    If TipoMovto = "D" Then .ReferenciaMovto = StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)
                    If StatusFactura = "C" Then .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)

                    .FechaPoliza = rowFactura("InvoiceDate")
                    If StatusFactura = "C" Then .FechaPoliza = rowFactura("CancelledOn")
                    .FechaMovto = Now
                    .FechaDocumento = rowFactura("InvoiceDate")
                    .FolioPoliza = nextPolizaFolio
                    ' NumPoliza carries the invoice folio number, while FolioPoliza is the
                    ' provisional folio passed by the caller.
                    .NumPoliza = rowFactura("FolioNumber")     '<---  Aqui va el folio de la factura
                    .SerieReferencia = rowFactura("FolioSerie")
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 1

                    Dim TotalAPagar As Double = 0

                    If rowFactura.Table.Columns.Contains("GranTotal") Then
                        TotalAPagar = IIf(IsDBNull(rowFactura("GranTotal")), 0, rowFactura("GranTotal"))
                        If TotalAPagar = 0 Then
                            TotalAPagar = rowFactura("TotalAPagar")
                        End If
                    Else
                        TotalAPagar = rowFactura("TotalAPagar")
                    End If

                    Dim Propina As Double = IIf(IsDBNull(rowFactura("Propina")), 0, rowFactura("Propina"))        '  ES PARTE DEL TOTAL A PAGAR
                    ' With a tip, the total is rebuilt from TotalAPagar plus Propina, so GranTotal
                    ' is not used. Example: TotalAPagar 1,700 and Propina 100 give 1,800.
                    If Propina Then TotalAPagar = rowFactura("TotalAPagar") + Propina

                    '   Regsitra Parametros a usar
                    Dim Moneda As String = IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda"))
                    Dim Paridad As Double = IIf(IsDBNull(rowFactura("Paridad")), "", rowFactura("Paridad"))

                    ' Converts the peso total to the invoice currency. Example: 1,800 / 17 =
                    ' 105.88.
                    TotalAPagar = TotalAPagar / Paridad

                    .Moneda = Moneda
                    .Paridad = Paridad

                    If StatusFactura <> "C" Then
                        ' An invoice puts the amount in Cargo and a cancellation puts it in
                        ' Credito; discount lines ("D") use the raw Descuento column without
                        ' dividing by Paridad.
                        If TipoMovto = "F" Then .Cargo = TotalAPagar
                        If TipoMovto = "D" Then .Cargo = rowFactura("Descuento")
                        .Credito = 0
                    Else
                        .Cargo = 0
                        If TipoMovto = "F" Then .Credito = TotalAPagar
                        If TipoMovto = "D" Then .Credito = rowFactura("Descuento")
                    End If

                    If TipoMovto = "F" Then .NumReferencia = rowFactura("FolioNumber")
                    If TipoMovto = "F" Then .TipoMovimiento = "F"
                    .ReferPoliza = ""       '  Estos datos los calcula el polizasBAL.save(Lista polizas)

                    ' The process month and year always come from InvoiceDate, even when a
                    ' cancellation is dated with CancelledOn.
                    .MesProceso = Month(rowFactura("InvoiceDate"))
                    .AnioProceso = Year(rowFactura("InvoiceDate"))

                    .RFCxml = rowFactura("RFC").ToString.Trim
                    .UUIDxml = rowFactura("UUID").ToString.Trim
                    ' MontoXML records the converted amount placed on this line.
                    .MontoXML = TotalAPagar
                    .versPoliza = Me.versPoliza
                End With

                Return PolizaInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the complementary customer line, with the same header fields, references and
        ''' dates as the foreign-currency line and a different amount.
        ''' </summary>
        Private Function insertaMovto_Cargo_ClienteComplentaria(TipoMovto As String, StatusFactura As String, rowFactura As DataRow, CveCtaContable As String, nextPolizaFolio As Integer) As CLS_PolizaInfo
            Try
                Dim PolizaInfo As New CLS_PolizaInfo

                With PolizaInfo
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    If StatusFactura = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If
                    .Estatus = "P"
                    .CveCtaContable = CveCtaContable
                    .CveDepartamento = "50"
                    .EstatusDet = 0

                    Dim CtaBal As New CLS_CuentaContableBAL
                    Dim CtaInfo As CLS_CuentaContableInfo = CtaBal.GetCuentaInfo(CveCtaContable)
                    .DescripCuenta = CtaInfo.Descripcion

                    If TipoMovto = "F" Then .ReferenciaMovto = StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150)
                    If TipoMovto = "D" Then .ReferenciaMovto = StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)
                    If StatusFactura = "C" Then .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)

                    .FechaPoliza = rowFactura("InvoiceDate")
                    If StatusFactura = "C" Then .FechaPoliza = rowFactura("CancelledOn")
                    .FechaMovto = Now
                    .FechaDocumento = rowFactura("InvoiceDate")
                    .FolioPoliza = nextPolizaFolio
                    .NumPoliza = rowFactura("FolioNumber")     '<---  Aqui va el folio de la factura
                    .SerieReferencia = rowFactura("FolioSerie")
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 1

                    Dim TotalAPagar As Double = 0

                    If rowFactura.Table.Columns.Contains("GranTotal") Then
                        TotalAPagar = IIf(IsDBNull(rowFactura("GranTotal")), 0, rowFactura("GranTotal"))
                        If TotalAPagar = 0 Then
                            TotalAPagar = rowFactura("TotalAPagar")
                        End If
                    Else
                        TotalAPagar = rowFactura("TotalAPagar")
                    End If

                    Dim Propina As Double = IIf(IsDBNull(rowFactura("Propina")), 0, rowFactura("Propina"))        '  ES PARTE DEL TOTAL A PAGAR
                    If Propina Then TotalAPagar = rowFactura("TotalAPagar") + Propina

                    '   Regsitra Parametros a usar
                    Dim Moneda As String = IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda"))
                    Dim Paridad As Double = IIf(IsDBNull(rowFactura("Paridad")), "", rowFactura("Paridad"))

                    Dim TotalAPagarExtranjeraSinPropina As Double = 0
                    ' The amount is the peso total minus its converted value. Example: 1,700 with
                    ' Paridad 17 gives 1,700 − 100 = 1,600.
                    TotalAPagarExtranjeraSinPropina = TotalAPagar / Paridad
                    TotalAPagar = TotalAPagar - TotalAPagarExtranjeraSinPropina

                    .Moneda = Moneda
                    .Paridad = Paridad

                    If StatusFactura <> "C" Then
                        If TipoMovto = "F" Then .Cargo = TotalAPagar
                        If TipoMovto = "D" Then .Cargo = rowFactura("Descuento")
                        .Credito = 0
                    Else
                        .Cargo = 0
                        ' On cancellation the complementary amount moves to Credito, mirroring the
                        ' foreign-currency line so that both reverse together.
                        If TipoMovto = "F" Then .Credito = TotalAPagar
                        If TipoMovto = "D" Then .Credito = rowFactura("Descuento")
                    End If

                    If TipoMovto = "F" Then .NumReferencia = rowFactura("FolioNumber")
                    If TipoMovto = "F" Then .TipoMovimiento = "F"
                    .ReferPoliza = ""       '  Estos datos los calcula el polizasBAL.save(Lista polizas)

                    .MesProceso = Month(rowFactura("InvoiceDate"))
                    .AnioProceso = Year(rowFactura("InvoiceDate"))

                    .RFCxml = rowFactura("RFC").ToString.Trim
                    .UUIDxml = rowFactura("UUID").ToString.Trim
                    .MontoXML = TotalAPagar
                    .versPoliza = Me.versPoliza
                End With

                Return PolizaInfo
            Catch ex As Exception
                Throw ex
            End Try

        End Function

#Region "[5.] Valida cuentas configuradas en PRODUCTOS/SERVICIOS"
        ''' <summary>
        ''' Checks that a product has both required accounts and returns the message for the first
        ''' missing one, or an empty string; the untyped parameter is passed through unchanged to
        ''' the shared ObtenProducto.
        ''' </summary>
        Public Function ValidaProductosSin2cuentas(claveProducto) As String
            Try

                Dim Row As DataRow = CLS_ContabilizaBAL.ObtenProducto(claveProducto)


                Dim CveCtaContable As String = ""
                Dim CveCtaEfectivam As Object = ""

                ' When no product row is found, both keys stay empty, so the CveCtaContable
                ' message is returned.
                If Row IsNot Nothing Then
                    CveCtaContable = Row.Item("CveCtaContable").ToString().Trim()
                    CveCtaEfectivam = Row.Item("CveCtaEfectivam").ToString().Trim()

                End If

                ' CveCtaContable is checked before CveCtaEfectivam, so a product missing both
                ' accounts reports only the first.
                If CveCtaContable = "" Then
                    Return "El Producto no tiene configurada Cuenta: CveCtaContable"

                End If

                If CveCtaEfectivam = "" Then
                    Return "El Producto no tiene configurada Cuenta: CveCtaEfectivamenteCobrado"

                End If


                Return ""
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

#End Region

    End Class

End Namespace
