' Reads and writes a record kept in the "eTiposFigura" book: one header row with identity, tax and
' optional address fields, plus detail rows listing transport parts. Reads resolve the header and
' detail table names through CLS_MAESTRA, fetch the header row by NUM_DOC, map it with
' GetEntityHeader, then fetch and map the matching detail rows with GetEntityDetail. Writes turn
' the entity into named, typed field-value lists via GetHeaderFieldValues and GetDetailFieldValues
' and hand them to Functions.InsertinBook or UpdateinBook. ConnectionString is the only instance
' state and must be set before any call if the global configuration did not supply it. Each data
' method rethrows failures as a new Exception prefixed with its own name.
Option Strict Off

Imports System.Data
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer

	Public Class CLS_TipoFigura_DAL

#Region "- properties -"

		''' <summary>
		''' Used by every query and passed to the book write functions; stays Nothing when the
		''' constructor finds no configured value.
		''' </summary>
		Public Property ConnectionString As String

		''' <summary>
		''' Book key used both to look up the header and detail table names and to address
		''' InsertinBook/UpdateinBook; being Overridable, a subclass can aim the same mapping at
		''' another book.
		''' </summary>
		Public Overridable ReadOnly Property BookName As String
			Get
				Return "eTiposFigura"
			End Get
		End Property

#End Region

#Region "- public methods -"

#Region "- constructors -"

		''' <summary>
		''' The system connection string is copied only when the global config exists and its value
		''' is non-empty; otherwise the caller must assign ConnectionString before using the
		''' instance.
		''' </summary>
		Public Sub New()
			If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
				ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
			End If
		End Sub

#End Region

