' Exposes the collection-status catalogue through a CLS_EstatusCobranzaDAL instance created in the
' constructor. Insert, Update, row-to-entity conversion, help verification and default
' installation all forward to that instance and return its results unchanged. ConnectionString is
' stored on the same instance. GetEstatusCobranzaBookStructure builds the book definition, named
' by BookName and versioned by TemplateVersion, with two mandatory text fields, Name and
' Description.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_EstatusCobranzaBAL
	Private m_EstatusCobranzaDAL As CLS_EstatusCobranzaDAL
	Public Sub New()
		m_EstatusCobranzaDAL = New CLS_EstatusCobranzaDAL()
	End Sub
	Public Property ConnectionString As String
		Set(value As String)
			Me.m_EstatusCobranzaDAL.ConnectionString = value
		End Set
		Get
			Return m_EstatusCobranzaDAL.ConnectionString
		End Get
	End Property

	Public Const BookName As String = "Estatus Cobranza"
	Public Const TemplateVersion As String = "4.4.0.8"

	Public Function Insert(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
		Return Me.m_EstatusCobranzaDAL.Insert(EstatusCobranzaInfo)
	End Function

	Public Function Update(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
		Return Me.m_EstatusCobranzaDAL.Update(EstatusCobranzaInfo)
	End Function

	''' <summary>
	''' Converts one data row into an entity by handing it to the DAL.
	''' </summary>
	Public Function GetentityObject(ByVal Row As DataRow) As CLS_EstatusCobranzaInfo
		Return m_EstatusCobranzaDAL.GetentityObject(Row)
	End Function
	''' <summary>
	''' Private overload that returns the DAL's whole entity list instead of converting a single
	''' row.
	''' </summary>
	Private Function GetentityObject() As List(Of CLS_EstatusCobranzaInfo)
		Return m_EstatusCobranzaDAL.GetentityObject()
	End Function
	Public Function VerifyEstatusCobranzaHelp() As Integer
		Return m_EstatusCobranzaDAL.VerifyEstatusCobranzaHelp()
	End Function
	Public Function InstallDefaultValues() As Boolean
		Return m_EstatusCobranzaDAL.InstallDefaultValues()
	End Function

	''' <summary>
	''' LastUser is read from the global logged-in user, so that user must be set first. IsForModule
	''' is true and ModuleName comes from the AssemblyName resource string.
	''' </summary>
	Public Function GetEstatusCobranzaBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
		Try

			Dim tmpBookDescription As String = "Book deayuda."
			Dim tmpBookInfo As New CLS_BookInfo With
			{
				.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, .Name = BookName,
				.Description = "Catalogo de estatus de la cobranza",
				.IsForModule = True,
				.ModuleName = My.Resources.AssemblyName,
				.Status = CLS_BookInfo.eStatus.ACTIVO
			}

			' Both fields hold mandatory text with length and width 500. They are stacked at
			' Coord_Y 20 and 40, and both use TabIndex 5.
			Dim tmpTemplateFieldCollection As New CLS_Template_Field_Collection
			Dim tmpTemplateFields As New CLS_Template_Fields
			tmpTemplateFields.Coord_X = 0
			tmpTemplateFields.Coord_Y = 20
			tmpTemplateFields.Description = "Nombre :"
			tmpTemplateFields.Documentation = "Nombre del estatus"
			tmpTemplateFields.FieldName = "Name"
			tmpTemplateFields.FieldType = "TEXTO"
			tmpTemplateFields.isMandatory = True
			tmpTemplateFields.Length = 500
			tmpTemplateFields.Letter = ""
			tmpTemplateFields.Read_Only = False
			tmpTemplateFields.SectionType = "E"
			tmpTemplateFields.TabIndex = 5
			tmpTemplateFields.Width = 500
			tmpTemplateFieldCollection.Add(tmpTemplateFields)


			' A fresh instance is needed here. Reusing the previous one would add the same object
			' twice and overwrite the Name field's settings.
			tmpTemplateFields = New CLS_Template_Fields
			tmpTemplateFields.Coord_X = 0
			tmpTemplateFields.Coord_Y = 40
			tmpTemplateFields.Description = "Descripcion :"
			tmpTemplateFields.Documentation = "Descripción del estatus de la cobranza."
			tmpTemplateFields.FieldName = "Description"
			tmpTemplateFields.FieldType = "TEXTO"
			tmpTemplateFields.isMandatory = True
			tmpTemplateFields.Length = 500
			tmpTemplateFields.Letter = ""
			tmpTemplateFields.Read_Only = False
			tmpTemplateFields.SectionType = "E"
			tmpTemplateFields.TabIndex = 5
			tmpTemplateFields.Width = 500
			tmpTemplateFieldCollection.Add(tmpTemplateFields)


			Dim tmpTemplate As New CLS_Template
			' The template is described by the book's name.
			tmpTemplate.Description = tmpBookInfo.Name
			tmpTemplate.Fields = tmpTemplateFieldCollection
			tmpTemplate.Version = TemplateVersion


			Return New CLS_BookStructure(_AssemblyName, tmpBookInfo, tmpBookDescription, tmpTemplate)
		Catch ex As Exception
			' The message is written to the console, then rethrown as a new Exception carrying
			' only that text.
			Dim Messg As String = "eFact.GetPrintTemplateBookStructure(): " & ex.Message
			Console.WriteLine(Messg)
			Throw New Exception(Messg)
		End Try
	End Function
End Class
