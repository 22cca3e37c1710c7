' Loads one payment header row from the PagoEncabezado table by its document number and copies its
' columns into a new CLS_OperacionInfo. The same connection string is then passed to
' GetOperacionDetailPago to attach the detail lines, keyed by the header's num_doc. When no row
' matches, the result is Nothing, and any exception reaches the caller.
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

	Public Shared ReadOnly Property BookName As String

	Public Function GetOperacionByComprobantePago(Num_Doc As String, Optional ByVal ConnString As String = "") As CLS_OperacionInfo
		Try
			Dim sql As String = ""
			Dim dtsourcePago As DataTable
			Dim Opfac As CLS_OperacionInfo = Nothing
			Dim DescTables As String = "PagoEncabezado"
			' Converting to Long first means only a number reaches the SQL text: "42" becomes 42,
			' while non-numeric input throws before any query runs.
			Dim numDocValue As Long = CLng(Num_Doc)
			' The num_doc > 0 condition makes zero or negative numbers find no row, so those calls
			' return Nothing.
			sql = String.Format("select * from {0} where (num_doc > 0) and (num_doc = {1})", DescTables, numDocValue)
			' An empty or whitespace ConnString falls back to the inherited ConnectionString; the
			' detail lookup below makes the same choice.
			dtsourcePago = SqlHelper.ExecuteDatatable(sql, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
			If Not dtsourcePago Is Nothing Then
				If dtsourcePago.Rows.Count > 0 Then
					' Only the first row is read if several share the number.
					With dtsourcePago.Rows(0)
						Opfac = New CLS_OperacionInfo
						' CInt throws if num_doc exceeds the Integer range, and CDate below throws
						' on a null FechaPago.
						Opfac.Id = CInt(.Item("num_doc"))
						Opfac.FechaFactura = CDate(.Item("FechaPago"))
						Opfac.FormaPago = IIf(Not IsDBNull(.Item("FormaDePagoP").ToString), .Item("FormaDePagoP").ToString, ".")
						Opfac.Moneda = .Item("MonedaP").ToString.Trim
						' Null numeric columns become 0 here and in the ExtraNumerico, Propina and
						' GranTotal fields.
						Opfac.Paridad = IIf(Not IsDBNull(.Item("TipoCambioP")), .Item("TipoCambioP"), 0)
						' Null text columns in these fields become a single space.
						Opfac.Sucursal.Id = IIf(Not IsDBNull(.Item("IdSucursal")), .Item("IdSucursal").ToString, " ")
						Opfac.Receptor.Rfc = IIf(Not IsDBNull(.Item("RFC")), .Item("RFC").ToString, " ")
						Opfac.Receptor.RazonSocial = IIf(Not IsDBNull(.Item("RazonSocial")), .Item("RazonSocial").ToString, " ")
						' ToString on a null column gives an empty string, so these trimmed fields
						' hold "" for null.
						Opfac.NumCtaPago = .Item("CuentaPago").ToString.Trim
						' Records which table the operation was read from.
						Opfac.BookName = "PagoEncabezado"
						Opfac.NumeroControl = .Item("NoDeControl").ToString.Trim
						Opfac.Observaciones1 = .Item("Observaciones").ToString.Trim
						Opfac.Observaciones2 = .Item("Observaciones2").ToString.Trim
						Opfac.Observaciones3 = .Item("Observaciones3").ToString.Trim
						Opfac.Observaciones4 = .Item("Observaciones4").ToString.Trim
						Opfac.Observaciones5 = .Item("Observaciones5").ToString.Trim
						Opfac.Observaciones6 = .Item("Observaciones6").ToString.Trim
						Opfac.Observaciones7 = .Item("Observaciones7").ToString.Trim
						Opfac.Observaciones8 = .Item("Observaciones8").ToString.Trim
						Opfac.Observaciones9 = .Item("Observaciones9").ToString.Trim
						Opfac.Observaciones10 = .Item("Observaciones10").ToString.Trim
						Opfac.ExtraNumerico1 = IIf(Not IsDBNull(.Item("Extranumerico")), .Item("Extranumerico"), 0)
						Opfac.ExtraNumerico2 = IIf(Not IsDBNull(.Item("Extranumerico2")), .Item("Extranumerico2"), 0)
						Opfac.ExtraNumerico3 = IIf(Not IsDBNull(.Item("Extranumerico3")), .Item("Extranumerico3"), 0)
						Opfac.ExtraNumerico4 = IIf(Not IsDBNull(.Item("Extranumerico4")), .Item("Extranumerico4"), 0)
						Opfac.ExtraNumerico5 = IIf(Not IsDBNull(.Item("Extranumerico5")), .Item("Extranumerico5"), 0)
						Opfac.ExtraNumerico6 = IIf(Not IsDBNull(.Item("Extranumerico6")), .Item("Extranumerico6"), 0)
						Opfac.ExtraNumerico7 = IIf(Not IsDBNull(.Item("Extranumerico7")), .Item("Extranumerico7"), 0)
						Opfac.ExtraNumerico8 = IIf(Not IsDBNull(.Item("Extranumerico8")), .Item("Extranumerico8"), 0)
						Opfac.ExtraNumerico9 = IIf(Not IsDBNull(.Item("Extranumerico9")), .Item("Extranumerico9"), 0)
						Opfac.ExtraNumerico10 = IIf(Not IsDBNull(.Item("Extranumerico10")), .Item("Extranumerico10"), 0)
						Opfac.Propina = IIf(Not IsDBNull(.Item("TotalPropina")), .Item("TotalPropina"), 0)
						Opfac.GranTotal = IIf(Not IsDBNull(.Item("GranTotalPago")), .Item("GranTotalPago"), 0)
						Opfac.TipoRelacionCFDIRelacionado = IIf(Not IsDBNull(.Item("TipoRelacionCFDIRelacionado")), .Item("TipoRelacionCFDIRelacionado"), "")
						Opfac.UUIDCFDIRelacionado = IIf(Not IsDBNull(.Item("UUIDCFDIRelacionado")), .Item("UUIDCFDIRelacionado"), "")
						' Detail lines are fetched by the Id set above, so they follow the
						' header's num_doc.
						Opfac.Detalle = GetOperacionDetailPago(Opfac.Id, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
					End With
				End If
			End If
			Return Opfac
		Catch ex As Exception
			Throw ex
		End Try
	End Function

End Class