#Region "- get entities methods -"

		''' <summary>
		''' Returns Nothing when no header row matches; because of the NUM_DOC &gt; 0 filter, an Id
		''' of zero or below never matches. Example: Id 5 reads the header row with NUM_DOC = 5,
		''' then every detail row with NUM_DOC = 5.
		''' </summary>
		Public Overridable Function GetEntityObject(Id As Integer) As EntityObjects.CLS_TipoFigura_Info
			Try
				Dim bookOperation As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
				Dim headerTableName = bookOperation.GetHeaderTableName(BookName)
				Dim detailTableName = bookOperation.GetDetailTableName(BookName)

				' Both names are checked before any query runs, because an empty name would be
				' formatted straight into the SQL text.
				If String.IsNullOrWhiteSpace(headerTableName) Then
					Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
				End If

				If String.IsNullOrWhiteSpace(detailTableName) Then
					Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", BookName))
				End If

				Dim dtData = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", headerTableName, Id), ConnectionString)
				If (dtData IsNot Nothing) AndAlso (dtData.Rows.Count > 0) Then
					Dim result = GetEntityHeader(dtData.Rows(0))

					' Uses the Id read back from the header row, which equals the argument because
					' of the header query's filter.
					dtData = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", detailTableName, result.Id), ConnectionString)
					If (dtData IsNot Nothing) AndAlso (dtData.Rows.Count > 0) Then
						' The list is created only when detail rows exist, so with no details
						' PartesTransporte keeps whatever value the entity starts with.
						result.PartesTransporte = New List(Of EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info)
						For Each row As DataRow In dtData.Rows
							result.PartesTransporte.Add(GetEntityDetail(row))
						Next
					End If

					Return result
				End If

				Return Nothing
			Catch ex As Exception
				' Only the message is carried into the new exception; the original exception type
				' and stack trace are not attached.
				Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' Every column named below must exist in the row, or the indexer throws and the error
		''' surfaces as "GetEntityHeader: ...". A DBNull column leaves the entity's default value in
		''' place.
		''' </summary>
		Public Overridable Function GetEntityHeader(Row As DataRow) As EntityObjects.CLS_TipoFigura_Info
			Try
				If (Row Is Nothing) Then Return Nothing

				Dim result As New EntityObjects.CLS_TipoFigura_Info
				Dim DomicilioInfo As New EntityObjects.CLS_Domicilio_Info
				With result
					' These assignments from Object rely on Option Strict Off for implicit
					' conversion to the property types.
					If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
					If Not IsDBNull(Row("Extranjero")) Then .Extranjero = Row("Extranjero")
					If Not IsDBNull(Row("RFC")) Then .RFC = Row("RFC")
					If Not IsDBNull(Row("Nombre")) Then .Nombre = Row("Nombre")
					If Not IsDBNull(Row("NumRegIdTrib")) Then .NumRegIdTrib = Row("NumRegIdTrib")
					If Not IsDBNull(Row("ResidenciaFiscal")) Then .ResidenciaFiscal = Row("ResidenciaFiscal")
					If Not IsDBNull(Row("NumLicencia")) Then .NumLicencia = Row("NumLicencia")
					If Not IsDBNull(Row("DomicilioEspecificado")) Then .DomicilioEspecificado = Row("DomicilioEspecificado")
					If Not IsDBNull(Row("Calle")) Then DomicilioInfo.Calle = Row("Calle")
					If Not IsDBNull(Row("NumeroExterior")) Then DomicilioInfo.NumeroExterior = Row("NumeroExterior")
					If Not IsDBNull(Row("NumeroInterior")) Then DomicilioInfo.NumeroInterior = Row("NumeroInterior")
					If Not IsDBNull(Row("Colonia")) Then DomicilioInfo.Colonia = Row("Colonia")
					If Not IsDBNull(Row("Localidad")) Then DomicilioInfo.Localidad = Row("Localidad")
					If Not IsDBNull(Row("Referencia")) Then DomicilioInfo.Referencia = Row("Referencia")
					If Not IsDBNull(Row("Municipio")) Then DomicilioInfo.Municipio = Row("Municipio")
					If Not IsDBNull(Row("Estado")) Then DomicilioInfo.Estado = Row("Estado")
					If Not IsDBNull(Row("Pais")) Then DomicilioInfo.Pais = Row("Pais")
					If Not IsDBNull(Row("CodigoPostal")) Then DomicilioInfo.CodigoPostal = Row("CodigoPostal")
					' The address columns are always read, but the address object is attached only
					' when DomicilioEspecificado is true; otherwise Domicilio keeps its default.
					If .DomicilioEspecificado Then
						.Domicilio = DomicilioInfo
					End If
				End With

				Return result
			Catch ex As Exception
				Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' Maps a single detail row: idDet becomes Id and ParteTransporteDet becomes
		''' ParteTransporte, with DBNull columns left at their defaults.
		''' </summary>
		Public Overridable Function GetEntityDetail(Row As DataRow) As EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info
			Try
				If (Row Is Nothing) Then Return Nothing

				Dim result As New EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info
				Dim DomicilioInfo As New EntityObjects.CLS_Domicilio_Info
				With result
					If Not IsDBNull(Row("idDet")) Then .Id = Row("idDet")
					If Not IsDBNull(Row("ParteTransporteDet")) Then .ParteTransporte = Row("ParteTransporteDet")
				End With

				Return result
			Catch ex As Exception
				Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))
			End Try
		End Function

#End Region

#Region "- insert -"

		Public Overridable Function Insert(TipoFigura_Info As EntityObjects.CLS_TipoFigura_Info) As Integer
			Try
				If (TipoFigura_Info IsNot Nothing) Then
					' Returns whatever InsertinBook returns; a Nothing argument raises the message
					' below, which the Catch then prefixes with "Insert: ".
					Return Functions.InsertinBook(BookName, GetHeaderFieldValues(TipoFigura_Info), GetDetailFieldValues(TipoFigura_Info.PartesTransporte), ConnectionString)
				Else
					Throw New Exception("No se recibió el parámetro correcto")
				End If
			Catch ex As Exception
				Dim msg = String.Format("Insert: {0}", ex.Message)
				' The prefixed message is written to the console before the new exception is
				' raised.
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

#End Region

