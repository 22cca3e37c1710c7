' Turns rows read from SQL into invoice line objects and into related-document payment objects for
' the partial class CLS_GenericSQLInterfaseDAO. GetSQLOperationDetail copies a detail row field by
' field. It reads optional columns only when the table has them, and converts amounts by the given
' exchange rate when the currency is not pesos. It then fills a missing product-service key by
' looking the product up through CLS_ProductDAO, using the class's connection strings.
' GetSQLOperationDetailPago maps a payment row and reads tip columns only when the global
' configuration uses a non-normal client payment type. Both methods print any failure to the
' console and rethrow it as a new Exception whose message starts with a method prefix.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO
#Region " Methods "
        ''' <summary>
        ''' Row must not be Nothing, and moneda must not be Nothing because Trim is called on it.
        ''' Columns read without a Contains check are required, so a missing one throws. The Catch
        ''' block then rewraps that error. Optional columns are checked first, and when one is
        ''' absent its property keeps whatever CLS_OperacionDetalleInfo starts it with.
        ''' </summary>
        Private Function GetSQLOperationDetail(ByVal Row As DataRow, ByVal moneda As String, ByVal paridad As Double) As CLS_OperacionDetalleInfo
            Try
                If (Row IsNot Nothing) Then
                    Dim NewLine As New CLS_OperacionDetalleInfo
                    With NewLine
                        ' If skips Val for a null value. Val reads only the leading numeric part of
                        ' the value's text.
                        .Cantidad = If(Not IsDBNull(Row("Cantidad")), Val(Row("Cantidad")), 0)
                        ' ToString on a DBNull gives an empty string, so these text columns become
                        ' "" when null rather than throwing. Trim strips padding such as trailing
                        ' spaces from fixed-width columns.
                        .Unidades = Row("Unidad").ToString.Trim
                        .Identificacion = Row("NoIdentificacion").ToString.Trim
                        .Codigo = Row("Codigo").ToString.Trim
                        .Descripcion = Row("Descripcion").ToString.Trim

                        ' CDec would throw on DBNull, so each numeric column is read only when it
                        ' is not null. A null leaves the property at its initial value.
                        If (Not IsDBNull(Row("ValorUnitario"))) Then
                            .ValorUnitario = CDec(Row("ValorUnitario"))
                        End If
                        ' Visual Basic ignores case, so row and Row are the same parameter.
                        If (Not IsDBNull(row("DescuentoPorcentaje"))) Then
                            .DescuentoPorciento = CDec(row("DescuentoPorcentaje"))
                        End If

                        If (Not IsDBNull(Row("DescuentoImporte"))) Then
                            .DescuentoImporte = CDec(Row("DescuentoImporte"))
                        End If

                        If (Not IsDBNull(Row("IvaPorcentaje"))) Then
                            .IvaPorciento = CDec(Row("IvaPorcentaje"))
                        End If
                        If (Not IsDBNull(Row("IvaImporte"))) Then
                            .IvaImporte = CDec(Row("IvaImporte"))
                        End If
                        If (Not IsDBNull(Row("IVARetenidoPorcentaje"))) Then
                            .IVARetPorcentaje = CDec(Row("IVARetenidoPorcentaje"))
                        End If
                        If (Not IsDBNull(Row("IVARetenidoImporte"))) Then
                            .IVARetImporte = CDec(Row("IVARetenidoImporte"))
                        End If
                        If (Not IsDBNull(Row("ISRPorcentaje"))) Then
                            .ISRRetPorcentaje = CDec(Row("ISRPorcentaje"))
                        End If
                        If (Not IsDBNull(Row("ISRImporte"))) Then
                            .ISRRetImporte = CDec(Row("ISRImporte"))
                        End If
                        ' The IEPS columns are optional at two levels: a table without the column
                        ' and a null value both leave the property untouched.
                        If Row.Table.Columns.Contains("IepsImporte") Then
                            If (Not IsDBNull(Row("IepsImporte"))) Then
                                .IepsImporte = CDec(Row("IepsImporte"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("IepsPorcentaje") Then
                            If (Not IsDBNull(Row("IepsPorcentaje"))) Then
                                .IepsPorcentaje = CDec(Row("IepsPorcentaje"))
                            End If
                        End If

                        If (Not IsDBNull(Row("Importe"))) Then
                            .Importe = CDec(Row("Importe"))
                        End If
                        ' CStr converts whatever type the column holds into text; a null skips the
                        ' assignment.
                        If (Not IsDBNull(Row("TipoIVATrasladado"))) Then
                            .TipoIVATrasladado = CStr(Row("TipoIVATrasladado"))
                        End If
                        If (Not IsDBNull(Row("TipoIEPSTrasladado"))) Then
                            .TipoIEPSTrasladado = CStr(Row("TipoIEPSTrasladado"))
                        End If
                        ' Unlike Observaciones2 to 10, these five columns are required. A table
                        ' without one of them throws and is reported through the Catch block.
                        .Observaciones = Row("Observacion").ToString.Trim
                        .Pedimento = Row("Pedimento").ToString.Trim
                        .FhaPedimento = Row("FhaPedimento").ToString.Trim
                        .AduanaPedimento = Row("Aduana").ToString.Trim
                        .CuentaPredial = Row("CuentaPredial").ToString.Trim
                        ' Observaciones2 through Observaciones10 need no null check, because
                        ' ToString on DBNull already yields "".
                        If Row.Table.Columns.Contains("Observaciones2") Then
                            .Observaciones2 = Row("Observaciones2").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones3") Then
                            .Observaciones3 = Row("Observaciones3").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones4") Then
                            .Observaciones4 = Row("Observaciones4").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones5") Then
                            .Observaciones5 = Row("Observaciones5").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones6") Then
                            .Observaciones6 = Row("Observaciones6").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones7") Then
                            .Observaciones7 = Row("Observaciones7").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones8") Then
                            .Observaciones8 = Row("Observaciones8").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones9") Then
                            .Observaciones9 = Row("Observaciones9").ToString.Trim
                        End If
                        If Row.Table.Columns.Contains("Observaciones10") Then
                            .Observaciones10 = Row("Observaciones10").ToString.Trim
                        End If

                        ' ExtraNumerico1 through ExtraNumerico10 follow the IEPS pattern. They are
                        ' not touched by the currency conversion below.
                        If Row.Table.Columns.Contains("ExtraNumerico1") Then
                            If (Not IsDBNull(Row("ExtraNumerico1"))) Then
                                .ExtraNumerico1 = CDec(Row("ExtraNumerico1"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico2") Then
                            If (Not IsDBNull(Row("ExtraNumerico2"))) Then
                                .ExtraNumerico2 = CDec(Row("ExtraNumerico2"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico3") Then
                            If (Not IsDBNull(Row("ExtraNumerico3"))) Then
                                .ExtraNumerico3 = CDec(Row("ExtraNumerico3"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico4") Then
                            If (Not IsDBNull(Row("ExtraNumerico4"))) Then
                                .ExtraNumerico4 = CDec(Row("ExtraNumerico4"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico5") Then
                            If (Not IsDBNull(Row("ExtraNumerico5"))) Then
                                .ExtraNumerico5 = CDec(Row("ExtraNumerico5"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico6") Then
                            If (Not IsDBNull(Row("ExtraNumerico6"))) Then
                                .ExtraNumerico6 = CDec(Row("ExtraNumerico6"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico7") Then
                            If (Not IsDBNull(Row("ExtraNumerico7"))) Then
                                .ExtraNumerico7 = CDec(Row("ExtraNumerico7"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico8") Then
                            If (Not IsDBNull(Row("ExtraNumerico8"))) Then
                                .ExtraNumerico8 = CDec(Row("ExtraNumerico8"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico9") Then
                            If (Not IsDBNull(Row("ExtraNumerico9"))) Then
                                .ExtraNumerico9 = CDec(Row("ExtraNumerico9"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExtraNumerico10") Then
                            If (Not IsDBNull(Row("ExtraNumerico10"))) Then
                                .ExtraNumerico10 = CDec(Row("ExtraNumerico10"))
                            End If
                        End If
                        ' ExcluirDelCFD also decides whether the product lookup after the With
                        ' block runs, so it must be set before that point.
                        If Row.Table.Columns.Contains("ExcluirDelCfd") Then
                            If (Not IsDBNull(Row("ExcluirDelCfd"))) Then
                                .ExcluirDelCFD = CBool(Row("ExcluirDelCfd"))
                            End If
                        End If
                        If Row.Table.Columns.Contains("ExcluirDeImpresion") Then
                            If (Not IsDBNull(Row("ExcluirDeImpresion"))) Then
                                .ExcluirDeImpresion = CBool(Row("ExcluirDeImpresion"))
                            End If
                        End If
                        ' The comparison ignores case and surrounding spaces, so "mxn " or "Pesos"
                        ' skip conversion. For any other currency, each amount is multiplied by
                        ' paridad; for example, ValorUnitario 10.50 with paridad 17.2 becomes
                        ' 180.6. Percentages, Cantidad and the extra numbers stay as read. This
                        ' step must come after all the amount fields are filled, or it would scale
                        ' values not yet loaded.
                        If String.Compare(moneda.Trim, "PESOS", True) <> 0 AndAlso _
                            String.Compare(moneda.Trim, "MXN", True) <> 0 Then
                            ' Decimal times Double yields a Double in Visual Basic, so CDec brings
                            ' the product back to Decimal for the property.
                            .ValorUnitario = CDec(.ValorUnitario * paridad)
                            .DescuentoImporte = CDec(.DescuentoImporte * paridad)
                            .IvaImporte = CDec(.IvaImporte * paridad)
                            .Importe = CDec(.Importe * paridad)
                            .IepsImporte = CDec(.IepsImporte * paridad)
                            .IVARetImporte = CDec(.IVARetImporte * paridad)
                            .ISRRetImporte = CDec(.ISRRetImporte * paridad)
                        End If
                        ' ClaveProdServ is required here. When it comes back empty, the block
                        ' after End With tries to fill it.
                        .ClaveProdServ = Row("ClaveProdServ").ToString.Trim
                        .ClaveUnidad = Row("ClaveUnidad").ToString.Trim

                        If Row.Table.Columns.Contains("GeneraISH") Then
                            If (Not IsDBNull(Row("GeneraISH"))) Then
                                .GeneraISH = CBool(Row("GeneraISH"))
                            End If
                        End If

                        If Row.Table.Columns.Contains("ObjetoImpuesto") Then
                            If (Not IsDBNull(Row("ObjetoImpuesto"))) Then
                                .ObjetoImp = CStr(Row("ObjetoImpuesto"))
                            End If
                        End If

                    End With
                    ' The lookup runs only for lines that go into the CFD and lack a
                    ' product-service key. NewLine.Identificacion is used as the product key.
                    If (Not NewLine.ExcluirDelCFD AndAlso String.IsNullOrEmpty(NewLine.ClaveProdServ)) Then
                        Dim oDAO As New CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO()
                        ' FacturakConnectionString is preferred. The fallback to ConnectionString
                        ' triggers only on Nothing, not on an empty string.
                        oDAO.ConnectionString = Me.FacturakConnectionString
                        If (oDAO.ConnectionString Is Nothing) Then
                            oDAO.ConnectionString = Me.ConnectionString
                        End If

                        Dim oProduct As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = oDAO.GetEntityObject(NewLine.Identificacion)

                        ' When no product is found, the key stays empty and the message below is
                        ' printed.
                        If (oProduct IsNot Nothing) Then
                            NewLine.ClaveProdServ = oProduct.ClaveProdServ
                        End If
                        ' A still-empty key is only reported on the console. The line is returned
                        ' anyway and is not treated as an error here.
                        If (String.IsNullOrEmpty(NewLine.ClaveProdServ)) Then
                            Console.WriteLine(String.Format("El Producto {0} no esta Referenciado al Catalogo del SAT", NewLine.Identificacion))
                        End If
                    End If
                    Return NewLine
                Else
                    ' This Throw sits inside the Try, so the Catch below rewraps it with the
                    ' method prefix.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch Ex As Exception
                ' Callers receive only the message text with this prefix; the caught exception is
                ' not attached to the new one.
                Dim ErrDescription As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationDetail: {0}", Ex.Message)
                Console.WriteLine(ErrDescription)
                Throw New Exception(ErrDescription)
            End Try
        End Function
        ''' <summary>
        ''' Maps a payment-related-document row into a CLS_DoctoRelacionado. Every column read
        ''' outside the tip block is required, and NUM_DOC must convert to Integer through CInt.
        ''' Errors are handled the same way as in GetSQLOperationDetail.
        ''' </summary>
        Private Function GetSQLOperationDetailPago(ByVal Row As DataRow) As CLS_DoctoRelacionado
            Try
                If (Row IsNot Nothing) Then
                    Dim NewLine As New CLS_DoctoRelacionado
                    With NewLine
                        .Id = CInt(Row("NUM_DOC"))
                        ' IIf evaluates both branches before choosing. Here that is harmless,
                        ' because ToString on DBNull does not throw. A null IdDocumento gives "".
                        .IdDocumento = IIf(Not IsDBNull(Row("IdDocumento")), Row("IdDocumento").ToString.Trim, "")
                        .Serie = Row("Serie").ToString.Trim
                        ' Folio, TipoCambioDR, NumParcialidad and the three amounts are assigned
                        ' as raw Object values. They are converted implicitly to each property's
                        ' type, with no null check and no Trim. A value that cannot convert raises
                        ' an error that the Catch block rewraps.
                        .Folio = Row("Folio")
                        .MonedaDR = Row("MonedaDR").ToString.Trim
                        .TipoCambioDR = Row("TipoCambioDR")
                        .MetodoDePagoDR = Row("MetodoDePagoDR").ToString.Trim
                        .NumParcialidad = Row("NumParcialidad")
                        .ImpSaldoAnt = Row("ImpSaldoAnt")
                        .ImpPagado = Row("ImpPagado")
                        .ImpSaldoInsoluto = Row("ImpSaldoInsoluto")
                        .NoControl = IIf(Not IsDBNull(Row("NoDeControl")), Row("NoDeControl").ToString.Trim, "")
                        ' The tip columns are read only when the global TipoPagoClientes is not
                        ' PagoCliente_Normal. In normal mode the query does not need to return
                        ' them.
                        If MOD_General.gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.PagoCliente_Normal Then
                            ' A null tip value falls back to "", which is then converted to the
                            ' property's type like the raw values above.
                            .PropinaAnt = IIf(Not IsDBNull(Row("PropinaAnt")), Row("PropinaAnt"), "")
                            .PropinaPagada = IIf(Not IsDBNull(Row("PropinaPagada")), Row("PropinaPagada"), "")
                            .PropinaInsoluto = IIf(Not IsDBNull(Row("PropinaInsoluto")), Row("PropinaInsoluto"), "")
                            .GranTotal = IIf(Not IsDBNull(Row("GranTotal")), Row("GranTotal"), "")
                        End If
                    End With
                    Return NewLine
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch Ex As Exception
                ' The prefix names GetSQLOperationDetail, so console messages from both methods
                ' carry the same label.
                Dim ErrDescription As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationDetail: {0}", Ex.Message)
                Console.WriteLine(ErrDescription)
                Throw New Exception(ErrDescription)
            End Try
        End Function

#End Region
    End Class
End Namespace
