' Reads branch records through a CLS_SucursalDAO and maintains the eBook definition of the
' eFact_Sucursales book. The constructor copies the global system connection string into the DAO.
' The ConnectionString property reads and writes that same DAO value, so data calls and the
' company help lookup share one connection. GetSucursalesBookStructure builds the book info, its
' header template fields and the template version into a CLS_BookStructure without saving
' anything. VerifyCompanyHelpInFieldSucursal and AyudaZonaHoraria later patch the HelpId of the
' stored RFC and ZonaHoraria fields, so the book and its template must already exist;
' GetOrCreateDefaultSubset likewise does nothing until the book has an id.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Namespace BusinessLayer

	Public Class CLS_SucursalBAL

#Region "Variables ( Propiedades )"
		''' <summary>
		''' Key used by GetBook and GetId to locate the book and also the name given to it when the
		''' structure is built; changing it means lookups no longer find a book stored under the
		''' previous name.
		''' </summary>
		Public Const BookName As String = "eFact_Sucursales"
		''' <summary>
		''' Created in the constructor and never replaced; the class keeps no connection string of
		''' its own, so the DAO is the single holder of it.
		''' </summary>
		Private m_SucursalDAO As CLS_SucursalDAO

		''' <summary>
		''' Lookup key for GetSubSetConfiguration and the Code written back on save, so each call
		''' first fetches the configuration stored under this same code.
		''' </summary>
		Public Const DefaultSubsetCode As String = "Subset_Sucursales"
		''' <summary>
		''' Stamped on the template produced by GetSucursalesBookStructure.
		''' </summary>
		Public Const TemplateVersion As String = "4.2.7.7"

		''' <summary>
		''' Both accessors dereference m_SucursalDAO, so the property is only usable after the
		''' constructor has created the DAO.
		''' </summary>
		Public Property ConnectionString() As String
			Get
				Return m_SucursalDAO.ConnectionString
			End Get
			Set(ByVal Value As String)
				m_SucursalDAO.ConnectionString = Value
			End Set
		End Property
#End Region

#Region "Metodos de Construcción del objeto"
		Sub New()
			' Must come before the ConnectionString assignment below, which writes into this DAO.
			Me.m_SucursalDAO = New CLS_SucursalDAO
			' The global value is applied only when the configuration object exists and holds a
			' non-empty string; otherwise the DAO keeps whatever connection string it starts with.
			If (LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
				Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
			End If
		End Sub
#End Region

#Region "Obtener X Llave"
		''' <summary>
		''' Returns whatever the DAO yields for the id; the Catch only rethrows, so errors reach the
		''' caller.
		''' </summary>
		Public Function GetSucursal(ByVal SucursalId As Integer) As CLS_SurcursalInfo
			Try
				Return m_SucursalDAO.GetSucursal(SucursalId)
			Catch ex As Exception
				Throw ex
			End Try
		End Function
#End Region

#Region "Find By"
		''' <summary>
		''' Delegates the whole list to the DAO with the same rethrow-only error handling.
		''' </summary>
		Public Function GetSucursales() As List(Of CLS_SurcursalInfo)
			Try
				Return m_SucursalDAO.GetSucursales()
			Catch ex As Exception
				Throw ex
			End Try
		End Function
#End Region

#Region "VerifyCompanyHelpInFieldSucursal"
		''' <summary>
		''' Re-links the stored RFC header field of this book's template to the company help list,
		''' so the field offers company lookups even if its HelpId was changed after the template
		''' was created.
		''' </summary>
		Public Sub VerifyCompanyHelpInFieldSucursal()

			' Se obtiene el helpId de Compañía que está en la plantilla de eFact_Compania
			Dim oCompaniaBAL As New MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
			oCompaniaBAL.ConnectionString = Me.ConnectionString
			' Runs against the connection assigned on the previous line.
			Dim helpIdCompania As Integer = oCompaniaBAL.GetHelpCompany

			' Resolved outside the Try, so a failure here is not routed through the Catch below.
			Dim oBook = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName)
			Dim field As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
			Try
				field.FieldName = "RFC"
				field.SectionType = "E"c
				field.TemplateId = oBook.TemplateId
				' FindBy takes a partially filled field as a filter: name "RFC", header section
				' "E" and this book's template id.
				Dim res = MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
				If (res IsNot Nothing) AndAlso (res.Count > 0) Then
					' Only the first match is updated; when nothing matches, the template is left
					' untouched and no error is raised.
					field = res.Item(0)
					field.HelpId = helpIdCompania
					field.Save()
				End If
			Catch ex As Exception
				Throw ex
			End Try
		End Sub
#End Region

