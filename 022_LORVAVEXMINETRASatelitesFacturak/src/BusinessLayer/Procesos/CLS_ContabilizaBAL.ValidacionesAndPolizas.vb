' Validates an invoice before it is posted and builds its accounting entry lines. The two
' validators check that the invoice's client and each of its products carry an account key that
' exists in the chart of accounts at level 8. Before checking, they register any client or product
' not yet in its catalog, and they report a problem as a message string, with an empty string
' meaning valid. InsertaCargo and Inserta_IVA each turn one invoice row into a CLS_PolizaInfo
' line: the first is movement 1 for the total or discount, the second is movement 2 for the VAT,
' and debit and credit swap when the invoice status is C. Both read the same DataRow columns and
' the class's IdCapturaContable, and InsertaCargo also uses the class's configuration and
' versPoliza.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL


#Region "Validaciones"

    ''' <summary>
    ''' Returns an empty string when the client's account key is usable, otherwise one of three
    ''' messages. The client is looked up in the eClient book by RFC, narrowed by num_doc when the
    ''' row carries a client id.
    ''' </summary>
    Protected Function Valida_CuentaCliente(ByVal rowFactura As DataRow)
        Try
            Dim CveCtaContable As String = ""
            ' A DBNull RFC fails this conversion and surfaces through the catch below with the
            ' method-name prefix.
            Dim RFC As String = rowFactura("RFC")
            ' A DBNull or zero IDCliente means the search uses RFC alone.
            Dim IDCliente As Integer = If(IsDBNull(rowFactura("IDCliente")), 0, rowFactura("IDCliente"))
            Dim WHERE As String = ""
            ' Doubling single quotes keeps the RFC inside the SQL literal, so a value like A'B is
            ' filtered as 'A''B'.
            Dim RFCFiltro As String = Replace(RFC, "'", "''")
            If IDCliente = 0 Then
                WHERE = $"RFC = '{RFCFiltro}'"
            Else
                WHERE = $"RFC = '{RFCFiltro}' and num_doc = {IDCliente}"
            End If

            Dim BookDataset As New CLS_BookDataset("eClient", WHERE)

            If BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                ' Only the first matching client row supplies the key.
                CveCtaContable = BookDataset.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim

            Else
                ' When no client matches, one is registered from the invoice's own address
                ' columns, each DBNull turned into an empty string. No key is read back after the
                ' save, so CveCtaContable stays empty and the method still returns the missing-key
                ' message below.
                Dim ClientBAL As New Client()
                Dim NewClientInfo As New CLS_ClientInfo()

                NewClientInfo.RFC = If(IsDBNull(rowFactura("RFC")), "", rowFactura("RFC"))
                NewClientInfo.RazonSocial = If(IsDBNull(rowFactura("RazonSocial")), "", rowFactura("RazonSocial"))
                NewClientInfo.NombreComercial = If(IsDBNull(rowFactura("NombreComercial")), "", rowFactura("NombreComercial"))
                NewClientInfo.Calle = If(IsDBNull(rowFactura("Calle")), "", rowFactura("Calle"))
                NewClientInfo.NoExterior = If(IsDBNull(rowFactura("NoExterior")), "", rowFactura("NoExterior"))
                NewClientInfo.NoInterior = If(IsDBNull(rowFactura("NoInterior")), "", rowFactura("NoInterior"))
                NewClientInfo.Colonia = If(IsDBNull(rowFactura("Colonia")), "", rowFactura("Colonia"))
                NewClientInfo.Localidad = If(IsDBNull(rowFactura("Localidad")), "", rowFactura("Localidad"))
                NewClientInfo.Municipio = If(IsDBNull(rowFactura("Municipio")), "", rowFactura("Municipio"))
                NewClientInfo.Estado = If(IsDBNull(rowFactura("Estado")), "", rowFactura("Estado"))
                NewClientInfo.Pais = If(IsDBNull(rowFactura("Pais")), "", rowFactura("Pais"))
                NewClientInfo.CodigoPostal = If(IsDBNull(rowFactura("CodigoPostal")), "", rowFactura("CodigoPostal"))
                NewClientInfo.Email = If(IsDBNull(rowFactura("Email")), "", rowFactura("Email"))

                ClientBAL.Save(NewClientInfo)
            End If

            If CveCtaContable = "" Then
                Return "RFC no tiene configurado CveCtaContable en el Catálogo de Clientes"
            End If

            Dim CuentasContables As New CLS_CuentaContableBAL() With {.ConnectionString = ConnectionString}
            ' The key is looked up in the chart of accounts. A missing record or an Id of 0 counts
            ' as an account that does not exist.
            Dim CuentaContable As CLS_CuentaContableInfo = CuentasContables.GetCuentaInfo(CveCtaContable)

            If CuentaContable IsNot Nothing AndAlso CuentaContable.Id > 0 Then
                ' Only level-8 accounts pass, so any other level configured on a client is
                ' rejected.
                If CuentaContable.NivelSum <> 8 Then
                    Return "CveCtaContable configurada en este cliente, no es de Nivel 8 en el Catalogo de Cuentas"
                Else
                    ''Es valido
                End If
            Else
                Return "CveCtaContable configurada en este cliente, no existe en el Catalogo de Cuentas"

            End If

            Return ""
        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed to its message.
            Throw New Exception($"Valida_CuentaCliente: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Checks every detail row of the invoice and returns an empty string when all products are
    ''' valid, or the message for the first product that fails. An invoice with no detail rows is
    ''' reported as having no concepts.
    ''' </summary>
    Protected Function valida_ConceptosFactura(FacturaBookDocument As CLS_Book_Document) As String
        Dim msg As String = ""
        Try


            If FacturaBookDocument.dtDet IsNot Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then
                ' The first pass only registers products missing from the eProduct catalog, using
                ' the row's description as both name and description, so the second pass can find
                ' each one by its code.
                For Each rowDet As DataRow In FacturaBookDocument.dtDet.Rows
                    Dim ClaveProducto As String = rowDet("ClaveProducto")
                    Dim BookDataset As New CLS_BookDataset("eProduct", $"Clave = '{Replace(ClaveProducto, "'", "''")}'")
                    If BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                        Dim CveCtaContable As String = BookDataset.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim
                    Else
                        Dim ProductBAL As New CLS_ProductBAL()
                        Dim NewProductInfo As New CLS_ProductInfo()
                        NewProductInfo.Code = If(IsDBNull(rowDet("ClaveProducto")), "", rowDet("ClaveProducto"))
                        NewProductInfo.Description = If(IsDBNull(rowDet("Descripcion")), "", rowDet("Descripcion"))
                        NewProductInfo.Name = If(IsDBNull(rowDet("Descripcion")), "", rowDet("Descripcion"))

                        ProductBAL.Save(NewProductInfo)
                    End If
                Next
                ' The second pass stops at the first row whose key is empty, unknown in the chart
                ' of accounts or not at level 8. Exit Try leaves the loop and goes straight to
                ' Return msg, skipping the reset below.
                For Each rowDet As DataRow In FacturaBookDocument.dtDet.Rows
                    Dim ClaveProducto As String = rowDet("ClaveProducto")
                    Dim BookDataset As New CLS_BookDataset("eProduct", $"Clave = '{Replace(ClaveProducto, "'", "''")}'")
                    Dim CveCtaContable As String = ""
                    If BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                        CveCtaContable = BookDataset.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim

                    End If
                    If CveCtaContable = "" Then
                        msg = "Producto:" + ClaveProducto + " no tiene configurado CveCtaContable en el Catálogo de Productos"
                        Exit Try
                    End If


                    Dim CuentasContables As New CLS_CuentaContableBAL() With {.ConnectionString = ConnectionString}
                    Dim CuentaContable As CLS_CuentaContableInfo = CuentasContables.GetCuentaInfo(CveCtaContable)
                    If CuentaContable IsNot Nothing AndAlso CuentaContable.Id > 0 Then
                        If CuentaContable.NivelSum <> 8 Then
                            msg = "CveCtaContable configurada en Producto:" + ClaveProducto + ", no es de Nivel 8 en el Catalogo de Cuentas"
                            Exit Try
                        Else
                            ''Es valido
                        End If
                    Else

                        msg = "CveCtaContable configurada en Producto:" + ClaveProducto + ", no existe en el Catalogo de Cuentas"
                        Exit Try
                    End If


                Next
            Else
                msg = "Factura no tiene Conceptos"
                Exit Try
            End If
            ' Reached only when every row passed, so the returned message is empty.
            msg = ""
        Catch ex As Exception

            Throw ex
        End Try
        Return msg
    End Function
#End Region

#Region "Polizas"
    ''' <summary>
    ''' Builds movement 1 of the entry: TipoMovto F posts the invoice total and D the discount, as a
    ''' debit normally and as a credit when StatusFactura is C in either case.
    ''' CveDepartamentoContable falls back to 50 when blank, and a supplied FHAFacturaOriginalRefact
    ''' replaces InvoiceDate as the document date.
    ''' </summary>
    Protected Function InsertaCargo(TipoMovto As String, StatusFactura As String, rowFactura As DataRow, CveCtaContable As String, FolioPoliza As Long, Optional CveDepartamentoContable As String = "", Optional ConceptoServicio As String = "", Optional FHAFacturaOriginalRefact As Date = Nothing) As CLS_PolizaInfo
        Try

            Dim PolizaCargo As New CLS_PolizaInfo
            With PolizaCargo
                .CveBusqueda1 = "FAC" 'CARGO FAC 'factura
                .CveBusqueda2 = "FAC" 'CARGO FAC 'factura
                .Estatus = "P"
                .CveCtaContable = CveCtaContable
                .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                .EstatusDet = 0
                Dim CuentaContableBAL As New CLS_CuentaContableBAL
                Dim CtaContableInfo As CLS_CuentaContableInfo = CuentaContableBAL.GetCuentaInfo(CveCtaContable)
                ' The line carries the account description read from the chart of accounts for
                ' CveCtaContable.
                .DescripCuenta = CtaContableInfo.Descripcion

                Select Case TipoMovto.Trim.ToUpper
                    Case "F" 'factura
                        ' The reference is FAC/ plus series, number and trade name, cut to 150
                        ' characters; series A, number 15 and name Foo give FAC/A15 Foo.
                        .ReferenciaMovto = Funciones.StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                        .NumReferencia = rowFactura("FolioNumber")
                        .TipoMovimiento = "F"
                    Case "D" 'descuento
                        PolizaCargo.ReferenciaMovto = Funciones.StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)

                End Select


                .FechaPoliza = rowFactura("FechaTimbrado")
                ' For a cancelled invoice the search keys become CAN, the reference is rebuilt and
                ' the entry is dated by the SAT cancellation date instead of the stamping date.
                If String.Compare(StatusFactura, "C", ignoreCase:=True) = 0 Then

                    .CveBusqueda1 = "CAN" 'CARGO FAC 'factura
                    .CveBusqueda2 = "CAN" 'CARGO FAC 'factura
                    .ReferenciaMovto = Funciones.StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)

                    .FechaPoliza = rowFactura("CancelledOnSAT")
                End If

                .FechaMovto = Now
                ' An omitted optional date arrives as Date.MinValue, so only an explicit original
                ' date for a re-invoice overrides InvoiceDate.
                .FechaDocumento = If(FHAFacturaOriginalRefact = Date.MinValue, rowFactura("InvoiceDate"), FHAFacturaOriginalRefact)
                .FolioPoliza = 0
                .NumPoliza = rowFactura("FolioNumber")
                .SerieReferencia = rowFactura("FolioSerie").ToString.Trim
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(ConceptoServicio), ConceptoServicio, "")

                Dim ImporteFactura As Double = rowFactura("TotalAPagar")
                Dim Moneda As String = If(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda"))
                Dim Paridad As Double = If(IsDBNull(rowFactura("Paridad")), 0, rowFactura("Paridad"))
                Dim Propina As Double = If(IsDBNull(rowFactura("Propina")), 0, rowFactura("Propina"))
                ' The tip is added before the currency adjustment below, so it is carried into
                ' Cargo, Credito and MontoXML together with TotalAPagar.
                ImporteFactura += Propina

                ' With the complementary-entry setting S, a USD amount is turned into dollars by
                ' dividing by the exchange rate, and any other currency is left as it is. Without
                ' that setting, every non-MXN amount is rounded to two decimals in the foreign
                ' currency and converted back: 1000 at 17.5 gives 57.142857, rounded to 57.14,
                ' then 999.95.
                If ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "S" Then

                    If Moneda = "USD" Then
                        ImporteFactura /= Paridad

                    End If
                Else
                    If Moneda <> "MXN" Then
                        ImporteFactura = Math.Round(ImporteFactura / Paridad, 2)
                        ImporteFactura *= Paridad
                    End If
                End If


                .Moneda = Moneda
                .Paridad = Paridad

                ' Normal invoices debit the account; cancellations put the same amount on the
                ' credit side, reversing the original entry. Discount lines take Descuento
                ' straight from the row, without the currency step above.
                If String.Compare(StatusFactura, "C", ignoreCase:=True) <> 0 Then
                    PolizaCargo.Credito = 0
                    Select Case TipoMovto.Trim.ToUpper
                        Case "F" 'factura
                            .Cargo = ImporteFactura
                        Case "D" 'descuento
                            .Cargo = rowFactura("Descuento")
                    End Select

                Else
                    PolizaCargo.Cargo = 0
                    Select Case TipoMovto.Trim.ToUpper
                        Case "F" 'factura
                            .Credito = ImporteFactura
                        Case "D" 'descuento
                            .Credito = rowFactura("Descuento")
                    End Select

                End If

                .ReferPoliza = ""
                .RFCxml = rowFactura("RFC").ToString.Trim
                .UUIDxml = rowFactura("UUID").ToString.Trim
                ' MontoXML holds the adjusted invoice total even on a discount line.
                .MontoXML = ImporteFactura
                ' Month and year come from FechaPoliza, so a cancellation falls in the period of
                ' its SAT cancellation date.
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
                ' A failed lookup yields 0 here rather than stopping the entry.
                .IdZalrevik = GetIdZalrevikComprobante(rowFactura("UUID").ToString.Trim)

                .versPoliza = versPoliza

            End With

            Return PolizaCargo
        Catch ex As Exception
            Throw New Exception($"inserta_Cargo: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Finds the Zalrevik id for a receipt UUID by getting the project id, then that project's
    ''' connection string, and querying with both. It returns 0 when the project id is 0, the
    ''' connection string is empty, or any step throws.
    ''' </summary>
    Private Function GetIdZalrevikComprobante(ByVal UUID As String) As Integer
        Try
            Dim IdZalrevikProject As Integer = 0
            Dim StringConexionZalrevik As String = ""


            Dim ContabilidadElectronicaSINFbal As New CLS_ContabilidadElectronicaSINFbal

            If IdZalrevikProject = 0 Then
                IdZalrevikProject = ContabilidadElectronicaSINFbal.GetIdZalrevikProject()
            End If

            If StringConexionZalrevik = "" Then
                StringConexionZalrevik = ContabilidadElectronicaSINFbal.GetStringConexionZalrevik(IdZalrevikProject)
            End If

            If IdZalrevikProject = 0 Then
                Return 0
            End If

            If StringConexionZalrevik = "" Then
                Return 0
            End If

            Return ContabilidadElectronicaSINFbal.IdGudardata(UUID, StringConexionZalrevik)

        Catch ex As Exception

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Builds movement 2, the VAT line. Normally it is a credit of IVACalculado to CveCtaIVA under
    ''' department 50, with a zero reference number. The amount is taken as stored in the row, with
    ''' no currency conversion.
    ''' </summary>
    Protected Function Inserta_IVA(StatusFactura As String, rowFactura As DataRow, CveCtaIVA As String, FolioPoliza As Long) As CLS_PolizaInfo
        Try

            Dim PolizaCargo As New CLS_PolizaInfo
            With PolizaCargo
                .CveBusqueda1 = "FAC" 'CARGO FAC 'factura
                .CveBusqueda2 = "FAC" 'CARGO FAC 'factura
                .SerieReferencia = rowFactura("FolioSerie").ToString.Trim
                .FechaPoliza = rowFactura("FechaTimbrado")
                .Estatus = "P"
                .CveCtaContable = CveCtaIVA
                .CveDepartamento = "50"
                .EstatusDet = 0
                Dim CuentaContableBAL As New CLS_CuentaContableBAL
                Dim CtaContableInfo As CLS_CuentaContableInfo = CuentaContableBAL.GetCuentaInfo(CveCtaIVA)
                .DescripCuenta = CtaContableInfo.Descripcion

                ' Series A and number 15 give FAC/A15 IVA, cut to 150 characters.
                .ReferenciaMovto = Funciones.StringLimit("FAC/" & rowFactura("FolioSerie").ToString.Trim & rowFactura("FolioNumber") & " " & "IVA", 150, Nothing)
                .FechaMovto = Now
                .FolioPoliza = 0
                .NumPoliza = rowFactura("FolioNumber")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 2
                .Cargo = 0
                .Credito = rowFactura("IVACalculado")
                .NumReferencia = 0
                .ReferPoliza = ""
                ' The status check ignores case, as in InsertaCargo; a cancellation reverses the IVA
                ' line, with a debit instead of a credit.
                If String.Compare(StatusFactura, "C", ignoreCase:=True) = 0 Then
                    .CveBusqueda1 = "CAN"
                    .CveBusqueda2 = "CAN"
                    .ReferenciaMovto = Funciones.StringLimit("CANCELA FAC/" & rowFactura("FolioSerie").ToString.Trim & rowFactura("FolioNumber") & " " & "IVA", 150, Nothing)
                    .FechaPoliza = rowFactura("CancelledOnSAT")
                    .Cargo = rowFactura("IVACalculado")
                    .Credito = 0
                End If
                ' Set after the cancellation branch so that a cancelled entry's period follows the
                ' SAT cancellation date.
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year

            End With

            Return PolizaCargo
        Catch ex As Exception
            ' Errors carry the inserta_IVA prefix in their message.
            Throw New Exception($"inserta_IVA: {ex.Message}")
        End Try
    End Function
#End Region

End Class
End Namespace
