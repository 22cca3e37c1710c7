' Turns one payroll complement and the invoice that carries it into a single DataRow, then builds
' a text key for that row. FillRowInfoNomina12 copies the complement's issuer, employee and period
' fields, the invoice header, and the receptor's address into columns named by FieldName. Missing
' sections or empty values become DBNull, and too-early dates are replaced. Totals are then
' computed, and the key is built by CreateClavenominaWithUUID from values already written to the
' row. So the RFC, NumEmpleado and ConceptoPago columns must be filled before the key is made. The
' three key builders have identical logic.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace Business

	Partial Public Class CLS_ReciboBAL

		''' <summary>
		''' Writes into the caller's Row and returns that same row, so it must already have every
		''' FieldName column. Comprobante.Receptor, its Domicilio and Conceptos(0) are read without
		''' checks and must exist.
		''' </summary>
		Private Function FillRowInfoNomina12(ByVal Comprobante As cfdv3_2.Comprobante, ByVal Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity, ByVal Row As DataRow, ByVal UUID As String) As DataRow
			'Complemento Nomina
			Row(FieldName.Version) = Nomina.Version
			Row(FieldName.TipoNomina) = Nomina.TipoNomina
			' An unset Date is 1/1/0001, whose year is below 1753, so it is stored as 1/1/1754
			' instead of failing or being kept.
			Row(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, #1/1/1754#, Nomina.FechaPago)
			Row(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, #1/1/1754#, Nomina.FechaInicialPago)
			Row(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, #1/1/1754#, Nomina.FechaFinalPago)
			Row(FieldName.NumDiasPagados) = Nomina.NumDiasPagados

			If (Nomina.Emisor IsNot Nothing) Then
				' In VB, a String compared "= Nothing" is true for both Nothing and "", so an
				' empty CURP is stored as DBNull. For a numeric property, "= Nothing" compares
				' against zero, so a 0 value also becomes DBNull.
				Row(FieldName.EmisorCurp) = IIf(Nomina.Emisor.Curp = Nothing, DBNull.Value, Nomina.Emisor.Curp)
				Row(FieldName.RegistroPatronal) = IIf(Nomina.Emisor.RegistroPatronal = Nothing, DBNull.Value, Nomina.Emisor.RegistroPatronal)
				Row(FieldName.RfcPatronOrigen) = IIf(Nomina.Emisor.RfcPatronOrigen = Nothing, DBNull.Value, Nomina.Emisor.RfcPatronOrigen)

				' EntidadSNCF is an optional part of the issuer. When it is absent, both of its
				' columns are nulled so no value is left over from earlier use of the row.
				If (Nomina.Emisor.EntidadSNCF IsNot Nothing) Then
					Row(FieldName.OrigenRecurso) = IIf(Nomina.Emisor.EntidadSNCF.OrigenRecurso = Nothing, DBNull.Value, Nomina.Emisor.EntidadSNCF.OrigenRecurso)
					Row(FieldName.MontoRecursoPropio) = IIf(Nomina.Emisor.EntidadSNCF.MontoRecursoPropio = Nothing, DBNull.Value, Nomina.Emisor.EntidadSNCF.MontoRecursoPropio)
				Else
					Row(FieldName.OrigenRecurso) = DBNull.Value
					Row(FieldName.MontoRecursoPropio) = DBNull.Value
				End If
			Else
				' Without an issuer section, all five issuer columns are set to DBNull, including
				' the two EntidadSNCF ones.
				Row(FieldName.EmisorCurp) = DBNull.Value
				Row(FieldName.RegistroPatronal) = DBNull.Value
				Row(FieldName.RfcPatronOrigen) = DBNull.Value
				Row(FieldName.OrigenRecurso) = DBNull.Value
				Row(FieldName.MontoRecursoPropio) = DBNull.Value
			End If


			If (Nomina.Receptor IsNot Nothing) Then
				Row(FieldName.CURP) = IIf(Nomina.Receptor.Curp = Nothing, DBNull.Value, Nomina.Receptor.Curp)
				Row(FieldName.NumSeguridadSocial) = IIf(Nomina.Receptor.NumSeguridadSocial = Nothing, DBNull.Value, Nomina.Receptor.NumSeguridadSocial)
				' Clamped like the period dates. Note the else branch below stores DBNull here,
				' not 1/1/1754.
				Row(FieldName.FechaInicioRelLaboral) = IIf(Nomina.Receptor.FechaInicioRelLaboral.Year < 1753, #1/1/1754#, Nomina.Receptor.FechaInicioRelLaboral)
				Row(FieldName.Antiguedad) = IIf(Nomina.Receptor.Antigüedad = Nothing, DBNull.Value, Nomina.Receptor.Antigüedad)
				Row(FieldName.TipoContrato) = IIf(Nomina.Receptor.TipoContrato = Nothing, DBNull.Value, Nomina.Receptor.TipoContrato)
				Row(FieldName.Sindicalizado) = IIf(Nomina.Receptor.Sindicalizado = Nothing, DBNull.Value, Nomina.Receptor.Sindicalizado)
				Row(FieldName.TipoJornada) = IIf(Nomina.Receptor.TipoJornada = Nothing, DBNull.Value, Nomina.Receptor.TipoJornada)
				Row(FieldName.TipoRegimen) = IIf(Nomina.Receptor.TipoRegimen = Nothing, DBNull.Value, Nomina.Receptor.TipoRegimen)
				Row(FieldName.NumEmpleado) = IIf(Nomina.Receptor.NumEmpleado = Nothing, DBNull.Value, Nomina.Receptor.NumEmpleado)
				Row(FieldName.Departamento) = IIf(Nomina.Receptor.Departamento = Nothing, DBNull.Value, Nomina.Receptor.Departamento)
				' Puesto is the only employee field passed through Funciones.sqlEscape before it
				' is stored.
				Row(FieldName.Puesto) = IIf(Nomina.Receptor.Puesto = Nothing, DBNull.Value, Funciones.sqlEscape(Nomina.Receptor.Puesto))
				Row(FieldName.RiesgoPuesto) = IIf(Nomina.Receptor.RiesgoPuesto = Nothing, DBNull.Value, Nomina.Receptor.RiesgoPuesto)
				Row(FieldName.PeriodicidadPago) = IIf(Nomina.Receptor.PeriodicidadPago = Nothing, DBNull.Value, Nomina.Receptor.PeriodicidadPago)
				Row(FieldName.Banco) = IIf(Nomina.Receptor.Banco = Nothing, DBNull.Value, Nomina.Receptor.Banco)
				Row(FieldName.CuentaBancaria) = IIf(Nomina.Receptor.CuentaBancaria = Nothing, DBNull.Value, Nomina.Receptor.CuentaBancaria)
				Row(FieldName.SalarioBaseCotApor) = IIf(Nomina.Receptor.SalarioBaseCotApor = Nothing, DBNull.Value, Nomina.Receptor.SalarioBaseCotApor)
				Row(FieldName.SalarioDiarioIntegrado) = IIf(Nomina.Receptor.SalarioDiarioIntegrado = Nothing, DBNull.Value, Nomina.Receptor.SalarioDiarioIntegrado)
				Row(FieldName.ClaveEntFed) = IIf(Nomina.Receptor.ClaveEntFed = Nothing, DBNull.Value, Nomina.Receptor.ClaveEntFed)
			Else
				' Besides the columns the receptor branch fills, this branch also writes
				' SubRFCLabora and SubPorcentajeTiempo. Those two columns are set nowhere else in
				' this method.
				Row(FieldName.CURP) = DBNull.Value
				Row(FieldName.NumSeguridadSocial) = DBNull.Value
				Row(FieldName.FechaInicioRelLaboral) = DBNull.Value
				Row(FieldName.Antiguedad) = DBNull.Value
				Row(FieldName.TipoContrato) = DBNull.Value
				Row(FieldName.Sindicalizado) = DBNull.Value
				Row(FieldName.TipoJornada) = DBNull.Value
				Row(FieldName.TipoRegimen) = DBNull.Value
				Row(FieldName.NumEmpleado) = DBNull.Value
				Row(FieldName.Departamento) = DBNull.Value
				Row(FieldName.Puesto) = DBNull.Value
				Row(FieldName.RiesgoPuesto) = DBNull.Value
				Row(FieldName.PeriodicidadPago) = DBNull.Value
				Row(FieldName.Banco) = DBNull.Value
				Row(FieldName.CuentaBancaria) = DBNull.Value
				Row(FieldName.SalarioBaseCotApor) = DBNull.Value
				Row(FieldName.SalarioDiarioIntegrado) = DBNull.Value
				Row(FieldName.ClaveEntFed) = DBNull.Value
				Row(FieldName.SubRFCLabora) = DBNull.Value
				Row(FieldName.SubPorcentajeTiempo) = DBNull.Value
			End If

			' String concatenation with no separator, e.g. serie "A" and folio "123" give "A123".
			Row(FieldName.Series_Folios) = Comprobante.serie + Comprobante.folio
			Row(FieldName.Folio) = Comprobante.folio
			Row(FieldName.Serie) = Comprobante.serie
			' The branch column is always fixed at 1 for these rows.
			Row(FieldName.Sucursal) = 1
			Row(FieldName.Moneda) = Comprobante.Moneda
			' A zero or unset exchange rate is stored as DBNull rather than 0.
			Row(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing, DBNull.Value, Comprobante.TipoCambio)
			Row(FieldName.NoControl) = DBNull.Value
			Row(FieldName.MetodoPago) = Comprobante.metodoDePago
			Row(FieldName.CondicionesDePago) = Comprobante.condicionesDePago
			Row(FieldName.FormaPago) = Comprobante.formaDePago
			Row(FieldName.RFC) = Comprobante.Receptor.rfc
			Row(FieldName.RazonSocial) = Comprobante.Receptor.nombre
			Row(FieldName.Calle) = Comprobante.Receptor.Domicilio.calle
			Row(FieldName.NoExterior) = Comprobante.Receptor.Domicilio.noExterior
			Row(FieldName.NoInterior) = Comprobante.Receptor.Domicilio.noInterior
			Row(FieldName.Referencia) = Comprobante.Receptor.Domicilio.referencia
			Row(FieldName.Colonia) = Comprobante.Receptor.Domicilio.colonia
			Row(FieldName.Localidad) = Comprobante.Receptor.Domicilio.localidad
			Row(FieldName.Municipio) = Comprobante.Receptor.Domicilio.municipio
			Row(FieldName.Estado) = Comprobante.Receptor.Domicilio.estado
			Row(FieldName.Pais) = Comprobante.Receptor.Domicilio.pais
			Row(FieldName.CodigoPostal) = Comprobante.Receptor.Domicilio.codigoPostal
			Row(FieldName.Email) = DBNull.Value

			'Totales Y Extras
			Row(FieldName.Subtotal) = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos
			' Subtotal, set just above, is perceptions plus other payments and leaves out
			' deductions. No VAT amount applies.
			Row(FieldName.IVAImporte) = DBNull.Value

			' This line is only reached if no earlier line threw, so every row returned carries
			' this success text.
			Row(FieldName.ErrorMessage) = "Importado OK"

			' For example, perceptions 10000 plus other payments 500 minus deductions 1800 gives a
			' total of 8700.
			Row(FieldName.Total) = (Nomina.TotalPercepciones + Nomina.TotalOtrosPagos) - Nomina.TotalDeducciones
			' Only the first concept's description is used, so Conceptos must have at least one
			' element.
			Row(FieldName.ConceptoPago) = Comprobante.Conceptos(0).descripcion

			' Reads back from the row, so DBNull NumEmpleado or RFC turn into "" via ToString.
			' ConceptoPago is passed as the TipoNomina argument. The unclamped period dates are
			' used here, not the stored 1/1/1754 substitutes.
			Row(FieldName.ClaveNomina) = CreateClavenominaWithUUID(Row(FieldName.RFC).ToString().Trim(), Row(FieldName.NumEmpleado).ToString().Trim(), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row(FieldName.ConceptoPago).ToString().Trim(), UUID)

			'Llenado de unica partida
			Row(FieldName.DiasHorasExtra) = "0"
			' The single line item gets zero placeholders for overtime and incapacity fields.
			Row(FieldName.HorasExtra) = "0"
			Row(FieldName.ImportePagadoHorasExtra) = "0"
			Row(FieldName.HorasExtra) = "0"
			Row(FieldName.TipoHorasExtra) = "0"
			Row(FieldName.DescuentoIncapacidad) = "0"
			Row(FieldName.DiasIncapacidad) = "0"
			Row(FieldName.TipoIncapacidad) = "0"

			Return Row
		End Function
		''' <summary>
		''' Builds the key from RFC, employee number, start and end dates as yyyyMMdd, the UUID
		''' without hyphens, and TipoNomina without spaces. For example, TipoNomina "Pago quincenal"
		''' becomes "Pagoquincenal". A Nothing or empty TipoNomina contributes nothing.
		''' </summary>
		Private Function CreateClavenomina(ByVal RFC As String, ByVal NumEmpleado As String, ByVal FechaInicial As Date, ByVal FechaFin As Date, ByVal TipoNomina As String, ByVal UUID As String) As String
			If Not String.IsNullOrEmpty(TipoNomina) Then
				TipoNomina = TipoNomina.ToString().Replace(" ", "")

			Else
				TipoNomina = String.Empty
			End If
			' The parts are joined with no separators, in a fixed order. A Nothing UUID throws at
			' Replace, so the UUID must be set.
			Return String.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", String.Empty), TipoNomina)
		End Function
		''' <summary>
		''' Public twin of CreateClavenomina with the same steps and output for the same arguments.
		''' </summary>
		Public Function CreateClavenomina12(ByVal RFC As String, ByVal NumEmpleado As String, ByVal FechaInicial As Date, ByVal FechaFin As Date, ByVal TipoNomina As String, ByVal UUID As String) As String
			If Not String.IsNullOrEmpty(TipoNomina) Then
				TipoNomina = TipoNomina.ToString().Replace(" ", "")

			Else
				TipoNomina = String.Empty
			End If
			Return String.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", String.Empty), TipoNomina)
		End Function
		''' <summary>
		''' This is the variant FillRowInfoNomina12 calls. It removes hyphens with "" instead of
		''' String.Empty, which gives the same result.
		''' </summary>
		Public Function CreateClavenominaWithUUID(ByVal RFC As String, ByVal NumEmpleado As String, ByVal FechaInicial As Date, ByVal FechaFin As Date, ByVal TipoNomina As String, ByVal UUID As String) As String
			If Not String.IsNullOrEmpty(TipoNomina) Then
				TipoNomina = TipoNomina.ToString().Replace(" ", "")
			Else
				TipoNomina = String.Empty
			End If
			Return String.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", ""), TipoNomina)
		End Function

	End Class

End Namespace