#Region "Cargar ayuda zona horaria"
		''' <summary>
		''' Same pattern as VerifyCompanyHelpInFieldSucursal, applied to the ZonaHoraria field with
		''' the help id supplied by CLS_CFDIZonaHorariaBAL.
		''' </summary>
		Public Sub AyudaZonaHoraria()
			Dim oBook = New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName)

			Try
				Dim oBAL As New CLS_CFDIZonaHorariaBAL()

				Dim ayudaZonaHoraria As Integer = oBAL.GetHelp_ZonaHoraria
				Dim res = MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
																									.FieldName = "ZonaHoraria",
																									.SectionType = "E"c,
																									.TemplateId = oBook.TemplateId
																					})
				If (res IsNot Nothing) AndAlso (res.Count > 0) Then
					Dim field As MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
					field = res(0) 'Primera instancia
					field.HelpId = ayudaZonaHoraria
					field.Save()
				End If
			Catch ex As Exception
				' Errors are rethrown as a plain Exception whose message is prefixed with the
				' method name, which identifies which help assignment failed.
				Throw New Exception($"AyudaZonaHoraria: {ex.Message}")
			End Try
		End Sub
#End Region

#Region "GetSucursalesBookStructure Devuelve la Estructura del Book (configuracion del book)"
		''' <summary>
		''' Describes the book without persisting it: folio counters start at 1 and the status is
		''' AVAILABLE. Fifteen header fields are stacked in one column at X 0, with Coord_Y rising
		''' by 20 from 20 for RFC to 300 for ZonaHoraria. TabIndex values increase in the same
		''' order, so tab navigation follows the visual order.
		''' </summary>
		Public Function GetSucursalesBookStructure(ByVal _AssemblyName As String) As MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
			Try
				Dim strDescripcion As String
				strDescripcion = "Book para almacenar los datos de la compania."

				Dim oBook = New MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
				oBook.ActualFolio = 1
				oBook.InitialFolio = 1
				' Reads the login of the global user, which has to be set before this method is
				' called.
				oBook.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
				oBook.Name = BookName
				oBook.Description = "Sucursales"
				oBook.Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.AVAILABLE

				'Campos de Cabecera del Book
				Dim Fields = New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

				' Se obtiene el helpId de Compañía que está en la plantilla de eFact_Compania
				Dim oCompaniaBAL As New MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
				Dim oField As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
				oField.Coord_X = 0
				oField.Coord_Y = 20
				oField.Description = "RFC"
				oField.Documentation = "Rfc de la compania"
				oField.FieldName = "RFC"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 20
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 5
				oField.Width = 112
				' Fetched while building, so a newly created template already has the company help
				' that VerifyCompanyHelpInFieldSucursal would otherwise apply.
				oField.HelpId = oCompaniaBAL.GetHelpCompany
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				' The only field in this template that sets BaseField.
				oField.BaseField = 1
				oField.Coord_X = 0
				oField.Coord_Y = 40
				oField.Description = "Nombre"
				oField.Documentation = "Nombre de la sucursal"
				oField.FieldName = "Nombre"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 100
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 10
				oField.Width = 150
				Fields.Add(oField)


				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 60
				oField.Description = "Calle"
				oField.Documentation = "Calle"
				oField.FieldName = "Calle"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 80
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 20
				oField.Width = 400
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 80
				oField.Description = "No. Exterior"
				oField.Documentation = "Numero Exterior"
				oField.FieldName = "NoExterior"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 30
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 25
				oField.Width = 112
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 100
				oField.Description = "No. Interior"
				oField.Documentation = "Numero interior de la compañía. Ejemplo, cuando la dirección requiere indicar el piso del inmueble. Al menos debe llevar 0."
				oField.FieldName = "NoInterior"
				oField.FieldType = "TEXTO"
				' One of the non-mandatory fields, together with Referencia, Localidad, Telefono,
				' LugarExpedicion and ZonaHoraria; the other nine are required.
				oField.isMandatory = False
				oField.Length = 30
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 30
				oField.Width = 112
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 120
				oField.Description = "Referencia"
				oField.Documentation = "Referencia para localizar más facilmente la ubicación de la sucursal. Ejemplo cuando se ubica en la esquina o enfrente de algún negocio. Debe de llevar al menos un ."
				oField.FieldName = "Referencia"
				oField.FieldType = "TEXTO"
				oField.isMandatory = False
				oField.Length = 60
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 35
				oField.Width = 400
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 140
				oField.Description = "Colonia"
				oField.Documentation = "Colonia"
				oField.FieldName = "Colonia"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 80
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 40
				oField.Width = 200
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 160
				oField.Description = "Localidad"
				oField.Documentation = "Localidad donde se ubica la sucursal."
				oField.FieldName = "Localidad"
				oField.FieldType = "TEXTO"
				oField.isMandatory = False
				oField.Length = 60
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 45
				oField.Width = 200
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 180
				oField.Description = "Municipio"
				oField.Documentation = "Municipio"
				oField.FieldName = "Municipio"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 60
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 50
				oField.Width = 200
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 200
				oField.Description = "Estado"
				oField.Documentation = "Estado"
				oField.FieldName = "Estado"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 60
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 55
				oField.Width = 200
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 220
				oField.Description = "Pais"
				oField.Documentation = "Pais"
				oField.FieldName = "Pais"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 60
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 60
				oField.Width = 200
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 240
				oField.Description = "Codigo Postal"
				oField.Documentation = "Codigo Postal"
				oField.FieldName = "CodigoPostal"
				oField.FieldType = "TEXTO"
				oField.isMandatory = True
				oField.Length = 10
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 65
				oField.Width = 112
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 260
				oField.Description = "Telefono"
				oField.Documentation = "Telefono"
				oField.FieldName = "Telefono"
				oField.FieldType = "TEXTO"
				oField.isMandatory = False
				oField.Length = 20
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 70
				oField.Width = 112
				Fields.Add(oField)

				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 280
				oField.Description = "Lugar de Expedición"
				oField.Documentation = "Lugar de Expedición"
				oField.FieldName = "LugarExpedicion"
				oField.FieldType = "TEXTO"
				oField.isMandatory = False
				' The longest field in the template at 1000 characters, while its on-screen width
				' stays at 350.
				oField.Length = 1000
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 75
				oField.Width = 350
				Fields.Add(oField)

				Dim _CLS_CFDIZonaHorariaBAL As New CLS_CFDIZonaHorariaBAL()
				oField = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				oField.Coord_X = 0
				oField.Coord_Y = 300
				oField.Description = "Zona Horaria"
				oField.Documentation = "Zona Horaria"
				oField.FieldName = "ZonaHoraria"
				oField.FieldType = "TEXTO"
				oField.isMandatory = False
				oField.Length = 300
				oField.Letter = ""
				oField.Read_Only = False
				oField.SectionType = "E"c
				oField.TabIndex = 80
				oField.Width = 300
				' Same help id that AyudaZonaHoraria writes onto an existing template, so new and
				' patched templates end up with the same link.
				oField.HelpId = _CLS_CFDIZonaHorariaBAL.GetHelp_ZonaHoraria
				Fields.Add(oField)

				Dim oTemplate = New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template()
				' Description is taken from the book name, so both the template and the book carry
				' "eFact_Sucursales".
				oTemplate.Description = oBook.Name
				oTemplate.Fields = Fields
				' Version is the TemplateVersion constant, so edits to the field list above are
				' tracked by changing that value.
				oTemplate.Version = TemplateVersion

				Return New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, oBook, strDescripcion, oTemplate)

			Catch ex As Exception
				Dim Message As String
				Message = "eFact.GetSucursalesBookStructure: " & ex.Message
				' The message is written to the console before being rethrown, leaving a trace
				' even if the caller discards the exception.
				Console.WriteLine(Message)
				Throw New Exception(Message)
			End Try
		End Function
