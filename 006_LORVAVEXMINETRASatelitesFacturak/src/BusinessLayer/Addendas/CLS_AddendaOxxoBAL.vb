' Builds the definition of a book that stores addenda data for an invoice. GetBookStructure
' creates the book metadata and a template whose field list comes from
' GetFieldCollectionStructure, then packs them with the caller's assembly name into a
' CLS_BookStructure. The field list starts with two hidden fields that link the record to a
' pre-invoice and its book, followed by seven visible header fields. Each public method catches
' any exception, writes its text to the console and throws a new Exception that carries only a
' method prefix and the original message.
Imports System.Xml.Serialization
Imports LORVAVEX.CORESAT.EntityObjects
Imports CFDLib
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Addendas
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaOxxoBAL
	''' <summary>
	''' Used both as the book's Name and as the template's Description, so changing it changes both.
	''' </summary>
	Public Const BookName As String = "eFact_AddendaOxxo"
	Public Const AddendaTypeCode As String = "Oxxo"

	''' <summary>
	''' Builds a new collection on every call. Fields are added in display-definition order, and
	''' every field uses section type "E".
	''' </summary>
	Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
		Try
			Dim Fields As New CLS_Template_Field_Collection
			Dim Campo As CLS_Template_Fields

			' The two link fields are hidden, optional and share tab index 0, so they never take
			' part in tab navigation.
			Campo = New CLS_Template_Fields
			Campo.Coord_X = 305
			Campo.Coord_Y = 5
			Campo.Description = "Id Operacion"
			Campo.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta ."
			Campo.FieldName = "OperacionId"
			Campo.FieldType = "NUMERO"
			campo.isMandatory = False
			Campo.Hide = True
			Campo.Length = 50
			Campo.Letter = "A"
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 0

			Fields.Add(Campo)

			Campo = New CLS_Template_Fields
			Campo.Coord_X = 305
			Campo.Coord_Y = 25
			Campo.Description = "Id Book Operacion"
			Campo.Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta ."
			Campo.FieldName = "OperacionBookId"
			Campo.FieldType = "NUMERO"
			campo.isMandatory = False
			Campo.Hide = True
			Campo.Length = 50
			Campo.Letter = "AA"
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 0

			Fields.Add(Campo)


			' Esta parte de campos de cabecero se regresaran posteriormente.
			Campo = New CLS_Template_Fields
			' Visible fields sit on a grid. X values of 5, 305 and 605 form columns, and Y values
			' of 5, 25, 45 and 65 form rows 20 apart. Tab index rises by 5 from 10 to 40 in
			' creation order, so tab order is plaza (5,25) to tipoProv (5,45) to localizacion
			' (305,45) and so on.
			Campo.Coord_X = 5
			Campo.Coord_Y = 5
			Campo.Description = "Clase de Documento"
			Campo.Documentation = "Los valores porsibles son: 1 para Factura, 2 para Nota de Cargo, 3 para Nota de Crédito"
			Campo.FieldName = "claseDoc"
			Campo.FieldType = "TEXTO"
			' Only claseDoc, plaza and tipoProv are flagged mandatory. The conditions described in
			' later fields' Documentation are not expressed by any flag set here.
			Campo.isMandatory = True
			Campo.Length = 50
			Campo.Letter = ""
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 10
			' Width is set only on some fields: 100 here, 300 for plaza, and none for tipoProv,
			' folioPago or ordenCompra.
			Campo.Width = 100

			Fields.Add(Campo)


			Campo = New CLS_Template_Fields
			Campo.Coord_X = 5
			Campo.Coord_Y = 25
			' The default value repeats the format pattern given in Documentation, so the user
			' sees the expected shape before typing.
			Campo.DefaultValue = "99AAA"
			Campo.Description = "Plaza"
			Campo.Documentation = "Identificador de la plaza OXXO, el formato es 99AAA. Corresponde al CR superior de la plaza, los proveedores de tiendas lo pueden tomar del folio de pago."
			Campo.FieldName = "plaza"
			Campo.FieldType = "TEXTO"
			Campo.isMandatory = True
			Campo.Length = 50
			Campo.Letter = ""
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 15
			Campo.Width = 300

			Fields.Add(Campo)


			Campo = New CLS_Template_Fields
			Campo.Coord_X = 5
			Campo.Coord_Y = 45
			Campo.Description = "Tipo de Proveedor"
			Campo.Documentation = "Valores posibles: 01 para Directo, 02 para CEDIS, 03 para Activo Fijo, 04 para Servicios, 05 para Intercompañia"
			Campo.FieldName = "tipoProv"
			Campo.FieldType = "TEXTO"
			Campo.isMandatory = True
			Campo.Length = 100
			Campo.Letter = ""
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 20

			Fields.Add(Campo)


			Campo = New CLS_Template_Fields
			Campo.Coord_X = 305
			Campo.Coord_Y = 45
			Campo.Description = "Tipo de Localización"
			Campo.Documentation = "Tipo de Localización. Valores posibles: T para Tienda, C para CEDIS, P para Plaza"
			Campo.FieldName = "localizacion"
			Campo.FieldType = "TEXTO"
			Campo.isMandatory = False
			Campo.Length = 50
			Campo.Letter = ""
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 25
			Campo.Width = 100

			Fields.Add(Campo)


			Campo = New CLS_Template_Fields
			Campo.Coord_X = 605
			Campo.Coord_Y = 45
			Campo.Description = "Folio de Pago"
			Campo.Documentation = "Número de Folio de pago que agrupa las compras semanales de Lunes a Domingo. Es requerido para proveedores Directos (01) y de localización Tienda (T)"
			Campo.FieldName = "folioPago"
			Campo.FieldType = "TEXTO"
			Campo.isMandatory = False
			Campo.Length = 100
			Campo.Letter = ""
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 30

			Fields.Add(Campo)


			Campo = New CLS_Template_Fields
			Campo.Coord_X = 5
			Campo.Coord_Y = 65
			Campo.Description = "Orden de Compra"
			Campo.Documentation = "Orden de Compra OXXO es requerido solo cuando el tipo de localización es igual a C (CEDIS)"
			Campo.FieldName = "ordenCompra"
			Campo.FieldType = "TEXTO"
			Campo.isMandatory = False
			Campo.Length = 100
			Campo.Letter = ""
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 35

			Fields.Add(Campo)


			Campo = New CLS_Template_Fields
			Campo.Coord_X = 305
			Campo.Coord_Y = 65
			Campo.Description = "GLN del emisor"
			Campo.Documentation = "GLN (Global Localization Number). Es requerido solo para proveedores de tipo 01 y 02. Este número lo asigna la AMECE a aquellos proveedores que están afiliados."
			Campo.FieldName = "GLNemisor"
			Campo.FieldType = "TEXTO"
			Campo.isMandatory = False
			Campo.Length = 100
			Campo.Letter = ""
			Campo.Read_Only = False
			Campo.SectionType = "E"c
			Campo.TabIndex = 40
			Campo.Width = 100

			Fields.Add(Campo)


			Return Fields

		Catch ex As Exception
			Dim Descripcion As String
			' Only ex.Message is copied into the new exception, so the original stack trace and
			' type are not passed on.
			Descripcion = String.Format("CLS_AddendaWalmartBAL.GetFieldCollection: {0}", ex.Message)
			Console.WriteLine(Descripcion)

			Throw New Exception(Descripcion)
		End Try
	End Function

	''' <summary>
	''' Reads gUsuario.Login, so the current user must be set before this is called.
	''' </summary>
	Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
		Try
			Dim Descripcion As String
			Dim Book As CLS_BookInfo

			Descripcion = "Book para almacenar la información de la addenda de Oxxo."
			Book = New CLS_BookInfo
			' Both the initial and the current folio start at 1 for a new book.
			Book.ActualFolio = 1
			Book.InitialFolio = 1
			Book.LastUser = gUsuario.Login
			Book.Name = BookName
			Book.Description = "Addenda Oxxo"
			Book.Status = CLS_BookInfo.eStatus.Activo

			'Se crea el objeto Template, que nos servira para la creacion de documentos
			Dim Template As CLS_Template
			Template = New CLS_Template
			Template.Description = BookName
			' A failure inside GetFieldCollectionStructure is caught again by this method, so the
			' final message carries both method prefixes, one in front of the other.
			Template.Fields = GetFieldCollectionStructure()

			' AssemblyName is passed through unchanged.
			Return New CLS_BookStructure(AssemblyName, Book, Descripcion, Template)

		Catch ex As Exception
			Dim Msg As String
			Msg = String.Format("CLS_AddendaOxxoBAL.GetBookStructure: {0}", ex.Message)
			Console.WriteLine(Msg)

			Throw New Exception(Msg)
		End Try
	End Function

End Class
End Namespace
