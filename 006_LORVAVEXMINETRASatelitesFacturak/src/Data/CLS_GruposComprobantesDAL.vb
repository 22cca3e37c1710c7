' Reads and writes voucher-to-group assignments stored in the book named by BookName, and joins
' them to the master and group-name books for reporting. Each public method first asks a new
' CLS_MAESTRA for the physical header table behind a book name. When that name comes back empty,
' the method runs no SQL and returns False, Nothing or 0. Rows are never physically deleted:
' Delete negates NUM_DOC, and every read filters on NUM_DOC > 0 except GetDistinctGroup. Errors
' are rethrown as a plain Exception that carries only the original message.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA

Namespace Data

	Public Class CLS_GruposComprobantesDAL

#Region "Properties"

		''' <summary>
		''' Shared scratch field that each method overwrites with the table name it just resolved.
		''' Its value is only meaningful within the call that set it.
		''' </summary>
		Private HeaderTableName As String = String.Empty
		Private m_ConnectionString As String
		Public Property ConnectionString As String
			Get
				Return m_ConnectionString
			End Get
			Set(value As String)
				m_ConnectionString = value
			End Set
		End Property

#End Region

#Region "Fields"

		''' <summary>
		''' Logical book name passed to GetHeaderTableName and to the generic InsertinBook and
		''' UpdateinBook helpers; the physical table name is looked up at run time.
		''' </summary>
		Public Const m_BookName As String = "gGruposComprobantes"

		Public Overridable ReadOnly Property BookName As String
			Get
				Return m_BookName
			End Get
		End Property

		''' <summary>
		''' Held as Object and cast back to CLS_GruposComprobantesInfo.FieldNames on every FieldName
		''' read. Every column name used in the SQL below comes from this instance.
		''' </summary>
		Private m_fieldName As Object

		Public Overridable ReadOnly Property FieldName As CLS_GruposComprobantesInfo.FieldNames
			Get
				Return CType(m_fieldName, CLS_GruposComprobantesInfo.FieldNames)
			End Get
		End Property

#End Region

