' Defines the country catalogue as an eBook book named by BookName. GetFieldCollection supplies
' the two template fields, Clave and Descripcion, and GetBookStructure combines them with book
' info. InsertarRegistrosDefault copies the embedded Paises workbook into the book, but only while
' the book is empty. GetSimpleHelpTable queries the key and name columns directly, and
' ExisteCodigoPais tests a code against that result. GetOrCreateHelp returns an existing help
' entry's Id or inserts one. ConnectionString sits on the owned CLS_Pais_DAL instance and must be
' set before any query runs.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Public Class CLS_Pais_BAL

	''' <summary>
	''' Shared by the book structure, the seeding, the help-table query and the help lookup; every
	''' one of them follows a change here.
	''' </summary>
	Public Const BookName As String = "ePaises-Retencion"

	''' <summary>
	''' Created in the constructor; in this class it only holds ConnectionString.
	''' </summary>
	Private m_PaisDAL As DataLayer.CLS_Pais_DAL

	Public Sub New()
		Me.m_PaisDAL = New DataLayer.CLS_Pais_DAL
	End Sub

	''' <summary>
	''' Becomes the template Version in GetBookStructure.
	''' </summary>
	Public Const TemplateVersion As String = "4.1.8.8"
       ''' <summary>
       ''' Builds a new collection per call. Clave and Descripcion must match the column names used
       ''' by InsertarRegistrosDefault and GetSimpleHelpTable.
       ''' </summary>
       Public Shared Function GetFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
           Try

               Dim tmpTemplateFieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
               Dim tmpTemplateFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

               ' Mandatory key field of type CLAVE, up to four characters, first in tab order.
               tmpTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {
                       .BaseField = 1,
                       .Coord_X = 5,
                       .Coord_Y = 5,
                       .Description = "Código",
                       .Documentation = "Código de país",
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

               ' Mandatory text field of up to 200 characters, drawn at Coord_Y 25 below the key.
               tmpTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
                   {
                       .BaseField = 2,
                       .Coord_X = 5,
                       .Coord_Y = 25,
                       .Description = "Tipo Retencion",
                       .Documentation = "Nombre del país",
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
               ' Failures are rethrown as a new Exception with the class and method name prefixed
               ' to the message.
               Throw New Exception(String.Concat("CLS_Pais_BAL.GetFieldCollection: ", ex.Message))
           End Try

	End Function

	''' <summary>
	''' Passes through to the DAL instance; GetSimpleHelpTable uses the value to run its query.
	''' </summary>
	Public Property ConnectionString As String
		Set(Value As String)
			Me.m_PaisDAL.ConnectionString = Value
		End Set
		Get
			Return Me.m_PaisDAL.ConnectionString
		End Get
	End Property

	'************************************************************************************
	'Procedure:		GetBookStructure
	'Description:	Obtiene la estructura del Book de Paises
	'Parameters:	AssamblyName: Nombre del mudulo (el libro es compartido y se guarda aparte para su uso)
	'Return:		CLS_BookStructure
	'Creation:		09/06/2015
	'************************************************************************************
	Public Function GetBookStructure(ByVal AssamblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
		' Depends on the global logged-in user for LastUser. The book starts at folio 1 with
		' status ACTIVO.
		Try

			Dim _HeaderText As String = "Book para almacenar los países"

			Dim _BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
				{.ActualFolio = 1,
					.InitialFolio = 1,
					.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
					.Name = CLS_Pais_BAL.BookName,
					.Description = "Paises",
					.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
				}

			Dim _Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
				{
					.Description = BookName,
					.Fields = CLS_Pais_BAL.GetFieldCollection,
					.Version = CLS_Pais_BAL.TemplateVersion
				}

			' The header text goes in as the third argument.
			Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssamblyName, _BookInfo, _HeaderText, _Template)
		Catch ex As Exception
			Throw New Exception(String.Format("CLS_Pais_BAL: {0}", ex.Message))
		End Try
	End Function

	''' <summary>
	''' Extracts the Paises resource to Temp\Paises.xls under the current directory, loads its first
	''' table, and adds one header row per data row. The first column becomes Clave and the second
	''' becomes Descripcion, both trimmed. This happens only when the book has no rows yet.
	''' </summary>
	Public Sub InsertarRegistrosDefault()
		Try
			' Opened with num_doc > 0, matching the condition in GetSimpleHelpTable.
			Dim tObjDefecto As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_Pais_BAL.BookName, "num_doc > 0")
			If tObjDefecto IsNot Nothing Then
				Dim DirForDesign As String = IO.Path.Combine(Environment.CurrentDirectory, "Temp")
				Dim strExcelFile As String = "Paises.xls"

				If Not (IO.Directory.Exists(DirForDesign)) Then
					IO.Directory.CreateDirectory(DirForDesign)
				End If
				Dim _Maestra As String = IO.Path.Combine(DirForDesign, strExcelFile)
				' The workbook must exist as a file for the Excel reader, so the resource is
				' written out first.
				LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(_Maestra, My.Resources.Paises)

				Dim dtMaestra As DataTable = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(_Maestra).Tables(0)

				If dtMaestra IsNot Nothing Then
					' An existing row of any kind blocks the whole import, which keeps repeated
					' calls from duplicating data.
					If tObjDefecto.HeaderTable.Rows.Count = 0 Then
						Dim dRow As DataRow
						For Each row As DataRow In dtMaestra.Rows
							dRow = tObjDefecto.HeaderTable.NewRow()
							dRow("Clave") = row(0).ToString.Trim
							dRow("Descripcion") = row(1).ToString.Trim
							tObjDefecto.HeaderTable.Rows.Add(dRow)

						Next
						' All added rows are saved in one Update after the loop.
						tObjDefecto.Update()
					End If

				End If

				' A failed delete is ignored; the temp file may be left behind.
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
	''' Looks up the header table name for the book, then selects Clave and Descripcion where
	''' NUM_DOC is above zero, on this instance's ConnectionString.
	''' </summary>
	Public Function GetSimpleHelpTable() As DataTable
		Dim mLogic As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
		Dim TableName As String = mLogic.GetHeaderTableName(CLS_Pais_BAL.BookName)

		Dim cmdPais As String = String.Format("select {0},{1} from {2} where {3} > 0;", "Clave", "Descripcion", TableName, "NUM_DOC")

		Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(cmdPais, Me.ConnectionString)
	End Function

	''' <summary>
	''' Reloads the full help table each time. A null code is treated as an empty string, and quotes
	''' are doubled so a code such as D'A becomes the filter Clave = 'D''A'. Returns true when one
	''' or more rows match.
	''' </summary>
	Public Function ExisteCodigoPais(ByVal codigo As String) As Boolean
		Dim dtMENSAJES As DataTable = GetSimpleHelpTable()
		Dim rows() As DataRow = dtMENSAJES.Select(String.Format("{0} = '{1}'", "Clave", If(codigo, String.Empty).Replace("'", "''")), "", DataViewRowState.CurrentRows)
		Return rows IsNot Nothing AndAlso rows.Length > 0
	End Function

	''' <summary>
	''' Returns 0 if the book id is not above zero. Otherwise it reuses the first help entry
	''' described as AYUDA-Paises-Retencion, or inserts one with columns Clave and Descripcion and
	''' returns its new Id. For BookId 7, the inserted Code is AF4-7.
	''' </summary>
	Public Function GetOrCreateHelp() As Integer
		Dim BookLogic As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
		Dim BookId As Integer = BookLogic.GetId(CLS_Pais_BAL.BookName)
		Dim mLogic As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
		Dim TableName As String = mLogic.GetHeaderTableName(CLS_Pais_BAL.BookName)

		Dim iResult As Integer = 0
		If BookId > 0 Then
			Dim tLogic As New CoreFoundation.eBook.DataLayer.CLS_HELP
			Dim tHelpEntity As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-Paises-Retencion"}
			Dim lHelpListEntity As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = tLogic.FindBy(tHelpEntity)

			If lHelpListEntity IsNot Nothing AndAlso lHelpListEntity.Count > 0 Then
				iResult = lHelpListEntity(0).Id
			Else
				tHelpEntity.Field1 = "Clave"
				tHelpEntity.Field2 = "Descripcion"
				tHelpEntity.Code = String.Format("AF4-{0}", BookId)
				tHelpEntity.Header1 = "Clave"
				tHelpEntity.Header2 = "Nombre de País"
				tHelpEntity.TableName = TableName
				tHelpEntity.Id = tLogic.Insert(tHelpEntity)
				iResult = tHelpEntity.Id

			End If
		End If
		Return iResult
	End Function
End Class
