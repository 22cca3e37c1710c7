' Reads and writes the invoicing module's general configuration record in the book storage. Insert
' and Update each turn a CLS_GeneralConfigInfo into an ordered list of field name, text value and
' field type entries. They pass that list to the shared InsertinBook or UpdateinBook helpers under
' the m_BookNamePrefix book name. The other methods run SQL text directly: one resets a program's
' serial key row, one widens a column, and two read values from configuration tables whose
' physical names CLS_MAESTRA resolves from a book prefix. Column names are literal strings, so a
' rename must be repeated in both Insert and Update.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.BusinessLayer
Namespace DataLayer
	''' <summary>
	''' Data-access class over the base DAL; its only addition is the prefix constant, and it uses
	''' the ConnectionString member for Insert and the read methods.
	''' </summary>
	Public Class CLS_GeneralConfigDAO
		Inherits CoreFoundation.eBook.DataLayer.Facturak.CLS_GeneralConfigDAL

		''' <summary>
		''' Logical book name; GetHeaderTableName resolves it to the physical header table, and the
		''' book helpers use it too, so changing it moves every read and write here except the
		''' serial reset and the carta porte lookup.
		''' </summary>
		Public Const m_BookNamePrefix As String = "eFact_GralConfig"

		''' <summary>
		''' Builds the full field list and inserts one configuration record, returning the helper's
		''' integer result. The null check runs inside the Try, so a Nothing argument surfaces as an
		''' Exception whose message is prefixed with the method name.
		''' </summary>
		Public Function Insert(ByVal GeneralConfiguracionInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo) As Integer
			Try
				If (GeneralConfiguracionInfo Is Nothing) Then
					Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
				End If
				' Update builds this same list in the same order, plus a leading num_doc entry;
				' keep both lists in step when adding or removing a column.
				Dim dataFields As New List(Of CLS_FieldValues)
				With GeneralConfiguracionInfo

					dataFields.Add(New CLS_FieldValues("CFDVersion", CStr(.CFDVersion), FieldType.dbIntV))
					' Boolean flags stored as integers are mapped to 1 or 0 first: IIf returns an
					' Object, and CStr of 1 gives the text "1", which matches FieldType.dbIntV.
					dataFields.Add(New CLS_FieldValues("FhaGenerarCFD", CStr(IIf(.MostrarFhaGenerarCFD, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("AgenciasAuto", CStr(IIf(.ModoAgenciasAuto, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("PSECFDI", CStr(.PSECFDI), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("CFDIEnProduccion", CStr(IIf(.CFDIEnProduccion, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("UserName", .UserName, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Password", .Password, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("ImportedDirectory", .ImportedDirectory, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("ImportInputDirectory", .ImportInputDirectory, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("OldDaysAllowedForImport", CStr(.OldDaysAllowedForImport), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("AllowImportUnauthorized", CStr(IIf(.AllowImportUnauthorized, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ImportCFDIdentity", CStr(IIf(.ImportCFDIdentity, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("SendCFDIToMinetra", CStr(IIf(.SendCFDIToMinetra, 1, 0)), FieldType.dbIntV))
					' Unlike Update, this collapses any non-zero value to 1: a value of 3 is
					' stored as "1" on insert but as "3" on update.
					dataFields.Add(New CLS_FieldValues("ImportProcessPrefacturas", CStr(IIf(.ImportProcessPrefacturas <> 0, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ValidateforWebService", CStr(IIf(.ValidateforWebService, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("NoDecimalesCFD", CStr(.NoDecimalesCFD), FieldType.dbIntV))
					' RegimenFiscal is sent only when the clock reports year 2012 or later;
					' otherwise the column is left out of the field list entirely.
					If Now.Year >= 2012 Then
						dataFields.Add(New CLS_FieldValues("RegimenFiscal", .RegimenFiscal, FieldType.dbChar))
					End If
					dataFields.Add(New CLS_FieldValues("ValidateXMLforWebService", CStr(IIf(.ValidateXMLforWebService, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("CxCContabilizaAutomatica", CStr(IIf(.CxCContabilizaAutomatica, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("HideExchangeRateXML", CStr(IIf(.HideExchangeRateXML, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IdIntegrador", .IdIntegrador, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_token", .Konesh_token, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_cuenta", .Konesh_cuenta, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_usuario", .Konesh_usuario, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_password", .Konesh_password, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("IdVistaFacturasFijas", CStr(.IdVistaFacturasFijas), FieldType.dbIntV))

					dataFields.Add(New CLS_FieldValues("IdZalrevikProject", CStr(.IdZalrevikProject), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IsAutomaticSending2Zalrevik", CStr(IIf(.IsAutomaticSending2Zalrevik, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IsDigitalizadorFacturak", CStr(IIf(.IsDigitalizadorFacturak, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IsDigitalizadorValidaNET", CStr(IIf(.IsDigitalizadorValidaNET, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ImportProcessSortBy", CStr(.ImportProcessSortBy), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("SavePDFInDB", CStr(IIf(.SavePDFInDB, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("FieldsOperation", .FieldsOperation, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("IsPDFRequired", CStr(IIf(.IsPDFRequired, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("FormatOutputName", .FormatOutputName, FieldType.dbChar))
					' These flags are tagged dbBoolean and passed as CStr of the Boolean, so the
					' helper receives "True" or "False" rather than "1" or "0".
					dataFields.Add(New CLS_FieldValues("IsAutoSendAcuse", CStr(.IsAutoSendAcuse), FieldType.dbBoolean))
					dataFields.Add(New CLS_FieldValues("SeEnviaAlGenerar", CStr(.SeEnviaAlGenerar), FieldType.dbBoolean))
					dataFields.Add(New CLS_FieldValues("SeImprimeAlGenerar", CStr(.SeImprimeAlGenerar), FieldType.dbBoolean))
					dataFields.Add(New CLS_FieldValues("CierreDiarioActivo", CStr(.CierreDiarioActivo), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("IdProjectHistorial", CStr(.IdProjectHistorial), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ConservaNombreOriginal", CStr(.ConservaNombreOriginal), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("SeEnviaCC", CStr(.SeEnviaCC), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("ValInterna", .ValInterna, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("ValidarSoloEnSAT", CStr(.ValidarSoloEnSAT), FieldType.dbBoolean))

					' The value is converted with CStr but tagged dbChar, so it travels as
					' character data.
					dataFields.Add(New CLS_FieldValues("IdSINFProject", CStr(.IdSINFProject), FieldType.dbChar))

					dataFields.Add(New CLS_FieldValues("CuentaPagoDefault", .CuentaPagoDefault, FieldType.dbVarChar))

					dataFields.Add(New CLS_FieldValues("ValListas", .ValListas, FieldType.dbChar))

					dataFields.Add(New CLS_FieldValues("FeedBackProcess", CStr(.FeedBackProcess), FieldType.dbIntV))

					dataFields.Add(New CLS_FieldValues("SerieNCAnticipo", .SerieNCAnticipo, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("AppendTaxAlways", CStr(.AppendTaxAlways), FieldType.dbBoolean))
					dataFields.Add(New CLS_FieldValues("GenericPDF", CStr(IIf(.GenericPDF, 1, 0)), FieldType.dbIntV))

					dataFields.Add(New CLS_FieldValues("SeriePAGDefault", .SeriePAGDefault, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("TipoPagoClientes", CStr(.TipoPagoClientes), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("CorreosPago", .CorreosPago, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("PSECFDIconsultas", CStr(.PSECFDIconsultas), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("SendingZalrevikOC", CStr(.SendingZalrevikOC), FieldType.dbIntV))

				End With

				' Passes Nothing as the third argument and the instance's ConnectionString last;
				' Update passes the record Id in that final position instead.
				Return Functions.InsertinBook(m_BookNamePrefix, dataFields, Nothing,
				   ConnectionString)

			Catch ex As Exception
				' Wraps any failure with the method name, echoes it to the console, and throws a
				' new Exception holding only the message text, so the original exception type and
				' stack trace do not reach the caller.
				Dim Message As String = String.Format("CLS_GeneralConfigDAO.Insert: {0}", ex.Message)
				Console.WriteLine(Message)
				Throw New Exception(Message)
			End Try
		End Function

		''' <summary>
		''' Writes the same columns as Insert back to the record identified by Id, returning the
		''' helper's integer result, with the same wrap-and-rethrow error handling.
		''' </summary>
		Public Function Update(ByVal GeneralConfiguracionInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo) As Integer
			Try
				If (GeneralConfiguracionInfo Is Nothing) Then
					Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
				End If
				With GeneralConfiguracionInfo

					Dim dataFields As New List(Of CLS_FieldValues)
					' num_doc carries the record key inside the field list, and the same Id is
					' also passed to UpdateinBook as the target record.
					dataFields.Add(New CLS_FieldValues("num_doc", CStr(.Id), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("CFDVersion", CStr(.CFDVersion), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("FhaGenerarCFD", CStr(IIf(.MostrarFhaGenerarCFD, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("AgenciasAuto", CStr(IIf(.ModoAgenciasAuto, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("PSECFDI", CStr(.PSECFDI), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("CFDIEnProduccion", CStr(IIf(.CFDIEnProduccion, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("UserName", .UserName, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Password", .Password, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("ImportedDirectory", .ImportedDirectory, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("ImportInputDirectory", .ImportInputDirectory, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("OldDaysAllowedForImport", CStr(.OldDaysAllowedForImport), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("AllowImportUnauthorized", CStr(IIf(.AllowImportUnauthorized, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ImportCFDIdentity", CStr(IIf(.ImportCFDIdentity, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("SendCFDIToMinetra", CStr(IIf(.SendCFDIToMinetra, 1, 0)), FieldType.dbIntV))
					' Passed through unchanged, unlike Insert's collapse to 1 or 0.
					dataFields.Add(New CLS_FieldValues("ImportProcessPrefacturas", CStr(.ImportProcessPrefacturas), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ValidateforWebService", CStr(IIf(.ValidateforWebService, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("NoDecimalesCFD", CStr(.NoDecimalesCFD), FieldType.dbIntV))
					If Now.Year >= 2012 Then
						dataFields.Add(New CLS_FieldValues("RegimenFiscal", .RegimenFiscal, FieldType.dbChar))
					End If
					dataFields.Add(New CLS_FieldValues("ValidateXMLforWebService", CStr(IIf(.ValidateXMLforWebService, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("CxCContabilizaAutomatica", CStr(IIf(.CxCContabilizaAutomatica, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("HideExchangeRateXML", CStr(IIf(.HideExchangeRateXML, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IdIntegrador", .IdIntegrador, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_token", .Konesh_token, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_cuenta", .Konesh_cuenta, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_usuario", .Konesh_usuario, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("Konesh_password", .Konesh_password, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("IdVistaFacturasFijas", CStr(.IdVistaFacturasFijas), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IdZalrevikProject", CStr(.IdZalrevikProject), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IsAutomaticSending2Zalrevik", CStr(IIf(.IsAutomaticSending2Zalrevik, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IsDigitalizadorFacturak", CStr(IIf(.IsDigitalizadorFacturak, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("IsDigitalizadorValidaNET", CStr(IIf(.IsDigitalizadorValidaNET, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ImportProcessSortBy", CStr(.ImportProcessSortBy), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("SavePDFInDB", CStr(IIf(.SavePDFInDB, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("FieldsOperation", .FieldsOperation, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("IsPDFRequired", CStr(IIf(.IsPDFRequired, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("FormatOutputName", .FormatOutputName, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("IsAutoSendAcuse", CStr(.IsAutoSendAcuse), FieldType.dbBoolean))
					dataFields.Add(New CLS_FieldValues("SeEnviaAlGenerar", CStr(.SeEnviaAlGenerar), FieldType.dbBoolean))
					dataFields.Add(New CLS_FieldValues("SeImprimeAlGenerar", CStr(.SeImprimeAlGenerar), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("CierreDiarioActivo", CStr(.CierreDiarioActivo), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("IdProjectHistorial", CStr(.IdProjectHistorial), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("ConservaNombreOriginal", CStr(.ConservaNombreOriginal), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("SeEnviaCC", CStr(.SeEnviaCC), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("ValInterna", .ValInterna, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("ValidarSoloEnSAT", CStr(.ValidarSoloEnSAT), FieldType.dbBoolean))

					dataFields.Add(New CLS_FieldValues("IdSINFProject", CStr(.IdSINFProject), FieldType.dbChar))


					dataFields.Add(New CLS_FieldValues("CuentaPagoDefault", .CuentaPagoDefault, FieldType.dbVarChar))

					dataFields.Add(New CLS_FieldValues("ValListas", .ValListas, FieldType.dbChar))

					dataFields.Add(New CLS_FieldValues("FeedBackProcess", CStr(.FeedBackProcess), FieldType.dbIntV))

					dataFields.Add(New CLS_FieldValues("SerieNCAnticipo", .SerieNCAnticipo, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("AppendTaxAlways", CStr(.AppendTaxAlways), FieldType.dbBoolean))
					dataFields.Add(New CLS_FieldValues("GenericPDF", CStr(IIf(.GenericPDF, 1, 0)), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("SeriePAGDefault", .SeriePAGDefault, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("TipoPagoClientes", CStr(.TipoPagoClientes), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("CorreosPago", .CorreosPago, FieldType.dbChar))
					dataFields.Add(New CLS_FieldValues("PSECFDIconsultas", CStr(.PSECFDIconsultas), FieldType.dbIntV))
					dataFields.Add(New CLS_FieldValues("SendingZalrevikOC", CStr(.SendingZalrevikOC), FieldType.dbIntV))

					' The Return sits inside the With block. The final argument is the record Id,
					' and no connection string is given here, unlike Insert.
					Return Functions.UpdateinBook(m_BookNamePrefix, dataFields, Nothing,
																			GeneralConfiguracionInfo.Id)

				End With
			Catch ex As Exception
				Dim Message As String = String.Format("CLS_GeneralConfigDAO.Update: {0}", ex.Message)
				Console.WriteLine(Message)
				Throw New Exception(Message)
			End Try
		End Function

		''' <summary>
		''' Clears SerialKey on the dbSatellites row whose ProgramCode equals the assembly name
		''' resource. It sets ExpirationDate to the encrypted year-month-day text of the date 30
		''' days from now. It runs against CONFIG.CONN_STRING_BOOK rather than the instance
		''' connection, and it has no Try, so SQL failures reach the caller unchanged.
		''' </summary>
		Public Sub ResetSerialFacturak()
			' Placeholders are positional: {0} is the table, {1} the program code and {2} the
			' encrypted date. This is why {2} can appear before {1} in the text.
			Dim Sql As String = String.Format("UPDATE {0} SET SerialKey = null, ExpirationDate='{2}'  where ProgramCode = '{1}' ",
																				"dbSatellites",
																				My.Resources.AssemblyName, CLS_Encryption.Encrypt(Format(Now.AddDays(30), "yyyy-MM-dd")))
			SqlHelper.ExecuteNonQuery(Sql, CONFIG.CONN_STRING_BOOK)
		End Sub


		''' <summary>
		''' Ensures the IdIntegrador column of the resolved configuration table can hold 500
		''' characters. Returns False without issuing the ALTER batch when no table name is found.
		''' </summary>
		Public Function UpdateConfigIdIntegradorColumn() As Boolean
			Dim Operation As Boolean
			Try
				Dim maestra = New CLS_MAESTRA With {.ConnectionString = CONFIG.SystemConnectionString}
				Dim tableName = maestra.GetHeaderTableName(m_BookNamePrefix)
				If String.IsNullOrEmpty(tableName) Then
					Return False
				End If
				Dim sql = New Text.StringBuilder()
				' The ALTER runs only when the column's current maximum is below 500; a length of
				' 250, for example, triggers it. If the length is already 500 or more, or the
				' column is absent so the subquery yields NULL, the condition is not true and
				' nothing is altered.
				sql.AppendLine(String.Format("IF (SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}') < 500 BEGIN",
																		 tableName, "IdIntegrador"))
				sql.AppendLine(String.Format("  ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(500)", tableName, "IdIntegrador"))
				sql.AppendLine("  SELECT 1")
				sql.AppendLine("END;")
				' The result is True only when the ALTER ran and the batch returned its marker
				' row. Both the table-name lookup and the ALTER use
				' CONFIG.SystemConnectionString.
				Operation = (SqlHelper.ExecuteScalar(sql.ToString(), CONFIG.SystemConnectionString) IsNot Nothing)
			Catch ex As Exception
				' Errors are rethrown with the method name, so a False result means only a missing
				' table name or a skipped ALTER.
				Throw New Exception(String.Format("UpdateConfigIdIntegradorColumn: {0}", ex.Message))
			End Try
			Return Operation
		End Function

		''' <summary>
		''' Reads the SendFoliosToCentral flag from the configuration table and defaults to True
		''' whenever the value cannot be read.
		''' </summary>
		Public Function SendFoliosToCentral() As Boolean
			Try
				Dim maestra = New CLS_MAESTRA With {
					.ConnectionString = ConnectionString}
				Dim tableName = maestra.GetHeaderTableName(m_BookNamePrefix)
				' A missing table name is the only path that returns False before the read; every
				' failure after this point yields True.
				If String.IsNullOrWhiteSpace(tableName) Then
					Return False
				End If
				Dim sql = New Text.StringBuilder()
				' Takes the first row with a positive NUM_DOC; with no ORDER BY, any one of
				' several such rows may be read.
				sql.Append(String.Format("select top 1 SendFoliosToCentral from {0} where NUM_DOC>0;", tableName))
				Dim sendFoliosToCentralValue = SqlHelper.ExecuteScalar(sql.ToString(), ConnectionString)
				' A query with no row and a NULL column value both count as enabled.
				If sendFoliosToCentralValue Is Nothing OrElse IsDBNull(sendFoliosToCentralValue) Then
					Return True
				End If
				' Convert.ToBoolean maps a stored numeric 0 to False and any non-zero number to
				' True.
				Return Convert.ToBoolean(sendFoliosToCentralValue)
			Catch ex As Exception
				' Any exception is swallowed and treated as True, including a query failure such
				' as a missing SendFoliosToCentral column.
				Return True
			End Try
		End Function

		''' <summary>
		''' Returns the first positive-NUM_DOC row of the carta porte configuration book as a
		''' DataTable typed as Object, or Nothing when that book has no table name, so callers must
		''' cast the result.
		''' </summary>
		Public Function GetCartaPorteConfigTable() As Object
			Try
				Dim maestra = New CLS_MAESTRA With {
					.ConnectionString = ConnectionString}
				' Uses its own book prefix rather than m_BookNamePrefix, so it reads a separate
				' table over the same connection.
				Dim tableName = maestra.GetHeaderTableName("CP_GralConfig")
				If String.IsNullOrWhiteSpace(tableName) Then
					Return Nothing
				End If
				Return SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where NUM_DOC > 0;", tableName), ConnectionString)
			Catch ex As Exception
				' Unlike SendFoliosToCentral, errors here are rethrown with the method name
				' instead of being replaced by a default.
				Throw New Exception(String.Format("GetCartaPorteConfigTable: {0}", ex.Message))
			End Try
		End Function

	End Class
End Namespace
