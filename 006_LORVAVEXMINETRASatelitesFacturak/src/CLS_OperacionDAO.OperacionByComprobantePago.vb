' Looks up one payment header in the PagoEncabezado table by document number and maps its columns
' onto a CLS_OperacionInfo, then attaches its detail lines through GetOperacionDetailPago. An
' explicit connection string, if given, overrides the inherited ConnectionString for both the
' header query and the detail call. Input that does not parse as a number, or a number with no
' matching row, returns Nothing instead of an object.
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns Nothing when Num_Doc is not a whole number or no row matches; otherwise returns a
    ''' populated object whose Detail comes from a second query.
    ''' </summary>
    Public Function GetOperacionByComprobantePago(Num_Doc As String, Optional ConnString As String = "") As CLS_OperacionInfo
        Try
            Dim _GetOperacionByComprobantePago As CLS_OperacionInfo = Nothing
            Dim BookName As String = "PagoEncabezado"
            Dim sSQL As String
            Dim numDocValue As Long
            ' Long.TryParse accepts surrounding whitespace and a sign, so " 00123 " becomes 123,
            ' but "12.5" or "" fail here and end the lookup early.
            If Not Long.TryParse(Num_Doc, numDocValue) Then
                Return _GetOperacionByComprobantePago
            End If
            ' Only the parsed Long is formatted into the SQL, so the text holds nothing but digits
            ' and an optional sign. The num_doc > 0 filter means a parsed value such as -5 or 0
            ' finds no row.
            sSQL = String.Format("select * from {0} where (num_doc > 0) and (num_doc = {1})", BookName, numDocValue)

            ' A blank or whitespace-only ConnString falls back to the class's ConnectionString.
            Dim dtOperation As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
            If dtOperation IsNot Nothing AndAlso dtOperation.Rows.Count > 0 Then
                ' Only the first row is used if several share the same num_doc.
                Dim row As DataRow = dtOperation.Rows(0)
                _GetOperacionByComprobantePago = New CLS_OperacionInfo

                ' num_doc must fit in Int32 here, or CInt raises an overflow even though the
                ' lookup accepted any Long.
                _GetOperacionByComprobantePago.Id = CInt(row("num_doc"))
                ' FechaPago has no DBNull guard, so a null payment date makes CDate throw.
                _GetOperacionByComprobantePago.FechaFactura = CDate(row("FechaPago"))
                _GetOperacionByComprobantePago.FormaPago = IIf(Not IsDBNull(row("FormaDePagoP")), row("FormaDePagoP").ToString(), ".")
                _GetOperacionByComprobantePago.Moneda = row("MonedaP").ToString().Trim()
                _GetOperacionByComprobantePago.Paridad = IIf(Not IsDBNull(row("TipoCambioP")), row("TipoCambioP"), 0)
                _GetOperacionByComprobantePago.Sucursal.Id = IIf(Not IsDBNull(row("IdSucursal")), row("IdSucursal").ToString(), " ")
                _GetOperacionByComprobantePago.Receptor.Rfc = IIf(Not IsDBNull(row("RFC")), row("RFC").ToString(), " ")
                _GetOperacionByComprobantePago.Receptor.RazonSocial = IIf(Not IsDBNull(row("RazonSocial")), row("RazonSocial").ToString(), " ")
                _GetOperacionByComprobantePago.Receptor.RegimenFiscalReceptor = IIf(Not IsDBNull(row("RegimenFiscalReceptor")), row("RegimenFiscalReceptor").ToString(), " ")
                _GetOperacionByComprobantePago.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(row("CodigoPostalReceptor")), row("CodigoPostalReceptor").ToString(), " ")
                ' Unguarded text columns still work when null, because DBNull.ToString gives an
                ' empty string, which Trim leaves empty.
                _GetOperacionByComprobantePago.NumCtaPago = row("CuentaPago").ToString().Trim()
                _GetOperacionByComprobantePago.BookName = "PagoEncabezado"
                _GetOperacionByComprobantePago.NumeroControl = row("NoDeControl").ToString().Trim()

                'Observaciones
                _GetOperacionByComprobantePago.Observaciones1 = row("Observaciones").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones2 = row("Observaciones2").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones3 = row("Observaciones3").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones4 = row("Observaciones4").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones5 = row("Observaciones5").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones6 = row("Observaciones6").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones7 = row("Observaciones7").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones8 = row("Observaciones8").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones9 = row("Observaciones9").ToString().Trim()
                _GetOperacionByComprobantePago.Observaciones10 = row("Observaciones10").ToString().Trim()

                'Extras numericos
                _GetOperacionByComprobantePago.ExtraNumerico1 = IIf(Not IsDBNull(row("Extranumerico")), row("Extranumerico"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico2 = IIf(Not IsDBNull(row("Extranumerico2")), row("Extranumerico2"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico3 = IIf(Not IsDBNull(row("Extranumerico3")), row("Extranumerico3"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico4 = IIf(Not IsDBNull(row("Extranumerico4")), row("Extranumerico4"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico5 = IIf(Not IsDBNull(row("Extranumerico5")), row("Extranumerico5"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico6 = IIf(Not IsDBNull(row("Extranumerico6")), row("Extranumerico6"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico7 = IIf(Not IsDBNull(row("Extranumerico7")), row("Extranumerico7"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico8 = IIf(Not IsDBNull(row("Extranumerico8")), row("Extranumerico8"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico9 = IIf(Not IsDBNull(row("Extranumerico9")), row("Extranumerico9"), 0)
                _GetOperacionByComprobantePago.ExtraNumerico10 = IIf(Not IsDBNull(row("Extranumerico10")), row("Extranumerico10"), 0)

                _GetOperacionByComprobantePago.Propina = IIf(Not IsDBNull(row("TotalPropina")), row("TotalPropina"), 0)
                _GetOperacionByComprobantePago.GranTotal = IIf(Not IsDBNull(row("GranTotalPago")), row("GranTotalPago"), 0)

                'Tipo de Relacion de CFDI
                _GetOperacionByComprobantePago.TipoRelacionCFDIRelacionado = IIf(Not IsDBNull(row("TipoRelacionCFDIRelacionado")), row("TipoRelacionCFDIRelacionado"), "")
                _GetOperacionByComprobantePago.UUIDCFDIRelacionado = IIf(Not IsDBNull(row("UUIDCFDIRelacionado")), row("UUIDCFDIRelacionado"), "")

                ' The detail query is keyed by the Id read from num_doc and uses the same
                ' connection choice as the header query.
                _GetOperacionByComprobantePago.Detalle = GetOperacionDetailPago(_GetOperacionByComprobantePago.Id, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))

            End If

            ' Nothing when no row matched, since the object is only created inside the row check.
            Return _GetOperacionByComprobantePago

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
