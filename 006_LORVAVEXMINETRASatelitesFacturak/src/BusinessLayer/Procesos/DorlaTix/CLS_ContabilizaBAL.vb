' Turns one invoice or its cancellation into accounting journal entries (pólizas) and saves them,
' with an extra path for invoices not in MXN. ContabilizaFactura is the entry point: it loads the
' general receivables configuration and process period, runs a chain of validations that stop at
' the first non-empty message, then builds one CLS_PolizaInfo per movement and hands the whole
' list to CLS_PolizaBAL.Save. The folio that Save returns is written back to the invoice header.
' Client lookups go through ObtenCliente, which filters the eClient book by RFC and commercial
' name, and the public Valida* helpers reuse it to check account setup before posting.
Option Strict Off

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Procesos.DorlaTix
''' <summary>
''' Takes its account configuration, period, capture id and movement builders from the Facturak base
''' class and replaces ContabilizaFactura. For invoices in other currencies, the client charge is
''' split between a foreign-currency account and a complementary account.
''' </summary>
Public Class CLS_ContabilizaBAL
    Inherits Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Wraps ObtenCliente and maps the first matching row through CLS_ClientDAL. Any failure,
    ''' including no match, is written to the console and rethrown as a new exception whose message
    ''' starts with "Client.GetEntityObject: ".
    ''' </summary>
    Public Function GetClient(ByVal RFC As String, ByVal nombreComercial As String) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
        Dim clientInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = Nothing
        Try

            Dim row As DataRow() = ObtenCliente(RFC, nombreComercial)
            If row IsNot Nothing AndAlso row.Count > 0 Then
                Dim clDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL
                clientInfo = clDAL.GetClient(row(0))
            Else
                Throw New Exception("No encontré el registro deseado")
            End If
        Catch exc As Exception
            Dim msg As String = String.Format("Client.GetEntityObject: {0}", exc.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return clientInfo

    End Function

    ''' <summary>
    ''' Returns every eClient header row that matches both RFC and commercial name. When nothing
    ''' matches it throws instead of returning an empty array, so every caller sees a missing client
    ''' as an exception.
    ''' </summary>
    Private Function ObtenCliente(ByVal rfcFactura As String, ByVal nombreComercial As String) As DataRow()

        Try
            ' Single quotes are doubled before going into the filter, so a name like O'Brien
            ' becomes O''Brien and stays inside the quoted literal. The num_Doc > 0 condition
            ' leaves out rows whose document number is zero or negative.
            Dim dsCliente As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", String.Format("RFC = '{0}' and NombreComercial = '{1}' and num_Doc > 0", Replace(rfcFactura, "'", "''"), Replace(nombreComercial, "'", "''")))
            If dsCliente.HeaderTable IsNot Nothing AndAlso dsCliente.HeaderTable.Rows.Count > 0 Then
                ' Callers only read element 0. If several clients share the same RFC and name, the
                ' first row in the book's order is the one used.
                Return dsCliente.HeaderTable.Select()
            Else
                Throw New Exception("No encontré el registro deseado")
            End If
        Catch exc As Exception
            Throw exc
        End Try
    End Function


#Region "PARA MONEDA EXTRANJERA"
    ''' <summary>
    ''' Returns the trimmed CtaMonedaExtran of the first matching client. An empty string means the
    ''' field is blank, and an exception means the client is missing.
    ''' </summary>
    Public Function ObtenClienteCveCtaContableMonedaExtranjera(ByVal rfcFactura As String, ByVal nombreComercial As String) As String
        Dim CveCtaMonedaExtranjera = ""
        Try
            Dim dsCliente As DataRow() = ObtenCliente(rfcFactura, nombreComercial)

            If dsCliente IsNot Nothing Then
                Dim CveCtaContable = dsCliente(0)("CveCtaContable").ToString().Trim()
                CveCtaMonedaExtranjera = dsCliente(0)("CtaMonedaExtran").ToString().Trim()
                Dim CveCtaMonedaExtranjeraComplementaria = dsCliente(0)("CtaComplementar").ToString().Trim()
            End If
        Catch exc As Exception
            Throw exc
        End Try

        Return CveCtaMonedaExtranjera
    End Function
    ''' <summary>
    ''' Returns "" when both foreign-currency accounts are filled in, or else the message for the
    ''' first blank one. This only checks that the fields are non-empty. ValidaCuentasDolaresCliente
    ''' checks them against the account catalog.
    ''' </summary>
    Public Function ValidaCuentasConfiguradasDolares(ByVal rfcFactura As String, ByVal nombreComercial As String) As String
        Try
            Dim dsCliente As DataRow() = ObtenCliente(rfcFactura, nombreComercial)
            Dim CveCtaMonedaExtranjera = ""
            Dim CveCtaMonedaExtranjeraComplementaria = ""
            If dsCliente IsNot Nothing Then
                Dim CveCtaContable = dsCliente(0)("CveCtaContable").ToString().Trim()
                CveCtaMonedaExtranjera = dsCliente(0)("CtaMonedaExtran").ToString().Trim()
                CveCtaMonedaExtranjeraComplementaria = dsCliente(0)("CtaComplementar").ToString().Trim()
            End If


            ' The order of these two checks decides which message is shown when both accounts are
            ' blank: the CtaMonedaExtran one comes first.
            If CveCtaMonedaExtranjera = "" Then Return "El cliente no tiene configurada Cuenta de: CveCtaMonedaExtranjera"
            If CveCtaMonedaExtranjeraComplementaria = "" Then Return "El cliente no tiene configurada Cuenta de: CveCtaComplementaria_MEXT"
        Catch exc As Exception
            Throw exc
        End Try


        Return ""
    End Function


    ''' <summary>
    ''' StatusFactura "F" posts an invoice and "C" posts its cancellation. Any other value skips
    ''' both duplicate checks and every date-dependent tax movement, but still builds the client,
    ''' IVA and concept movements. A non-empty string that does not start with "&lt;SI&gt;" is a
    ''' validation message, and nothing is saved in that case.
    ''' </summary>
    Public Overrides Function ContabilizaFactura(ByVal StatusFactura As String, ByVal FacturaBookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String
        Try
            ' rowFactura is the header row itself, so the folio assignments at the end change the
            ' same row that FacturaBookDocument saves.
            Dim rowFactura As DataRow = FacturaBookDocument.dtEnc.Rows(0)
            ' The configuration is loaded once per instance and reloaded only while it is missing
            ' or has a non-positive Id. The CveCta* accounts used below come from it.
            If ConfigGralCxCInfo Is Nothing OrElse ConfigGralCxCInfo.Id <= 0 Then
                CargaConfiguracionGeneralCxC()
            End If
            CargaMesAñoProceso()
            ' The capture id has to be set before any movement is built, because every builder
            ' copies IdCapturaContable into its CLS_PolizaInfo.
            IdCapturaContable = ObtenIdCapturaDePoliza()
            Dim msgValidacion As String
            ' These duplicate checks stop the same invoice, or the same cancellation, from being
            ' posted twice.
            If StatusFactura = "F" Then
                msgValidacion = ValidaExiste_FacturaEnPolizas(FacturaBookDocument)
                If Not msgValidacion = "" Then Return msgValidacion
            End If

            If StatusFactura = "C" Then
                msgValidacion = ValidaExiste_CancelacionDeFacturaEnPolizas(FacturaBookDocument)
                If Not msgValidacion = "" Then Return msgValidacion
            End If

            msgValidacion = Valida_Descuentos(rowFactura) : If Not msgValidacion = "" Then Return msgValidacion
            msgValidacion = Valida_ISH(rowFactura) : If Not msgValidacion = "" Then Return msgValidacion
            msgValidacion = Valida_ISR(FacturaBookDocument) : If Not msgValidacion = "" Then Return msgValidacion
            msgValidacion = Valida_PropinaFront(rowFactura) : If Not msgValidacion = "" Then Return msgValidacion
            msgValidacion = Valida_CuentaAjuste() : If Not msgValidacion = "" Then Return msgValidacion
            msgValidacion = Valida_ImpDerecho(rowFactura) : If Not msgValidacion = "" Then Return msgValidacion

            ' A null Moneda becomes "". That value, and any code other than "MXN" in any letter
            ' case, takes the foreign-currency path below.
            Dim _Moneda As String = IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda")).ToString.ToUpper
            If _Moneda = "MXN" Then
                ' In MXN only the client's own CveCtaContable is validated. For foreign currency
                ' the two accounts are checked after the client lookup below.
                msgValidacion = Valida_CuentaCliente(rowFactura) : If Not msgValidacion = "" Then Return msgValidacion
            End If

            '''Los siguientes catalogos SOLO para Generar la leyenda en la Poliza
            ''' Catalogo_eConfigGral
            Dim bookConfigGral As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
            bookConfigGral.SetNumDocto(0)
            ' Row 0 of eConfigGral document 0 holds the general bank complementary account. It has
            ' to exist at level 8, but it only feeds the legend.
            Dim CveCtaContable As String = bookConfigGral.dtEnc.Rows(0).Item("GSMCtaBancosCom").ToString.Trim
            msgValidacion = ValidaCuentasGeneralComplementaria(CveCtaContable) : If Not msgValidacion = "" Then Return msgValidacion

            '''Catalogo_eClient
            Dim RFC As String = rowFactura("RFC")
            Dim nombreComercial As String = rowFactura("nombreComercial")
            ' This lookup throws when the client is missing, so the IsNot Nothing guard below
            ' never sees a missing client.
            Dim dsCliente As DataRow() = ObtenCliente(RFC, nombreComercial)
            Dim cveCtaContableCliente As String = ""
            Dim CveCtaMonedaExtranjera = ""
            Dim CveCtaMonedaExtranjeraComplementaria = ""
            If dsCliente IsNot Nothing Then
                cveCtaContableCliente = dsCliente(0)("CveCtaContable").ToString().Trim()
                CveCtaMonedaExtranjera = dsCliente(0)("CtaMonedaExtran").ToString().Trim()
                CveCtaMonedaExtranjeraComplementaria = dsCliente(0)("CtaComplementar").ToString().Trim()
            End If
            If _Moneda <> "MXN" Then
                If CveCtaMonedaExtranjera = "" Then Return "El cliente no tiene configurada Cuenta de: CveCtaMonedaExtranjera"
                If CveCtaMonedaExtranjeraComplementaria = "" Then Return "El cliente no tiene configurada Cuenta de: CveCtaComplementaria_MEXT"

                '"VALIDAR SI LA CUENTA DE MONEDA EXTRANJERA Y LA COMPLEMENTARIA, EXISTEN EN EL CATALOGO DE CUENTAS"
                msgValidacion = ValidaCuentasDolaresCliente(CveCtaMonedaExtranjera) : If Not msgValidacion = "" Then Return msgValidacion
                msgValidacion = ValidaCuentasDolaresCliente(CveCtaMonedaExtranjeraComplementaria) : If Not msgValidacion = "" Then Return msgValidacion
            End If
            ''--------------------------------------------------------------------------------

            msgValidacion = valida_ConceptosFactura(rowFactura("num_Doc")) : If Not msgValidacion = "" Then Return msgValidacion

            Dim polizasInfoList As New List(Of CLS_PolizaInfo)
            Dim mes = DateAndTime.Month(rowFactura("InvoiceDate"))
            Dim anio = DateAndTime.Year(rowFactura("InvoiceDate"))
            ' FolioNumber is what the builders receive in their folio parameter. The real póliza
            ' folio is only known after Save.
            Dim numDoc As Integer = rowFactura("FolioNumber")
            If _Moneda = "MXN" Then
                ' MXN invoices get a single client charge. Foreign-currency invoices get the two
                ' split movements below instead, so exactly one of the two paths runs.
                polizasInfoList.Add(InsertaCargo("F", StatusFactura, rowFactura, cveCtaContableCliente, numDoc, "", "", Date.MinValue))
            End If

            ' Any Moneda other than MXN takes the foreign-currency branch, including an empty or
            ' null Moneda. The account checks above run for the same cases.
            If _Moneda <> "MXN" Then
                polizasInfoList.Add(InsertaMovtoCargoClienteMonedaExtranejera("F", StatusFactura, rowFactura, CveCtaMonedaExtranjera, numDoc))
            End If
            If _Moneda <> "MXN" Then
                polizasInfoList.Add(insertaMovto_Cargo_ClienteComplentaria("F", StatusFactura, rowFactura, CveCtaMonedaExtranjeraComplementaria, numDoc))
            End If

            ' The IVA account is CveCtaIva16 only when numIVA is exactly 16. Any other rate, zero
            ' included, posts to CveCtaIva11.
            polizasInfoList.Add(Inserta_IVA(StatusFactura, rowFactura, IIf(rowFactura("numIVA") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), numDoc))
            Dim detDR As DataRow() = FacturaBookDocument.dtDet.Select()
            If detDR IsNot Nothing AndAlso detDR.Length > 0 Then
                ' Concept numbering starts at 3, and only included rows use a number. With rows
                ' excluded, included, included, the concepts are numbered 3 and 4.
                Dim conceptoContador As Integer = 3
                For Each dtRow As DataRow In detDR
                    Dim EVR As Boolean = False
                    If Not IsDBNull(dtRow.Item("ExcluirDelCFD")) Then
                        ' ExcluirDelCFD is converted from its trimmed text to Boolean, so "True"
                        ' excludes the row. A null value keeps the row in.
                        EVR = dtRow.Item("ExcluirDelCFD").ToString.Trim
                    End If
                    If EVR = False Then
                        polizasInfoList.Add(Inserta_Concepto(StatusFactura, rowFactura, dtRow, conceptoContador, numDoc, ""))
                        conceptoContador += 1
                    End If
                Next
            End If

            ' A discount movement is added only when Descuento is non-null and non-zero. It posts
            ' to the configured discount account with type "D".
            If IIf(IsDBNull(rowFactura("Descuento")), 0, rowFactura("Descuento")) <> 0 Then
                polizasInfoList.Add(InsertaCargo("D", StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaDescuento, numDoc, "", "", Date.MinValue))
            End If

            If IIf(IsDBNull(rowFactura("ISHimporte")), 0, rowFactura("ISHimporte")) <> 0 Then
                ' For an invoice the ISH movement is dated InvoiceDate, and for a cancellation it
                ' is dated CancelledOn. The same split applies to local tax, ISR withholding and
                ' tip below.
                If StatusFactura = "F" Then
                    polizasInfoList.Add(Inserta_ISH(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISH, rowFactura("InvoiceDate"), numDoc))
                End If
                If StatusFactura = "C" Then
                    polizasInfoList.Add(Inserta_ISH(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISH, rowFactura("CancelledOn"), numDoc))
                End If
            End If

            If IIf(IsDBNull(rowFactura("ImpLocTrasladoImporte")), 0, rowFactura("ImpLocTrasladoImporte")) <> 0 Then
                If StatusFactura = "F" Then
                    polizasInfoList.Add(Inserta_ImpDerecho(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaImpDerecho, rowFactura("InvoiceDate"), numDoc))
                End If
                If StatusFactura = "C" Then
                    polizasInfoList.Add(Inserta_ImpDerecho(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaImpDerecho, rowFactura("CancelledOn"), numDoc))
                End If
            End If

            If IIf(IsDBNull(rowFactura("RetencionISR")), 0, rowFactura("RetencionISR")) <> 0 Then
                If StatusFactura = "F" Then
                    polizasInfoList.Add(Inserta_ISR(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISR, rowFactura("InvoiceDate"), numDoc))
                End If
                If StatusFactura = "C" Then
                    polizasInfoList.Add(Inserta_ISR(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISR, rowFactura("CancelledOn"), numDoc))
                End If
            End If

            If IIf(IsDBNull(rowFactura("Propina")), 0, rowFactura("Propina")) <> 0 Then
                If StatusFactura = "F" Then
                    polizasInfoList.Add(Inserta_PropinaFront(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaPropinaFront, rowFactura("InvoiceDate"), numDoc))
                End If
                If StatusFactura = "C" Then
                    polizasInfoList.Add(Inserta_PropinaFront(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaPropinaFront, rowFactura("CancelledOn"), numDoc))
                End If
            End If

            Dim nextPolizaFolio As Integer

            Dim dalPoliza As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = ConnectionString}
            ' All movements are saved in one call, and the returned folio becomes the póliza
            ' number recorded on the invoice.
            nextPolizaFolio = dalPoliza.Save(polizasInfoList, Nothing)

            If StatusFactura = "F" Then
                If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                    ' The folio is stored before FacturaBookDocument.Save. The duplicate checks
                    ' for later runs look for this value.
                    FacturaBookDocument.dtEnc.Rows(0).Item("cxcFolioPoliza") = nextPolizaFolio
                    FacturaBookDocument.Save()
                End If
                rowFactura.Item("cxcFolioPoliza") = nextPolizaFolio
            End If
            If StatusFactura = "C" Then
                If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                    ' A cancellation records its folio in a separate column, so the original
                    ' invoice folio in cxcFolioPoliza is kept.
                    FacturaBookDocument.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = nextPolizaFolio
                    FacturaBookDocument.Save()
                End If
                rowFactura.Item("cxcFolioPolizaCanc") = nextPolizaFolio
            End If

            ' The "<SI>" prefix tells success apart from a validation message. For example, folio
            ' 152 gives "<SI> Importada Folio: 152".
            msgValidacion = "<SI> Importada Folio: " & nextPolizaFolio
            Return msgValidacion

        Catch exc As Exception
            Throw exc
        End Try
    End Function


    ''PARA LEYENDA EN POLIZAS
    Private Function ValidaCuentasGeneralComplementaria(ByVal CveCtaContable As String) As Object

        Try
            Dim CuentaContableInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(CveCtaContable)
            If CuentaContableInfo Is Nothing OrElse CuentaContableInfo.Id <= 0 Then Return "Cuenta configurada GSMCveCtaBancos_ComplementariaMExt [" & CveCtaContable & "], en book eConfigGral, no existe en el Catalogo de Cuentas"
            If CuentaContableInfo.Nivel = 8 Then Else Return "Cuenta configurada GSMCveCtaBancos_ComplementariaMExt [" & CveCtaContable & "], en book eConfigGral, no es de Nivel 8 en el Catalogo de Cuentas"
        Catch exc As Exception
            Throw exc
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Runs the same existence and level-8 checks as the general account, with a message that names
    ''' the client's foreign-currency setting.
    ''' </summary>
    Public Function ValidaCuentasDolaresCliente(ByVal CveCtaContable As String) As Object
        Try
            Dim CuentaContableInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(CveCtaContable)
            If CuentaContableInfo Is Nothing OrElse CuentaContableInfo.Id <= 0 Then Return "Una de las cuentas contables de Moneda Extranjera, configurada en este Cliente [" & CveCtaContable & "], no existe en el Catalogo de Cuentas"
            If CuentaContableInfo.Nivel = 8 Then Else Return "Una de las cuentas contables de Moneda Extranjera, configurada en este Cliente [" & CveCtaContable & "], no es de Nivel 8 en el Catalogo de Cuentas"
        Catch exc As Exception
            Throw exc
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds the client charge on the foreign-currency account. It posts the invoice total divided
    ''' by Paridad, so the amount is in the invoice currency.
    ''' </summary>
    Private Function InsertaMovtoCargoClienteMonedaExtranejera(ByVal TipoMovto As String, ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String, ByVal nextPolizaFolio As Integer) As CLS_PolizaInfo
        Try
            Dim polizaInfo As New CLS_PolizaInfo
            With polizaInfo
                .CveBusqueda1 = "FAC"
                .CveBusqueda2 = "FAC"
                ' A cancellation is tagged "CAN" instead of "FAC" in both search keys.
                If StatusFactura = "C" Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                End If
                .Estatus = "P"
                .CveCtaContable = CveCtaContable
                .CveDepartamento = "50"
                .EstatusDet = 0

                Dim ctaContableInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(CveCtaContable)
                .DescripCuenta = ctaContableInfo.Descripcion

                If TipoMovto = "F" Then .ReferenciaMovto = StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                If TipoMovto = "D" Then .ReferenciaMovto = StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)
                ' This check comes after the TipoMovto lines, so a cancellation always gets the
                ' "CANCELA FAC/" reference whatever the type. Every reference is cut down to 150
                ' characters by StringLimit.
                If StatusFactura = "C" Then .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)
                .FechaPoliza = rowFactura("InvoiceDate")
                ' The póliza date is the cancellation date for "C", while FechaDocumento,
                ' MesProceso and AnioProceso always come from InvoiceDate.
                If StatusFactura = "C" Then .FechaPoliza = rowFactura("CancelledOn")
                .FechaMovto = Now()
                .FechaDocumento = rowFactura("InvoiceDate")
                .FolioPoliza = nextPolizaFolio
                .NumPoliza = rowFactura("FolioNumber") 'No_Factura
                .SerieReferencia = rowFactura("FolioSerie")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                Dim Total_Factura As Double = 0

                If rowFactura.Table.Columns.Contains("GranTotal") Then ''LA VERSION 3.3 MANDA ESTA PROPIEDAD, LA CUAL TIENE EL TOTAL DE FACTURA EN DOLARES
                    Total_Factura = IIf(IsDBNull(rowFactura("GranTotal")), 0, rowFactura("GranTotal"))
                    ' GranTotal is used when it is present and non-zero, and TotalAPagar is used
                    ' otherwise.
                    If Total_Factura = 0 Then Total_Factura = rowFactura("TotalAPagar") ''PARA EL CASO DE LAS FACTURAS DE CFD 3.2
                Else
                    Total_Factura = rowFactura("TotalAPagar") ''PARA EL CASO DE LAS FACTURAS DE CFD 3.2
                End If
                Dim Propina As Double = IIf(IsDBNull(rowFactura("Propina")), 0, rowFactura("Propina"))
                ' A non-zero tip replaces any GranTotal with TotalAPagar plus the tip. For
                ' example, with TotalAPagar 1000 and Propina 50 the total is 1050.
                If Propina <> 0 Then
                    Total_Factura = rowFactura("TotalAPagar") + Propina
                End If

                Dim _Moneda As String = IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda"))
                Dim _Paridad As Double = IIf(IsDBNull(rowFactura("Paridad")), "", rowFactura("Paridad"))
                ' With a total of 1050 and Paridad 20, this movement posts 52.5.
                Total_Factura = Total_Factura / _Paridad

                .Moneda = _Moneda
                .Paridad = _Paridad

                ' An invoice posts the amount as a charge and a cancellation posts it as a credit,
                ' which reverses the original entry. Type "D" uses Descuento without dividing by
                ' Paridad.
                If StatusFactura <> "C" Then
                    If TipoMovto = "F" Then .Cargo = Total_Factura
                    If TipoMovto = "D" Then .Cargo = rowFactura("Descuento")
                    .Credito = 0
                Else
                    .Cargo = 0
                    If TipoMovto = "F" Then .Credito = Total_Factura
                    If TipoMovto = "D" Then .Credito = rowFactura("Descuento")
                End If
                If TipoMovto = "F" Then .NumReferencia = rowFactura("FolioNumber")

                If TipoMovto = "F" Then .TipoMovimiento = "F"
                .ReferPoliza = ""
                .MesProceso = Month(rowFactura("InvoiceDate"))
                .AnioProceso = Year(rowFactura("InvoiceDate"))
                .RFCxml = rowFactura("RFC").ToString.Trim
                .UUIDxml = rowFactura("UUID").ToString.Trim
                .MontoXML = Total_Factura
                .versPoliza = versPoliza
            End With
            Return polizaInfo
        Catch exc As Exception
            Throw exc
        End Try
    End Function

    ''' <summary>
    ''' Builds the complementary client movement. It posts the part of the total that the
    ''' foreign-currency movement does not carry.
    ''' </summary>
    Private Function insertaMovto_Cargo_ClienteComplentaria(ByVal TipoMovto As String, ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String, ByVal nextPolizaFolio As Integer) As CLS_PolizaInfo
        Try
            Dim polizaInfo As New CLS_PolizaInfo
            With polizaInfo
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

                Dim ctaContableInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(CveCtaContable)
                .DescripCuenta = ctaContableInfo.Descripcion

                If TipoMovto = "F" Then .ReferenciaMovto = StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                If TipoMovto = "D" Then .ReferenciaMovto = StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)
                If StatusFactura = "C" Then .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)
                .FechaPoliza = rowFactura("InvoiceDate")
                If StatusFactura = "C" Then .FechaPoliza = rowFactura("CancelledOn")
                .FechaMovto = Now()
                .FechaDocumento = rowFactura("InvoiceDate")
                .FolioPoliza = nextPolizaFolio
                .NumPoliza = rowFactura("FolioNumber") 'No_Factura
                .SerieReferencia = rowFactura("FolioSerie")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                Dim Total_Factura As Double = 0
                If rowFactura.Table.Columns.Contains("GranTotal") Then ''LA VERSION 3.3 MANDA ESTA PROPIEDAD, LA CUAL TIENE EL TOTAL DE FACTURA EN DOLARES
                    Total_Factura = IIf(IsDBNull(rowFactura("GranTotal")), 0, rowFactura("GranTotal"))
                    If Total_Factura = 0 Then Total_Factura = rowFactura("TotalAPagar") ''PARA EL CASO DE LAS FACTURAS DE CFD 3.2
                Else
                    Total_Factura = rowFactura("TotalAPagar") ''PARA EL CASO DE LAS FACTURAS DE CFD 3.2
                End If
                Dim Propina As Double = IIf(IsDBNull(rowFactura("Propina")), 0, rowFactura("Propina"))
                If Propina <> 0 Then
                    Total_Factura = rowFactura("TotalAPagar") + Propina
                End If

                Dim _Moneda As String = IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda"))
                Dim _Paridad As Double = IIf(IsDBNull(rowFactura("Paridad")), "", rowFactura("Paridad"))
                Dim MontoComision As Double = 0
                ' With a total of 1000 and Paridad 20, the foreign movement carries 1000 / 20 = 50
                ' and this one carries 1000 − 50 = 950.
                MontoComision = (Total_Factura / _Paridad)
                Total_Factura = Total_Factura - MontoComision

                .Moneda = _Moneda
                .Paridad = _Paridad

                If StatusFactura <> "C" Then
                    If TipoMovto = "F" Then .Cargo = Total_Factura
                    If TipoMovto = "D" Then .Cargo = rowFactura("Descuento")
                    .Credito = 0
                Else
                    .Cargo = 0
                    If TipoMovto = "F" Then .Credito = Total_Factura
                    If TipoMovto = "D" Then .Credito = rowFactura("Descuento")
                End If
                If TipoMovto = "F" Then .NumReferencia = rowFactura("FolioNumber")

                If TipoMovto = "F" Then .TipoMovimiento = "F"
                .ReferPoliza = ""
                .MesProceso = Month(rowFactura("InvoiceDate"))
                .AnioProceso = Year(rowFactura("InvoiceDate"))
                .RFCxml = rowFactura("RFC").ToString.Trim
                .UUIDxml = rowFactura("UUID").ToString.Trim
                .MontoXML = Total_Factura
                .versPoliza = versPoliza
            End With
            Return polizaInfo
        Catch exc As Exception
            Throw exc
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Looks the product up through ObtenProducto and requires both CveCtaContable and
    ''' CveCtaEfectivam. It returns the message for the first blank one, or "" when both are set.
    ''' </summary>
    Public Function ValidaProductosSin2cuentas(ByVal claveProducto) As String
        Try

            Dim RowProducto As DataRow = CLS_ContabilizaBAL.ObtenProducto(claveProducto)
            Dim CveCtaContable As String = ""
            Dim CveCtaEfectivam = ""

            ' When no product row comes back, both accounts stay "" and the CveCtaContable message
            ' is returned.
            If RowProducto IsNot Nothing Then
                CveCtaContable = RowProducto("CveCtaContable").ToString().Trim()
                CveCtaEfectivam = RowProducto("CveCtaEfectivam").ToString().Trim()
            End If

            If CveCtaContable = "" Then Return "El Producto no tiene configurada Cuenta: CveCtaContable"
            If CveCtaEfectivam = "" Then Return "El Producto no tiene configurada Cuenta: CveCtaEfectivamenteCobrado"
            Return ""
        Catch exc As Exception
            Throw exc
        End Try
    End Function


End Class
End Namespace