#End Region

		Public Function GetDocumentNumber() As Integer
			' Pure pass-through to the DAO.
			Return m_SucursalDAO.GetDocumentNumber()
		End Function

#Region "Create Subset Default"
		''' <summary>
		''' Returns 0 without saving when the book has no id greater than zero; otherwise the result
		''' of Save. For example, if GetId returns 0 because the book was never created, the subset
		''' lookup result is discarded and 0 comes back.
		''' </summary>
		Public Function GetOrCreateDefaultSubset() As Integer
			Dim _SubSetBAL = New eBook.BusinessLayer.InternalBooks.CLS_SubSet
			Dim _SubSetInfo As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
			' Fetched before the book check, so a missing book still costs this lookup.
			_SubSetInfo = _SubSetBAL.GetSubSetConfiguration(DefaultSubsetCode)
			Dim bookId As Integer = (New eBook.BusinessLayer.CLS_Book).GetId(BookName)
			If (bookId > 0) Then
				If (_SubSetInfo Is Nothing) Then
					' A missing configuration is replaced by a new object, which makes the same
					' code path both create and update.
					_SubSetInfo = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
				End If
				' Every setting is overwritten on each call, so manual changes to the stored
				' subset are reset to these values whenever this method runs.
				_SubSetInfo.Code = DefaultSubsetCode
				_SubSetInfo.Title = "Sucursales registradas"
				_SubSetInfo.AllowEdit = True
				_SubSetInfo.AllowNew = True
				_SubSetInfo.AllowDelete = True
				_SubSetInfo.DisplayEmailButton = False
				_SubSetInfo.DisplayExcelButton = False
				_SubSetInfo.DisplayPreviewButton = False
				' SourceId together with SourceType BOOK ties the subset to the eFact_Sucursales
				' book found above.
				_SubSetInfo.SourceId = bookId
				_SubSetInfo.SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BOOK
				Return _SubSetBAL.Save(_SubSetInfo)
			End If
			Return 0
		End Function
#End Region

	End Class
End Namespace
