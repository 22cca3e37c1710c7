' Turns one invoice DataRow into accounting entry lines (CLS_PolizaInfo) for the local tax, ISR
' and VAT withholdings, front tips, and the invoice total or discount. Each method fills a new
' entry with search keys "FAC", status "P", the given account and its description from
' CLS_CuentaContableBAL.GetCuentaInfo, a reference text, dates, and one amount rounded to two
' decimals on either the debit (Cargo) or credit (Credito) side. When the status is "C", the keys
' become "CAN", the amount moves to the other side, and the entry date comes from the row's
' cancellation column. MesProceso and AnioProceso are read from FechaPoliza after that branch, so
' they follow the final entry date.
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Consultas
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CxC
Imports LORVAVEX.PROCNASA
Imports MINETRA_App = LORVAVEX.MINETRA.CoreFoundation

Namespace BusinessLayer.Procesos
	Partial Public Class CLS_ContabilizaBAL

		''' <summary>
		''' Builds one entry for the local transferred tax in ImpLocTrasladoImporte, as a credit on
		''' a live invoice and as a debit on a cancelled one.
		''' </summary>
		Public Function Inserta_ImpDerecho(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ImpDerecho As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
			Try
				Dim polizaInfo As _
				    New MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo With
				    {
				        .[CveBusqueda1] = "FAC", .[CveBusqueda2] = "FAC", .[Estatus] = "P", .[CveCtaContable] = cuenta_ImpDerecho,
				        .[CveDepartamento] = "50",
				        .[EstatusDet] = 0
				    }
				' If the lookup result were Nothing, reading Descripcion on the next line would
				' raise, and the Catch would rethrow that error with this method's prefix.
				Dim cuenta As MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New MINETRA_App.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(cuenta_ImpDerecho)
				polizaInfo.[DescripCuenta] = cuenta.Descripcion
				' With serie "A", folio 123 and name "X", the text is "IMPUESTO LOCAL DERECHO
				' FAC/A123 X", passed to Funciones.StringLimit with 150.
				polizaInfo.[ReferenciaMovto] = Funciones.StringLimit("IMPUESTO LOCAL DERECHO  FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150)
				polizaInfo.[FechaPoliza] = FhaPoliza
				polizaInfo.[FechaMovto] = Now
				polizaInfo.[FechaDocumento] = rowFactura("InvoiceDate")
				polizaInfo.[FolioPoliza] = 0
				polizaInfo.[NumPoliza] = rowFactura("FolioNumber")
				polizaInfo.[IdCapturaContable] = IdCapturaContable
				polizaInfo.[NumMovimiento] = 1
				polizaInfo.[Cargo] = 0.0
				' Math.Round works on the late-bound row value, so 12.346 becomes 12.35, and a
				' DBNull value raises here.
				polizaInfo.[Credito] = Math.Round(rowFactura("ImpLocTrasladoImporte"), 2)
				polizaInfo.[NumReferencia] = 0
				polizaInfo.[ReferPoliza] = ""


				' This test is case-sensitive, so a lower-case "c" is handled as a live invoice,
				' unlike the String.Compare test in InsertaCreditoDevengarOrden.
				If StatusFactura = "C" Then

					polizaInfo.[CveBusqueda1] = "CAN"
					polizaInfo.[CveBusqueda2] = "CAN"

					polizaInfo.[Cargo] = Math.Round(rowFactura("ImpLocTrasladoImporte"), 2)    'Es asi porque ya esta negativo
					polizaInfo.[Credito] = 0.0
					' For cancellations the FhaPoliza argument is replaced by the row's
					' CancelledOn date, which also drives the month and year below.
					polizaInfo.FechaPoliza = rowFactura("CancelledOn")

				End If

				' A cancellation date in March gives MesProceso 3 even if FhaPoliza fell in
				' another month.
				polizaInfo.[MesProceso] = polizaInfo.[FechaPoliza].Month
				polizaInfo.[AnioProceso] = polizaInfo.[FechaPoliza].Year

				Return polizaInfo

			Catch ex As Exception
				' Only the message goes into the new Exception, prefixed with the method name; the
				' original exception is not attached.
				Throw New Exception("inserta_ImpDerecho:    " & ex.Message)
			End Try

		End Function

		''' <summary>
		''' Builds the ISR withholding entry from RetencionISR: a debit on a live invoice and a
		''' credit on a cancelled one, the reverse of the local tax and tip entries.
		''' </summary>
		Public Function Inserta_ISR(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ISR As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
			Try
				Dim polizaInfo As _
				    New MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo With
				    {
				        .[CveBusqueda1] = "FAC", .[CveBusqueda2] = "FAC", .[Estatus] = "P", .[CveCtaContable] = cuenta_ISR,
				        .[CveDepartamento] = "50",
				        .[EstatusDet] = 0
				    }
				Dim cuenta As MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New MINETRA_App.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(cuenta_ISR)
				polizaInfo.[DescripCuenta] = cuenta.Descripcion
				polizaInfo.[ReferenciaMovto] = Funciones.StringLimit("IMPUESTO SOBRE RENTA  FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150)
				polizaInfo.[FechaPoliza] = FhaPoliza
				polizaInfo.[FechaMovto] = Now
				polizaInfo.[FechaDocumento] = rowFactura("InvoiceDate")
				polizaInfo.[FolioPoliza] = 0
				polizaInfo.[NumPoliza] = rowFactura("FolioNumber")
				polizaInfo.[IdCapturaContable] = IdCapturaContable
				polizaInfo.[NumMovimiento] = 1
				polizaInfo.[Cargo] = Math.Round(rowFactura("RetencionISR"), 2)
				polizaInfo.[Credito] = 0.0

				If StatusFactura = "C" Then

					polizaInfo.[CveBusqueda1] = "CAN"
					polizaInfo.[CveBusqueda2] = "CAN"
					polizaInfo.[Cargo] = 0.0
					polizaInfo.[Credito] = Math.Round(rowFactura("RetencionISR"), 2)

					polizaInfo.FechaPoliza = rowFactura("CancelledOn")

				End If


				polizaInfo.[NumReferencia] = 0
				polizaInfo.[ReferPoliza] = ""
				polizaInfo.[MesProceso] = polizaInfo.[FechaPoliza].Month
				polizaInfo.[AnioProceso] = polizaInfo.[FechaPoliza].Year

				Return polizaInfo

			Catch ex As Exception
				' Errors from this method surface with the prefix "inserta_ISH: ", which is the
				' text to search for in logs.
				Throw New Exception("inserta_ISH: " & ex.Message)
			End Try

		End Function

		''' <summary>
		''' Same shape as Inserta_ISR, using RetencionIVA: a debit when live and a credit when
		''' cancelled.
		''' </summary>
		Public Function Inserta_IVARetenido(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_IVARetenido As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
			Try
				Dim polizaInfo As _
				    New MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo With
				    {
				        .[CveBusqueda1] = "FAC", .[CveBusqueda2] = "FAC", .[Estatus] = "P", .[CveCtaContable] = cuenta_IVARetenido,
				        .[CveDepartamento] = "50",
				        .[EstatusDet] = 0
				    }
				Dim cuenta As MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New MINETRA_App.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(cuenta_IVARetenido)
				polizaInfo.[DescripCuenta] = cuenta.Descripcion
				polizaInfo.[ReferenciaMovto] = Funciones.StringLimit("Retencion IVA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150)
				polizaInfo.[FechaPoliza] = FhaPoliza
				polizaInfo.[FechaMovto] = Now
				polizaInfo.[FechaDocumento] = rowFactura("InvoiceDate")
				polizaInfo.[FolioPoliza] = 0
				polizaInfo.[NumPoliza] = rowFactura("FolioNumber")
				polizaInfo.[IdCapturaContable] = IdCapturaContable
				polizaInfo.[NumMovimiento] = 1
				polizaInfo.[Cargo] = Math.Round(rowFactura("RetencionIVA"), 2)
				polizaInfo.[Credito] = 0.0

				If StatusFactura = "C" Then

					polizaInfo.[CveBusqueda1] = "CAN"
					polizaInfo.[CveBusqueda2] = "CAN"
					polizaInfo.[Cargo] = 0.0
					polizaInfo.[Credito] = Math.Round(rowFactura("RetencionIVA"), 2)

					polizaInfo.FechaPoliza = rowFactura("CancelledOn")

				End If

				polizaInfo.[NumReferencia] = 0
				polizaInfo.[ReferPoliza] = ""
				polizaInfo.[MesProceso] = polizaInfo.[FechaPoliza].Month
				polizaInfo.[AnioProceso] = polizaInfo.[FechaPoliza].Year


				Return polizaInfo

			Catch ex As Exception
				Throw New Exception("inserta_IVARetenido: " & ex.Message)
			End Try

		End Function

		''' <summary>
		''' Builds the tip entry from the Propina column, as a credit when live and a debit when
		''' cancelled, matching Inserta_ImpDerecho.
		''' </summary>
		Public Function Inserta_PropinaFront(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_Propina As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
			Try

				Dim polizaInfo As _
				    New MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo With
				    {
				        .[CveBusqueda1] = "FAC", .[CveBusqueda2] = "FAC", .[Estatus] = "P", .[CveCtaContable] = cuenta_Propina,
				        .[CveDepartamento] = "50",
				        .[EstatusDet] = 0
				    }
				Dim cuenta As MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = New MINETRA_App.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(cuenta_Propina)
				polizaInfo.[DescripCuenta] = cuenta.Descripcion
				polizaInfo.[ReferenciaMovto] = Funciones.StringLimit("PROPINA FRONT FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150)
				polizaInfo.[FechaPoliza] = FhaPoliza
				polizaInfo.[FechaMovto] = Now
				polizaInfo.[FechaDocumento] = rowFactura("InvoiceDate")
				polizaInfo.[FolioPoliza] = 0
				polizaInfo.[NumPoliza] = rowFactura("FolioNumber")
				polizaInfo.[IdCapturaContable] = IdCapturaContable
				polizaInfo.[NumMovimiento] = 1
				polizaInfo.[Cargo] = 0.0
				polizaInfo.[Credito] = Math.Round(rowFactura("Propina"), 2)


				If StatusFactura = "C" Then

					polizaInfo.[CveBusqueda1] = "CAN"
					polizaInfo.[CveBusqueda2] = "CAN"
					polizaInfo.[Cargo] = Math.Round(rowFactura("Propina"), 2)
					polizaInfo.[Credito] = 0.0

					polizaInfo.FechaPoliza = rowFactura("CancelledOn")

				End If

				polizaInfo.[NumReferencia] = 0
				polizaInfo.[ReferPoliza] = ""
				polizaInfo.[MesProceso] = polizaInfo.[FechaPoliza].Month
				polizaInfo.[AnioProceso] = polizaInfo.[FechaPoliza].Year


				Return polizaInfo

			Catch ex As Exception
				Throw New Exception("inserta_PropinaFront:" & ex.Message)
			End Try

		End Function

		''' <summary>
		''' Builds the entry for the whole invoice (TipoMovto "F") or its discount ("D"). The
		''' department defaults to "50" when blank, and the date comes from FechaTimbrado or, when
		''' cancelled, CancelledOnSAT. Currency rules set the amount, and the entry also carries the
		''' currency, parity, RFC, UUID and MontoXML.
		''' </summary>
		Private Function InsertaCreditoDevengarOrden(ByVal TipoMovto As String,
										ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String,
										Optional CveDepartamentoContable As String = "", Optional ConceptoServicio As String = "") _
			As MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
			Try
				Dim polizaInfo As _
					New MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo With
						{
							.CveBusqueda1 = "FAC",
							.CveBusqueda2 = "FAC",
							.Estatus = "P",
							.CveCtaContable = CveCtaContable,
							.CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50"),
							.EstatusDet = 0
						}
				Dim cuenta As MINETRA_App.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo =
					(New MINETRA_App.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL).GetCuentaInfo(CveCtaContable)

				polizaInfo.DescripCuenta = cuenta.Descripcion

				' The code is trimmed and upper-cased, so " f " matches "F". Any other code sets
				' no reference here and no amount below, apart from zeroing one side.
				Select Case TipoMovto.Trim.ToUpper
					Case "F"

						polizaInfo.ReferenciaMovto =
							Funciones.StringLimit("FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"),
							                      150)
						' Only "F" entries get the folio as NumReferencia and a TipoMovimiento.
						polizaInfo.NumReferencia = rowFactura("FolioNumber")
						polizaInfo.TipoMovimiento = "F"

					Case "D"

						' Unlike the "F" text, the folio number and the trade name are joined here
						' with no space.
						polizaInfo.ReferenciaMovto = Funciones.StringLimit("DESCUENTO FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)

				End Select

				polizaInfo.FechaPoliza = rowFactura("FechaTimbrado")
				' This comparison ignores case, and for both "F" and "D" it replaces the reference
				' with "CANCELA FAC/..." and the date with CancelledOnSAT.
				If String.Compare(StatusFactura, "C", True) = 0 Then

					polizaInfo.CveBusqueda1 = "CAN"
					polizaInfo.CveBusqueda2 = "CAN"
					polizaInfo.ReferenciaMovto = Funciones.StringLimit("CANCELA FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150)
					polizaInfo.FechaPoliza = rowFactura("CancelledOnSAT")
				End If
				polizaInfo.FechaMovto = Now
				polizaInfo.FechaDocumento = rowFactura("InvoiceDate")
				polizaInfo.FolioPoliza = 0
				polizaInfo.NumPoliza = rowFactura("FolioNumber")
				polizaInfo.SerieReferencia = rowFactura("FolioSerie").ToString.Trim

				polizaInfo.IdCapturaContable = IdCapturaContable
				polizaInfo.NumMovimiento = 1

				' A blank or whitespace-only concept is stored as an empty string.
				polizaInfo.CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(ConceptoServicio), ConceptoServicio, "")

				Dim importeSolicitud As Double = 0.0#
				Dim monedaFactura As String
				Dim paridadFactura As Double

				' CType raises on a DBNull total, and the Catch rethrows it as an inserta_Cargo
				' error.
				importeSolicitud = CType(rowFactura("TotalAPagar"), Double)

				' A null currency becomes "" and a null parity becomes 0.
				monedaFactura = IIf(IsDBNull(rowFactura("Moneda")), "", rowFactura("Moneda"))
				paridadFactura = IIf(IsDBNull(rowFactura("Paridad")), 0.0#, rowFactura("Paridad"))

				' With the flag "S", USD amounts are reported in dollars: 1,700.00 at parity 17
				' becomes 100.00. Other currencies are left unchanged in this branch.
				If ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "S" Then
					'Manda la contabilidad en dolares
					If monedaFactura = "USD" Then importeSolicitud = importeSolicitud / paridadFactura

				Else
					'Manda la contabilidad en pesos

					If monedaFactura <> "MXN" Then
						' Every currency other than "MXN", "" included, is turned into cents of
						' foreign currency and back: 1,000.00 at 17.5 gives 57.142857, then 57.14,
						' then 999.95 pesos. With parity 0 the Double division gives Infinity and
						' the product gives NaN, not an exception.
						importeSolicitud = Math.Round(importeSolicitud / paridadFactura, 2)
						importeSolicitud = importeSolicitud * paridadFactura

					End If

				End If

				' The final rounding to cents matters on the dollar path, where 1,000.00 / 17.5 =
				' 57.142857 becomes 57.14.
				importeSolicitud = Math.Round(importeSolicitud, 2)

				polizaInfo.Moneda = monedaFactura
				polizaInfo.Paridad = paridadFactura

				' True means a live invoice, so the amount goes to credit; a cancellation puts it
				' on the debit side. The discount amount is the rounded Descuento column and does
				' not go through the currency conversion above.
				Select Case String.Compare(StatusFactura, "C", True) <> 0
					Case True
						polizaInfo.Cargo = 0.0#

						Select Case TipoMovto.Trim.ToUpper
							Case "F"
								polizaInfo.Credito = importeSolicitud

							Case "D"
								polizaInfo.Credito = Math.Round(rowFactura("Descuento"), 2)

						End Select
					Case Else
						polizaInfo.Credito = 0.0#

						Select Case TipoMovto.Trim.ToUpper
							Case "F"
								polizaInfo.Cargo = importeSolicitud

							Case "D"
								polizaInfo.Cargo = Math.Round(rowFactura("Descuento"), 2)

						End Select
				End Select

				polizaInfo.ReferPoliza = ""
				polizaInfo.RFCxml = rowFactura("RFC").ToString.Trim
				polizaInfo.UUIDxml = rowFactura("UUID").ToString.Trim
				' MontoXML always gets the converted invoice total, even on "D" entries whose
				' debit or credit holds the discount.
				polizaInfo.MontoXML = importeSolicitud

				' The month and year come from FechaTimbrado, or from CancelledOnSAT for a
				' cancellation.
				polizaInfo.MesProceso = polizaInfo.FechaPoliza.Month
				polizaInfo.AnioProceso = polizaInfo.FechaPoliza.Year

				Return polizaInfo

			Catch ex As Exception
				' Errors from this method carry the prefix "inserta_Cargo: ".
				Throw New Exception(String.Format("inserta_Cargo: {0}", ex.Message))
			End Try
		End Function


	End Class
End Namespace
