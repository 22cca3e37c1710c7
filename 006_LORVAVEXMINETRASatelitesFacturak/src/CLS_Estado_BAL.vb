' Defines the catalogue of states as an eBook book named by BookName. GetFieldCollection supplies
' the two template fields, Clave and Descripcion, and GetBookStructure wraps them with book info
' into a CLS_BookStructure. InsertarRegistrosDefault seeds the book from the embedded Estados
' workbook, but only while the book has no rows. GetSimpleHelpTable reads Clave and Descripcion
' back with plain SQL, and ExisteClaveEstado searches that result. GetOrCreateHelp finds or
' inserts a help entry over the book's header table. ConnectionString lives on the owned
' CLS_Estado_DAL instance and must be set before GetSimpleHelpTable or ExisteClaveEstado runs.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Public Class CLS_Estado_BAL

	''' <summary>
	''' Book name used by GetBookStructure, InsertarRegistrosDefault, GetSimpleHelpTable and
	''' GetOrCreateHelp; changing it points all of them at a different book.
	''' </summary>
	Public Const BookName As String = "eEstados-Retencion"

	''' <summary>
	''' Created in the constructor; in this class it only carries ConnectionString.
	''' </summary>
	Private m_EstadoDAL As DataLayer.CLS_Estado_DAL


	'************************************************************************************
	'Procedure:		New
	'Description:	Constructor de la clase CLS_Estado_BAL
	'Parameters:	
	'Return:		
	'Creation:		09/05/2007
	'************************************************************************************
	Public Sub New()
		Me.m_EstadoDAL = New DataLayer.CLS_Estado_DAL
	End Sub

	''' <summary>
	''' Becomes the template Version in GetBookStructure.
	''' </summary>
	Public Const TemplateVersion As String = "4.1.8.8"
	''' <summary>
	''' Builds a new collection on every call. The FieldName values Clave and Descripcion are the
	''' column names that InsertarRegistrosDefault writes and GetSimpleHelpTable selects, so
	''' renaming a field here breaks both.
	''' </summary>
	Public Shared Function GetFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
           Try
               Dim tmpTemplateFieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
               Dim tmpTemplateFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

               ' Key field of type CLAVE, at most four characters, first in tab order (TabIndex
               ' 0).
               tmpTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {
                       .BaseField = 1,
                       .Coord_X = 5,
                       .Coord_Y = 5,
                       .Description = "Clave",
                       .Documentation = "Clave de estado",
                       .FieldName = "Clave",
                       .FieldType = "CLAVE",
                       .isMandatory = True,
                       .Length = 4,
                       .Letter = "",
                       .Read_Only = False,
                       .SectionType = "E",
                       .TabIndex = 0
                   }

               tmpTemplateFieldCollection.Add(tmpTemplateFields)

               ' Name field of free text up to 200 characters, placed below the key (Coord_Y 25
               ' against 5).
               tmpTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {
                       .BaseField = 2,
                       .Coord_X = 5,
                       .Coord_Y = 25,
                       .Description = "Estado",
                       .Documentation = "Nombre del Estado",
                       .FieldName = "Descripcion",
                       .FieldType = "TEXTO",
                       .isMandatory = True,
                       .Length = 200,
                       .Letter = "",
                       .Read_Only = False,
                       .SectionType = "E",
                       .TabIndex = 4
                   }

               tmpTemplateFieldCollection.Add(tmpTemplateFields)

               Return tmpTemplateFieldCollection
           Catch ex As Exception
               ' Any failure is rethrown as a new Exception whose message is prefixed with the
               ' method name.
               Throw New Exception(String.Concat("CLS_Estado.GetFieldCollection: ", ex.Message))
           End Try

	End Function

	''' <summary>
	''' Reads and writes straight through to the DAL instance; GetSimpleHelpTable passes this value
	''' to its query.
	''' </summary>
	Public Property ConnectionString As String
		Set(Value As String)
			Me.m_EstadoDAL.ConnectionString = Value
		End Set
		Get
			Return Me.m_EstadoDAL.ConnectionString
		End Get
	End Property

	'************************************************************************************
	'Procedure:		GetBookStructure
	'Description:	Obtiene la estructura del Book de Estados
	'Parameters:	AssamblyName: Nombre del mudulo (el libro es compartido y se guarda aparte para su uso)
	'Return:		CLS_BookStructure
	'Creation:		09/06/2015
	'************************************************************************************
	Public Function GetBookStructure(ByVal AssamblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
		' LastUser is read from the global logged-in user, so gUsuario must be set before this
		' runs. Any failure is rethrown with a class-name prefix.
		Try

			Dim _HeaderText As String = "Book para almacenar los Estados"

			Dim _BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
				{.ActualFolio = 1,
					.InitialFolio = 1,
					.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
					.Name = CLS_Estado_BAL.BookName,
					.Description = "Estados",
					.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
				}

			Dim _Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
				{
					.Description = BookName,
					.Fields = CLS_Estado_BAL.GetFieldCollection,
					.Version = CLS_Estado_BAL.TemplateVersion
				}

			' The header text is passed as the third argument, between the book info and the
			' template.
			Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssamblyName, _BookInfo, _HeaderText, _Template)
		Catch ex As Exception
			Throw New Exception(String.Format("CLS_Estado_BAL: {0}", ex.Message))
		End Try
	End Function

	''' <summary>
	''' Writes the Estados resource to Temp\Estados.xls under the current directory and reads it
	''' back as a DataTable. The first two columns of each row, trimmed, become Clave and
	''' Descripcion of a new header row. Rows are added only when the header table is empty, so a
	''' second call adds nothing.
	''' </summary>
	Public Sub InsertarRegistrosDefault()
		Try
			' Opens the book with the condition num_doc > 0, the same one GetSimpleHelpTable
			' applies.
			Dim tObjDefecto As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_Estado_BAL.BookName, "num_doc > 0")
			If tObjDefecto IsNot Nothing Then
				Dim DirForDesign As String = IO.Path.Combine(Environment.CurrentDirectory, "Temp")
				Dim strExcelFile As String = "Estados.xls"
				If Not (IO.Directory.Exists(DirForDesign)) Then
					IO.Directory.CreateDirectory(DirForDesign)
				End If
				Dim _Maestra As String = IO.Path.Combine(DirForDesign, strExcelFile)
				' The Excel reader takes a file path, so the embedded workbook is first written to
				' disk.
				LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(_Maestra, My.Resources.Estados)

				' Only the first table of the workbook is read. Column 0 must hold the key and
				' column 1 the name.
				Dim dtMaestra As DataTable = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(_Maestra).Tables(0)

				If dtMaestra IsNot Nothing Then
					' Seeding is skipped once any row exists, even when the workbook holds rows
					' the book lacks.
					If tObjDefecto.HeaderTable.Rows.Count = 0 Then
						Dim dRow As DataRow
						For Each row As DataRow In dtMaestra.Rows
							dRow = tObjDefecto.HeaderTable.NewRow()
							dRow("Clave") = row(0).ToString.Trim
							dRow("Descripcion") = row(1).ToString.Trim
							tObjDefecto.HeaderTable.Rows.Add(dRow)

						Next
						' A single Update saves every row added in the loop.
						tObjDefecto.Update()
					End If

				End If

				' Delete errors are swallowed, so a locked or missing temp file does not fail the
				' seeding.
				Try
					IO.File.Delete(_Maestra)
				Catch ex As Exception
				End Try

			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Resolves the book's physical header table through CLS_MAESTRA. It then selects Clave and
	''' Descripcion from rows whose NUM_DOC is above zero, using this instance's ConnectionString.
	''' </summary>
	Public Function GetSimpleHelpTable() As DataTable
		Dim mLogic As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
		Dim TableName As String = mLogic.GetHeaderTableName(CLS_Estado_BAL.BookName)

		Dim cmdEstados As String = String.Format("select {0},{1} from {2} where {3} > 0;", "Clave", "Descripcion", TableName, "NUM_DOC")

		Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmdEstados, Me.ConnectionString)
	End Function

	''' <summary>
	''' Loads the whole help table on every call and searches it in memory. A null code becomes an
	''' empty string, and single quotes are doubled for the Select expression, so O'K becomes Clave
	''' = 'O''K'. Returns true when at least one row matches.
	''' </summary>
	Public Function ExisteClaveEstado(ByVal codigo As String) As Boolean
		Dim dtMENSAJES As DataTable = GetSimpleHelpTable()
		Dim rows() As DataRow = dtMENSAJES.Select(String.Format("{0} = '{1}'", "Clave", If(codigo, String.Empty).Replace("'", "''")), "", DataViewRowState.CurrentRows)
		Return rows IsNot Nothing AndAlso rows.Length > 0
	End Function

	''' <summary>
	''' Returns 0 when the book id is not above zero. Otherwise it returns the Id of the first help
	''' entry described as AYUDA-Estados-Retencion. If there is none, it inserts one showing Clave
	''' and Descripcion from the header table and returns the new Id. For a BookId of 12, the
	''' inserted Code is AF4-12.
	''' </summary>
	Public Function GetOrCreateHelp() As Integer
		Dim BookLogic As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
		Dim BookId As Integer = BookLogic.GetId(CLS_Estado_BAL.BookName)
		Dim mLogic As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
		Dim TableName As String = mLogic.GetHeaderTableName(CLS_Estado_BAL.BookName)

		Dim iResult As Integer = 0
		If BookId > 0 Then
			Dim tLogic As New CoreFoundation.eBook.DataLayer.CLS_HELP
			Dim tHelpEntity As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-Estados-Retencion"}
			Dim lHelpListEntity As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = tLogic.FindBy(tHelpEntity)

			' When several entries share the description, only the first one's Id is used.
			If lHelpListEntity IsNot Nothing AndAlso lHelpListEntity.Count > 0 Then
				iResult = lHelpListEntity(0).Id
			Else
				tHelpEntity.Field1 = "Clave"
				tHelpEntity.Field2 = "Descripcion"
				tHelpEntity.Code = String.Format("AF4-{0}", BookId)
				tHelpEntity.Header1 = "Clave"
				tHelpEntity.Header2 = "Nombre de Estado"
				tHelpEntity.TableName = TableName
				tHelpEntity.Id = tLogic.Insert(tHelpEntity)
				iResult = tHelpEntity.Id

			End If
		End If
		Return iResult
	End Function
End Class
