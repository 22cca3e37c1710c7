' Checks that an invoice's client and each of its product lines map to a level-8 account in the
' chart of accounts, and builds the policy lines for the invoice charge and its IVA. The two
' validators return an empty string on success, or the message for the first problem they find.
' Before checking, they register any client or product missing from the default books.
' InsertaCargo and Inserta_IVA each fill one CLS_PolizaInfo from the same invoice row, as
' movements 1 and 2, and swap debit and credit when the status is "C" for a cancelled invoice.
' Both copy IdCapturaContable into the line, and InsertaCargo also reads ConfigGralCxCInfo, so
' these must hold values before either is called.
Imports System.Transactions
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.Funciones
Imports MinetraCoreData
Imports Procnasa
Imports CFDlib
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL

        'Valida que exista y sea correcta la cuenta contable de clientes para las factura
        Protected Function Valida_CuentaCliente(rowFactura As DataRow)
            ' This stays empty unless the client catalog lookup finds a row, and an empty value is
            ' what produces the missing-account message below.
            Dim CveCuentaContableCliente As String = ""

            Try

                Dim FacturaRFC As String = rowFactura("RFC")
                ' A null IDCliente becomes 0, which narrows the search to RFC alone. Example: RFC
                ' X with IDCliente 15 gives "RFC = 'X' and num_doc = 15", and with a null
                ' IDCliente it gives "RFC = 'X'".
                Dim FacturaNumClient As Integer = If(IsDBNull(rowFactura("IDCliente")), 0, rowFactura("IDCliente"))
                Dim criteria As String = ""

                If FacturaNumClient = 0 Then
                    ' Single quotes are doubled so an RFC containing an apostrophe stays inside
                    ' the quoted filter literal.
                    criteria = String.Format("RFC = '{0}'", Replace(FacturaRFC, "'", "''"))
                Else
                    criteria = String.Format("RFC = '{0}' and num_doc = {1}", Replace(FacturaRFC, "'", "''"), FacturaNumClient)
                End If

                Dim bookDataset As New CLS_BookDataset("eClient", criteria)

                ' Only the first matching row is used when several clients match the filter.
                If bookDataset.HeaderTable IsNot Nothing AndAlso bookDataset.HeaderTable.Rows.Count > 0 Then
                    CveCuentaContableCliente = bookDataset.HeaderTable.Rows(0)("CveCtaContable").ToString().Trim()
                Else
                    ' A missing client is created from the invoice's own fiscal and address
                    ' fields, with each null replaced by an empty string. The account key is not
                    ' set in this branch, so the method still goes on to return the
                    ' missing-account message.
                    Dim default_ClientBal = New DefaultBooks.Client()
                    Dim clientInfo = New CLS_ClientInfo()
                    clientInfo.RFC = If(IsDBNull(rowFactura("RFC")), "", rowFactura("RFC"))
                    clientInfo.RazonSocial = If(IsDBNull(rowFactura("RazonSocial")), "", rowFactura("RazonSocial"))
                    clientInfo.NombreComercial = If(IsDBNull(rowFactura("NombreComercial")), "", rowFactura("NombreComercial"))
                    clientInfo.Calle = If(IsDBNull(rowFactura("Calle")), "", rowFactura("Calle"))
                    clientInfo.NoExterior = If(IsDBNull(rowFactura("NoExterior")), "", rowFactura("NoExterior"))
                    clientInfo.NoInterior = If(IsDBNull(rowFactura("NoInterior")), "", rowFactura("NoInterior"))
                    clientInfo.Colonia = If(IsDBNull(rowFactura("Colonia")), "", rowFactura("Colonia"))
                    clientInfo.Localidad = If(IsDBNull(rowFactura("Localidad")), "", rowFactura("Localidad"))
                    clientInfo.Municipio = If(IsDBNull(rowFactura("Municipio")), "", rowFactura("Municipio"))
                    clientInfo.Estado = If(IsDBNull(rowFactura("Estado")), "", rowFactura("Estado"))
                    clientInfo.Pais = If(IsDBNull(rowFactura("Pais")), "", rowFactura("Pais"))
                    clientInfo.CodigoPostal = If(IsDBNull(rowFactura("CodigoPostal")), "", rowFactura("CodigoPostal"))
                    clientInfo.Email = If(IsDBNull(rowFactura("Email")), "", rowFactura("Email"))
                    default_ClientBal.Save(clientInfo)
                End If

                'Valida que las cuentas exista con nivel 8 en el catalogo de cuentas
                If CveCuentaContableCliente = "" Then
                    Return "RFC no tiene configurado CveCtaContable en el Catálogo de Clientes"
                End If

                'Valida que exista con nivel = 8 en el Catalogo de Cuentas
                Dim dbaCuentaContablebal As New CLS_CuentaContableBAL
                dbaCuentaContablebal.ConnectionString = ConnectionString
                Dim CtaCliInfo = dbaCuentaContablebal.GetCuentaInfo(CveCuentaContableCliente)

                ' A null result and an Id of 0 both count as the account not existing.
                If Not CtaCliInfo Is Nothing AndAlso CtaCliInfo.Id > 0 Then  'Cuenta contable existe
                    ' Only level-8 accounts are accepted. For example, an account with NivelSum 7
                    ' returns the "no es de Nivel 8" message.
                    If CtaCliInfo.NivelSum <> 8 Then
                        Return "CveCtaContable configurada en este cliente, no es de Nivel 8 en el Catalogo de Cuentas"
                    End If
                Else
                    Return "CveCtaContable configurada en este cliente, no existe en el Catalogo de Cuentas"
                End If

                ' An empty string means success, and any other return value is an error message
                ' for the user.
                Return ""
            Catch ex As Exception
                ' Only the message is carried into the new exception, prefixed with the method
                ' name. The original exception is not attached.
                Throw New Exception(String.Format("Valida_CuentaCliente: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns "" when the product on every detail line maps to an existing level-8 account.
        ''' Otherwise it returns the message for the first line that fails, and a document with no
        ''' detail rows is rejected.
        ''' </summary>
        Protected Function valida_ConceptosFactura(FacturaBookDocument As CLS_Book_Document) As String
            Dim CveCuentaContableCliente As String = ""

            Try
                If FacturaBookDocument.dtDet IsNot Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then
                    ' The first pass registers every product missing from the catalog, using the
                    ' line's code and description, before any line is validated. Products on later
                    ' lines are therefore created even when an earlier line fails in the second
                    ' pass.
                    For Each row As DataRow In FacturaBookDocument.dtDet.Rows
                        Dim ClaveProd As String = row("ClaveProducto")
                        Dim bookDataset As New CLS_BookDataset("eProduct", String.Format("Clave = '{0}'", Replace(ClaveProd, "'", "''")))

                        If bookDataset.HeaderTable IsNot Nothing AndAlso bookDataset.HeaderTable.Rows.Count > 0 Then
                            CveCuentaContableCliente = bookDataset.HeaderTable.Rows(0)("CveCtaContable").ToString().Trim()
                        Else
                            Dim defaultProductBal = New DefaultBooks.CLS_ProductBAL()
                            Dim productInfo = New CLS_ProductInfo()
                            productInfo.Code = If(IsDBNull(row("ClaveProducto")), "", row("ClaveProducto"))
                            productInfo.Description = If(IsDBNull(row("Descripcion")), "", row("Descripcion"))
                            productInfo.Name = If(IsDBNull(row("Descripcion")), "", row("Descripcion"))
                            defaultProductBal.Save(productInfo)
                        End If

                    Next

                    ' The second pass reads each product from the catalog again, including those
                    ' just saved. The CLS_ProductInfo saved above sets no CveCtaContable.
                    For Each row As DataRow In FacturaBookDocument.dtDet.Rows
                        Dim ClaveProd As String = row("ClaveProducto")
                        Dim bookDataset As New CLS_BookDataset("eProduct", String.Format("Clave = '{0}'", Replace(ClaveProd, "'", "''")))
                        Dim CveCuentaContableProd As String = ""
                        If bookDataset.HeaderTable IsNot Nothing AndAlso bookDataset.HeaderTable.Rows.Count > 0 Then
                            CveCuentaContableProd = bookDataset.HeaderTable.Rows(0)("CveCtaContable").ToString().Trim()
                        End If

                        'Valida que las cuentas exista con nivel 8 en el catalogo de cuentas
                        If CveCuentaContableProd = "" Then
                            Return "Producto:" & ClaveProd & " no tiene configurado CveCtaContable en el Catálogo de Productos"
                        End If

                        'Valida que exista con nivel = 8 en el Catalogo de Cuentas
                        Dim CuentaContableBalCliente As New DefaultBooks.CLS_CuentaContableBAL
                        CuentaContableBalCliente.ConnectionString = ConnectionString
                        Dim CtaProdInfo = CuentaContableBalCliente.GetCuentaInfo(CveCuentaContableProd)

                        If Not CtaProdInfo Is Nothing AndAlso CtaProdInfo.Id > 0 Then  'Cuenta contable existe
                            If CtaProdInfo.NivelSum <> 8 Then
                                Return "CveCtaContable configurada en Producto:" & ClaveProd & ", no es de Nivel 8 en el Catalogo de Cuentas"
                            End If
                        Else
                            Return "CveCtaContable configurada en Producto:" & ClaveProd & ", no existe en el Catalogo de Cuentas"
                        End If

                    Next

                Else
                    ' A null or empty detail table returns here before either pass runs.
                    Return "Factura no tiene Conceptos"
                End If

                Return ""
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Builds movement 1 of the policy: the client-side line for an invoice ("F") or for its
        ''' discount ("D"). TipoMovto is trimmed and upper-cased, so " f" counts as "F". Any other
        ''' value leaves both the reference and the amount unset. An FHAFacturaOriginalRefact left
        ''' at Nothing is DateTime.MinValue, which makes the document date fall back to InvoiceDate.
        ''' </summary>
        Protected Function InsertaCargo(TipoMovto As String,
                                        StatusFactura As String,
                                        rowFactura As DataRow,
                                        CveCtaContable As String,
                                        FolioPoliza As Long,
                                        Optional CveDepartamentoContable As String = "",
                                        Optional ConceptoServicio As String = "",
                                        Optional FHAFacturaOriginalRefact As DateTime = Nothing) As CLS_PolizaInfo

            Try
                Dim PolizaInfo = New CLS_PolizaInfo

                With PolizaInfo
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    .Estatus = "P"
                    .CveCtaContable = CveCtaContable
                    ' A blank or whitespace department falls back to "50".
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0

                    Dim dbaCuentaContablebal As New DefaultBooks.CLS_CuentaContableBAL
                    Dim Cta As CLS_CuentaContableInfo = dbaCuentaContablebal.GetCuentaInfo(CveCtaContable)
                    .DescripCuenta = Cta.Descripcion

                    Select Case TipoMovto.Trim.ToUpper
                        Case "F"
                            ' Example: serie A, number 120 and commercial name N give "FAC/A120
                            ' N", capped at 150 characters through StringLimit.
                            .ReferenciaMovto = StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150)
                            .NumReferencia = rowFactura("FolioNumber")
                            .TipoMovimiento = "F"
                        ' For a discount only the reference is set here, so NumReferencia and
                        ' TipoMovimiento keep their defaults.
                        Case "D"
                            PolizaInfo.ReferenciaMovto = StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)
                    End Select
                    .FechaPoliza = rowFactura("FechaTimbrado")
                    ' The comparison ignores case. Because it runs after the Select, the
                    ' cancellation keys, reference and SAT cancellation date replace the values
                    ' set above.
                    If String.Compare(StatusFactura, "C", True) = 0 Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                        .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)
                        .FechaPoliza = rowFactura("CancelledOnSAT")
                    End If
                    ' FechaMovto records processing time, while FechaPoliza comes from the
                    ' stamping or cancellation date.
                    .FechaMovto = Now
                    .FechaDocumento = If(FHAFacturaOriginalRefact = Nothing, rowFactura("InvoiceDate"), FHAFacturaOriginalRefact)

                    .FolioPoliza = 0

                    .NumPoliza = rowFactura("FolioNumber")
                    .SerieReferencia = rowFactura("FolioSerie").ToString.Trim()
                    .IdCapturaContable = IdCapturaContable
                    ' Inserta_IVA builds movement 2 for the same invoice.
                    .NumMovimiento = 1

                    .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(ConceptoServicio), ConceptoServicio, "")


                    Dim TotaldePagoFactura As Double = rowFactura("TotalAPagar")
                    Dim FacturaMoneda As String = IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda"))
                    Dim FacturaParidad As Double = IIf(IsDBNull(rowFactura("Paridad")), 0, rowFactura("Paridad"))


                    ' With the flag at "S", only "USD" totals are converted, by dividing by the
                    ' parity. Example: 1,850.00 / 18.5 = 100.00.
                    If ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "S" Then 'Facturas en Dólares contabilizadas en Moneda Nacional (MXN).
                        If FacturaMoneda = "USD" Then 'Moneda Extrangera
                            TotaldePagoFactura = TotaldePagoFactura / FacturaParidad
                        End If
                    Else   'Facturas en Dólares contabilizadas en Dolares (USD).
                        ' Otherwise every currency other than "MXN" is divided and multiplied
                        ' back, including an empty one from a null Moneda. Example: 1,850.40 /
                        ' 18.5 = 100.0216, rounded to 100.02, then × 18.5 = 1,850.37. The peso
                        ' amount then matches a two-decimal foreign amount.
                        If FacturaMoneda <> "MXN" Then 'Moneda Extrangera no es tipo de cambio
                            TotaldePagoFactura = Math.Round(TotaldePagoFactura / FacturaParidad, 2)
                            TotaldePagoFactura = TotaldePagoFactura * FacturaParidad
                        End If
                    End If

                    ' This final rounding applies on every path, including MXN invoices that skip
                    ' conversion.
                    TotaldePagoFactura = Math.Round(TotaldePagoFactura, 2)


                    .Moneda = FacturaMoneda
                    .Paridad = FacturaParidad

                    Dim PropinaFactura As Double = IIf(IsDBNull(rowFactura("Propina")), 0, rowFactura("Propina"))

                    ' A live invoice posts its amount to Cargo, and a cancellation posts it to
                    ' Credito instead. A discount uses Descuento rounded to two places, with no
                    ' currency conversion.
                    If String.Compare(StatusFactura, "C", True) <> 0 Then
                        .Credito = 0
                        Select Case TipoMovto.Trim.ToUpper
                            Case "F"
                                PolizaInfo.Cargo = TotaldePagoFactura
                            Case "D"
                                PolizaInfo.Cargo = System.Math.Round(rowFactura("Descuento"), 2)
                        End Select
                    Else
                        .Cargo = 0
                        Select Case TipoMovto.Trim.ToUpper
                            Case "F"
                                PolizaInfo.Credito = TotaldePagoFactura
                            Case "D"
                                PolizaInfo.Credito = System.Math.Round(rowFactura("Descuento"), 2)
                        End Select
                    End If


                    .ReferPoliza = ""

                    .RFCxml = rowFactura("RFC").ToString.Trim()
                    .UUIDxml = rowFactura("UUID").ToString.Trim()
                    ' MontoXML takes the converted total even on a discount line.
                    .MontoXML = TotaldePagoFactura

                    ' Month and year follow FechaPoliza, so a cancellation is filed in the month
                    ' of its SAT cancellation rather than the stamping month.
                    .MesProceso = PolizaInfo.FechaPoliza.Month
                    .AnioProceso = PolizaInfo.FechaPoliza.Year

                    ' GetIdZalrevikComprobante never throws; it yields 0 when no Zalrevik record
                    ' can be resolved.
                    .IdZalrevik = GetIdZalrevikComprobante(rowFactura("UUID").ToString.Trim())

                    .versPoliza = versPoliza 'Const tipo String a nivel de la clase CLS_ContabilizaBAL
                End With

                Return PolizaInfo
            Catch ex As Exception
                Throw New Exception(String.Format("inserta_Cargo: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns 0 if there is no Zalrevik project id, no connection string, or any exception.
        ''' </summary>
        Private Function GetIdZalrevikComprobante(UUID As String) As Integer
            Try
                Dim IdZalrevikProject As Integer = 0
                Dim Cstr_Zalrevik As String = ""

                Dim ContabilidadElectronicaSINFbal As New DefaultBooks.CLS_ContabilidadElectronicaSINFbal


                'Id de Zalrevik
                If IdZalrevikProject = 0 Then
                    ' The connection string below is requested with this id before the id is
                    ' checked, so that request is made even when the id is 0.
                    IdZalrevikProject = ContabilidadElectronicaSINFbal.GetIdZalrevikProject()
                End If

                'Cadena de conexión de Zalrevik
                If Cstr_Zalrevik = "" Then
                    Cstr_Zalrevik = ContabilidadElectronicaSINFbal.GetStringConexionZalrevik(IdZalrevikProject)
                End If

                If IdZalrevikProject = 0 Then
                    Return 0
                End If

                If Cstr_Zalrevik = "" Then
                    Return 0
                End If

                ' The result of IdGudardata is returned as is, and an exception thrown inside it
                ' also yields 0 through the Catch.
                Return ContabilidadElectronicaSINFbal.IdGudardata(UUID, Cstr_Zalrevik)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Builds movement 2, the IVA line posted to CveCtaIVA, always under department "50". Its
        ''' amount is IVACalculado rounded to two places, with none of the currency handling that
        ''' InsertaCargo applies to the total.
        ''' </summary>
        Protected Function Inserta_IVA(StatusFactura As String, rowFactura As DataRow, CveCtaIVA As String, FolioPoliza As Long) As CLS_PolizaInfo
            Try
                Dim PolizaInfo = New CLS_PolizaInfo

                With PolizaInfo
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    .SerieReferencia = rowFactura("FolioSerie").ToString.Trim()
                    .FechaPoliza = rowFactura("FechaTimbrado")
                    .Estatus = "P"
                    .CveCtaContable = CveCtaIVA
                    .CveDepartamento = "50"
                    .EstatusDet = 0

                    Dim CuentaContableBalCliente As New DefaultBooks.CLS_CuentaContableBAL
                    Dim Cta = CuentaContableBalCliente.GetCuentaInfo(CveCtaIVA)
                    .DescripCuenta = Cta.Descripcion

                    ' Example: serie A and number 120 give "FAC/A120 IVA".
                    .ReferenciaMovto = StringLimit("FAC/" & rowFactura("FolioSerie").ToString.Trim() & rowFactura("FolioNumber") & " " & "IVA", 150)
                    .FechaMovto = Now
                    .FolioPoliza = 0
                    .NumPoliza = rowFactura("FolioNumber")
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 2
                    .Cargo = 0
                    ' The IVA normally goes on the credit side, opposite the debit that
                    ' InsertaCargo puts on the client line.
                    .Credito = Math.Round(rowFactura("IVACalculado"), 2)

                    ' Here the reference number is 0, whereas the charge line uses the folio
                    ' number.
                    .NumReferencia = 0
                    .ReferPoliza = ""

                    ' As in InsertaCargo, the comparison ignores case, so "c" and "C" both mark a
                    ' cancellation.
                    If String.Compare(StatusFactura, "C", True) = 0 Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                        .ReferenciaMovto = StringLimit("CANCELA FAC/" & rowFactura("FolioSerie").ToString.Trim() & rowFactura("FolioNumber") & " " & "IVA", 150)
                        .FechaPoliza = rowFactura("CancelledOnSAT")
                        ' A cancellation moves the IVA to Cargo, mirroring the move to Credito in
                        ' InsertaCargo.
                        .Cargo = Math.Round(rowFactura("IVACalculado"), 2)
                        .Credito = 0
                    End If

                    ' As in InsertaCargo, a cancellation's SAT date sets the process month and
                    ' year.
                    .MesProceso = PolizaInfo.FechaPoliza.Month
                    .AnioProceso = PolizaInfo.FechaPoliza.Year

                End With

                Return PolizaInfo
            Catch ex As Exception
                ' Only the message survives, prefixed with the method name.
                Throw New Exception(String.Format("inserta_IVA: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