#Region "- update -"

		Public Overridable Function Update(TipoFiguraInfo As EntityObjects.CLS_TipoFigura_Info) As Integer
			Try
				If (TipoFiguraInfo IsNot Nothing) Then
					' The entity's Id is passed so the book write can identify the existing
					' record; the header and detail lists are built exactly as for Insert.
					Return Functions.UpdateinBook(BookName, GetHeaderFieldValues(TipoFiguraInfo), GetDetailFieldValues(TipoFiguraInfo.PartesTransporte), TipoFiguraInfo.Id, ConnectionString)
				Else
					Throw New Exception("No se recibió el parámetro correcto")
				End If
			Catch ex As Exception
				Dim msg = String.Format("Update: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

#End Region

#End Region

#Region "- protected methods -"

#Region "insert/update field values methods"

		''' <summary>
		''' Builds a fixed set of 17 fields in the same order on every call: seven identity fields
		''' followed by ten address fields. Booleans go through CStr, so they are sent as "True" or
		''' "False", and each FieldType tells the writer how to treat the value.
		''' </summary>
		Protected Overridable Function GetHeaderFieldValues(TipoFigura_Info As EntityObjects.CLS_TipoFigura_Info) As List(Of Common.DataLayer.CLS_FieldValues)
			Try
				Dim result As New List(Of Common.DataLayer.CLS_FieldValues)

				With TipoFigura_Info
					result.Add(New Common.DataLayer.CLS_FieldValues("Extranjero", CStr(.Extranjero), ModEnums.FieldType.Bit))
					result.Add(New Common.DataLayer.CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.Key))
					result.Add(New Common.DataLayer.CLS_FieldValues("Nombre", .Nombre, ModEnums.FieldType.Text))
					result.Add(New Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, ModEnums.FieldType.Text))
					result.Add(New Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, ModEnums.FieldType.Key))
					result.Add(New Common.DataLayer.CLS_FieldValues("NumLicencia", .NumLicencia, ModEnums.FieldType.Text))
					result.Add(New Common.DataLayer.CLS_FieldValues("DomicilioEspecificado", CStr(.DomicilioEspecificado), ModEnums.FieldType.Bit))
					' Domicilio is used whenever it is present, independent of the
					' DomicilioEspecificado flag sent above.
					If (.Domicilio IsNot Nothing) Then
						result.Add(New Common.DataLayer.CLS_FieldValues("Calle", .Domicilio.Calle, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Colonia", .Domicilio.Colonia, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Localidad", .Domicilio.Localidad, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Referencia", .Domicilio.Referencia, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Municipio", .Domicilio.Municipio, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Estado", .Domicilio.Estado, ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Pais", .Domicilio.Pais, ModEnums.FieldType.Key))
						result.Add(New Common.DataLayer.CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, ModEnums.FieldType.Text))
					Else
						result.Add(New Common.DataLayer.CLS_FieldValues("Calle", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("NumeroExterior", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("NumeroInterior", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Colonia", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Localidad", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Referencia", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Municipio", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Estado", "", ModEnums.FieldType.Text))
						result.Add(New Common.DataLayer.CLS_FieldValues("Pais", "", ModEnums.FieldType.Key))
						result.Add(New Common.DataLayer.CLS_FieldValues("CodigoPostal", "", ModEnums.FieldType.Text))
					End If
				End With

				Return result
			Catch ex As Exception
				Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' Produces one inner list per detail, each holding only ParteTransporteDet; returns
		''' Nothing for a Nothing or empty list, and that Nothing is passed unchanged to
		''' InsertinBook or UpdateinBook.
		''' </summary>
		Protected Overridable Function GetDetailFieldValues(DetailsInfo As List(Of EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info)) As List(Of List(Of Common.DataLayer.CLS_FieldValues))
			Try
				If (DetailsInfo IsNot Nothing) AndAlso (DetailsInfo.Count > 0) Then
					Dim result As New List(Of List(Of Common.DataLayer.CLS_FieldValues))

					For Each det In DetailsInfo
						Dim detAux As New List(Of Common.DataLayer.CLS_FieldValues)
						With det
							detAux.Add(New Common.DataLayer.CLS_FieldValues("ParteTransporteDet", .ParteTransporte, ModEnums.FieldType.Key))
						End With
						result.Add(detAux)
					Next

					Return result
				End If
				Return Nothing
			Catch ex As Exception
				Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))
			End Try
		End Function

#End Region

#End Region

	End Class

End Namespace
