' Builds a payment record from one database row and sets the CFD version on the shared general
' configuration. GetSQLOperationHeaderPago copies the row's columns into a CLS_Pago, trimming
' text, normalizing the payment date and exchange rate, and checking gGeneralConfig to decide
' whether tip and grand-total columns are read. SetCFDVersion loads gGeneralConfig from the
' database when it is still Nothing, then maps a version string onto it. gGeneralConfig is the
' shared state between the two: GetSQLOperationHeaderPago reads it without loading it, so it must
' be set beforehand, for example by SetCFDVersion with a non-empty version.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Framework
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.PagoExtranjeras
Imports LORVAVEX.MINETRA.Satelites.Facturak.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak.Signature
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

#Region " Metodos Privados de la clase "

        ''' <summary>
        ''' Returns a new CLS_Pago filled from Row; a Nothing row raises an exception instead of
        ''' returning an empty object. Columns are read by name, so a row lacking any column read
        ''' here throws, and the Catch below wraps that error.
        ''' </summary>
        Private Function GetSQLOperationHeaderPago(ByVal Row As DataRow) As CLS_Pago
            Dim oPago As New CLS_Pago

            Try
                If Row IsNot Nothing Then

                    With oPago
                        ' Val reads the leading numeric text and CInt rounds it, so "12abc" gives
                        ' 12 and "abc" gives 0.
                        If Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = CInt(Val(Row.Item("NUM_DOC")))
                        ' CuentaPago and RFC have no DBNull check; DBNull converts to an empty
                        ' string, so a null column yields "" here rather than an error.
                        .CuentaPago = Row.Item("CuentaPago").ToString.Trim

                        .RFC = Row.Item("RFC").ToString.Trim
                        ' Without a FechaPago value, the current time is used. Both the current
                        ' time and a stored date are turned into the "yyyy-MM-ddTHH:mm:ss" form.
                        .FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                        If Not IsDBNull(Row.Item("FechaPago")) Then
                            .FechaPago = Row.Item("FechaPago").ToString.Trim
                            ' Convert.ToDateTime parses with the current culture; text it cannot
                            ' parse throws and aborts the row. A stored value at 14:05 comes out
                            ' ending in "T14:05:00".
                            .FechaPago = Convert.ToDateTime(.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                        End If

                        Dim oBookDAO As New Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {
                                        .ConnectionString = Me.ConnectionString
                                    }

                        .FormaDePagoP = Row.Item("FormaDePagoP").ToString.Trim

                        .MonedaP = Row.Item("MonedaP").ToString.Trim

                        ' For a currency other than MXN, a null or empty rate becomes "", which
                        ' makes Convert.ToDecimal throw and aborts the whole row.
                        If .MonedaP.ToString <> "MXN" Then
                            ' The rate goes through Decimal and back to text, which drops
                            ' surrounding spaces but keeps the scale, so " 20.50 " is stored as
                            ' "20.50".
                            .TipoCambioP = CStr(Convert.ToDecimal(Row.Item("TipoCambioP").ToString.Trim))
                        ' For MXN an empty rate defaults to "1"; a rate that is present is parsed
                        ' and kept as given, not forced to 1.
                        ElseIf .MonedaP.ToString = "MXN" Then
                            If String.IsNullOrEmpty(Row.Item("TipoCambioP").ToString.Trim) Then
                                .TipoCambioP = CStr(1)
                            Else
                                .TipoCambioP = CStr(Convert.ToDecimal(Row.Item("TipoCambioP").ToString.Trim))
                            End If
                        End If

                        ' Monto is converted straight to text, so its format follows the column
                        ' type and culture rather than being normalized like TipoCambioP.
                        If Not IsDBNull(Row.Item("Monto")) Then .Monto = CStr(Row.Item("Monto"))

                        If Not IsDBNull(Row.Item("NumOperacion")) Then .NumOperacion = Row.Item("NumOperacion").ToString.Trim
                        If Not IsDBNull(Row.Item("RfcEmisorCtaOrd")) Then .RfcEmisorCtaOrd = Row.Item("RfcEmisorCtaOrd").ToString.Trim

                        If Not IsDBNull(Row.Item("NomBancoOrdExt")) Then .NomBancoOrdExt = Row.Item("NomBancoOrdExt").ToString.Trim

                        If Not IsDBNull(Row.Item("CtaOrdenante")) Then .CtaOrdenante = Row.Item("CtaOrdenante").ToString.Trim

                        If Not IsDBNull(Row.Item("RfcEmisorCtaBen")) Then .RfcEmisorCtaBen = Row.Item("RfcEmisorCtaBen").ToString.Trim

                        If Not IsDBNull(Row.Item("CtaBeneficiario")) Then .CtaBeneficiario = Row.Item("CtaBeneficiario").ToString.Trim

                        If Not IsDBNull(Row.Item("TipoCadPago")) Then .TipoCadPago = Row.Item("TipoCadPago").ToString.Trim
                        If Not IsDBNull(Row.Item("CertPago")) Then .CertPago = Row.Item("CertPago").ToString.Trim
                        If Not IsDBNull(Row.Item("CadPago")) Then .CadPago = Row.Item("CadPago").ToString.Trim
                        If Not IsDBNull(Row.Item("SelloPago")) Then .SelloPago = Row.Item("SelloPago").ToString.Trim
                        If Not IsDBNull(Row.Item("NoDeControl")) Then .NoDeControl = Row.Item("NoDeControl").ToString.Trim


                        ' If gGeneralConfig is Nothing this line throws and the Catch wraps the
                        ' error. In RECIBO_PAGOS mode TotalPropina and GranTotalPago keep their
                        ' defaults, and because they are read only inside this branch those
                        ' columns need not exist.
                        If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.RECIBO_PAGOS Then

                            If Not IsDBNull(Row.Item("TotalPropina")) Then .TotalPropina = CStr(Row.Item("TotalPropina"))
                            If Not IsDBNull(Row.Item("GranTotalPago")) Then .GranTotalPago = CStr(Row.Item("GranTotalPago"))


                        End If
                        If Not IsDBNull(Row.Item("Observaciones")) Then .Observaciones = CStr(Row.Item("Observaciones"))
                        If Not IsDBNull(Row.Item("Observaciones2")) Then .Observaciones2 = CStr(Row.Item("Observaciones2"))
                        If Not IsDBNull(Row.Item("Observaciones3")) Then .Observaciones3 = CStr(Row.Item("Observaciones3"))
                        If Not IsDBNull(Row.Item("Observaciones4")) Then .Observaciones4 = CStr(Row.Item("Observaciones4"))
                        If Not IsDBNull(Row.Item("Observaciones5")) Then .Observaciones5 = CStr(Row.Item("Observaciones5"))
                        If Not IsDBNull(Row.Item("Observaciones6")) Then .Observaciones6 = CStr(Row.Item("Observaciones6"))
                        If Not IsDBNull(Row.Item("Observaciones7")) Then .Observaciones7 = CStr(Row.Item("Observaciones7"))
                        If Not IsDBNull(Row.Item("Observaciones8")) Then .Observaciones8 = CStr(Row.Item("Observaciones8"))
                        If Not IsDBNull(Row.Item("Observaciones9")) Then .Observaciones9 = CStr(Row.Item("Observaciones9"))
                        If Not IsDBNull(Row.Item("Observaciones10")) Then .Observaciones10 = CStr(Row.Item("Observaciones10"))
                        ' CDec accepts numeric column values; a non-numeric value in any
                        ' Extranumerico column throws and aborts the whole row.
                        If Not IsDBNull(Row.Item("Extranumerico")) Then .Extranumerico = CDec(Row.Item("Extranumerico"))
                        If Not IsDBNull(Row.Item("Extranumerico2")) Then .Extranumerico2 = CDec(Row.Item("Extranumerico2"))
                        If Not IsDBNull(Row.Item("Extranumerico3")) Then .Extranumerico3 = CDec(Row.Item("Extranumerico3"))
                        If Not IsDBNull(Row.Item("Extranumerico4")) Then .Extranumerico4 = CDec(Row.Item("Extranumerico4"))
                        If Not IsDBNull(Row.Item("Extranumerico5")) Then .Extranumerico5 = CDec(Row.Item("Extranumerico5"))
                        If Not IsDBNull(Row.Item("Extranumerico6")) Then .Extranumerico6 = CDec(Row.Item("Extranumerico6"))
                        If Not IsDBNull(Row.Item("Extranumerico7")) Then .Extranumerico7 = CDec(Row.Item("Extranumerico7"))
                        If Not IsDBNull(Row.Item("Extranumerico8")) Then .Extranumerico8 = CDec(Row.Item("Extranumerico8"))
                        If Not IsDBNull(Row.Item("Extranumerico9")) Then .Extranumerico9 = CDec(Row.Item("Extranumerico9"))
                        If Not IsDBNull(Row.Item("Extranumerico10")) Then .Extranumerico10 = CDec(Row.Item("Extranumerico10"))

                        If Not IsDBNull(Row.Item("TipoRelacionCFDIRelacionado")) Then .TipoRelacionCFDIRelacionado = CStr(Row.Item("TipoRelacionCFDIRelacionado"))
                        If Not IsDBNull(Row.Item("UUIDCFDIRelacionado")) Then .UUIDCFDIRelacionado = CStr(Row.Item("UUIDCFDIRelacionado"))
                        ' Converted like Id: the leading numeric part is kept and rounded to an
                        ' integer, so non-numeric text gives 0.
                        If Not IsDBNull(Row.Item("IDCliente")) Then .IDCliente = CInt(Val(Row.Item("IDCliente")))

                        ' Trim only stripped the ends, so interior spaces are removed here as
                        ' well: "ABC 123" becomes "ABC123".
                        If .RFC.Contains(" ") Then
                            .RFC = .RFC.Replace(" ", "")
                        End If

                    End With

                Else
                    ' Raised inside the Try, so this message also receives the class prefix in the
                    ' Catch below.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch Ex As Exception
                ' Each failure, including the missing-row case, is written to the console and
                ' rethrown as a plain Exception with a prefixed message; the original exception is
                ' not attached as the inner exception, so its type and stack trace are lost.
                Dim sMensaje As String = $"CLS_GenericSQLInterfaseDAO.GetSQLOperationHeader: {Ex.Message}"

                Console.WriteLine(sMensaje)
                Throw New Exception(sMensaje)
            End Try

            Return oPago
        End Function


        ''' <summary>
        ''' A Nothing or empty version leaves the configuration untouched. Otherwise the shared
        ''' gGeneralConfig is loaded lazily through CLS_GeneralConfigDAO with this object's
        ''' ConnectionString, and only its CFDVersion is then changed.
        ''' </summary>
        Private Function SetCFDVersion(ByVal VersionDelArchivo As String) As Boolean

            If Not String.IsNullOrEmpty(VersionDelArchivo) Then

                If IsNothing(gGeneralConfig) Then
                    Dim oDAO As New CLS_GeneralConfigDAO With {
                                    .ConnectionString = Me.ConnectionString
                                }
                    gGeneralConfig = oDAO.GetGeneralConfiguracion()
                End If

                ' If loading still produced Nothing, no version is set.
                If Not IsNothing(gGeneralConfig) Then

                    ' Matching is on the exact string: "4.0" gives CFDI40 and "3.3" gives CFDI33,
                    ' while any other text, such as "4" or "3.30", falls through to CFDI32.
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


#End Region

    End Class

End Namespace
