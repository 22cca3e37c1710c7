' Builds SQL Server statement text for the invoice interface and returns it as a string without
' running it. GetInsertCCEScript turns a foreign-trade complement into one insert into
' FacturaComCCE, followed by one insert into FacturaComCCEDet for each mercancía. All of these
' inserts point at the variable @IdEncabezado, which the caller has to declare and set in front of
' the returned batch. GetUpdateHeaderScript writes a single update of FacturaEncabezado keyed on
' the operation's Id, and it checks the class field m_EncabezadoSchema to decide whether optional
' columns are included. Values are written as quoted literals, not parameters: SqlTextValue
' doubles single quotes, and other text goes through Funciones.sqlEscape. Both public methods
' report a failure by writing a prefixed message to the console and throwing a new plain
' Exception.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.BusinessObjects

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.SPREADSHEET
Imports LORVAVEX.MINETRA.CORE
Imports LORVAVEX.MINETRA.EXCEPCIONES.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos


Namespace DataLayer

Partial Public Class CLS_GenericSQLInterfaseDAO



	''' <summary>
	''' String.Format with a Nothing argument gives an empty string, so a missing value is stored as
	''' '' rather than NULL. Doubling quotes keeps the value inside its literal: O'Brien becomes
	''' O''Brien, and the statement ends up with 'O''Brien'. Values that are not strings are turned
	''' into text with the current culture before the quotes are doubled.
	''' </summary>
	Private Function SqlTextValue(ByVal Value As Object) As String
		Return String.Format("{0}", Value).Replace("'", "''")
	End Function

	Public Function GetInsertCCEScript(ByVal CCE As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo) As String
		' The Nothing check sits inside the Try, so even the missing-argument message reaches the
		' caller with the method-name prefix added by the Catch.
		Try
			If CCE IsNot Nothing Then
				Dim MySqlBuilder As New StringBuilder
				' Every nested object read below (Emisor, Propietario, Receptor, Destinatario and
				' each Domicilio) must be non-null. A Nothing one raises NullReferenceException,
				' and the Catch turns that into a plain Exception.
				With CCE
					' The column list opens the parenthesis here, and the values part below closes
					' it after IdEncabezado.
					MySqlBuilder.Append(String.Format("Insert into FacturaComCCE ({0}", "Version"))
					MySqlBuilder.Append(String.Format(",{0}", "MotivoTraslado"))


					MySqlBuilder.Append(String.Format(",{0}", "TipoOperacion"))
					MySqlBuilder.Append(String.Format(",{0}", "ClaveDePedimento"))
					MySqlBuilder.Append(String.Format(",{0}", "CertificadoOrigen"))
					MySqlBuilder.Append(String.Format(",{0}", "NumCertificadoOrigen"))
					MySqlBuilder.Append(String.Format(",{0}", "NumeroExportadorConfiable"))
					MySqlBuilder.Append(String.Format(",{0}", "Incoterm"))
					MySqlBuilder.Append(String.Format(",{0}", "Subdivision"))
					MySqlBuilder.Append(String.Format(",{0}", "Observaciones"))
					MySqlBuilder.Append(String.Format(",{0}", "TipoCambioUSD"))
					MySqlBuilder.Append(String.Format(",{0}", "TotalUSD"))

					' The emitter's CURP and address go into flat columns suffixed Emisor.
					' GetGenericSQLOperation reads them back from the same column names.
					MySqlBuilder.Append(String.Format(",{0}", "EmisorCurp"))
					MySqlBuilder.Append(String.Format(",{0}", "CalleEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "NumeroExteriorEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "NumeroInteriorEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "ColoniaEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "LocalidadEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "ReferenciaEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "MunicipioEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "EstadoEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "PaisEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "CodigoPostalEmisor"))
					MySqlBuilder.Append(String.Format(",{0}", "PropietarioNumRegIdTrib"))
					MySqlBuilder.Append(String.Format(",{0}", "ResidenciaFiscal"))
					MySqlBuilder.Append(String.Format(",{0}", "ReceptorCurp"))
					MySqlBuilder.Append(String.Format(",{0}", "ReceptorNumRegIdTrib"))

					' The receptor address uses the Receptor-suffixed columns. The destinatario
					' address further down uses the unsuffixed Calle, Colonia, Pais and related
					' names.
					MySqlBuilder.Append(String.Format(",{0}", "CalleReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "NumeroExteriorReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "NumeroInteriorReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "ColoniaReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "LocalidadReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "ReferenciaReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "MunicipioReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "EstadoReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "PaisReceptor"))
					MySqlBuilder.Append(String.Format(",{0}", "CodigoPostalReceptor"))

					MySqlBuilder.Append(String.Format(",{0}", "DestinatarioNumRegIdTrib"))
					MySqlBuilder.Append(String.Format(",{0}", "Rfc"))
					MySqlBuilder.Append(String.Format(",{0}", "DestinatarioCurp"))
					MySqlBuilder.Append(String.Format(",{0}", "Nombre"))

					MySqlBuilder.Append(String.Format(",{0}", "Calle"))
					MySqlBuilder.Append(String.Format(",{0}", "NumeroExterior"))
					MySqlBuilder.Append(String.Format(",{0}", "NumeroInterior"))
					MySqlBuilder.Append(String.Format(",{0}", "Colonia"))
					MySqlBuilder.Append(String.Format(",{0}", "Localidad"))
					MySqlBuilder.Append(String.Format(",{0}", "Referencia"))
					MySqlBuilder.Append(String.Format(",{0}", "Municipio"))
					MySqlBuilder.Append(String.Format(",{0}", "Estado"))
					MySqlBuilder.Append(String.Format(",{0}", "Pais"))
					MySqlBuilder.Append(String.Format(",{0}", "CodigoPostal"))

					' IdEncabezado is the last column, and its value is the variable appended
					' after all quoted values.
					MySqlBuilder.Append(String.Format(",{0}", "IdEncabezado"))
					' From here every value is wrapped in quotes, numeric ones included, so SQL
					' Server converts the text to each column's type when the insert runs.
					MySqlBuilder.Append(String.Format(") values ('{0}'", SqlTextValue(.Version)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.MotivoTraslado)))

					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.TipoOperacion)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.ClaveDePedimento)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.CertificadoOrigen)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.NumCertificadoOrigen)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.NumeroExportadorConfiable)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Incoterm)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Subdivision)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Observaciones)))
					' TipoCambioUSD and TotalUSD are formatted by the current culture. With a
					' comma decimal separator, 17.25 becomes '17,25', and the conversion to a
					' numeric column depends on that text.
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.TipoCambioUSD)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.TotalUSD)))

					' Emisor.Curp and the Emisor address are read in the same order as the columns
					' appended above.
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Curp)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.Calle)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.NumeroExterior)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.NumeroInterior)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.Colonia)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.Localidad)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.Referencia)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.Municipio)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.Estado)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.Pais)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Emisor.Domicilio.CodigoPostal)))

					' Propietario supplies two values, matching PropietarioNumRegIdTrib and
					' ResidenciaFiscal in the column list.
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Propietario.NumRegIdTrib)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Propietario.ResidenciaFiscal)))

					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Curp)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.NumRegIdTrib)))

					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.Calle)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.NumeroExterior)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.NumeroInterior)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.Colonia)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.Localidad)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.Referencia)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.Municipio)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.Estado)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.Pais)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Receptor.Domicilio.CodigoPostal)))

					' Destinatario's NumRegIdTrib, Rfc, Curp and Nombre follow the column order
					' DestinatarioNumRegIdTrib, Rfc, DestinatarioCurp, Nombre.
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.NumRegIdTrib)))

					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Rfc)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Curp)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Nombre)))

					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.Calle)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.NumeroExterior)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.NumeroInterior)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.Colonia)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.Localidad)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.Referencia)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.Municipio)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.Estado)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.Pais)))
					MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(.Destinatario.Domicilio.CodigoPostal)))

					' @IdEncabezado is left as a bare variable, not a literal. If the executed
					' batch does not declare it, SQL Server rejects the whole batch because the
					' variable is undeclared.
					MySqlBuilder.Append(",@IdEncabezado")
					MySqlBuilder.Append(")")

					' An empty Mercancias yields only the header insert. A Nothing Mercancias
					' makes For Each throw, and the Catch wraps that.
					For Each ConceptoCCE In .Mercancias
						' The leading space separates this INSERT from the closing parenthesis of
						' the previous statement, so the statements do not run together in the
						' batch.
						MySqlBuilder.Append(String.Format(" Insert into FacturaComCCEDet ({0}", "NoIdentificacion"))
						MySqlBuilder.Append(String.Format(",{0}", "FraccionArancelaria"))
						MySqlBuilder.Append(String.Format(",{0}", "CantidadAduana"))
						MySqlBuilder.Append(String.Format(",{0}", "UnidadAduana"))
						MySqlBuilder.Append(String.Format(",{0}", "ValorUnitarioAduana"))
						MySqlBuilder.Append(String.Format(",{0}", "ValorDolares"))

						MySqlBuilder.Append(String.Format(",{0}", "Marca"))
						MySqlBuilder.Append(String.Format(",{0}", "Modelo"))
						MySqlBuilder.Append(String.Format(",{0}", "SubModelo"))
						MySqlBuilder.Append(String.Format(",{0}", "NumeroSerie"))

						' Each detail row carries the same @IdEncabezado as the header, which is
						' how GetGenericSQLOperation later finds the rows with its where
						' IdEncabezado query.
						MySqlBuilder.Append(String.Format(",{0}", "IdEncabezado"))
						' The value order mirrors the detail column list: NoIdentificacion,
						' FraccionArancelaria, CantidadAduana, UnidadAduana, ValorUnitarioAduana,
						' ValorDolares, then the four description fields.
						MySqlBuilder.Append(String.Format(") values ('{0}'", SqlTextValue(ConceptoCCE.NoIdentificacion)))
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(ConceptoCCE.FraccionArancelaria)))
						' CantidadAduana, ValorUnitarioAduana and ValorDolares are numbers written
						' as quoted, culture-formatted text, the same as the header totals.
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(ConceptoCCE.CantidadAduana)))
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(ConceptoCCE.UnidadAduana)))
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(ConceptoCCE.ValorUnitarioAduana)))
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(ConceptoCCE.ValorDolares)))

						' Only the first descripción específica of each mercancía is stored. With
						' three descriptions, the second and third are not written. Reading the
						' table back gives each mercancía exactly one description, so a save and
						' reload keeps that single entry.
						Dim hasDesc As Boolean = ConceptoCCE.DescripcionesEspecificas IsNot Nothing AndAlso ConceptoCCE.DescripcionesEspecificas.Count > 0
						' The If operator evaluates only the chosen branch, so
						' DescripcionesEspecificas(0) is not touched when the list is Nothing or
						' empty. In that case Nothing reaches SqlTextValue and Marca is stored as
						' ''.
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(If(hasDesc, ConceptoCCE.DescripcionesEspecificas(0).Marca, Nothing))))
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(If(hasDesc, ConceptoCCE.DescripcionesEspecificas(0).Modelo, Nothing))))
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(If(hasDesc, ConceptoCCE.DescripcionesEspecificas(0).SubModelo, Nothing))))
						MySqlBuilder.Append(String.Format(",'{0}'", SqlTextValue(If(hasDesc, ConceptoCCE.DescripcionesEspecificas(0).NumeroSerie, Nothing))))

						' The closing parenthesis ends this detail statement. The next iteration
						' starts its own INSERT with a leading space.
						MySqlBuilder.Append(",@IdEncabezado")
						MySqlBuilder.Append(")")

					Next
				End With

				' The string is returned unexecuted, so the caller chooses the connection and the
				' surrounding @IdEncabezado declaration.
				Return MySqlBuilder.ToString
			Else
				' A Nothing complement gets here. The message is then prefixed by the Catch below
				' before it leaves the method.
				Throw New Exception("No recibí los parámetros necesarios ejecutar esta función.")
			End If
		Catch ex As Exception
			' Every failure, including the missing-argument message above, is prefixed with the
			' class and method name.
			Dim ErrorMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertCCEScript: {0}", ex.Message)
			Console.WriteLine(ErrorMessage)

			' Only the message text survives. The original exception type, inner exception and
			' stack trace are not kept.
			Throw New Exception(ErrorMessage)
		End Try
	End Function

	''' <summary>
	''' Although the parameter type is CLS_InterfaseGenericOperationInfo, almost every value is read
	''' through DirectCast or CType to CLS_OperacionInfo. An argument of any other runtime type
	''' throws InvalidCastException on the first assignment, and the Catch wraps it. Only Estatus
	''' and esEditable are read through the declared type.
	''' </summary>
	Public Function GetUpdateHeaderScript(ByVal SQLOperationInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo) As String
		Try
			If SQLOperationInfo IsNot Nothing Then
				Dim MySqlBuilder As New StringBuilder
				With SQLOperationInfo
					' Every assignment appended below ends with a comma and a space, except the
					' last one (FechaFolioFiscalOriginal). A new column therefore has to be added
					' before that line, or that line must get a trailing comma.
					MySqlBuilder.Append("update FacturaEncabezado set ")
					' TipoDocumento is 'F' when TipoCfd is Ingreso and 'CR' for any other value.
					' IIf evaluates both branches, but both are constants here.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "TipoDocumento", IIf(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).TipoComprobante.TipoCfd = LORVAVEX.MINETRA.Satelites.Facturak.TypeCFD.Ingreso, "F", "CR")))
					' NoFacturaFolio and ClaveSucursal go through SqlTextValue, so a Nothing
					' becomes ''. The text columns that follow use Funciones.sqlEscape.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "NoFacturaFolio", SqlTextValue(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).FolioNumber)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Serie", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).FolioSerie)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ClaveSucursal", SqlTextValue(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Sucursal.Id)))
					' Fecha is written month first, then day, four-digit year and 24-hour time.
					' SQL Server reads this text according to the session's DATEFORMAT setting, so
					' a day-first setting would swap the day and month.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Fecha", Format(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).InvoiceDate, "MM/dd/yyyy HH:mm:ss")))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "FormaDePago", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).FormaPago)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "CondicionesDePago", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).CondicionesPago)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "MetodoDePago", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).MetodoPago)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "MotivoDeDescuento", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).MotivoDescuento)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Moneda", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Moneda)))
					' TipoDeCambio is placed in the quotes straight from the property, with no
					' escaping, as the current culture formats it. The later amounts and the
					' ExtraNumerico values follow the same pattern.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "TipoDeCambio", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Paridad))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "NoDeControl", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).NumeroControl)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "NoDeOrden", Funciones.sqlEscape(CType(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).NumeroOrden)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "NoDeRemision", Funciones.sqlEscape(CType(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).NumeroRemision)))


					' Receptor and Receptor.DomicilioFical must be non-null, or these lines throw
					' a NullReferenceException that the Catch wraps.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorClave", Funciones.sqlEscape(CType(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.ClaveProveedor)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorRFC", Funciones.sqlEscape(CType(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.Rfc)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorNombreComercial", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.NombreComercial)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorRazonSocial", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.RazonSocial)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorCalle", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.Calle)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorNoExterior", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.noExterior)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorNoInterior", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.noInterior)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorReferencia", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.Referencia)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorColonia", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.Colonia)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorLocalidad", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.Localidad)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorMunicipio", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.Municipio)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorEstado", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.Estado)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorPais", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.Pais)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorCodigoPostal", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.DomicilioFical.CodigoPostal)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorEmail", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Receptor.Email)))
					' The EntregarA columns need EntregarA and its DomicilioFical to be set. Of
					' that address, only Calle and Estado are written.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarANombre", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).EntregarA.NombreComercial)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarARazonSocial", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).EntregarA.RazonSocial)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarADireccion", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).EntregarA.DomicilioFical.Calle)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarAEstado", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).EntregarA.DomicilioFical.Estado)))

					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "SubTotal", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Subtotal))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "DescuentoPorcentaje", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).DescuentoPorciento))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "DescuentoImporte", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).DescuentoImporte))
					' IEPS columns are written only when m_EncabezadoSchema is loaded and lists
					' the column. If the field is Nothing, both IEPS assignments are left out and
					' the stored values stay unchanged.
					If m_EncabezadoSchema IsNot Nothing AndAlso m_EncabezadoSchema.Columns.Contains("IepsImporte") Then
						MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IepsImporte", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).IepsImporte))
					End If
					' Same rule as IepsImporte: the schema decides separately for each optional
					' column.
					If m_EncabezadoSchema IsNot Nothing AndAlso m_EncabezadoSchema.Columns.Contains("IepsPorcentaje") Then
						MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IepsPorcentaje", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).IepsPorciento))
					End If

					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IvaRetenido", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).IvaRetenido))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IsrRetenido", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).IsrRetenido))

					' TasaIva is stored in IvaPorcentaje and TotalIva in IvaImporte. The ISH pair
					' that follows is always written, with no schema check.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IvaPorcentaje", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).TasaIva))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IvaImporte", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).TotalIva))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IshImporte", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ISHImporte))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "IshPorcentaje", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ISHPorciento))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "TotalFactura", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).TotalImporte))
					' Estatus and esEditable are the only values read through the declared
					' parameter type, not the cast to CLS_OperacionInfo.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Estatus", SqlTextValue(.Estatus)))
					' esEditable is written only when the loaded schema has that column, under the
					' same rule as the IEPS columns.
					If m_EncabezadoSchema IsNot Nothing AndAlso m_EncabezadoSchema.Columns.Contains("esEditable") Then
						MySqlBuilder.Append(String.Format("{0} = '{1}', ", "esEditable", SqlTextValue(.esEditable)))
					End If

					' The ten Observaciones columns are written in order, 1 to 10, each one
					' escaped.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones1", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones1)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones2", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones2)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones3", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones3)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones4", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones4)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones5", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones5)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones6", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones6)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones7", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones7)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones8", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones8)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones9", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones9)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "Observaciones10", Funciones.sqlEscape(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Observaciones10)))

					' The ten ExtraNumerico values are quoted but not escaped. Each one is turned
					' into text by String.Format with the current culture.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico1", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico1))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico2", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico2))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico3", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico3))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico4", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico4))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico5", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico5))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico6", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico6))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico7", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico7))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico8", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico8))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico9", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico9))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "ExtraNumerico10", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).ExtraNumerico10))

					' These folio fields go through SqlTextValue, so a Nothing value is stored as
					' an empty string, not NULL.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "NumCtaPago", SqlTextValue(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).NumCtaPago)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "SerieFolioFiscalOriginal", SqlTextValue(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).SerieFolioFiscalOriginal)))
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "FolioFiscalOriginal", SqlTextValue(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).FolioFiscalOriginal)))
					' MontoFolioFiscalOriginal is an unescaped number, like the other amounts.
					MySqlBuilder.Append(String.Format("{0} = '{1}', ", "MontoFolioFiscalOriginal", DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).MontoFolioFiscalOriginal))
					' This is the last assignment. It has no trailing comma, only the space that
					' separates it from the where clause.
					MySqlBuilder.Append(String.Format("{0} = '{1}' ", "FechaFolioFiscalOriginal", SqlTextValue(DirectCast(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).FechaFolioFiscalOriginal)))

					' The Id goes in without quotes, so an Id of 42 produces "where id = 42". An
					' Id that matches no row makes the statement update nothing, and no error is
					' raised.
					MySqlBuilder.Append(String.Format("where {0} = {1}", "id", CType(SQLOperationInfo, LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo).Id))
				End With

				' As with the insert script, the text is returned unexecuted for the caller to
				' run.
				Return MySqlBuilder.ToString
			Else
				' A Nothing argument ends up here and is prefixed by the Catch.
				Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
			End If
		Catch ex As Exception
			' The failure is written to the console and then rethrown with a fixed prefix. Only
			' the message text is kept.
			Dim ErrorMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScript: {0}", ex.Message)
			Console.WriteLine(ErrorMessage)

			' A new plain Exception replaces the original, so callers cannot tell a cast error
			' from a null reference by its type.
			Throw New Exception(ErrorMessage)
		End Try
	End Function


End Class

End Namespace
