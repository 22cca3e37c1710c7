' Converts CFDI payroll receipts into payroll complement entities and copies payroll fields onto a
' master record. CreateReceptorNominaObject walks a list of XML elements, loads each receiver,
' issuer or older-format payroll node into a DataSet through ReadXml, and copies whichever columns
' exist onto a NominaEntity. The FillgMaestra overloads either load a 3.2 or 3.3 comprobante from
' a file or take one already loaded, build a payroll object through this class's CreateNomina
' helpers, and set type, key, periodicity, payment date and sometimes totals on the caller's
' record. GetOrCreateDefaultFormatPrint registers the print report definition and its report file,
' and the last three methods forward to m_ReciboDAL.
Imports System.Xml.Serialization
Imports CFDLib.Entities.Complementos.Nomina12
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business

Partial Public Class CLS_ReciboBAL

#Region "Variables"

#End Region

#Region "Methods"
	''' <summary>
	''' When Any is Nothing or empty, an entity with no Receptor and no Emisor is returned. Each
	''' element is tested against all three cases independently, so a later element that matches
	''' replaces the Receptor or Emisor built from an earlier one, and the last match wins.
	''' </summary>
	Public Function CreateReceptorNominaObject(Any As List(Of Xml.XmlElement)) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
		Try
			Dim Nomina12Entity As New CFDLib.Entities.Complementos.Nomina12.NominaEntity
			With Nomina12Entity
				If Not Any Is Nothing AndAlso Any.Count > 0 Then
					For Each nA In Any
						' GetElementsByTagName compares the qualified name, so only a descendant
						' written with the exact prefix nomina12 is found, and only the first
						' match is read.
						If nA.GetElementsByTagName("nomina12:Receptor").Count > 0 Then
							.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
							Dim ReceptorNode = nA.GetElementsByTagName("nomina12:Receptor").Item(0)
							Dim xmlreader As New Xml.XmlTextReader(ReceptorNode.OuterXml, Xml.XmlNodeType.Element, Nothing)
							Dim dset As New DataSet
							' ReadXml infers a schema from the fragment: the Receptor attributes
							' become columns of Tables(0), and SubContratacion child elements
							' become a separate related table.
							dset.ReadXml(xmlreader)
							Dim dt As New DataTable
							dt = dset.Tables(0)
							' Each field is copied only when its attribute was present, so absent
							' optional attributes keep the entity defaults. If several rows
							' existed, later rows would overwrite earlier ones. The Decimal and
							' Date conversions run on text values, and a value that cannot convert
							' throws into the Catch below.
							For Each drow As DataRow In dt.Rows
								If dt.Columns.Contains("ClaveEntFed") = True Then .Receptor.ClaveEntFed = CType(drow("ClaveEntFed"), String)

								If dt.Columns.Contains("SalarioDiarioIntegrado") = True Then .Receptor.SalarioDiarioIntegrado = CType(drow("SalarioDiarioIntegrado"), Decimal)

								If dt.Columns.Contains("SalarioBaseCotApor") = True Then .Receptor.SalarioBaseCotApor = CType(drow("SalarioBaseCotApor"), Decimal)

								If dt.Columns.Contains("Banco") = True Then .Receptor.Banco = CType(drow("Banco"), String)

								If dt.Columns.Contains("PeriodicidadPago") = True Then .Receptor.PeriodicidadPago = CType(drow("PeriodicidadPago"), String)

								If dt.Columns.Contains("RiesgoPuesto") = True Then .Receptor.RiesgoPuesto = CType(drow("RiesgoPuesto"), String)

								If dt.Columns.Contains("Puesto") = True Then .Receptor.Puesto = CType(drow("Puesto"), String)

								If dt.Columns.Contains("Departamento") = True Then .Receptor.Departamento = CType(drow("Departamento"), String)

								If dt.Columns.Contains("NumEmpleado") = True Then .Receptor.NumEmpleado = CType(drow("NumEmpleado"), String)

								If dt.Columns.Contains("TipoRegimen") = True Then .Receptor.TipoRegimen = CType(drow("TipoRegimen"), String)

								If dt.Columns.Contains("TipoJornada") = True Then .Receptor.TipoJornada = CType(drow("TipoJornada"), String)

								If dt.Columns.Contains("Sindicalizado") = True Then .Receptor.Sindicalizado = CType(drow("Sindicalizado"), String)

								If dt.Columns.Contains("TipoContrato") = True Then .Receptor.TipoContrato = CType(drow("TipoContrato"), String)

								If dt.Columns.Contains("Antigüedad") = True Then .Receptor.Antigüedad = CType(drow("Antigüedad"), String)

								If dt.Columns.Contains("FechaInicioRelLaboral") = True Then .Receptor.FechaInicioRelLaboral = CType(drow("FechaInicioRelLaboral"), Date)

								If dt.Columns.Contains("NumSeguridadSocial") = True Then .Receptor.NumSeguridadSocial = CType(drow("NumSeguridadSocial"), String)

								If dt.Columns.Contains("Curp") = True Then .Receptor.Curp = CType(drow("Curp"), String)

								If dt.Columns.Contains("CuentaBancaria") = True Then .Receptor.CuentaBancaria = CType(drow("CuentaBancaria"), String)

							Next

							' SubContrataciones is created only when that table exists, with one
							' entity per row. For example, two SubContratacion children give a
							' list of two, each holding its own RfcLabora and PorcentajeTiempo.
							If dset.Tables.Contains("SubContratacion") = True Then
								.Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
								For Each drow As DataRow In dset.Tables("SubContratacion").Rows
									Dim SubContratacion As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
									If dset.Tables("SubContratacion").Columns.Contains("RfcLabora") = True Then SubContratacion.RfcLabora = CType(drow("RfcLabora"), String)

									If dset.Tables("SubContratacion").Columns.Contains("PorcentajeTiempo") = True Then SubContratacion.PorcentajeTiempo = CType(drow("PorcentajeTiempo"), Decimal)

									.Receptor.SubContrataciones.Add(SubContratacion)
								Next

							End If

						End If

						If nA.GetElementsByTagName("nomina12:Emisor").Count > 0 Then
							.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
							Dim EmisorNode = nA.GetElementsByTagName("nomina12:Emisor").Item(0)
							Dim xmlreader As New Xml.XmlTextReader(EmisorNode.OuterXml, Xml.XmlNodeType.Element, Nothing)
							Dim dset As New DataSet
							dset.ReadXml(xmlreader)
							' Unlike the receiver branch, this branch checks for an inferred table
							' before reading it, and only RegistroPatronal is copied.
							If Not dset Is Nothing AndAlso dset.Tables.Count > 0 Then
								Dim dt As New DataTable
								dt = dset.Tables(0)
								For Each drow As DataRow In dt.Rows
									If dt.Columns.Contains("RegistroPatronal") = True Then .Emisor.RegistroPatronal = CType(drow("RegistroPatronal"), String)

								Next

							End If

						End If

						' The older payroll format is matched on the element's own name rather
						' than a descendant. Receiver data and RegistroPatronal are attributes of
						' that root element, which is why the table is looked up by the name
						' Nomina.
						If nA.Name = "nomina:Nomina" Then
							' Replaces any Receptor built from a nomina12 descendant of the same
							' element.
							.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
							Dim EmisorNode = nA
							Dim xmlreader As New Xml.XmlTextReader(EmisorNode.OuterXml, Xml.XmlNodeType.Element, Nothing)
							Dim dset As New DataSet
							dset.ReadXml(xmlreader)
							Dim dt As New DataTable
							dt = dset.Tables("Nomina")
							For Each drow As DataRow In dt.Rows
								If dt.Columns.Contains("ClaveEntFed") = True Then .Receptor.ClaveEntFed = CType(drow("ClaveEntFed"), String)

								If dt.Columns.Contains("SalarioDiarioIntegrado") = True Then .Receptor.SalarioDiarioIntegrado = CType(drow("SalarioDiarioIntegrado"), Decimal)

								If dt.Columns.Contains("SalarioBaseCotApor") = True Then .Receptor.SalarioBaseCotApor = CType(drow("SalarioBaseCotApor"), Decimal)

								If dt.Columns.Contains("Banco") = True Then .Receptor.Banco = CType(drow("Banco"), String)

								If dt.Columns.Contains("PeriodicidadPago") = True Then .Receptor.PeriodicidadPago = CType(drow("PeriodicidadPago"), String)

								If dt.Columns.Contains("RiesgoPuesto") = True Then .Receptor.RiesgoPuesto = CType(drow("RiesgoPuesto"), String)

								If dt.Columns.Contains("Puesto") = True Then .Receptor.Puesto = CType(drow("Puesto"), String)

								If dt.Columns.Contains("Departamento") = True Then .Receptor.Departamento = CType(drow("Departamento"), String)

								If dt.Columns.Contains("NumEmpleado") = True Then .Receptor.NumEmpleado = CType(drow("NumEmpleado"), String)

								If dt.Columns.Contains("TipoRegimen") = True Then .Receptor.TipoRegimen = CType(drow("TipoRegimen"), String)

								If dt.Columns.Contains("TipoJornada") = True Then .Receptor.TipoJornada = CType(drow("TipoJornada"), String)

								If dt.Columns.Contains("Sindicalizado") = True Then .Receptor.Sindicalizado = CType(drow("Sindicalizado"), String)

								If dt.Columns.Contains("TipoContrato") = True Then .Receptor.TipoContrato = CType(drow("TipoContrato"), String)

								' In this format the seniority column is read under the name
								' Antiguedad, without the diaeresis used in the nomina12 branch.
								If dt.Columns.Contains("Antiguedad") = True Then .Receptor.Antigüedad = CType(drow("Antiguedad"), String)

								If dt.Columns.Contains("FechaInicioRelLaboral") = True Then .Receptor.FechaInicioRelLaboral = CType(drow("FechaInicioRelLaboral"), Date)

								If dt.Columns.Contains("NumSeguridadSocial") = True Then .Receptor.NumSeguridadSocial = CType(drow("NumSeguridadSocial"), String)

								If dt.Columns.Contains("Curp") = True Then .Receptor.Curp = CType(drow("Curp"), String)

								If dt.Columns.Contains("CuentaBancaria") = True Then .Receptor.CuentaBancaria = CType(drow("CuentaBancaria"), String)

								' An Emisor is created only when the attribute is present, and it
								' replaces any Emisor set earlier.
								If dt.Columns.Contains("RegistroPatronal") = True Then
									.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
									.Emisor.RegistroPatronal = CType(drow("RegistroPatronal"), String)

								End If

							Next

						End If

					Next

				End If

			End With

			Return Nomina12Entity

		Catch ex As Exception
			' The new exception keeps the original message and stack trace as text only. The
			' original exception type and inner exception are not kept, so callers can only catch
			' Exception.
			Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
		End Try
	End Function

	''' <summary>
	''' The payroll complement and the comprobante are each read from the same file. The first
	''' concept's description serves as the payroll type and also goes into the key. Conceptos must
	''' therefore have at least one item, and gMaestraInfo.uuid must be set before the call because
	''' the key uses it.
	''' </summary>
	Public Sub FillgMaestraObjectWithRecibo(ByRef gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, FileName As String)
		Dim ComplementoNomint2 = CreateNominaObject(FileName)
		Dim Comprobante = cfdv3_2.Comprobante.LoadFromFile(FileName)
		gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
		gMaestraInfo.ClaveNomina = Me.CreateClavenomina(Comprobante.Receptor.rfc, ComplementoNomint2.NumEmpleado, ComplementoNomint2.FechaInicialPago, ComplementoNomint2.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)
		gMaestraInfo.PeriodicidadPago = ComplementoNomint2.PeriodicidadPago
		gMaestraInfo.FechaPago = ComplementoNomint2.FechaPago

	End Sub

	''' <summary>
	''' Same steps as the 3.2 file overload, using the 3.3 classes and their capitalised property
	''' names.
	''' </summary>
	Public Sub FillgMaestraObjectWithRecibo3_3(ByRef gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, FileName As String)
		Dim ComplementoNomint2 = CreateNominaObject(FileName)
		Dim Comprobante = cfdv3_3.Comprobante.LoadFromFile(FileName)
		gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).Descripcion
		gMaestraInfo.ClaveNomina = Me.CreateClavenomina(Comprobante.Receptor.Rfc, ComplementoNomint2.NumEmpleado, ComplementoNomint2.FechaInicialPago, ComplementoNomint2.FechaFinalPago, Comprobante.Conceptos(0).Descripcion, gMaestraInfo.uuid)
		gMaestraInfo.PeriodicidadPago = ComplementoNomint2.PeriodicidadPago
		gMaestraInfo.FechaPago = ComplementoNomint2.FechaPago

	End Sub

	''' <summary>
	''' No file is read. The payroll object comes from the DataSet the caller already holds, and the
	''' UUID for the key is passed in rather than taken from the record.
	''' </summary>
	Public Sub FillgMaestraObjectWithRecibo(ByRef gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, Comprobante As cfdv3_2.Comprobante, DsComprobante As DataSet, UUID As String)
		Dim ComplementoNomint2 = CreateNominaObject(DsComprobante)
		gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
		gMaestraInfo.ClaveNomina = Me.CreateClavenomina(Comprobante.Receptor.rfc, ComplementoNomint2.NumEmpleado, ComplementoNomint2.FechaInicialPago, ComplementoNomint2.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID)
		gMaestraInfo.PeriodicidadPago = ComplementoNomint2.PeriodicidadPago
		gMaestraInfo.FechaPago = ComplementoNomint2.FechaPago

	End Sub

	''' <summary>
	''' The comprobante is loaded first because CreateNomina12Object needs it. In version 1.2 the
	''' employee number and periodicity live under Receptor rather than on the payroll object
	''' itself.
	''' </summary>
	Public Sub FillgMaestraObjectWithRecibo12(ByRef gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, FileName As String)
		Dim Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileName)
		Dim ComplementoNomint2 = CreateNomina12Object(FileName, Comprobante)
		gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
		gMaestraInfo.ClaveNomina = Me.CreateClavenomina12(Comprobante.Receptor.rfc, ComplementoNomint2.Receptor.NumEmpleado, ComplementoNomint2.FechaInicialPago, ComplementoNomint2.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)
		gMaestraInfo.PeriodicidadPago = ComplementoNomint2.Receptor.PeriodicidadPago
		gMaestraInfo.FechaPago = ComplementoNomint2.FechaPago
		' The sums are computed in the payroll object's numeric type and then converted to Double.
		' For example, TotalPercepciones 1000, TotalOtrosPagos 50 and TotalDeducciones 200 give
		' Total 850, Subtotal 1050 and Descuento 200.
		gMaestraInfo.Total = Convert.ToDouble(ComplementoNomint2.TotalPercepciones + ComplementoNomint2.TotalOtrosPagos - ComplementoNomint2.TotalDeducciones)
		gMaestraInfo.Subtotal = Convert.ToDouble(ComplementoNomint2.TotalPercepciones + ComplementoNomint2.TotalOtrosPagos)
		gMaestraInfo.Descuento = Convert.ToDouble(ComplementoNomint2.TotalDeducciones)
	End Sub

	Public Sub FillgMaestraObjectWithRecibo12_3_3(ByRef gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, FileName As String)
		' Declared As Object, so the member accesses below are late bound and resolved at run
		' time. Because Visual Basic late binding ignores case, Receptor.RFC still reaches the Rfc
		' property of the 3.3 receiver.
		Dim Comprobante As Object = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)
		Dim ComplementoNomint2 = CreateNomina12Object3_3(FileName, Comprobante)
		gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).Descripcion
		gMaestraInfo.ClaveNomina = Me.CreateClavenomina12(Comprobante.Receptor.RFC, ComplementoNomint2.Receptor.NumEmpleado, ComplementoNomint2.FechaInicialPago, ComplementoNomint2.FechaFinalPago, Comprobante.Conceptos(0).Descripcion, gMaestraInfo.uuid)
		gMaestraInfo.PeriodicidadPago = ComplementoNomint2.Receptor.PeriodicidadPago
		gMaestraInfo.FechaPago = ComplementoNomint2.FechaPago
		gMaestraInfo.Total = Convert.ToDouble(ComplementoNomint2.TotalPercepciones + ComplementoNomint2.TotalOtrosPagos - ComplementoNomint2.TotalDeducciones)
		gMaestraInfo.Subtotal = Convert.ToDouble(ComplementoNomint2.TotalPercepciones + ComplementoNomint2.TotalOtrosPagos)
		gMaestraInfo.Descuento = Convert.ToDouble(ComplementoNomint2.TotalDeducciones)
	End Sub

	''' <summary>
	''' Works from an already-built payroll entity with no comprobante, so the key is left empty and
	''' the totals are not touched. Nomina.Receptor must be set.
	''' </summary>
	Public Sub FillgMaestraObjectWithRecibo12_3_3_List(ByRef gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity)
		gMaestraInfo.TipoNomina = Nomina.TipoNomina
		gMaestraInfo.ClaveNomina = ""
		gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
		gMaestraInfo.FechaPago = Nomina.FechaPago
	End Sub

	''' <summary>
	''' Unlike the file-based 1.2 overload, this one sets no totals, and the UUID for the key comes
	''' from the record itself.
	''' </summary>
	Public Sub FillgMaestraObjectWithRecibo12(ByRef gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, Comprobante As cfdv3_2.Comprobante, DsComprobante As DataSet)
		Dim ComplementoNomint2 = CreateNomina12Object(DsComprobante, Comprobante)
		gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
		gMaestraInfo.ClaveNomina = Me.CreateClavenomina12(Comprobante.Receptor.rfc, ComplementoNomint2.Receptor.NumEmpleado, ComplementoNomint2.FechaInicialPago, ComplementoNomint2.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)
		gMaestraInfo.PeriodicidadPago = ComplementoNomint2.Receptor.PeriodicidadPago
		gMaestraInfo.FechaPago = ComplementoNomint2.FechaPago

	End Sub


	''' <summary>
	''' Método para obtener o crear el formato de impresion de los recibos de nómina
	''' </summary>
	Public Overridable Function GetOrCreateDefaultFormatPrint() As Integer
		' Stays 0 unless a saved or existing report supplies an id.
		Dim ReportId As Integer = 0

		' The stored procedure takes the same @gMaestraIds parameter that the filter question
		' below declares, so the report prompt feeds it directly.
		Dim SqlStatement As String = "EXEC [DBO].[RPT_USP_GetReciboZalrevik] @gMaestraIds"

		Dim ObjReportBAL As New eBook.BusinessLayer.CLS_ReportBAL
		' The report is looked up by the fixed name GetRecibos. When it is missing or has no
		' positive Id, a fresh object is used, and the name, description, type and SQL are
		' overwritten in memory either way.
		Dim ObjReportInfo As eBook.EntityObjects.CLS_ReportInfo = ObjReportBAL.GetReport("GetRecibos")
		If ObjReportInfo Is Nothing OrElse ObjReportInfo.Id <= 0 Then
			ObjReportInfo = New eBook.EntityObjects.CLS_ReportInfo

		End If

		With ObjReportInfo
			.Name = "GetRecibos"
			.Description = "Formato de impresion de recibos de nómina"
			.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.CuentaPorPagar
			.SQLStatement = SqlStatement

		End With

		Dim FieldList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
		Dim filterField As eBook.EntityObjects.CLS_ReportQuestionInfo

		filterField = New eBook.EntityObjects.CLS_ReportQuestionInfo
		filterField.FilterName = "@gMaestraIds"
		filterField.FilterPrompt = "Maestras Id"
		filterField.FieldType = "TEXTO"
		filterField.CompareOperator = "="
		FieldList.Add(filterField)

		' The definition and its filter list are saved only when ActualizarPorChk is True on the
		' loaded or new object. Otherwise the existing stored definition is left as it is.
		If ObjReportInfo.ActualizarPorChk = True Then
			ReportId = ObjReportBAL.Save(ObjReportInfo, FieldList)

		End If

		' An existing positive Id takes precedence over the value Save returned. A report that
		' neither exists nor was saved yields 0.
		If ObjReportInfo.Id > 0 Then
			ReportId = ObjReportInfo.Id
		Else
			ReportId = ReportId
		End If

		If ObjReportInfo.ActualizarPorChk = True Then
			Dim ObjFileAttachBAL As New eBook.BusinessLayer.CLS_FileAttach
			' The attachment is keyed by the program section and the report id. A new one is built
			' when none is found, so each save path ends with an attachment that carries the fixed
			' report file name and the current time.
			Dim ObjFileAttachInfo As eBook.EntityObjects.CLS_FileAttachInfo = ObjFileAttachBAL.GetFileAttach("dbCONF_REPORTES", ReportId, True)
			If ObjFileAttachInfo Is Nothing OrElse ObjFileAttachInfo.Id <= 0 Then
				ObjFileAttachInfo = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}

			End If

			ObjFileAttachInfo.AttachDate = Now
			ObjFileAttachInfo.FileName = "ReciboZalrevikRPT_V12_08.rpt"
			' The file data, read with the attachment above, is kept.

			ObjFileAttachBAL.Save(ObjFileAttachInfo)

		End If

		' Callers receive 0 when the report was neither found nor saved.
		Return ReportId

	End Function

	''' <summary>
	''' Returns whatever the data-access layer matches for the criteria carried in ReciboInfo.
	''' </summary>
	Public Overridable Function FindBy(ByVal ReciboInfo As Entity.CLS_ReciboInfo) As List(Of Entity.CLS_ReciboInfo)
		Return m_ReciboDAL.FindBy(ReciboInfo)
	End Function

	''' <summary>
	''' Método para crear indice de maestra por idcomprobante
	''' </summary>
	Public Overridable Function CreateIdComprobanteIndex() As Boolean
		' The Boolean result comes straight from the data-access layer.
		Return m_ReciboDAL.CreateIdComprobanteIndex()
	End Function

	''' <summary>
	''' Método para crear indice de maestra por la clave de nómina
	''' </summary>
	Public Overridable Function CreateClaveNominaIndex() As Boolean
		' Like CreateIdComprobanteIndex, this delegates entirely to m_ReciboDAL and returns its
		' Boolean.
		Return m_ReciboDAL.CreateClaveNominaIndex()
	End Function

#End Region

End Class

End Namespace