#Region "Methods"

		Public Sub New()
			m_fieldName = New CLS_GruposComprobantesInfo.FieldNames

			' A blank global connection string leaves ConnectionString as Nothing, so callers must
			' set it before using the overloads that take no conn argument.
			If Not String.IsNullOrWhiteSpace(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
				ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
			End If
		End Sub

		''' <summary>
		''' Tells whether a live row links the given UUID to the given group.
		''' </summary>
		Public Function ExistInGroup(UUID As String, GroupNameId As Integer) As Boolean
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					' Doubles each single quote so the UUID stays one quoted SQL literal; for
					' example, a'b becomes a''b.
					Dim safeUUID As String = Replace(UUID, "'", "''")
					Dim IdDocumento As String = SqlHelper.ExecuteScalar($"SELECT NUM_DOC FROM {HeaderTableName} WHERE NUM_DOC > 0 AND {FieldName.UUID} = '{safeUUID}' AND {FieldName.GruposNombreId} = {GroupNameId}", ConnectionString)
					' Any non-empty NUM_DOC means a matching row with a positive NUM_DOC exists.
					' Rows hidden by Delete have negative NUM_DOC and are not counted.
					If Not String.IsNullOrEmpty(IdDocumento) Then
						Return True
					End If
					Return False
				End If
			Catch ex As Exception
				' Wrapping keeps only the message, so the original exception type and inner
				' details do not reach the caller.
				Throw New Exception(ex.Message)
			End Try
			Return False
		End Function

		''' <summary>
		''' Returns the group ids that occur on more than one row. For rows with groups 3, 3 and 5
		''' the result is [3]. There is no NUM_DOC filter, so hidden rows are counted too.
		''' </summary>
		Public Function GetDistinctGroup() As List(Of Integer)
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					Dim sSQL As New Text.StringBuilder
					sSQL.AppendLine($"SELECT {FieldName.GruposNombreId}")
					With sSQL
						.AppendLine("FROM " & HeaderTableName & "")
						.AppendLine($"GROUP BY {FieldName.GruposNombreId}")
						.AppendLine("HAVING count(*) > 1")
					End With

					Dim DT As DataTable = SqlHelper.ExecuteDatatable(sSQL.ToString(), ConnectionString)
					' When no group repeats, control falls through to Return Nothing rather than
					' returning an empty list, so callers must check for Nothing.
					If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
						Dim ListIds As New List(Of Integer)
						For Each row As DataRow In DT.Rows
							If Not IsDBNull(row(0)) Then
								' Only the first column is read; it holds the GruposNombreId
								' selected above.
								ListIds.Add(row(0))
							End If
						Next
						Return ListIds

					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Maps one header row to an entity by column name. A DBNull column is skipped, so that
		''' property keeps its default value (0 or Nothing).
		''' </summary>
		Private Function GetEntityObjects(Row As DataRow) As CLS_GruposComprobantesInfo
			Try

				Dim item As New CLS_GruposComprobantesInfo
				With item

					If IsDBNull(Row(FieldName.Id)) = False Then _
					    .Id = CInt(Row(FieldName.Id))
					If IsDBNull(Row(FieldName.gMaestraId)) = False Then _
					    .gMaestraId = CInt(Row(FieldName.gMaestraId))
					If IsDBNull(Row(FieldName.UUID)) = False Then _
					    .UUID = CStr(Row(FieldName.UUID))
					If IsDBNull(Row(FieldName.GruposNombreId)) = False Then _
					    .GruposNombreId = CInt(Row(FieldName.GruposNombreId))
					If IsDBNull(Row(FieldName.Mes)) = False Then _
					    .Mes = CStr(Row(FieldName.Mes))
					' RFC and Monto are not read back here, even though Insert and Update write
					' them.
					If IsDBNull(Row(FieldName.Año)) = False Then _
					    .Año = CInt(Row(FieldName.Año))

				End With

				Return item
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
		End Function

		''' <summary>
		''' Returns live rows for one year and month, or Nothing when there are none.
		''' </summary>
		Public Function GetEntityObjectsByMonthYear(Anio As Integer, Mes As String) As List(Of CLS_GruposComprobantesInfo)
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					Dim safeMes As String = Replace(Mes, "'", "''")
					' The year is embedded in quotes, so the server compares it against the Año
					' column through an implicit conversion. The month is compared as text after
					' its quotes are doubled.
					Dim dt As DataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND {FieldName.Año} = '{Anio}' AND {FieldName.Mes} = '{safeMes}'", ConnectionString)
					If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
						Dim GrupoList As New List(Of CLS_GruposComprobantesInfo)
						For Each row As DataRow In dt.Rows
							GrupoList.Add(GetEntityObjects(row))
						Next
						Return GrupoList
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Returns every live row of the book, or Nothing when the table is empty or the book has
		''' no header table.
		''' </summary>
		Public Function GetEntityObjects() As List(Of CLS_GruposComprobantesInfo)
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					Dim dt As DataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 ", ConnectionString)
					If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
						Dim GrupoList As New List(Of CLS_GruposComprobantesInfo)
						For Each row As DataRow In dt.Rows
							GrupoList.Add(GetEntityObjects(row))
						Next
						Return GrupoList
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Returns the live rows belonging to one group; GroupId is an Integer and goes into the
		''' SQL unquoted.
		''' </summary>
		Public Function GetEntityObjectByGroupId(GroupId As Integer) As List(Of CLS_GruposComprobantesInfo)
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					Dim dt As DataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND {FieldName.GruposNombreId} = {GroupId}", ConnectionString)
					If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
						Dim GrupoList As New List(Of CLS_GruposComprobantesInfo)
						For Each row As DataRow In dt.Rows
							GrupoList.Add(GetEntityObjects(row))
						Next
						Return GrupoList
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Adds one row through Functions.InsertinBook and returns that helper's result. Returns 0
		''' when the entity is Nothing or the book's table name is blank.
		''' </summary>
		Public Function Insert(GruposComprobantesInfo As CLS_GruposComprobantesInfo) As Integer
			Try
				If GruposComprobantesInfo Is Nothing Then
					' Exit Try jumps past the Catch to Return 0, so a Nothing argument produces 0
					' instead of an exception.
					Exit Try
				End If

				With GruposComprobantesInfo

					Dim reg As New List(Of CLS_FieldValues)

					' Numeric columns are flagged NUMERIC; UUID, Mes and RFC use the
					' CLS_FieldValues default type.
					reg.Add(New CLS_FieldValues(FieldName.gMaestraId, .gMaestraId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.UUID, .UUID))
					reg.Add(New CLS_FieldValues(FieldName.GruposNombreId, .GruposNombreId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.Mes, .Mes))
					reg.Add(New CLS_FieldValues(FieldName.Año, .Año, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.RFC, .RFC))
					reg.Add(New CLS_FieldValues(FieldName.Monto, .Monto, DataLayer.ModEnums.FieldType.NUMERIC))

					Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
					HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

					If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
						Return Functions.InsertinBook(BookName, reg, Nothing, ConnectionString)
					End If

				End With
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try

			Return 0
		End Function

		''' <summary>
		''' Same as Insert above, except every lookup and the insert itself use the supplied
		''' connection string rather than ConnectionString. RFC and Monto are named by literal
		''' strings here instead of through FieldName.
		''' </summary>
		Public Function Insert(GruposComprobantesInfo As CLS_GruposComprobantesInfo, conn As String) As Integer
			Try
				If GruposComprobantesInfo Is Nothing Then
					Exit Try
				End If

				With GruposComprobantesInfo

					Dim reg As New List(Of CLS_FieldValues)

					reg.Add(New CLS_FieldValues(FieldName.gMaestraId, .gMaestraId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.UUID, .UUID))
					reg.Add(New CLS_FieldValues(FieldName.GruposNombreId, .GruposNombreId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.Mes, .Mes))
					reg.Add(New CLS_FieldValues(FieldName.Año, .Año, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues("RFC", .RFC))
					reg.Add(New CLS_FieldValues("Monto", .Monto, DataLayer.ModEnums.FieldType.NUMERIC))

					Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = conn}
					' Passes conn to GetHeaderTableName as well, so the table name is resolved
					' against the same database the insert will use.
					HeaderTableName = bookFunctions.GetHeaderTableName(BookName, conn)

					If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
						Return Functions.InsertinBook(BookName, reg, Nothing, conn)
					End If

				End With
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try

			Return 0
		End Function

		''' <summary>
		''' Rewrites the same seven columns as Insert on the row whose key is the entity's Id, and
		''' returns UpdateinBook's result. Returns 0 when the entity is Nothing or no table name is
		''' found.
		''' </summary>
		Public Function Update(GruposComprobantesInfo As CLS_GruposComprobantesInfo) As Integer
			Try
				If GruposComprobantesInfo Is Nothing Then
					Exit Try
				End If

				With GruposComprobantesInfo

					Dim reg As New List(Of CLS_FieldValues)

					reg.Add(New CLS_FieldValues(FieldName.gMaestraId, .gMaestraId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.UUID, .UUID))
					reg.Add(New CLS_FieldValues(FieldName.GruposNombreId, .GruposNombreId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.Mes, .Mes))
					reg.Add(New CLS_FieldValues(FieldName.Año, .Año, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.RFC, .RFC))
					reg.Add(New CLS_FieldValues(FieldName.Monto, .Monto, DataLayer.ModEnums.FieldType.NUMERIC))

					Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
					HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

					If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
						' The entity's Id selects the row, so entities built by
						' GetEntityObjects(Row) carry it through for this call.
						Return Functions.UpdateinBook(BookName, reg, Nothing, .Id, m_ConnectionString)
					End If

				End With


			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try

			Return 0
		End Function

		''' <summary>
		''' Connection-specific form of Update; it uses conn for the table lookup and the update,
		''' and names RFC and Monto by literal strings.
		''' </summary>
		Public Function Update(GruposComprobantesInfo As CLS_GruposComprobantesInfo, conn As String) As Integer
			Try
				If GruposComprobantesInfo Is Nothing Then
					Exit Try
				End If

				With GruposComprobantesInfo

					Dim reg As New List(Of CLS_FieldValues)

					reg.Add(New CLS_FieldValues(FieldName.gMaestraId, .gMaestraId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.UUID, .UUID))
					reg.Add(New CLS_FieldValues(FieldName.GruposNombreId, .GruposNombreId, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues(FieldName.Mes, .Mes))
					reg.Add(New CLS_FieldValues(FieldName.Año, .Año, DataLayer.ModEnums.FieldType.NUMERIC))
					reg.Add(New CLS_FieldValues("RFC", .RFC))
					reg.Add(New CLS_FieldValues("Monto", .Monto, DataLayer.ModEnums.FieldType.NUMERIC))

					Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = conn}
					HeaderTableName = bookFunctions.GetHeaderTableName(BookName, conn)

					If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
						Return Functions.UpdateinBook(BookName, reg, Nothing, .Id, conn)
					End If

				End With


			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try

			Return 0
		End Function

		''' <summary>
		''' Returns the number of rows hidden. Errors are rethrown, as in the other Delete
		''' overloads.
		''' </summary>
		Public Function Delete(Id As Integer) As Integer
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					' Negating NUM_DOC hides the row from every NUM_DOC > 0 read. NUM_DOC 42
					' becomes -42, and a second Delete(42) then matches nothing and returns 0.
					' SELECT @@RowCount reports how many rows the UPDATE touched.
					Return CInt(SqlHelper.ExecuteScalar($"UPDATE {HeaderTableName} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {Id}; SELECT @@RowCount ", ConnectionString, 0))
				End If

			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return 0
		End Function

		''' <summary>
		''' Hides every live row that pairs one master record with one group, and returns the count
		''' of rows changed.
		''' </summary>
		Public Function Delete(gMaestraId As Integer, GroupNameId As Integer) As Integer
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					' NUM_DOC>0 keeps rows that are already hidden from being negated back to
					' positive. The two statements are separated only by whitespace, which SQL
					' Server accepts as a batch.
					Return CInt(SqlHelper.ExecuteScalar($"UPDATE {HeaderTableName} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC>0 AND {FieldName.gMaestraId} = {gMaestraId} AND {FieldName.GruposNombreId} = {GroupNameId} SELECT @@RowCount ", ConnectionString, 0))
				End If

			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			' Return Nothing in an Integer function gives 0 when the table name is blank.
			Return Nothing
		End Function

		''' <summary>
		''' Hides all live rows of one group on the given connection and returns how many were
		''' changed.
		''' </summary>
		Public Function Delete(GroupNameId As Integer, conn As String) As Integer
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = conn}
				' Here the table name is resolved through the CLS_MAESTRA built with conn, without
				' passing conn as the second argument the way Insert and Update do.
				HeaderTableName = bookFunctions.GetHeaderTableName(BookName)

				If Not String.IsNullOrEmpty(HeaderTableName) Then
					Return CInt(SqlHelper.ExecuteScalar($"UPDATE {HeaderTableName} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC>0 AND {FieldName.GruposNombreId} = {GroupNameId} SELECT @@RowCount ", conn, 0))
				End If

			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Returns, for one month and year, each grouped voucher with master-record details and a
		''' readable group label, ordered by group id. Returns Nothing when any of the three tables
		''' is unknown or no rows match.
		''' </summary>
		Public Function GetGruposInfoDt(Mes As String, Año As Integer) As DataTable
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
				Dim TableNameGruposComps As String = bookFunctions.GetHeaderTableName(BookName)
				Dim TableNameGrupos As String = bookFunctions.GetHeaderTableName("gGruposNombre")
				Dim TableNameMaestra As String = bookFunctions.GetHeaderTableName("gMaestra")

				If Not String.IsNullOrEmpty(TableNameGruposComps) AndAlso
					   Not String.IsNullOrEmpty(TableNameGrupos) AndAlso
					   Not String.IsNullOrEmpty(TableNameMaestra) Then

					Dim safeMes As String = Replace(Mes, "'", "''")
					Dim sSQL As New Text.StringBuilder
					With sSQL
						' The label joins name, number and description. For example, name A,
						' NUM_DOC 7 and description B give "A - #7 - B". LTRIM removes the leading
						' spaces that STR pads onto the number.
						.AppendLine("SELECT  gM.Num_Doc as gMaestraID, gN.NUM_DOC as idGrupo, gN.Nombre + ' - #' + ltrim(str(gN.NUM_DOC)) + ' - ' + gN.Descripcion as Nombre,")
						.AppendLine("gM.Origen, gM.RazonSocialEmisor, gM.RazonSocialReceptor, gM.UUID,")
						.AppendLine("gM.Total, gM.TipoComprobante, gM.Serie + gM.Folio AS SerieFolio, gI.Mes, gI.Año")
						.AppendLine($"FROM         {TableNameMaestra} gM LEFT OUTER JOIN")
						.AppendLine($"{TableNameGruposComps} gI ON gM.NUM_DOC = gI.gMaestraId LEFT OUTER JOIN")
						.AppendLine($"{TableNameGrupos} gN ON gI.GruposNombreId = gN.NUM_DOC")
						' Filtering on gI columns drops master rows with no group row, because
						' their gI values are NULL. The first LEFT OUTER JOIN therefore behaves
						' like an inner join.
						.AppendLine($"WHERE  gI.MES = '{safeMes}' and gI.Año = {Año} and gI.Num_Doc >0 ")
						.AppendLine(" ORDER BY idGrupo")
					End With

					Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQL.ToString(), Me.ConnectionString)

					If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
						Return dt
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Retorna la informacion de los Grupos asociadas a la fecha.
		''' </summary>
		Public Overridable Function GetGruposInfoBySatellite(Mes As String, Año As Integer, Satellite As Integer) As DataTable
			Try
				Dim bookFunctions As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
				' A Satellite value of 1 adds the SAT suffix to the master and group-name book
				' names and to their column names; any other value uses the plain names, as in
				' GetGruposInfoDt.
				Dim sat As String = If(Satellite = 1, "SAT", String.Empty)
				Dim TableNameGruposComps As String = bookFunctions.GetHeaderTableName(BookName)
				Dim TableNameGrupos As String = bookFunctions.GetHeaderTableName($"gGruposNombre{sat}")
				Dim TableNameMaestra As String = bookFunctions.GetHeaderTableName($"gMaestra{sat}")

				If Not String.IsNullOrEmpty(TableNameGruposComps) AndAlso
				   Not String.IsNullOrEmpty(TableNameGrupos) AndAlso
				   Not String.IsNullOrEmpty(TableNameMaestra) Then

					Dim safeMes As String = Replace(Mes, "'", "''")
					Dim sSQL As New Text.StringBuilder
					With sSQL
						' The aliases give the result the same column names in both modes, so
						' callers read the same names whichever tables were queried.
						.AppendLine($"SELECT gM.Num_Doc as [gMaestraID], gN.NUM_DOC as [idGrupo], gN.Nombre{sat} + ' - #' + ltrim(str(gN.NUM_DOC)) + ' - ' + gN.Descripcion{sat} as [Nombre], ")
						.AppendLine($"gM.Origen{sat} as [Origen], gM.RazonSocialEmisor{sat} as [RazonSocialEmisor], gM.RazonSocialReceptor{sat} as [RazonSocialReceptor], gM.UUID{sat} as [UUID], ")
						.AppendLine($"gM.Total{sat} as [Total], gM.TipoComprobante{sat} as [TipoComprobante], gM.Serie{sat} + gM.Folio{sat} AS [SerieFolio], gI.Mes{sat} as [Mes], gI.Año{sat} as [Año] ")
						.AppendLine($"FROM {TableNameMaestra} gM LEFT OUTER JOIN ")
						.AppendLine($"{TableNameGruposComps} gI ON gM.NUM_DOC = gI.gMaestraId{sat} LEFT OUTER JOIN ")
						.AppendLine($"{TableNameGrupos} gN ON gI.GruposNombreId{sat} = gN.NUM_DOC ")
						' The month, year and NUM_DOC filters on gI work as in GetGruposInfoDt.
						' Only the month and year columns take the suffix; gI.Num_Doc and the book
						' name in BookName do not.
						.AppendLine($"WHERE  gI.MES{sat} = '{safeMes}' and gI.Año{sat} = {Año} and gI.Num_Doc >0 ")
						.AppendLine(" ORDER BY idGrupo")
					End With

					Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQL.ToString(), Me.ConnectionString)

					If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
						Return dt
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function

#End Region

	End Class

End Namespace
