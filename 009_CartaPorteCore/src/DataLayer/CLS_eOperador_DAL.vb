' Loads and saves operator records kept in the "eOperadores" book through a generic book data
' layer. GetEntityObject asks CLS_MAESTRA for the book's header table, reads one row by NUM_DOC
' and hands it to GetEntityHeader, which maps the columns onto a CLS_eOperador_Info and an
' optional address. Insert and Update go the other way: GetHeaderFieldValues flattens the entity
' into named, typed field values, which the book functions write using the instance's
' ConnectionString. Every method except the constructor catches any exception and rethrows a new
' one whose message is prefixed with the method name.
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer

	Public Class CLS_eOperador_DAL
		''' <summary>
		''' The same book name keys both the header-table lookup on reads and the
		''' InsertinBook/UpdateinBook calls on writes.
		''' </summary>
		Public Const BookName As String = "eOperadores"

		Public Property ConnectionString As String


		''' <summary>
		''' ConnectionString stays Nothing when the global config is missing or its connection
		''' string is empty, so callers must then set the property before any read or write.
		''' </summary>
		Public Sub New()
			If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
				If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
					Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
				End If
			End If
		End Sub

		Public Function GetEntityObject(ByVal Id As Int32) As CLS_eOperador_Info
			Try
				Dim MyMaestraDAL As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
				Dim HeaderTable As String = MyMaestraDAL.GetHeaderTableName(BookName)
				' The table name is checked first because a blank name would be formatted straight
				' into the query text below.
				If String.IsNullOrWhiteSpace(HeaderTable) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
				' Id is an Int32, so it is formatted as a plain integer. The NUM_DOC > 0 condition
				' makes any Id of zero or less find no row and return Nothing.
				Dim SQLQuery As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTable, Id)
				Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQLQuery, Me.ConnectionString)
				If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
					Return GetEntityHeader(dt.Rows(0))
				End If
				Return Nothing
			Catch ex As Exception
				' Prefixes stack when calls nest, so a mapping failure surfaces as
				' "GetEntityObject: GetEntityHeader: <original message>".
				Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
			End Try
		End Function

		Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_eOperador_Info
			Try
				' A null row yields Nothing instead of an exception.
				If Row Is Nothing Then Return Nothing
				Dim myEntity As New CLS_eOperador_Info
				Dim myDomicilioFiscal As New CLS_Domicilio_Info
				With myEntity
					' Columns holding DBNull leave the entity's default value in place. A column
					' absent from the row makes the indexer throw, which surfaces as a
					' GetEntityHeader error.
					If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
					If Not IsDBNull(Row("Extranjero")) Then .Extranjero = Row("Extranjero")
					If Not IsDBNull(Row("RFC")) Then .RFC = Row("RFC")
					If Not IsDBNull(Row("Nombre")) Then .Nombre = Row("Nombre")
					If Not IsDBNull(Row("NumRegIdTrib")) Then .NumRegIdTrib = Row("NumRegIdTrib")
					If Not IsDBNull(Row("ResidenciaFiscal")) Then .ResidenciaFiscal = Row("ResidenciaFiscal")
					If Not IsDBNull(Row("NumLicencia")) Then .NumLicencia = Row("NumLicencia")
					If Not IsDBNull(Row("DomicilioEspecificado")) Then .DomicilioEspecificado = Row("DomicilioEspecificado")

					If Not IsDBNull(Row("Calle")) Then myDomicilioFiscal.Calle = Row("Calle")
					If Not IsDBNull(Row("NumeroExterior")) Then myDomicilioFiscal.NumeroExterior = Row("NumeroExterior")
					If Not IsDBNull(Row("NumeroInterior")) Then myDomicilioFiscal.NumeroInterior = Row("NumeroInterior")
					If Not IsDBNull(Row("Colonia")) Then myDomicilioFiscal.Colonia = Row("Colonia")
					If Not IsDBNull(Row("Localidad")) Then myDomicilioFiscal.Localidad = Row("Localidad")
					If Not IsDBNull(Row("Referencia")) Then myDomicilioFiscal.Referencia = Row("Referencia")
					If Not IsDBNull(Row("Municipio")) Then myDomicilioFiscal.Municipio = Row("Municipio")
					If Not IsDBNull(Row("Estado")) Then myDomicilioFiscal.Estado = Row("Estado")
					If Not IsDBNull(Row("Pais")) Then myDomicilioFiscal.Pais = Row("Pais")
					If Not IsDBNull(Row("CodigoPostal")) Then myDomicilioFiscal.CodigoPostal = Row("CodigoPostal")
				End With
				' The address is attached only when Pais is non-blank. For example, a row with
				' Calle filled but Pais NULL or "  " returns an entity whose Domicilio is Nothing,
				' and the other address columns are dropped.
				If Not String.IsNullOrWhiteSpace(myDomicilioFiscal.Pais) Then
					myEntity.Domicilio = myDomicilioFiscal
				End If
				Return myEntity
			Catch ex As Exception
				Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
			End Try
		End Function

		Public Function Insert(ByVal EntityObject As CLS_eOperador_Info) As Int32
			Try
				If EntityObject IsNot Nothing Then
					' Nothing is passed for the second field list. Whatever InsertinBook returns
					' is passed back to the caller unchanged.
					Return eBOOK.DataLayer.Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, Me.ConnectionString)
				Else
					Throw New Exception("No se recibió el parámetro correcto")
				End If
			Catch ex As Exception
				Dim ErrorMessage As String = String.Format("Insert: {0}", ex.Message)
				' The error is written to the console and also rethrown, so callers still see the
				' failure.
				Console.WriteLine(ErrorMessage)
				Throw New Exception(ErrorMessage)
			End Try
		End Function

		Public Function Update(ByVal EntityObject As CLS_eOperador_Info) As Int32
			Try
				If EntityObject IsNot Nothing Then
					' EntityObject.Id picks the book record to update, so it must hold the NUM_DOC
					' that GetEntityHeader loaded.
					Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, ConnectionString)
				Else
					Throw New Exception("No se recibió el parámetro correcto")
				End If
			Catch ex As Exception
				Dim ErrorMessage As String = String.Format("Update: {0}", ex.Message)
				Console.WriteLine(ErrorMessage)
				Throw New Exception(ErrorMessage)
			End Try
		End Function

		Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_eOperador_Info) As List(Of CLS_FieldValues)
			Try
				Dim myFieldsList As New List(Of CLS_FieldValues)
				Dim minDate As New Date(1900, 1, 1)
				With EntityObject
					' Field names must match the header columns that GetEntityHeader reads, or
					' values written here will not round-trip.
					myFieldsList.Add(New CLS_FieldValues("Extranjero", .Extranjero, FieldType.K_SI_NO))
					myFieldsList.Add(New CLS_FieldValues("RFC", .RFC, FieldType.K_TEXTO))
					myFieldsList.Add(New CLS_FieldValues("Nombre", .Nombre, FieldType.K_CADENA))
					myFieldsList.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, FieldType.K_CADENA))
					myFieldsList.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, FieldType.K_TEXTO))
					myFieldsList.Add(New CLS_FieldValues("NumLicencia", .NumLicencia, FieldType.K_CADENA))
					myFieldsList.Add(New CLS_FieldValues("DomicilioEspecificado", .DomicilioEspecificado, FieldType.K_SI_NO))
					' With no address, empty strings are sent for all ten address columns. A
					' record saved this way reads back with Domicilio as Nothing, because
					' GetEntityHeader treats an empty or NULL Pais as no address.
					If .Domicilio IsNot Nothing Then
						myFieldsList.Add(New CLS_FieldValues("Calle", .Domicilio.Calle, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Colonia", .Domicilio.Colonia, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Localidad", .Domicilio.Localidad, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Referencia", .Domicilio.Referencia, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Municipio", .Domicilio.Municipio, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Estado", .Domicilio.Estado, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Pais", .Domicilio.Pais, FieldType.K_TEXTO))
						myFieldsList.Add(New CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, FieldType.K_CADENA))
					Else
						myFieldsList.Add(New CLS_FieldValues("Calle", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("NumeroExterior", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("NumeroInterior", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Colonia", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Localidad", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Referencia", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Municipio", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Estado", String.Empty, FieldType.K_CADENA))
						myFieldsList.Add(New CLS_FieldValues("Pais", String.Empty, FieldType.K_TEXTO))
						myFieldsList.Add(New CLS_FieldValues("CodigoPostal", String.Empty, FieldType.K_CADENA))
					End If
				End With
				' The list always has seven operator fields followed by ten address fields, in the
				' same order on both branches.
				Return myFieldsList
			Catch ex As Exception
				Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
			End Try
		End Function

	End Class

End Namespace
