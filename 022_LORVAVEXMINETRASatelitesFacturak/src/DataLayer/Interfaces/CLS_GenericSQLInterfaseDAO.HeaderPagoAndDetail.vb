' Turns DataRow records from SQL interface queries into payment-complement headers (CLS_Pago) and
' line-item details (CLS_OperacionDetalleInfo), and records the CFDI version in the general
' configuration. Both mappers read columns by name, trim text, skip DBNull cells and leave unset
' properties at their defaults. Any failure is logged to the console and rethrown as a new
' Exception whose message carries a class-and-method prefix. The detail mapper also restates
' amounts in pesos with the caller's rate and, when a row has no SAT product key, looks one up in
' the product catalog. SetCFDVersion loads the general configuration lazily, and the header mapper
' reads TipoPagoClientes from MOD_General.gGeneralConfig, so that configuration has to be loaded
' before headers are mapped.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Retrieves an CLS_Pago Entity object.
    ''' </summary>
    ''' <param name="Row"></param>
    ''' <returns>CLS_Pago Entity object.</returns>
    Private Function GetSQLOperationHeaderPago(ByVal Row As DataRow) As CLS_Pago
        ' Every column named in this method must exist in the row's table, except TotalPropina and
        ' GranTotalPago, which are read only when TipoPagoClientes is nonzero. A missing column
        ' makes the DataRow indexer throw, and the catch block returns that error with its message
        ' prefixed.
        Try
            ' A Nothing row skips all mapping and goes to the Else branch. The exception raised
            ' there is itself caught and rewrapped below, so the caller sees the prefixed message.
            If Row Is Nothing = False Then

                Dim objReturn As New CLS_Pago()

                With objReturn


                    If Not IsDBNull(Row("NUM_DOC")) Then
                        ' Val parses the leading numeric part of the cell's text and returns a
                        ' Double, which CType rounds to Integer. So "125abc" gives 125, "12.5"
                        ' gives 12 under banker's rounding, and non-numeric text gives 0 rather
                        ' than an error.
                        .Id = CType(Val(Row("NUM_DOC")), Integer)
                    End If

                    'Cuenta bancaria del Receptor para el Complemento
                    .CuentaPago = Row("CuentaPago").ToString().Trim()

                    ' ToString on a DBNull gives an empty string, so a null RFC or CuentaPago
                    ' becomes "" instead of throwing. Spaces inside the RFC are stripped at the
                    ' end of the With block.
                    .RFC = Row("RFC").ToString().Trim()
                    ' The current time is the fallback when the row has no FechaPago.
                    .FechaPago = DateTime.Now
                    ' A non-null value is parsed with Convert.ToDateTime and rewritten as
                    ' yyyy-MM-ddTHH:mm:ss text. Text that cannot be parsed raises a
                    ' FormatException, and that ends the mapping of the whole row.
                    If Not IsDBNull(Row("FechaPago")) Then
                        .FechaPago = Row("FechaPago").ToString().Trim()
                        .FechaPago = Convert.ToDateTime(.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                    End If

                    Dim BusObj As New CLS_Book
                    BusObj.ConnectionString = ConnectionString
                    .FormaDePagoP = Row("FormaDePagoP").ToString().Trim()



                    .MonedaP = Row("MonedaP").ToString().Trim()
                    ' For any currency other than exactly "MXN" (case-sensitive, after trimming),
                    ' TipoCambioP must hold parsable decimal text, because an empty or DBNull
                    ' value makes Convert.ToDecimal throw. For MXN a blank rate defaults to 1 and
                    ' any other value is parsed. So "MXN" with "" gives 1, while "USD" with ""
                    ' fails the row.
                    If Not .MonedaP.ToString() = "MXN" Then

                        .TipoCambioP = Convert.ToDecimal(Row("TipoCambioP").ToString.Trim())
                    ElseIf .MonedaP.ToString() = "MXN" Then


                        If String.IsNullOrEmpty(Row("TipoCambioP").ToString().Trim()) = True Then

                            .TipoCambioP = 1

                        Else

                            .TipoCambioP = Convert.ToDecimal(Row("TipoCambioP").ToString.Trim())

                        End If

                    End If


                    ' Monto and the later untrimmed columns are assigned straight from the Object
                    ' cell through Visual Basic's implicit conversion. A stored value that cannot
                    ' convert to the property's type raises an InvalidCastException, which the
                    ' catch block wraps.
                    If Not IsDBNull(Row("Monto")) Then
                        .Monto = Row("Monto")
                    End If


                    ' The optional text columns from here through NoDeControl overwrite a property
                    ' only when the cell is not DBNull. A null leaves whatever value CLS_Pago
                    ' starts with.
                    If Not IsDBNull(Row("NumOperacion")) Then
                        .NumOperacion = Row("NumOperacion").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("RfcEmisorCtaOrd")) Then
                        .RfcEmisorCtaOrd = Row("RfcEmisorCtaOrd").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("NomBancoOrdExt")) Then
                        .NomBancoOrdExt = Row("NomBancoOrdExt").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("CtaOrdenante")) Then
                        .CtaOrdenante = Row("CtaOrdenante").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("RfcEmisorCtaBen")) Then
                        .RfcEmisorCtaBen = Row("RfcEmisorCtaBen").ToString().Trim()
                    End If

                    If Not IsDBNull(Row("CtaBeneficiario")) Then
                        .CtaBeneficiario = Row("CtaBeneficiario").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("TipoCadPago")) Then
                        .TipoCadPago = Row("TipoCadPago").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("CertPago")) Then
                        .CertPago = Row("CertPago").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("CadPago")) Then
                        .CadPago = Row("CadPago").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("SelloPago")) Then
                        .SelloPago = Row("SelloPago").ToString().Trim()
                    End If


                    If Not IsDBNull(Row("NoDeControl")) Then
                        .NoDeControl = Row("NoDeControl").ToString().Trim()
                    End If

                    ' The tip and grand-total columns are read only when the configuration's
                    ' TipoPagoClientes is nonzero, so tables for other setups may omit them. The
                    ' configuration itself must already be loaded, or reading TipoPagoClientes
                    ' fails and surfaces through the catch block.
                    If MOD_General.gGeneralConfig.TipoPagoClientes <> 0 Then

                        If Not IsDBNull(Row("TotalPropina")) Then
                            .TotalPropina = Row("TotalPropina")
                        End If
                        If Not IsDBNull(Row("GranTotalPago")) Then
                            .GranTotalPago = Row("GranTotalPago")
                        End If
                    End If
                    'Son los campos de observaciónes de pagos
                    If Not IsDBNull(Row("Observaciones")) Then
                        ' The header does not check Columns.Contains, so all ten Observaciones
                        ' columns and all ten Extranumerico columns must be present even when
                        ' null. In each set, the first column has no numeric suffix.
                        .Observaciones = Row("Observaciones")
                    End If
                    If Not IsDBNull(Row("Observaciones2")) Then
                        .Observaciones2 = Row("Observaciones2")
                    End If
                    If Not IsDBNull(Row("Observaciones3")) Then
                        .Observaciones3 = Row("Observaciones3")
                    End If
                    If Not IsDBNull(Row("Observaciones4")) Then
                        .Observaciones4 = Row("Observaciones4")
                    End If
                    If Not IsDBNull(Row("Observaciones5")) Then
                        .Observaciones5 = Row("Observaciones5")
                    End If
                    If Not IsDBNull(Row("Observaciones6")) Then
                        .Observaciones6 = Row("Observaciones6")
                    End If
                    If Not IsDBNull(Row("Observaciones7")) Then
                        .Observaciones7 = Row("Observaciones7")
                    End If
                    If Not IsDBNull(Row("Observaciones8")) Then
                        .Observaciones8 = Row("Observaciones8")
                    End If
                    If Not IsDBNull(Row("Observaciones9")) Then
                        .Observaciones9 = Row("Observaciones9")
                    End If
                    If Not IsDBNull(Row("Observaciones10")) Then
                        .Observaciones10 = Row("Observaciones10")
                    End If
                    'son los campos numericos de pagos
                    If Not IsDBNull(Row("Extranumerico")) Then
                        .Extranumerico = Row("Extranumerico")
                    End If
                    If Not IsDBNull(Row("Extranumerico2")) Then
                        .Extranumerico2 = Row("Extranumerico2")
                    End If
                    If Not IsDBNull(Row("Extranumerico3")) Then
                        .Extranumerico3 = Row("Extranumerico3")
                    End If
                    If Not IsDBNull(Row("Extranumerico4")) Then
                        .Extranumerico4 = Row("Extranumerico4")
                    End If
                    If Not IsDBNull(Row("Extranumerico5")) Then
                        .Extranumerico5 = Row("Extranumerico5")
                    End If
                    If Not IsDBNull(Row("Extranumerico6")) Then
                        .Extranumerico6 = Row("Extranumerico6")
                    End If
                    If Not IsDBNull(Row("Extranumerico7")) Then
                        .Extranumerico7 = Row("Extranumerico7")
                    End If
                    If Not IsDBNull(Row("Extranumerico8")) Then
                        .Extranumerico8 = Row("Extranumerico8")
                    End If
                    If Not IsDBNull(Row("Extranumerico9")) Then
                        .Extranumerico9 = Row("Extranumerico9")
                    End If
                    If Not IsDBNull(Row("Extranumerico10")) Then
                        .Extranumerico10 = Row("Extranumerico10")
                    End If


                    'Nuevo campo para definir el Tipo de Relacion en Notas de Credito y Notas de Debito
                    If Not IsDBNull(Row("TipoRelacionCFDIRelacionado")) Then
                        ' The related-CFDI type and UUID are copied as they are, without trimming,
                        ' unlike the text columns above.
                        .TipoRelacionCFDIRelacionado = Row("TipoRelacionCFDIRelacionado")
                    End If


                    'Nuevo Campo para almacenar el UUID del cfdi que se esta relacionando
                    If Not IsDBNull(Row("UUIDCFDIRelacionado")) Then
                        .UUIDCFDIRelacionado = Row("UUIDCFDIRelacionado")
                    End If

                    If Not IsDBNull(Row("IDCliente")) Then
                        ' IDCliente follows the same Val rule as NUM_DOC, so a non-numeric client
                        ' id becomes 0 instead of failing.
                        .IDCliente = CType(Val(Row("IDCliente")), Integer)
                    End If

                    ' Removes every space from the RFC, so "AB C12" becomes "ABC12". Tabs and
                    ' other whitespace inside the value are kept.
                    If .RFC.Contains(" ") Then .RFC = .RFC.Replace(" ", "")

                End With

                Return objReturn

            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Only the message text is carried into the new Exception, behind the prefix shown.
            ' The original exception is not attached as an inner exception, and the text is also
            ' written to the console.
            Dim strEx As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationHeader: {0}", ex.Message)
            Console.WriteLine(strEx)
            Throw New Exception(strEx)
        End Try
    End Function

    ''' <summary>
    ''' Records which CFDI schema version applies by setting CFDVersion on gGeneralConfig. A null or
    ''' empty version string changes nothing. Otherwise the match is on exact text: "4.0" selects
    ''' CFDI40, "3.3" selects CFDI33, and any other value, including "4" or "3.30", falls through to
    ''' CFDI32. The function returns the Boolean default False on every path.
    ''' </summary>
    Private Function SetCFDVersion(VersionDelArchivo As String) As Boolean

        If Not String.IsNullOrEmpty(VersionDelArchivo) Then

            ' Loads the configuration from the database on first use, through CLS_GeneralConfigDAO
            ' with this object's ConnectionString. Later calls reuse the same instance and only
            ' overwrite CFDVersion.
            If gGeneralConfig Is Nothing Then

                Dim BoGCfg As New CLS_GeneralConfigDAO
                BoGCfg.ConnectionString = ConnectionString
                gGeneralConfig = BoGCfg.GetGeneralConfiguracion()

            End If

            ' If loading yields Nothing, the version is not recorded and no error is raised.
            If gGeneralConfig IsNot Nothing Then
                Select Case VersionDelArchivo
                    Case "4.0"
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                    Case "3.3"
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                    Case Else
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32
                End Select
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds one line item from a detail row; moneda and paridad decide whether the amounts are
    ''' restated in pesos. These columns are read without a Contains check and are required:
    ''' Cantidad, Unidad, NoIdentificacion, Codigo, Descripcion, the value, discount, IVA, IVA
    ''' retention and ISR columns, Importe, both Tipo…Trasladado columns, Observacion, Pedimento,
    ''' FhaPedimento, Aduana, CuentaPredial, ClaveProdServ and ClaveUnidad. The IEPS,
    ''' Observaciones2–10, ExtraNumerico, exclusion, GeneraISH and ObjectoImpuesto columns are
    ''' optional.
    ''' </summary>
    Private Function GetSQLOperationDetail(ByVal Row As DataRow, moneda As String, ByVal paridad As Double) As CLS_OperacionDetalleInfo
        Try
            If Row Is Nothing = False Then

                Dim objOperacionDetalleInfo As New CLS_OperacionDetalleInfo()

                With objOperacionDetalleInfo
                    ' A null quantity becomes 0. Otherwise Val takes the leading number of the
                    ' cell's text, so "3.5 pz" gives 3.5 and text with no leading digits gives 0.
                    .Cantidad = If(Not IsDBNull(Row("Cantidad")), Val(Row("Cantidad")), 0)
                    .Unidades = Row("Unidad").ToString().Trim()
                    .Identificacion = Row("NoIdentificacion").ToString().Trim()
                    .Codigo = Row("Codigo").ToString().Trim()
                    .Descripcion = Row("Descripcion").ToString().Trim()

                    If Not IsDBNull(Row("ValorUnitario")) Then
                        .ValorUnitario = Row("ValorUnitario")
                    End If

                    If Not IsDBNull(Row("DescuentoPorcentaje")) Then
                        .DescuentoPorciento = Row("DescuentoPorcentaje")
                    End If

                    If Not IsDBNull(Row("DescuentoImporte")) Then
                        .DescuentoImporte = Row("DescuentoImporte")
                    End If

                    If Not IsDBNull(Row("IvaPorcentaje")) Then
                        .IvaPorciento = Row("IvaPorcentaje")
                    End If

                    If Not IsDBNull(Row("IvaImporte")) Then
                        .IvaImporte = Row("IvaImporte")
                    End If

                    If Not IsDBNull(Row("IVARetenidoPorcentaje")) Then
                        .IVARetPorcentaje = Row("IVARetenidoPorcentaje")
                    End If

                    If Not IsDBNull(Row("IVARetenidoImporte")) Then
                        .IVARetImporte = Row("IVARetenidoImporte")
                    End If

                    If Not IsDBNull(Row("ISRPorcentaje")) Then
                        .ISRRetPorcentaje = Row("ISRPorcentaje")
                    End If

                    If Not IsDBNull(Row("ISRImporte")) Then
                        .ISRRetImporte = Row("ISRImporte")
                    End If
                    ' When an IEPS column is absent or null, its property keeps its default value.
                    ' IepsImporte is still multiplied by the rate in the currency step below.
                    If Row.Table.Columns.Contains("IepsImporte") Then
                        If Not IsDBNull(Row("IepsImporte")) Then
                            .IepsImporte = Row("IepsImporte")
                        End If
                    End If
                    If Row.Table.Columns.Contains("IepsPorcentaje") Then
                        If Not IsDBNull(Row("IepsPorcentaje")) Then
                            .IepsPorcentaje = Row("IepsPorcentaje")
                        End If
                    End If

                    If Not IsDBNull(Row("Importe")) Then
                        .Importe = Row("Importe")
                    End If
                    If Not IsDBNull(Row("TipoIVATrasladado")) Then
                        .TipoIVATrasladado = Row("TipoIVATrasladado")
                    End If
                    If Not IsDBNull(Row("TipoIEPSTrasladado")) Then
                        .TipoIEPSTrasladado = Row("TipoIEPSTrasladado")
                    End If

                    ' The singular Observacion column feeds Observaciones. FhaPedimento is copied
                    ' as trimmed text, with no date parsing here.
                    .Observaciones = Row("Observacion").ToString().Trim()

                    .Pedimento = Row("Pedimento").ToString().Trim()
                    .FhaPedimento = Row("FhaPedimento").ToString().Trim()
                    .AduanaPedimento = Row("Aduana").ToString().Trim()
                    .CuentaPredial = Row("CuentaPredial").ToString().Trim()

                    'Bloque de Observaciones
                    If Row.Table.Columns.Contains("Observaciones2") Then
                        ' Unlike in the header mapper, these observation columns are optional. A
                        ' null cell becomes an empty string through ToString instead of being
                        ' skipped.
                        .Observaciones2 = Row("Observaciones2").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones3") Then
                        .Observaciones3 = Row("Observaciones3").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones4") Then
                        .Observaciones4 = Row("Observaciones4").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones5") Then
                        .Observaciones5 = Row("Observaciones5").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones6") Then
                        .Observaciones6 = Row("Observaciones6").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones7") Then
                        .Observaciones7 = Row("Observaciones7").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones8") Then
                        .Observaciones8 = Row("Observaciones8").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones9") Then
                        .Observaciones9 = Row("Observaciones9").ToString().Trim()
                    End If
                    If Row.Table.Columns.Contains("Observaciones10") Then
                        .Observaciones10 = Row("Observaciones10").ToString().Trim()
                    End If

                    'Bloque de Extras
                    If Row.Table.Columns.Contains("ExtraNumerico1") Then
                        ' The extra numeric columns here are numbered from 1, whereas the header's
                        ' first one has no suffix. A missing or null column leaves the property at
                        ' its default.
                        If Not IsDBNull(Row("ExtraNumerico1")) Then
                            .ExtraNumerico1 = Row("ExtraNumerico1")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico2") Then
                        If Not IsDBNull(Row("ExtraNumerico2")) Then
                            .ExtraNumerico2 = Row("ExtraNumerico2")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico3") Then
                        If Not IsDBNull(Row("ExtraNumerico3")) Then
                            .ExtraNumerico3 = Row("ExtraNumerico3")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico4") Then
                        If Not IsDBNull(Row("ExtraNumerico4")) Then
                            .ExtraNumerico4 = Row("ExtraNumerico4")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico5") Then
                        If Not IsDBNull(Row("ExtraNumerico5")) Then
                            .ExtraNumerico5 = Row("ExtraNumerico5")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico6") Then
                        If Not IsDBNull(Row("ExtraNumerico6")) Then
                            .ExtraNumerico6 = Row("ExtraNumerico6")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico7") Then
                        If Not IsDBNull(Row("ExtraNumerico7")) Then
                            .ExtraNumerico7 = Row("ExtraNumerico7")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico8") Then
                        If Not IsDBNull(Row("ExtraNumerico8")) Then
                            .ExtraNumerico8 = Row("ExtraNumerico8")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico9") Then
                        If Not IsDBNull(Row("ExtraNumerico9")) Then
                            .ExtraNumerico9 = Row("ExtraNumerico9")
                        End If
                    End If
                    If Row.Table.Columns.Contains("ExtraNumerico10") Then
                        If Not IsDBNull(Row("ExtraNumerico10")) Then
                            .ExtraNumerico10 = Row("ExtraNumerico10")
                        End If
                    End If

                    If Row.Table.Columns.Contains("ExcluirDelCfd") Then
                        If Not IsDBNull(Row("ExcluirDelCfd")) Then
                            ' CBool gives True for any nonzero numeric cell and accepts "True" or
                            ' "False" text. Any other text throws, and the item fails through the
                            ' catch block.
                            .ExcluirDelCFD = CBool(Row("ExcluirDelCfd"))
                        End If
                    End If

                    If Row.Table.Columns.Contains("ExcluirDeImpresion") Then
                        If Not IsDBNull(Row("ExcluirDeImpresion")) Then
                            .ExcluirDeImpresion = CBool(Row("ExcluirDeImpresion"))
                        End If
                    End If

                    ' Conversion runs after every amount is read and before the product-key
                    ' lookup. Any moneda other than "PESOS" or "MXN" (trimmed, case-insensitive)
                    ' multiplies the seven amount fields by paridad. For example, ValorUnitario 10
                    ' with paridad 17.5 becomes 175. Percentages, Cantidad and the ExtraNumerico
                    ' fields are not scaled. A Nothing moneda throws on Trim, and a paridad of 0
                    ' sets every amount to zero. Here "mxn" counts as pesos, while the header's
                    ' MXN check is case-sensitive.
                    If String.Compare(moneda.Trim(), "PESOS", True) <> 0 AndAlso
                        String.Compare(moneda.Trim(), "MXN", True) <> 0 Then

                        .ValorUnitario = .ValorUnitario * paridad
                        .DescuentoImporte = .DescuentoImporte * paridad
                        .IvaImporte = .IvaImporte * paridad
                        .Importe = .Importe * paridad

                        .IepsImporte = .IepsImporte * paridad
                        .IVARetImporte = .IVARetImporte * paridad
                        .ISRRetImporte = .ISRRetImporte * paridad

                    End If

                    ' A blank ClaveProdServ here triggers the catalog lookup below.
                    .ClaveProdServ = Row("ClaveProdServ").ToString().Trim()
                    .ClaveUnidad = Row("ClaveUnidad").ToString().Trim()

                    If Row.Table.Columns.Contains("GeneraISH") Then
                        If Not IsDBNull(Row("GeneraISH")) Then
                            ' GeneraISH follows the same CBool rule as the exclusion flags above.
                            .GeneraISH = CBool(Row("GeneraISH"))
                        End If
                    End If
                    If Row.Table.Columns.Contains("ObjectoImpuesto") Then
                        If Not IsDBNull(Row("ObjectoImpuesto")) Then
                            ' ObjectoImpuesto is read as text through CStr and copied into
                            ' ObjetoImp. A missing or null column leaves ObjetoImp at its default.
                            .ObjetoImp = CStr(Row("ObjectoImpuesto"))
                        End If
                    End If
                End With

                'Se obtiene la clave del producto para el SAT
                If Not objOperacionDetalleInfo.ExcluirDelCFD Then

                    ' The lookup runs only for items that are included in the CFD and carry no SAT
                    ' product key. The product DAO prefers FacturakConnectionString, falls back to
                    ' this object's ConnectionString when that is Nothing, and then searches by
                    ' the item's NoIdentificacion value.
                    If String.IsNullOrEmpty(objOperacionDetalleInfo.ClaveProdServ) Then

                        Dim boProduct As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO()
                        boProduct.ConnectionString = FacturakConnectionString

                        If boProduct.ConnectionString Is Nothing Then
                            boProduct.ConnectionString = ConnectionString
                        End If

                        Dim product As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = boProduct.GetEntityObject(objOperacionDetalleInfo.Identificacion)

                        If product IsNot Nothing Then
                            objOperacionDetalleInfo.ClaveProdServ = product.ClaveProdServ
                        End If

                        ' An item that still has no key is only logged to the console and is
                        ' returned as it is. No exception is raised for it.
                        If String.IsNullOrEmpty(objOperacionDetalleInfo.ClaveProdServ) Then
                            Dim strErr As String = String.Format("El Producto {0} no esta Referenciado al Catalogo del SAT", objOperacionDetalleInfo.Identificacion)
                            Console.WriteLine(strErr)
                        End If

                    End If

                End If

                Return objOperacionDetalleInfo
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            ' Uses the same wrapping as the header mapper: the message is prefixed, logged and
            ' rethrown without the original exception attached.
            Dim strEx As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationDetail: {0}", ex.Message)
            Console.WriteLine(strEx)
            Throw New Exception(strEx)
        End Try
    End Function

End Class
End Namespace
