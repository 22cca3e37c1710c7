' Reads, writes and soft-deletes gConf_ImportVirtual configurations, and uses them to generate and
' run a T-SQL import. A configuration is a header naming origin and destination books and a
' procedure name, plus detail rows that pair an origin field with a destination field.
' InsertUpdategMaestra drives the import: it reads the origin connection from
' dbCONF_TRANSFVIRTUAL, then asks GetCamposOrigenInsertUpdate, GetUpdateCamposDetino,
' GetCamposDetino, GetCamposOrigenInsertUpdate2 and GetErroresFenreVik for SQL fragments, each of
' which rereads the same detail rows. Records are hidden by negating NUM_DOC, which is why the
' record readers filter on NUM_DOC > 0.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports System
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Namespace Data
	''' <summary>
	''' Clase DataAccessLayer para el libro gConf_ImportVirtual
	''' </summary>
	Public Class CLS_gConf_ImportVirtualDAL
		''' <summary>
		''' Book key passed to Functions.InsertinBook and Functions.UpdateinBook, and used by the
		''' constructor to resolve the real table names.
		''' </summary>
		Public Const BookName As String = "gConf_ImportVirtual"
		''' <summary>
		''' Starts as the book name and is replaced in the constructor when a system connection
		''' string exists. It is formatted unquoted into every header query, so it must already be a
		''' usable table reference.
		''' </summary>
		Public HeaderTableName As String = BookName
		''' <summary>
		''' Table holding the field mappings; every mapping helper and the detail readers format it
		''' unquoted into their SQL, keyed by the header's NUM_DOC.
		''' </summary>
		Public DetailTableName As String = "gConf_ImportVirtualDET"
		''' <summary>
		''' Destination_Field value that marks a detail row as the error/status column.
		''' GetCamposDetino and GetUpdateCamposDetino leave such rows out of their column and SET
		''' lists, and GetErroresFenreVik is the only consumer of them.
		''' </summary>
		Public CampoErrores As String = "Errores"
		''' <summary>
		''' Stays Nothing when the constructor finds no configuration, in which case every method
		''' that passes ConnectionString to SqlHelper runs without a connection string.
		''' </summary>
		Private m_ConnectionString As String
		Property ConnectionString() As String
			Get
				Return m_ConnectionString
			End Get
			Set(ByVal Value As String)
				m_ConnectionString = Value
			End Set
		End Property

		''' <summary>
		''' Table names and the connection string are only filled when CONFIG exists and has a
		''' non-empty SystemConnectionString; otherwise the field defaults above stay in place.
		''' </summary>
		Public Sub New()
			If Not (CONFIG Is Nothing) Then
				If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
					ConnectionString = CONFIG.SystemConnectionString

					' The header name comes from CLS_MAESTRA and the detail name from
					' GetDetailTableName, both resolved from BookName.
					Dim bookDA As New CLS_MAESTRA
					HeaderTableName = bookDA.GetHeaderTableName(BookName)
					DetailTableName = GetDetailTableName(BookName)
				End If
			End If
		End Sub

		''' <summary>
		''' Doubles every closing bracket so the value can sit between [ and ] as one identifier: a
		''' column named a]b becomes a]]b and is written [a]]b]. Convert.ToString turns Nothing and
		''' DBNull into an empty string, producing [].
		''' </summary>
		Private Shared Function EscapeIdentifier(ByVal value As Object) As String
			Return Convert.ToString(value).Replace("]", "]]")
		End Function

		''' <summary>
		''' Toma todos los ID's de gConf_ImportVirtual para cargar la lista de objetos
		''' </summary>
		''' <returns>DataTable </returns>
		Public Function GetEntityObject() As DataTable
			' Returns all active headers as a raw table, for callers that build the list of
			' objects themselves.
			Try

				Dim data As DataTable

				' Soft-deleted headers carry negative NUM_DOC values, so the > 0 filter hides
				' them.
				data = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName), ConnectionString)

				' A result with zero rows is reported as Nothing, so callers must test for Nothing
				' rather than for an empty table.
				If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
					Return data
				Else
					Return Nothing
				End If
			Catch ex As Exception
				' Every method here that catches reports failures the same way: the message is
				' prefixed with the method label, printed, and rethrown as a new plain Exception
				' that carries only that text.
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Regresa un objeto gConf_ImportVirtualInfo de acuerdo a un Datarow que trae los datos
		''' </summary>
		''' <param name="Row">DataRow con los datos para llenar el objeto</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetEntityObject(ByVal Row As DataRow) As CLS_gConf_ImportVirtualInfo
			' Maps a header row to a CLS_gConf_ImportVirtualInfo; the NUM_DOC column becomes Id
			' and Detalle is not touched here.
			Try

				' A Nothing row raises here, and the Catch below rewraps that message with the
				' method prefix.
				If Row Is Nothing Then
					Throw New Exception("No recibí los datos para llenar el objeto entidad.")
				End If
				Dim gConf_ImportVirtualInfo As New CLS_gConf_ImportVirtualInfo
				If Row IsNot Nothing Then
					With gConf_ImportVirtualInfo
						' Each column is copied only when it is not DBNull, so null columns leave
						' the property at its default. Indexing a column name the row lacks raises
						' ArgumentException, so the row must come from a SELECT * on the header
						' table.
						If Not IsDBNull(Row("Num_Doc")) Then .Id = Row("Num_Doc")
						If Not IsDBNull(Row("Destination_Book")) Then .Destination_Book = Row("Destination_Book")
						If Not IsDBNull(Row("Book_ID_Destino")) Then .Book_ID_Destino = Row("Book_ID_Destino")
						If Not IsDBNull(Row("Origin_Book")) Then .Origin_Book = Row("Origin_Book")
						If Not IsDBNull(Row("Book_ID_Origin")) Then .Book_ID_Origin = Row("Book_ID_Origin")
						If Not IsDBNull(Row("Procedure_Name")) Then .Procedure_Name = Row("Procedure_Name")

					End With
				End If
				Return gConf_ImportVirtualInfo
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Regresa un objeto gConf_ImportVirtualInfo de acuerdo a un Id dado
		''' </summary>
		''' <param name="Id">Id del gConf_ImportVirtual que se quiere consultar</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetEntityObject(ByVal Id As Integer) As CLS_gConf_ImportVirtualInfo
			' Loads one header by Id and attaches its detail rows.
			Try
				Dim data As DataTable

				' Id is formatted as an integer; since NUM_DOC must also be positive, a negative
				' Id (a deleted record) matches nothing.
				data = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id), ConnectionString)

				Dim gConf_ImportVirtualInfo As New CLS_gConf_ImportVirtualInfo
				' When no active header matches, the method still returns a new default object
				' rather than Nothing, and its Detalle is still filled from the detail table for
				' the same Id.
				If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
					gConf_ImportVirtualInfo = GetEntityObject(data.Rows(0))
				End If

				gConf_ImportVirtualInfo.Detalle = New List(Of CLS_gConf_ImportVirtualDETInfo)
				' GetEntityObjectDET returns an empty list, never Nothing, when no detail rows
				' exist, so Detalle can be iterated safely by Insert and Update.
				gConf_ImportVirtualInfo.Detalle = GetEntityObjectDET(Id)

				Return gConf_ImportVirtualInfo
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Regresa un objeto gConf_ImportVirtualDETInfo de acuerdo a un Datarow que trae los datos
		''' </summary>
		''' <param name="Row">DataRow con los datos para llenar el objeto</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetEntityObjectDET(ByVal Row As DataRow) As CLS_gConf_ImportVirtualDETInfo
			' Maps one detail row; its NUM_DOC (the owning header's number) becomes Id.
			Try

				If Row Is Nothing Then
					Throw New Exception("No recibí los datos para llenar el objeto entidad.")
				End If
				Dim gConf_ImportVirtualDETInfo As New CLS_gConf_ImportVirtualDETInfo
				If Row IsNot Nothing Then
					With gConf_ImportVirtualDETInfo
						' Columns that are DBNull keep the property defaults, exactly as in the
						' header mapper.
						If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
						If Not IsDBNull(Row("Destination_Field")) Then .Destination_Field = Row("Destination_Field")
						If Not IsDBNull(Row("Origin_Field")) Then .Origin_Field = Row("Origin_Field")
					End With
				End If
				Return gConf_ImportVirtualDETInfo
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Regresa un objeto gConf_ImportVirtualInfo de acuerdo a un Id dado
		''' </summary>
		''' <param name="Id">Id del gConf_ImportVirtual que se quiere consultar</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetEntityObjectDET(ByVal Id As Integer) As List(Of CLS_gConf_ImportVirtualDETInfo)
			' Returns every active detail row of a header as a list, one mapped object per row.
			Try
				Dim data As DataTable

				' The query has no ORDER BY, so the list order is whatever the server returns.
				data = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", DetailTableName, Id), ConnectionString)

				Dim gConf_ImportVirtualDETInfo As New CLS_gConf_ImportVirtualDETInfo
				Dim listresult As New List(Of CLS_gConf_ImportVirtualDETInfo)
				' Zero rows leave listresult empty; the list is returned either way.
				If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
					For Each row As DataRow In data.Rows
						gConf_ImportVirtualDETInfo = GetEntityObjectDET(row)
						listresult.Add(gConf_ImportVirtualDETInfo)
					Next
				End If

				Return listresult
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Regresa un dtatable de acuerdo a un Id dado
		''' </summary>
		''' <param name="Id">Id del gConf_ImportVirtual que se quiere consultar</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetEntityObjectDETTable(ByVal Id As Integer) As DataTable
			' Raw-table counterpart of the detail list: zero rows return Nothing instead of an
			' empty table.
			Try
				Dim data As DataTable

				data = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 and NUM_DOC={1}", DetailTableName, Id), ConnectionString)


				If data IsNot Nothing AndAlso data.Rows.Count > 0 Then

					Return data
				Else
					Return Nothing
				End If
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObjectDET: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Returns True when the procedure name is free and False when an active header already
		''' uses it; soft-deleted headers do not block reuse of a name.
		''' </summary>
		Public Function ValidarNombreExistente(ByVal ProcedureName As String) As Boolean
			Try

				Dim dttable As DataTable

				' Single quotes are doubled so the name stays one string literal; for example a'b
				' is sent as 'a''b'.
				dttable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Procedure_name = '{1}' AND NUM_DOC > 0", HeaderTableName, Replace(ProcedureName, "'", "''")), ConnectionString)

				If dttable IsNot Nothing AndAlso dttable.Rows.Count > 0 Then
					Return False
				End If

				Return True

			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.ValidarNombreExistente: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Inserta un registros en base de datos y regresa el Id del nuevo gConf_ImportVirtual
		''' </summary>
		''' <param name="gConf_ImportVirtualInfo">Objeto con los datos a insertar</param>
		''' <returns>Regresa el Id del nuevo gConf_ImportVirtualInfo</returns>
		Public Function Insert(ByVal gConf_ImportVirtualInfo As CLS_gConf_ImportVirtualInfo) As Integer
			' Builds one field list for the header and one list per detail item, then hands both
			' to Functions.InsertinBook, whose result is returned as the new Id.
			Try
				If Not gConf_ImportVirtualInfo Is Nothing Then
					Dim fieldValues As New List(Of CLS_FieldValues)
					With gConf_ImportVirtualInfo
						' Id is not part of the list; the book insert returns it.
						fieldValues.Add(New CLS_FieldValues("Destination_Book", .Destination_Book, FieldType.Text))
						fieldValues.Add(New CLS_FieldValues("Book_ID_Destino", .Book_ID_Destino, FieldType.Numeric))
						fieldValues.Add(New CLS_FieldValues("Origin_Book", .Origin_Book, FieldType.Text))
						fieldValues.Add(New CLS_FieldValues("Book_ID_Origin", .Book_ID_Origin, FieldType.Numeric))
						fieldValues.Add(New CLS_FieldValues("Procedure_Name", .Procedure_Name, FieldType.Text))
					End With

					Dim ListDet As New List(Of List(Of CLS_FieldValues))
					' Detalle must not be Nothing, because For Each over Nothing raises; the
					' detail lists keep the order of Detalle.
					For Each itemdet As CLS_gConf_ImportVirtualDETInfo In gConf_ImportVirtualInfo.Detalle
						Dim fieldValuesdet As New List(Of CLS_FieldValues)

						With itemdet
							fieldValuesdet.Add(New CLS_FieldValues("Destination_Field", .Destination_Field, FieldType.Text))
							fieldValuesdet.Add(New CLS_FieldValues("Origin_Field", .Origin_Field, FieldType.Text))
						End With

						ListDet.Add(fieldValuesdet)
					Next
					' BookName, not the resolved table names, is what identifies the book to the
					' insert helper.
					Return Functions.InsertinBook(BookName, fieldValues, ListDet, ConnectionString)
				Else
					Throw New Exception("No recibí el parámetro correcto.")
				End If
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.Insert: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Actualiza los datos de un gConf_ImportVirtual en base de datos
		''' </summary>
		''' <param name="gConf_ImportVirtualInfo">Objeto con los cambios a realizar</param>
		Public Function Update(ByVal gConf_ImportVirtualInfo As CLS_gConf_ImportVirtualInfo) As Integer
			' Same field lists as Insert, sent to Functions.UpdateinBook together with the header
			' Id; a Nothing argument raises the parameter message.
			Try
				If Not gConf_ImportVirtualInfo Is Nothing Then

					Dim fieldValues As New List(Of CLS_FieldValues)
					With gConf_ImportVirtualInfo
						fieldValues.Add(New CLS_FieldValues("Destination_Book", .Destination_Book, FieldType.Text))
						fieldValues.Add(New CLS_FieldValues("Book_ID_Destino", .Book_ID_Destino, FieldType.Numeric))
						fieldValues.Add(New CLS_FieldValues("Origin_Book", .Origin_Book, FieldType.Text))
						fieldValues.Add(New CLS_FieldValues("Book_ID_Origin", .Book_ID_Origin, FieldType.Numeric))
						fieldValues.Add(New CLS_FieldValues("Procedure_Name", .Procedure_Name, FieldType.Text))
					End With

					Dim ListDet As New List(Of List(Of CLS_FieldValues))
					For Each itemdet As CLS_gConf_ImportVirtualDETInfo In gConf_ImportVirtualInfo.Detalle
						Dim fieldValuesdet As New List(Of CLS_FieldValues)

						With itemdet
							fieldValuesdet.Add(New CLS_FieldValues("Destination_Field", .Destination_Field, FieldType.Text))
							fieldValuesdet.Add(New CLS_FieldValues("Origin_Field", .Origin_Field, FieldType.Text))
						End With

						ListDet.Add(fieldValuesdet)
					Next

					' The header's Id selects the record to update; the value of UpdateinBook is
					' returned unchanged.
					Return Functions.UpdateinBook(BookName, fieldValues, ListDet, gConf_ImportVirtualInfo.Id, ConnectionString)
				Else
					Throw New Exception("No recibí el parámetro correcto.")
				End If
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.Update: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Elimina un gConf_ImportVirtualInfo de la base de datos
		''' </summary>
		''' <param name="Id">Identificador del gConf_ImportVirtualInfo a eliminar</param>
		Public Function Delete(ByVal Id As Integer) As Integer
			' Soft delete: NUM_DOC is negated, so 7 becomes -7 and every NUM_DOC > 0 reader stops
			' seeing it. The batch returns @@RowCount, giving 1 on success and 0 when no row with
			' that number exists, as on a second call for the same Id. Detail rows are not touched
			' here.
			Return SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id), ConnectionString)
		End Function

		''' <summary>
		''' Regresa un dtatable con Numero y Nombre
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetSimpleHelpTable() As DataTable
			' Lists NUM_DOC and PROCEDURE_NAME of the active headers for lookups.
			Try

				' This query uses CONFIG.SystemConnectionString directly, not the ConnectionString
				' property.
				Return SqlHelper.ExecuteDatatable(String.Format("SELECT NUM_DOC, PROCEDURE_NAME FROM {0} where num_doc>0", HeaderTableName), CONFIG.SystemConnectionString)

			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetSimpleHelpTable: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Regresa un dtatable con los datos del origen virtual
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetBookOrigenDB(BookID_Origen As Integer, ID_Conf As Integer) As DataTable
			' Reads the origin rows of a configuration straight from the origin source, with
			' origin columns aliased to destination names.
			Try
				' dbCONF_TRANSFVIRTUAL holds the connection settings of the virtual origin block,
				' keyed by UCVE_BLOQ.
				Dim sql As String = String.Format("SELECT * FROM dbCONF_TRANSFVIRTUAL where UCVE_BLOQ={0}", BookID_Origen)
				Dim dtbookvirtual As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
				Dim datat As String = String.Empty
				Dim campos As String = String.Empty
				' No configuration row for the origin block yields Nothing without querying the
				' source.
				If dtbookvirtual.Rows.Count > 0 Then
					' The column list is built once from the detail rows of ID_Conf, in the form
					' [origin] as [destination].
					campos = GetCamposOrigen(ID_Conf)

					' Each row overwrites sql, so when several rows match, only the statement
					' built from the last one runs.
					For Each dtrow As DataRow In dtbookvirtual.Rows

						' Rows whose provider equals the SQL Server value are read with a
						' four-part name; every other provider goes through OPENQUERY.
						If dtrow("PROVEEDORBD") = CLS_Conf_TransfVirtual.ProveedorBDV.SQLServer Then

							Dim usuariobd = dtrow("USERVIDOR").ToString.Trim
							Dim database = dtrow("UDATABASE").ToString.Trim
							Dim dbo = dtrow("UTABLESCHEMA").ToString.Trim
							Dim Tablaprov = dtrow("UTABLE").ToString.Trim
							' Four-part name server.database.schema.table, each part escaped and
							' bracketed; the aliased column list is inserted as it is.
							sql = "SELECT " + campos + "  FROM [" + EscapeIdentifier(usuariobd) + "].[" + EscapeIdentifier(database) + "].[" + EscapeIdentifier(dbo) + "].[" + EscapeIdentifier(Tablaprov) + "]"

						Else
							' ServiceName, Protocolo and puerto are read from the row but only the
							' server, database, table and user values enter the query.
							Dim usuariobd = dtrow("USERVIDOR").ToString.Trim
							Dim database = dtrow("UDATABASE").ToString.Trim
							Dim Tablaprov = dtrow("UTABLE").ToString.Trim
							Dim ServiceName = dtrow("SERVICE_NAME").ToString
							Dim Protocolo = dtrow("PROTOCOLO").ToString.Trim
							Dim puerto = dtrow("PUERTO").ToString.Trim
							Dim usuariofi = dtrow("UUSUARIO").ToString.Trim
							' The linked server name is the server and database joined by a
							' hyphen, so SRV and DB give [SRV-DB]. The inner query is a string
							' literal, so brackets are stripped from the column list and single
							' quotes are doubled, turning [A] as [B] into A as B.
							sql = "SELECT * FROM OPENQUERY([" + EscapeIdentifier(usuariobd + "-" + database) + "],'SELECT " + Replace(campos.Replace("[", "").Replace("]", ""), "'", "''") + " FROM " + Replace(usuariofi + "." + Tablaprov, "'", "''") + "')"
						End If

					Next


					' The source query runs on the system connection, so the linked servers must
					' be reachable from there.
					Return SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
				Else
					Return Nothing
				End If
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetSimpleHelpTable: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Consulta los campos de origen para la consulta que trae los datos del proveedor
		''' para las columnas del detalle
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetCamposOrigen(ID As Integer) As String
			' Builds the aliased column list used by GetBookOrigenDB, one item per detail row of
			' the configuration.
			Try
				Dim camposD As String = String.Empty
				' This reader does not filter on NUM_DOC > 0; it matches the exact number given.
				Dim dtcamposD As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where num_doc={1}", DetailTableName, ID), CONFIG.SystemConnectionString)
				For Each detrow As DataRow In dtcamposD.Rows
					' Example: origin FOLIO_X mapped to destination Folio adds [FOLIO_X] as
					' [Folio], to the list.
					camposD = camposD + "[" + EscapeIdentifier(detrow("Origin_Field")) + "] as [" + EscapeIdentifier(detrow("Destination_Field")) + "],"
				Next

				' Drops the trailing comma. With no detail rows the string is empty, Mid receives
				' a negative length and raises, and the Catch rethrows that.
				camposD = Mid(camposD, 1, camposD.Length - 1)
				Return camposD

			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function


		' Insertar GM de la book y campos dados
		''' <summary>
		''' Inserta o actualiza los registros del libro destino con los datos del origen virtual
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function InsertUpdategMaestra(BookID_Origen As Integer, ID_Conf As Integer, BookidDestino As Integer) As Boolean
			' Runs the whole import for one configuration and returns True once the batch has
			' executed, or False when the origin block has no connection row.
			Try
				Dim sqlfinal As String = String.Empty
				Dim usuariobd As String, database As String, dbo As String, Tablaprov As String, proveedorbd As Integer
				Dim campos As String = String.Empty
				' The origin connection settings come from dbCONF_TRANSFVIRTUAL, keyed by the
				' origin block number.
				Dim dtbookvirtual As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM dbCONF_TRANSFVIRTUAL where UCVE_BLOQ={0}", BookID_Origen), CONFIG.SystemConnectionString)
				Dim datat As String = String.Empty
				Dim usuariofi As String = String.Empty

				Dim bookDA As New CLS_MAESTRA
				' Destination table name resolved from the destination block number; the UPDATE
				' and INSERT statements target it.
				Dim dtderudest As String = bookDA.GetHeaderTableName(BookidDestino)
				Dim dtderudestErr As String = bookDA.GetHeaderTableName("gMaestraObservaciones")
				If dtbookvirtual.Rows.Count > 0 Then

					' Each row overwrites the connection variables, so with several rows the last
					' one decides the source and the provider.
					For Each dtrow As DataRow In dtbookvirtual.Rows

						If dtrow("PROVEEDORBD") = CLS_Conf_TransfVirtual.ProveedorBDV.SQLServer Then

							usuariobd = dtrow("USERVIDOR").ToString.Trim
							database = dtrow("UDATABASE").ToString.Trim
							dbo = dtrow("UTABLESCHEMA").ToString.Trim
							Tablaprov = dtrow("UTABLE").ToString.Trim
							proveedorbd = dtrow("PROVEEDORBD")

						Else
							usuariobd = dtrow("USERVIDOR").ToString.Trim
							database = dtrow("UDATABASE").ToString.Trim
							Tablaprov = dtrow("UTABLE").ToString.Trim
							Dim ServiceName = dtrow("SERVICE_NAME").ToString
							Dim Protocolo = dtrow("PROTOCOLO").ToString.Trim
							Dim puerto = dtrow("PUERTO").ToString.Trim
							usuariofi = dtrow("UUSUARIO").ToString.Trim
							proveedorbd = dtrow("PROVEEDORBD")


						End If

					Next

					' Plain origin column names, used both to shape the temp table and to fill it,
					' so both statements list the same columns in the same order.
					campos = GetCamposOrigenInsertUpdate(ID_Conf)
					Dim fieldnamesImp As New CLS_gMaestraInfo.FieldNames
					' Finds the detail row whose destination is the uuid field; its origin column
					' is the key that decides which staged rows are new.
					Dim detUuid As CLS_gConf_ImportVirtualDETInfo = GetEntityObjectDET(ID_Conf, fieldnamesImp.uuid)
					' Without a uuid mapping the staged key column is assumed to be named UUID.
					Dim campoUuid As String = If(detUuid Is Nothing, "UUID", EscapeIdentifier(detUuid.Origin_Field))

					' The whole import is sent as one batch on the system connection. The temp
					' table #IMP_V_GM and the variables @Actualizados and @SegActualizados exist
					' only inside that batch. The fragments from GetUpdateCamposDetino and
					' GetErroresFenreVik refer to them, so they cannot run on their own.
					sqlfinal = "DECLARE @primeraAct int" + vbCrLf
					sqlfinal = sqlfinal + "DECLARE @Actualizados int" + vbCrLf
					sqlfinal = sqlfinal + "Declare @SegActualizados int" + vbCrLf
					' A count of zero means the destination table is empty, which selects the
					' first-load branch below.
					sqlfinal = sqlfinal + String.Format("SELECT @primeraAct = COUNT(UUID) FROM dbENC{0}", BookidDestino) + vbCrLf
					' SELECT INTO with the always-false 1>2 filter creates #IMP_V_GM with the
					' origin columns' types but no rows, so the origin columns must exist in the
					' dbENCV table of the origin block.
					sqlfinal = sqlfinal + String.Format("SELECT {0} into #IMP_V_GM from dbENCV{1} where 1>2", campos, BookID_Origen) + vbCrLf
					' The INSERT without a column list fills the temp table by position, so the
					' source SELECT below must return the columns in the order of campos.
					sqlfinal = sqlfinal + "INSERT #IMP_V_GM " + vbCrLf

					' Oracle sources go through OPENQUERY with the same quoting as
					' GetBookOrigenDB; any other provider is read with a bracketed four-part name.
					If proveedorbd = CLS_Conf_TransfVirtual.ProveedorBDV.Oracle Then

						sqlfinal = sqlfinal + "SELECT * FROM OPENQUERY([" + EscapeIdentifier(usuariobd + "-" + database) + "],'SELECT " + Replace(campos.Replace("[", "").Replace("]", ""), "'", "''") + " FROM " + Replace(usuariofi + "." + Tablaprov, "'", "''") + "')" + vbCrLf

					Else
						sqlfinal = sqlfinal + "SELECT " + campos + " FROM [" + EscapeIdentifier(usuariobd) + "].[" + EscapeIdentifier(database) + "].[" + EscapeIdentifier(dbo) + "].[" + EscapeIdentifier(Tablaprov) + "]" + vbCrLf

					End If


					' With existing rows the branch first updates matching rows and then inserts
					' the rest; with none it only inserts.
					sqlfinal = sqlfinal + "IF (@primeraAct>0) BEGIN" + vbCrLf

					' The UPDATE keyword and target are written here; GetUpdateCamposDetino
					' supplies the SET list, the join with #IMP_V_GM and the key condition.
					sqlfinal = sqlfinal + (String.Format("    UPDATE {0} ", dtderudest)) + vbCrLf
					sqlfinal = sqlfinal + (String.Format("    {0} ", GetUpdateCamposDetino(ID_Conf, dtderudest))) + vbCrLf
					' GetCamposDetino and GetCamposOrigenInsertUpdate2 must return lists of equal
					' length in the same order, because INSERT pairs columns and expressions by
					' position.
					sqlfinal = sqlfinal + String.Format("    INSERT {0} ({1})  ", dtderudest, GetCamposDetino(ID_Conf)) + vbCrLf
					' Only staged rows whose key is not yet in the destination are inserted.
					' Running the UPDATE first means it only touches rows that existed before this
					' batch.
					sqlfinal = sqlfinal + String.Format("    SELECT {0} FROM #IMP_V_GM V where V.[{2}] not in  (select UUID from {1})", GetCamposOrigenInsertUpdate2(ID_Conf), dtderudest, campoUuid) + vbCrLf
					' This must stay directly after the INSERT, since any later statement resets
					' @@RowCount.
					sqlfinal = sqlfinal + "    SET @Actualizados = @@RowCount" + vbCrLf
					' This UPDATE has no WHERE, so every row of the destination table gets NUM_DOC
					' copied from CVE_ENC and the block number and the current login stamped; the
					' login has its quotes doubled.
					sqlfinal = sqlfinal + String.Format("    UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}' ", dtderudest, BookidDestino, Replace(gUsuario.Login, "'", "''")) + vbCrLf
					' The block's FOL_ACT counter grows by the number of rows just inserted; for
					' example 40 plus 5 new rows gives 45.
					sqlfinal = sqlfinal + String.Format("    UPDATE dbCONF_BLOQ SET FOL_ACT = (FOL_ACT+ @Actualizados) WHERE CVE_BLOQ = {0}", BookidDestino) + vbCrLf
					sqlfinal = sqlfinal + ""
					' Adds the observation inserts for error rows; this is empty when the
					' configuration has no Errores mapping.
					sqlfinal = sqlfinal + GetErroresFenreVik(ID_Conf)
					sqlfinal = sqlfinal + ""
					sqlfinal = sqlfinal + "END ELSE BEGIN" + vbCrLf

					sqlfinal = sqlfinal + String.Format("    INSERT {0} ({1})  ", dtderudest, GetCamposDetino(ID_Conf)) + vbCrLf
					' In the first-load branch the key check reads dbENC plus the block number
					' instead of the resolved table name.
					sqlfinal = sqlfinal + String.Format("    SELECT {0} FROM #IMP_V_GM V where V.[{2}] not in  (select UUID from dbENC{1})", GetCamposOrigenInsertUpdate2(ID_Conf), BookidDestino, campoUuid) + vbCrLf
					sqlfinal = sqlfinal + "    SET @Actualizados = @@RowCount" + vbCrLf
					sqlfinal = sqlfinal + String.Format("    UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}' ", dtderudest, BookidDestino, Replace(gUsuario.Login, "'", "''")) + vbCrLf
					' On a first load the counter is set to the inserted count rather than
					' increased.
					sqlfinal = sqlfinal + String.Format("    UPDATE dbCONF_BLOQ SET FOL_ACT =  @Actualizados WHERE CVE_BLOQ = {0}", BookidDestino) + vbCrLf
					sqlfinal = sqlfinal + ""
					sqlfinal = sqlfinal + GetErroresFenreVik(ID_Conf)
					sqlfinal = sqlfinal + ""
					sqlfinal = sqlfinal + "END" + vbCrLf
					' Dropping the temp table ends the batch; it is only reached if no earlier
					' statement in the batch fails.
					sqlfinal = sqlfinal + "DROP TABLE #IMP_V_GM" + vbCrLf
					' All statements above run as this one batch on the system connection.
					SqlHelper.ExecuteNonQuery(sqlfinal, CONFIG.SystemConnectionString)

					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.InsertUpdategMaestra: {0}", ex.Message)
				' Unlike the other handlers, this one does not write the message to the console
				' before rethrowing.
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Consulta los campos de origen para la consulta que trae los datos del proveedor
		''' para las columnas del detalle
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetCamposOrigenInsertUpdate(ID As Integer) As String
			' Returns the origin column names as a bracketed list such as " [A], [B]", with no
			' aliases. Those names become the column names of #IMP_V_GM.
			Try
				Dim camposD As String = String.Empty
				Dim dtcamposD As DataTable
				Dim fieldNames As New CLS_gMaestraInfo.FieldNames

				dtcamposD = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where num_doc={1}", DetailTableName, ID), CONFIG.SystemConnectionString)
				Dim origen As String = String.Empty
				For Each detrow As DataRow In dtcamposD.Rows
					' Rows appear in the order the detail query returns them, and that order fixes
					' the temp table's column order.
					camposD = camposD + " [" + EscapeIdentifier(detrow("Origin_Field")) + "],"
				Next

				' The trailing comma is removed; an empty mapping makes Mid raise, as in
				' GetCamposOrigen.
				camposD = Mid(camposD, 1, camposD.Length - 1)
				Return camposD

			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigenInsertUpdate: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function


		''' <summary>
		''' Builds the SELECT expressions that feed the INSERT from #IMP_V_GM, with V as the
		''' temp-table alias and one expression per destination column, in GetCamposDetino's order.
		''' </summary>
		Public Function GetCamposOrigenInsertUpdate2(ID As Integer) As String
			Try
				Dim camposD As String = String.Empty
				Dim dtcamposD As DataTable
				Dim GeneralConfig As New CLS_GeneralConfigInfo
				Dim gContBO As New Business.CLS_GeneralConfigBAL
				Dim fieldnames As New CLS_gMaestraInfo.FieldNames
				Dim FechaTipo As String = String.Empty

				' The general configuration decides which mapped date drives the derived year and
				' month.
				Dim gConfig As CLS_GeneralConfigInfo = gContBO.GetGeneralConfig
				Dim origen As String = String.Empty
				Dim tablaerrores As New CLS_MAESTRA
				' Classification records (Nombre 'Sin clasificar') are looked up in this
				' gAgrupaciones table for the AgrupacionId value.
				Dim dtderudestErr As String = tablaerrores.GetHeaderTableName("gAgrupaciones")
				dtcamposD = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where num_doc={1}", DetailTableName, ID), CONFIG.SystemConnectionString)
				Dim dtrow() As DataRow
				Dim CampoAño As String = String.Empty
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Año))
				If dtrow.Length > 0 Then
					CampoAño = dtrow(0)("Origin_Field")
				Else
					CampoAño = String.Empty
				End If
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Mes))
				Dim CampoMes As String = String.Empty

				If dtrow.Length > 0 Then
					CampoMes = dtrow(0)("Origin_Field")
				Else
					CampoMes = String.Empty
				End If

				Dim FechainserUpdate As String = String.Empty

				' When TipoFecha is "Fecha de Timbrado" the stamp date feeds year and month;
				' otherwise the invoice date does. The chosen date must be mapped, or indexing (0)
				' on the empty selection raises.
				If gConfig.TipoFecha = "Fecha de Timbrado" Then

					origen = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.FechaTimbrado))(0)("Origin_Field")
					FechainserUpdate = EscapeIdentifier(origen)

				Else
					origen = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.FechaFacturacion))(0)("Origin_Field")
					FechainserUpdate = EscapeIdentifier(origen)
				End If

				' Only destinations matched by a branch below produce an expression; the Errores
				' row matches none, matching GetCamposDetino, which leaves it out.
				For Each detrow As DataRow In dtcamposD.Rows
					If detrow("Destination_Field").ToString = fieldnames.Origen Then
						' Maps origin codes to destination labels: PROVEEDOR and ACREEDOR become
						' Proveedores, CLIENTE becomes Clientes, and any other value passes
						' through unchanged.
						camposD += "CASE WHEN V.[" + EscapeIdentifier(detrow("Origin_Field")) + "]='PROVEEDOR' THEN  'Proveedores' WHEN V.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='CLIENTE' THEN 'Clientes' WHEN V.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='ACREEDOR' THEN 'Proveedores' ELSE V.[" + EscapeIdentifier(detrow("Origin_Field")) + "] END,"
					ElseIf detrow("Destination_Field").ToString = fieldnames.TipoComprobante Then
						camposD += "CASE WHEN V.[" + EscapeIdentifier(detrow("Origin_Field")) + "]='I' THEN  'ingreso' WHEN V.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='E' THEN 'egreso' WHEN V.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='P' THEN 'pago' WHEN V.[" + EscapeIdentifier(detrow("Origin_Field")) + "]='T' then 'traslado' END,"
					ElseIf detrow("Destination_Field").ToString = fieldnames.FechaCambioEstatus _
								Or detrow("Destination_Field").ToString = fieldnames.FechaCancelacion _
								Or detrow("Destination_Field").ToString = fieldnames.FechaUltSAT _
								Or detrow("Destination_Field").ToString = fieldnames.FechaFacturacion _
								Or detrow("Destination_Field").ToString = fieldnames.FechaGeneracionPoliza _
								Or detrow("Destination_Field").ToString = fieldnames.FechaIniSAT _
								Or detrow("Destination_Field").ToString = fieldnames.FechaPago _
								Or detrow("Destination_Field").ToString = fieldnames.FechaTimbrado Then
						' Style 120 renders a date as the 19-character yyyy-mm-dd hh:mi:ss text,
						' and that text is what gets inserted.
						camposD += "CONVERT(VARCHAR(19), V.[" + EscapeIdentifier(detrow("Origin_Field")) + "], 120),"
					ElseIf detrow("Destination_Field").ToString = fieldnames.Iva _
								Or detrow("Destination_Field").ToString = fieldnames.Subtotal _
								Or detrow("Destination_Field").ToString = fieldnames.Total _
								Or detrow("Destination_Field").ToString = fieldnames.TipoDeCambio _
								Or detrow("Destination_Field").ToString = fieldnames.Descuento _
								Or detrow("Destination_Field").ToString = fieldnames.ISHImporte _
								Or detrow("Destination_Field").ToString = fieldnames.ISHPorcentaje _
								Or detrow("Destination_Field").ToString = fieldnames.MontoPago _
								Or detrow("Destination_Field").ToString = fieldnames.PolizaGenerada _
								Or detrow("Destination_Field").ToString = fieldnames.IdPDF _
								Or detrow("Destination_Field").ToString = fieldnames.IsValid _
								Or detrow("Destination_Field").ToString = fieldnames.CanceladoContabilizado _
								Or detrow("Destination_Field").ToString = fieldnames.Sucursal Then
						' Numeric and flag columns receive 0 instead of NULL when the staged value
						' is missing.
						camposD += "ISNULL(V.[" + EscapeIdentifier(detrow("Origin_Field")) + "],0),"
					ElseIf detrow("Destination_Field").ToString = fieldnames.Folio _
								Or detrow("Destination_Field").ToString = fieldnames.RFCEmisor _
								Or detrow("Destination_Field").ToString = fieldnames.RazonSocialEmisor _
								Or detrow("Destination_Field").ToString = fieldnames.RFCReceptor _
								Or detrow("Destination_Field").ToString = fieldnames.RazonSocialReceptor _
								Or detrow("Destination_Field").ToString = fieldnames.Serie _
								Or detrow("Destination_Field").ToString = fieldnames.uuid _
								Or detrow("Destination_Field").ToString = fieldnames.XML _
								Or detrow("Destination_Field").ToString = fieldnames.Moneda _
								Or detrow("Destination_Field").ToString = fieldnames.Informacion _
								Or detrow("Destination_Field").ToString = fieldnames.ClaveNomina _
								Or detrow("Destination_Field").ToString = fieldnames.TipoNomina _
								Or detrow("Destination_Field").ToString = fieldnames.PeriodicidadPago _
								Or detrow("Destination_Field").ToString = fieldnames.AcuseCancelado _
								Or detrow("Destination_Field").ToString = fieldnames.Version _
								Or detrow("Destination_Field").ToString = fieldnames.FormaDePago _
								Or detrow("Destination_Field").ToString = fieldnames.MetodoDePago _
								Or detrow("Destination_Field").ToString = fieldnames.TipoNomina _
								Or detrow("Destination_Field").ToString = fieldnames.EstatusSAT _
								Or detrow("Destination_Field").ToString = fieldnames.LugarExpedicion Then
						' Text columns are copied as they are.
						camposD += "V.[" + EscapeIdentifier(detrow("Origin_Field")) + "],"
					ElseIf detrow("Destination_Field").ToString = fieldnames.Año Then
						' YEAR converts the style-120 text back into a date and keeps only its
						' year.
						camposD += String.Format(" YEAR(CONVERT(VARCHAR(19), V.[{0}], 120)),", FechainserUpdate)
					ElseIf detrow("Destination_Field").ToString = fieldnames.Mes Then
						' The month number of the chosen date becomes a Spanish month name, so
						' month 3 gives Marzo; the format argument Mes is not referenced in the
						' text.
						camposD += String.Format(" CASE WHEN MONTH (V.[{1}])=1 THEN 'Enero' ", fieldnames.Mes, FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=2 THEN 'Febrero' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=3 THEN 'Marzo' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=4 THEN 'Abril' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=5 THEN 'Mayo' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=6 THEN 'Junio' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=7 THEN 'Julio' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=8 THEN 'Agosto' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=9 THEN 'Septiembre' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=10 THEN 'Octubre' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=11 THEN 'Noviembre' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=12 THEN 'Diciembre' ", FechainserUpdate)
						camposD += " END,"
					ElseIf detrow("Destination_Field").ToString = fieldnames.AgrupacionId Then
						' Without an Origen mapping, the AgrupacionId row's own origin column is
						' used in the CASE instead.
						Dim campoOrigen As Object = EscapeIdentifier(detrow("Origin_Field"))
						dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Origen))
						If dtrow.Length > 0 Then campoOrigen = EscapeIdentifier(dtrow(0)("Origin_Field"))

						' The correlated subquery takes the first classification whose ORIGEN and
						' TipoComprobante match the mapped values of the staged row; when none
						' matches, the inserted value is NULL.
						camposD += String.Format(" (SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE ", fieldnames.AgrupacionId, dtderudestErr)
						camposD += String.Format("	WHEN V.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", campoOrigen)
						camposD += String.Format("	WHEN V.[{0}] = 'CLIENTE'   THEN 'Clientes' ", campoOrigen)
						camposD += String.Format("	WHEN V.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", campoOrigen)
						camposD += String.Format(" END ") + vbCrLf

						camposD += String.Format(" AND TipoComprobante=CASE ")
						dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.TipoComprobante))
						' As with origin, the AgrupacionId row's own column is the fallback when
						' TipoComprobante is not mapped.
						Dim campoTipo As Object = EscapeIdentifier(detrow("Origin_Field"))
						If dtrow.Length > 0 Then campoTipo = EscapeIdentifier(dtrow(0)("Origin_Field"))
						camposD += String.Format("	WHEN V.[{0}] = 'I' THEN 'ingreso' ", campoTipo)
						camposD += String.Format("	WHEN V.[{0}] = 'E' THEN 'egreso' ", campoTipo)
						camposD += String.Format("	WHEN V.[{0}] = 'P' THEN 'pago' ", campoTipo)
						camposD += String.Format("	WHEN V.[{0}] = 'T' THEN 'traslado' ", campoTipo)

						camposD += String.Format(" END AND Nombre ='Sin clasificar'),")
					ElseIf detrow("Destination_Field").ToString = fieldnames.Cancelado Then
						' VIGENTE gives 0, CANCELADO gives 1, and any other status also gives 0.
						camposD += String.Format(" CASE WHEN V.[{0}]='VIGENTE' THEN 0 WHEN V.[{0}]='CANCELADO' THEN 1 ELSE 0 END,", EscapeIdentifier(detrow("Origin_Field")))
					End If
				Next

				' Year, month, grouping and cancel flag are appended when not mapped, in the same
				' order GetCamposDetino appends their columns, which keeps the INSERT aligned.
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Año))
				If dtrow.Length = 0 Then
					camposD += String.Format(" YEAR(CONVERT(VARCHAR(19), V.[{0}], 120)),", FechainserUpdate)
				End If
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Mes))
				If dtrow.Length = 0 Then
					camposD += String.Format(" CASE WHEN MONTH (V.[{1}])=1 THEN 'Enero' ", fieldnames.Mes, FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=2 THEN 'Febrero' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=3 THEN 'Marzo' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=4 THEN 'Abril' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=5 THEN 'Mayo' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=6 THEN 'Junio' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=7 THEN 'Julio' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=8 THEN 'Agosto' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=9 THEN 'Septiembre' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=10 THEN 'Octubre' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=11 THEN 'Noviembre' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=12 THEN 'Diciembre' ", FechainserUpdate)
					camposD += " END,"
				End If
				' The appended grouping lookup needs both Origen and TipoComprobante mappings,
				' because dtrow(0) raises when either selection is empty.
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.AgrupacionId))
				If dtrow.Length = 0 Then
					dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Origen))
					camposD += String.Format(" (SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE ", fieldnames.AgrupacionId, dtderudestErr)
					camposD += String.Format("	WHEN V.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN V.[{0}] = 'CLIENTE'   THEN 'Clientes' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN V.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format(" END")

					camposD += String.Format(" AND TipoComprobante=CASE")
					dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}' ", fieldnames.TipoComprobante))
					camposD += String.Format("	WHEN V.[{0}] = 'I' THEN 'ingreso' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN V.[{0}] = 'E' THEN 'egreso' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN V.[{0}] = 'P' THEN 'pago' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN V.[{0}] = 'T' THEN 'traslado' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format(" END AND Nombre ='Sin clasificar'),")
				End If
				' An unmapped cancel flag is inserted as 0.
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Cancelado))
				If dtrow.Length = 0 Then
					camposD += String.Format("0,")
				End If

				' Removes the trailing comma; every path above ends its expression with one.
				camposD = Mid(camposD, 1, camposD.Length - 1)
				Return camposD

			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigenInsertUpdate: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function


		''' <summary>
		''' Consulta los campos de origen para la consulta que trae los datos del proveedor
		''' para las columnas del detalle
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetUpdateCamposDetino(ID As Integer, BookDestino As String) As String
			' Returns the SET list, the FROM clause and the join condition of the UPDATE that
			' refreshes existing destination rows from #IMP_V_GM, with GM as the destination alias
			' and BV as the staged one.
			Try
				Dim camposD As String = String.Empty

				Dim dtcamposD As DataTable
				Dim GeneralConfig As New CLS_GeneralConfigInfo
				Dim fieldnames As New CLS_gMaestraInfo.FieldNames
				Dim dtrow() As DataRow

				' Mappings are reread here, so they must not change between the calls that build
				' one batch.
				dtcamposD = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where num_doc={1}", DetailTableName, ID), CONFIG.SystemConnectionString)

				Dim gContBO As New Business.CLS_GeneralConfigBAL
				Dim gConfig As CLS_GeneralConfigInfo = gContBO.GetGeneralConfig
				Dim LlaveOrigen = String.Empty
				Dim LlaveDestino As String = String.Empty
				Dim tablaerrores2 As New CLS_MAESTRA
				Dim dtderudestErr As String = tablaerrores2.GetHeaderTableName("gAgrupaciones")

				Dim FechainserUpdate As String = String.Empty

				' Chooses the date that drives year and month exactly as
				' GetCamposOrigenInsertUpdate2 does; the chosen date must be mapped or dtrow(0)
				' raises.
				If gConfig.TipoFecha = "Fecha de Timbrado" Then

					dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.FechaTimbrado))
					FechainserUpdate = EscapeIdentifier(dtrow(0)("Origin_Field"))
				Else
					dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.FechaFacturacion))
					FechainserUpdate = EscapeIdentifier(dtrow(0)("Origin_Field"))
				End If
				' Every item added below ends with a comma, and the audit columns at the end close
				' the list without one.
				camposD += "SET "

				For Each detrow As DataRow In dtcamposD.Rows

					' The uuid mapping supplies the join key rather than a SET item, so it must be
					' mapped for the join below to name real columns. Errores rows add nothing to
					' SET; only GetErroresFenreVik uses them.
					If detrow("Destination_Field").ToString = fieldnames.uuid Then
						LlaveDestino = EscapeIdentifier(detrow("Destination_Field"))
						LlaveOrigen = EscapeIdentifier(detrow("Origin_Field"))

					ElseIf detrow("Destination_Field").ToString = CampoErrores Then

					ElseIf detrow("Destination_Field").ToString = fieldnames.FechaCambioEstatus _
								Or detrow("Destination_Field").ToString = fieldnames.FechaCancelacion _
								Or detrow("Destination_Field").ToString = fieldnames.FechaUltSAT _
								Or detrow("Destination_Field").ToString = fieldnames.FechaFacturacion _
								Or detrow("Destination_Field").ToString = fieldnames.FechaGeneracionPoliza _
								Or detrow("Destination_Field").ToString = fieldnames.FechaIniSAT _
								Or detrow("Destination_Field").ToString = fieldnames.FechaPago _
								Or detrow("Destination_Field").ToString = fieldnames.FechaTimbrado Then
						' Date columns are set to their style-120 text, as on insert.
						camposD += String.Format(" [{0}]= CONVERT(VARCHAR(19),  BV.[{1}], 120),", EscapeIdentifier(detrow("Destination_Field")), EscapeIdentifier(detrow("Origin_Field")))
					ElseIf detrow("Destination_Field").ToString = fieldnames.Origen Then
						' Same origin-code mapping as the insert expressions, here assigned to the
						' destination column.
						camposD += String.Format("  [{0}]=CASE WHEN BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "]='PROVEEDOR' THEN  'Proveedores' WHEN BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='CLIENTE' THEN 'Clientes' WHEN BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='ACREEDOR' THEN 'Proveedores' ELSE BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "] END,", EscapeIdentifier(detrow("Destination_Field")))
					ElseIf detrow("Destination_Field").ToString = fieldnames.TipoComprobante Then
						' Same voucher-type mapping as on insert; unknown codes set the column to
						' NULL.
						camposD += String.Format(" [{0}]=CASE WHEN BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "]='I' THEN  'ingreso' WHEN BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='E' THEN 'egreso' WHEN BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "] ='P' THEN 'pago' WHEN BV.[" + EscapeIdentifier(detrow("Origin_Field")) + "]='T' then 'traslado' END,", EscapeIdentifier(detrow("Destination_Field")))
					ElseIf detrow("Destination_Field").ToString = fieldnames.Año Then
						' The year is derived from the chosen date column, not from the origin
						' column mapped to the year destination.
						camposD += String.Format(" [{0}]=YEAR(CONVERT(VARCHAR(19), BV.[{1}], 120)),", fieldnames.Año, FechainserUpdate)

					ElseIf detrow("Destination_Field").ToString = fieldnames.Mes Then
						' The month name comes from the chosen date, so a date in month 12 sets
						' Diciembre.
						camposD += String.Format(" [{0}]=CASE WHEN MONTH (BV.[{1}])=1 THEN 'Enero' ", fieldnames.Mes, FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=2 THEN 'Febrero' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=3 THEN 'Marzo' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=4 THEN 'Abril' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=5 THEN 'Mayo' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=6 THEN 'Junio' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=7 THEN 'Julio' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=8 THEN 'Agosto' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=9 THEN 'Septiembre' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=10 THEN 'Octubre' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=11 THEN 'Noviembre' ", FechainserUpdate)
						camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=12 THEN 'Diciembre' ", FechainserUpdate)
						camposD += " END,"
					ElseIf detrow("Destination_Field").ToString = fieldnames.AgrupacionId Then
						' Unlike the insert path there is no fallback here: both Origen and
						' TipoComprobante must be mapped when AgrupacionId is.
						dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Origen))
						camposD += String.Format(" [{0}]=(SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE", fieldnames.AgrupacionId, dtderudestErr)
						camposD += String.Format("	WHEN BV.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
						camposD += String.Format("	WHEN BV.[{0}] = 'CLIENTE'   THEN 'Clientes' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
						camposD += String.Format("	WHEN BV.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
						camposD += String.Format(" END") + vbCrLf

						camposD += String.Format(" AND TipoComprobante=CASE")
						dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.TipoComprobante))
						camposD += String.Format("	WHEN BV.[{0}] = 'I' THEN 'ingreso' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
						camposD += String.Format("	WHEN BV.[{0}] = 'E' THEN 'egreso' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
						camposD += String.Format("	WHEN BV.[{0}] = 'P' THEN 'pago' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
						camposD += String.Format("	WHEN BV.[{0}] = 'T' THEN 'traslado'", EscapeIdentifier(dtrow(0)("Origin_Field")))
						camposD += String.Format(" END AND Nombre ='Sin clasificar'),")

					ElseIf detrow("Destination_Field").ToString = fieldnames.Cancelado Then
						' Same status mapping as on insert: CANCELADO is 1, and VIGENTE or
						' anything else is 0.
						camposD += String.Format("[{0}] = CASE WHEN BV.[{1}]='VIGENTE' THEN 0 WHEN BV.[{1}]='CANCELADO' THEN 1 ELSE 0 END,", fieldnames.Cancelado, EscapeIdentifier(detrow("Origin_Field")))
					Else
						' Any other destination is copied straight from its staged origin column,
						' with no conversion.
						camposD += String.Format(" [{0}]=BV.[{1}],", EscapeIdentifier(detrow("Destination_Field")), EscapeIdentifier(detrow("Origin_Field")))
					End If
				Next
				' Unmapped derived columns are still refreshed, mirroring the values the insert
				' path appends.
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Año))
				If dtrow.Length = 0 Then
					camposD += String.Format(" [{0}]=YEAR(CONVERT(VARCHAR(19), BV.[{1}], 120)),", fieldnames.Año, FechainserUpdate)
				End If
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Mes))
				If dtrow.Length = 0 Then
					camposD += String.Format(" [{0}]=CASE WHEN MONTH (BV.[{1}])=1 THEN 'Enero' ", fieldnames.Mes, FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=2 THEN 'Febrero' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=3 THEN 'Marzo' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=4 THEN 'Abril' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=5 THEN 'Mayo' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=6 THEN 'Junio' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=7 THEN 'Julio' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=8 THEN 'Agosto' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=9 THEN 'Septiembre' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=10 THEN 'Octubre' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=11 THEN 'Noviembre' ", FechainserUpdate)
					camposD += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=12 THEN 'Diciembre' ", FechainserUpdate)
					camposD += " END,"
				End If
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.AgrupacionId))
				If dtrow.Length = 0 Then
					dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Origen))
					camposD += String.Format(" [{0}]=(SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE", fieldnames.AgrupacionId, dtderudestErr) + vbCrLf
					camposD += String.Format("	WHEN BV.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN BV.[{0}] = 'CLIENTE'   THEN 'Clientes' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN BV.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format(" END") + vbCrLf

					camposD += String.Format(" AND TipoComprobante=CASE") + vbCrLf
					dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.TipoComprobante))
					camposD += String.Format("	WHEN BV.[{0}] = 'I' THEN 'ingreso' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN BV.[{0}] = 'E' THEN 'egreso' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN BV.[{0}] = 'P' THEN 'pago' ", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format("	WHEN BV.[{0}] = 'T' THEN 'traslado'", EscapeIdentifier(dtrow(0)("Origin_Field")))
					camposD += String.Format(" END AND Nombre ='Sin clasificar'),")
				End If
				dtrow = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.Cancelado))
				If dtrow.Length = 0 Then
					camposD += String.Format("[{0}] = 0,", fieldnames.Cancelado)
				End If
				' Every updated row is stamped with the server time and the current login, with
				' quotes in the login doubled.
				camposD += String.Format("FHA_CAMBIO =getdate(), ULTIMOUSR ='{0}'", Replace(gUsuario.Login, "'", "''")) + vbCrLf
				' The join on the uuid key limits the UPDATE to staged rows that already exist in
				' the destination. With no uuid mapping both key names stay empty and the join
				' names [].
				camposD += String.Format("    FROM {0} GM INNER JOIN #IMP_V_GM BV ON GM.[{1}] = BV.[{2}] WHERE GM.[{1}] = BV.[{2}]", BookDestino, LlaveDestino, LlaveOrigen)

				Return camposD
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function


		''' <summary>
		''' Builds the destination column list for the INSERT: every mapped destination except
		''' Errores, followed by year, month, grouping and cancel flag when they are not already
		''' listed.
		''' </summary>
		Public Function GetCamposDetino(ID As Integer) As String
			Try
				Dim camposD As String = String.Empty
				Dim dtcamposD As DataTable
				Dim fieldnames As New CLS_gMaestraInfo.FieldNames
				Dim origen As String = String.Empty

				' Rows are read in the same way as in GetCamposOrigenInsertUpdate2, so both lists
				' follow the same row order.
				dtcamposD = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where num_doc={1}", DetailTableName, ID), CONFIG.SystemConnectionString)
				For Each detrow As DataRow In dtcamposD.Rows
					' The Errores row has no destination column; GetErroresFenreVik writes its
					' values to the observations book instead.
					If detrow("Destination_Field") <> CampoErrores Then
						camposD += "[" + EscapeIdentifier(detrow("Destination_Field")) + "],"
					End If

				Next
				' Presence is tested as a substring of the list built so far, not as an exact
				' column match; the appended order must match the order in which
				' GetCamposOrigenInsertUpdate2 appends its expressions.
				If Not camposD.Contains(fieldnames.Año) Then
					camposD += "[" + fieldnames.Año + "],"
				End If
				If Not camposD.Contains(fieldnames.Mes) Then
					camposD += "[" + fieldnames.Mes + "],"
				End If

				If Not camposD.Contains(fieldnames.AgrupacionId) Then
					camposD += "[" + fieldnames.AgrupacionId + "],"
				End If
				If Not camposD.Contains(fieldnames.Cancelado) Then
					camposD += "[" + fieldnames.Cancelado + "],"
				End If

				' At least one column always exists after the appends above, so Mid never gets a
				' negative length here.
				camposD = Mid(camposD, 1, camposD.Length - 1)
				Return camposD

			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function



		''' <summary>
		''' Elimina un gConf_ImportVirtualInfo de la base de datos
		''' </summary>
		''' <param name="Id">Identificador del gConf_ImportVirtualInfo a eliminar</param>
		Public Function DeleteDET(ByVal Id As Integer, IdDET As Integer) As Integer
			' Soft-deletes one detail row by negating its NUM_DOC; idDet picks the row within the
			' header, and the returned @@RowCount is 1 when it matched and 0 otherwise.
			Return SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1} and idDet={2}; SELECT @@RowCount ", DetailTableName, Id, IdDET), ConnectionString)
		End Function

		''' <summary>
		''' Returns the active detail row whose Destination_Field equals the given name, despite the
		''' parameter's name, or Nothing when none matches.
		''' </summary>
		Public Function GetEntityObjectDET(ByVal Id As Integer, CampoOrigen As String) As CLS_gConf_ImportVirtualDETInfo
			Try
				Dim data As DataTable

				' The name is quoted as a literal with doubled single quotes, so a'b is sent as
				' 'a''b'.
				data = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0 and Destination_Field='{2}'", DetailTableName, Id, Replace(CampoOrigen, "'", "''")), ConnectionString)

				Dim gConf_ImportVirtualDETInfo As New CLS_gConf_ImportVirtualDETInfo

				If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
					' When several rows share the destination, each one overwrites the result, so
					' the last row returned wins.
					For Each row As DataRow In data.Rows
						gConf_ImportVirtualDETInfo = GetEntityObjectDET(row)
					Next
				Else
					Return Nothing
				End If

				Return gConf_ImportVirtualDETInfo
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		Public Function GetErroresFenreVik(ID As Integer) As String
			Try
				Dim dtcamposD As DataTable
				Dim fieldnames As New CLS_gMaestraInfo.FieldNames
				Dim tablaerrores As New CLS_MAESTRA
				Dim dtderudestErr As String = tablaerrores.GetHeaderTableName("gMaestraObservaciones")
				Dim obook As New CLS_BookInfo
				Dim cls_bookbal As New CLS_Book
				' The observations book's block number is used to stamp the inserted rows and to
				' advance that book's FOL_ACT counter.
				Dim bookID As Integer = cls_bookbal.GetBook("gMaestraObservaciones").Id

				dtcamposD = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where num_doc={1}", DetailTableName, ID), CONFIG.SystemConnectionString)

				Dim LlaveOrigen = String.Empty
				Dim LlaveDestino As String = String.Empty

				Dim sqlfinal As String = String.Empty
				For Each detrow As DataRow In dtcamposD.Rows
					' Each Errores row contributes a block; a uuid mapping must exist, because
					' dtrow(0) raises when the selection is empty.
					If detrow("Destination_Field") = CampoErrores Then
						Dim dtrow() = dtcamposD.Select(String.Format("Destination_Field='{0}'", fieldnames.uuid))
						'Se usa el campos operador para saber que datos son los que cumplen.
						sqlfinal = sqlfinal + String.Format("INSERT {0} ([UUID],[Observaciones1])  ", dtderudestErr) + vbCrLf
						' A staged row is copied only when its status is neither ACEPTADA nor
						' VIGENTE; its key goes to UUID and the status text to Observaciones1.
						sqlfinal = sqlfinal + String.Format("SELECT V.[{0}],V.[{1}] FROM #IMP_V_GM  V where  V.[{1}]<>'ACEPTADA' and  V.[{1}]<>'VIGENTE'", EscapeIdentifier(dtrow(0)("Origin_Field")), EscapeIdentifier(detrow("Origin_Field")), dtderudestErr) + vbCrLf
						'Inserta el ID del ultimo libro
						sqlfinal = sqlfinal + "SET @SegActualizados = @@RowCount" + vbCrLf
						' With no WHERE, every row of the observations table gets NUM_DOC set from
						' CVE_ENC and is stamped with the block number and the current login.
						sqlfinal = sqlfinal + String.Format("UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}'", dtderudestErr, bookID, Replace(gUsuario.Login, "'", "''")) + vbCrLf
						'Actualiza el numero de movivos del libro
						sqlfinal = sqlfinal + String.Format("UPDATE dbCONF_BLOQ SET FOL_ACT = (FOL_ACT + @SegActualizados) WHERE CVE_BLOQ = {0}", bookID) + vbCrLf
					End If

				Next
				'Se inserta en el libro de observaciones los que cumplen con la condicion

				Return sqlfinal
			Catch ex As Exception
				Dim msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetErroresFenreVik: {0}", ex.Message)

				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function
	End Class
End Namespace
