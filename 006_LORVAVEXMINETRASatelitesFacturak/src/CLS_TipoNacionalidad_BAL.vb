' Defines the nationality-type book, named by BookName, whose template holds a single mandatory
' text field, TipoNacion, of up to 50 characters. GetBookStructure combines that field with book
' info that sets HeaderTableName to BookName and marks the book IsForModule. GetOrCreateHelp finds
' or creates a one-column help entry over the book's header table. VerifyDefaults hands default
' rows to the owned CLS_TipoNacionalidad_DAL instance, which also stores ConnectionString.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Public Class CLS_TipoNacionalidad_BAL

	''' <summary>
	''' Used as the book name, the header table name, the template description and the key for the
	''' help lookup.
	''' </summary>
	Public Const BookName As String = "Retencion_Nacionalidad"

	''' <summary>
	''' Created in the constructor; it carries ConnectionString and performs the default-row check.
	''' </summary>
	Private m_TipoNacionalidadDAL As DataLayer.CLS_TipoNacionalidad_DAL

	Public Sub New()
		Me.m_TipoNacionalidadDAL = New DataLayer.CLS_TipoNacionalidad_DAL
	End Sub

	''' <summary>
	''' Becomes the template Version in GetBookStructure.
	''' </summary>
	Public Const TemplateVersion As String = "4.1.9.9"
	''' <summary>
	''' Returns a new collection with one field on each call. The help entry built in
	''' GetOrCreateHelp points at the same column name, TipoNacion.
	''' </summary>
	Public Shared Function GetFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
           Try
               Dim tmpTemplateFieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
               Dim tmpTemplateFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

               ' Free-text field of up to 50 characters, first in tab order.
               tmpTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With
               {
                   .BaseField = 1,
                   .Coord_X = 5,
                   .Coord_Y = 5,
                   .Description = "Tipo de Nacionalidad",
                   .Documentation = "Establece el tipo de nacionalidad ya sea nacional o extranjero",
                   .FieldName = "TipoNacion",
                   .FieldType = "TEXTO",
                   .isMandatory = True,
                   .Length = 50,
                   .Letter = "",
                   .Read_Only = False,
                   .SectionType = "E",
                   .TabIndex = 0
               }

               tmpTemplateFieldCollection.Add(tmpTemplateFields)

               Return tmpTemplateFieldCollection
           Catch ex As Exception
               Throw New Exception(String.Concat("CLS_Estado.GetFieldCollection: ", ex.Message))
           End Try

	End Function

	''' <summary>
	''' Stored on the DAL instance, not in this class.
	''' </summary>
	Public Property ConnectionString As String
		Set(value As String)
			Me.m_TipoNacionalidadDAL.ConnectionString = value
		End Set
		Get
			Return m_TipoNacionalidadDAL.ConnectionString
		End Get
	End Property

	'************************************************************************************
	'Procedure:		GetBookStructure
	'Description:	Obtiene la estructura del Book de tipos de nacionalidad
	'Parameters:	AssamblyName: Nombre del mudulo (el libro es compartido y se guarda aparte para su uso)
	'Return:		CLS_BookStructure
	'Creation:		09/06/2015
	'************************************************************************************
	Public Function GetBookStructure(ByVal AssamblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
		' LastUser needs the global logged-in user to be set. HeaderTableName is given explicitly
		' as BookName, and the header text is the third argument to the structure.
		Try

			Dim _HeaderText As String = "Book para almacenar los tipos de nacionalliad de retenciones"

			Dim _BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With
				{.ActualFolio = 1,
					.InitialFolio = 1,
					.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                       .HeaderTableName = BookName,
                       .IsForModule = True,
					.Name = CLS_TipoNacionalidad_BAL.BookName,
					.Description = "Tipos de Nacionalidad",
					.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
				}

			Dim _Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With
				{
					.Description = BookName,
					.Fields = CLS_TipoNacionalidad_BAL.GetFieldCollection,
					.Version = CLS_TipoNacionalidad_BAL.TemplateVersion
				}

			Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssamblyName, _BookInfo, _HeaderText, _Template)
		Catch ex As Exception
			Throw New Exception(String.Format("CLS_TipoNacionalidad_BAL: {0}", ex.Message))
		End Try
	End Function

	''' <summary>
	''' Returns 0 when the book id is not above zero. Otherwise it returns the Id of the first entry
	''' described as AYUDA-TipoNacionalidad-Retencion, or inserts a new entry and returns the Id
	''' that Insert gives it.
	''' </summary>
	Public Function GetOrCreateHelp() As Integer
		Dim BookLogic As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
		Dim BookId As Integer = BookLogic.GetId(CLS_TipoNacionalidad_BAL.BookName)
		Dim mLogic As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
		Dim TableName As String = mLogic.GetHeaderTableName(CLS_TipoNacionalidad_BAL.BookName)

		Dim iResult As Integer = 0
		If BookId > 0 Then
			Dim tLogic As New CoreFoundation.eBOOK.DataLayer.CLS_HELP
			Dim tHelpEntity As New CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-TipoNacionalidad-Retencion"}
			Dim lHelpListEntity As List(Of CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo) = tLogic.FindBy(tHelpEntity)

			If lHelpListEntity IsNot Nothing AndAlso lHelpListEntity.Count > 0 Then
				iResult = lHelpListEntity(0).Id
			Else
				' Only one column is configured, so Field2 and Header2 are left as the entity's
				' defaults.
				tHelpEntity.Field1 = "TipoNacion"

				' Built from the book id; a BookId of 5 yields AF4-5.
				tHelpEntity.Code = String.Format("AF4-{0}", BookId)

				tHelpEntity.Header1 = "Nacionalidad"
				tHelpEntity.TableName = TableName
				tHelpEntity.Id = tLogic.Insert(tHelpEntity)
				iResult = tHelpEntity.Id

			End If
		End If
		Return iResult
	End Function

	''' <summary>
	''' Forwards to the DAL's verifyDefaultRegisters with no arguments and returns nothing.
	''' </summary>
	Public Sub VerifyDefaults()
		Me.m_TipoNacionalidadDAL.verifyDefaultRegisters()
	End Sub

End Class
