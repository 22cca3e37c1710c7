' Defines a record book of transported goods and hands entity loading and saving to its
' data-access object. GetBookStructure pairs the book's info (a header table named after the book
' plus a detail table with a "DET" suffix) with a template built by GetTemplateFields. That
' template has 32 fields, two of which link to the pedimento and guía books through
' GetOrCreateTabEstId. GetOrCreateHelpsMercancia registers lookup helps and bulk-import mappings
' for those field names. Three view builders start from the same field list, change which fields
' are hidden or required, and save the result as a child template. They depend on GetBook finding
' this book's record, so it must be registered first.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General

Namespace BusinessLayer

	Public Class CLS_CartaPorteMercancia_BAL

#Region " Atributos "
		Public Const TemplateVersion As String = "1.0.0.2"
		''' <summary>
		''' Created in the constructor, so every property and data method can use it as soon as the
		''' object exists; protected so subclasses share the same instance.
		''' </summary>
		Protected m_CartaPorteMercancia_DAL As CLS_CartaPorteMercancia_DAL
		''' <summary>
		''' Each of these three names is used both to load an existing view template and as the
		''' description saved on it, so renaming one makes the builder stop finding the view it
		''' saved before.
		''' </summary>
		Public Const DefaultView_CP_ATF_MER_NAC As String = "CP_ATF_MER_NAC"
		Public Const DefaultView_CP_ATF_MER_INT_ENT As String = "CP_ATF_MER_INT_ENT"
		Public Const DefaultView_CP_ATF_MER_INT_SAL As String = "CP_ATF_MER_INT_SAL"
#End Region

#Region " Propiedades "

		'exposición de la propiedad de la clase de acceso a datos 
		Public Property ConnectionString() As String
			Get
				' Both properties pass straight through to the data-access object; setting the
				' connection string here changes it for every later data call made through this
				' class.
				Return Me.m_CartaPorteMercancia_DAL.ConnectionString
			End Get
			Set(ByVal value As String)
				Me.m_CartaPorteMercancia_DAL.ConnectionString = value
			End Set
		End Property 'ConnectionString

		Public ReadOnly Property BookName As String
			Get
				Return Me.m_CartaPorteMercancia_DAL.BookName
			End Get
		End Property 'BookName


#End Region

#Region " Metodos "

		'constructor de la clase
		Sub New()
			'creando la clase de acceso a datos
			Me.m_CartaPorteMercancia_DAL = New CLS_CartaPorteMercancia_DAL()
		End Sub

		''' <summary>
		''' Builds the structure only in memory, but GetTemplateFields may read or insert TabEst
		''' rows while it runs. Any failure is printed to the console and rethrown with a
		''' "GetBookStructure: " prefix.
		''' </summary>
		Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
			Try
				' For example, a book named "X" gets the description "Book X" and the detail table
				' name "XDET".
				Dim sDescription As String = String.Format("Book {0}", Me.BookName)

				'inicializar la información del libro
				Dim oBookInfo As New CLS_BookInfo With {
							.Name = Me.BookName,
							.Description = "Información de los bienes o mercancías que se trasladan en los distintos medios de transporte.",
							.HeaderTableName = Me.BookName,
							.DetailTableName = Me.BookName & "DET",
							.Status = CLS_BookInfo.eStatus.Active
						}

				'inicializar el template del libro
				Dim oBookTemplate As New CLS_Template With {
							.Version = TemplateVersion,
							.Description = Me.BookName,
							.Fields = Me.GetTemplateFields
						}

				Return New CLS_BookStructure(AssemblyName, oBookInfo, sDescription, oBookTemplate)

			Catch ex As Exception
				Dim sMessage As String = String.Format("GetBookStructure: {0}", ex.Message)
				Console.WriteLine(sMessage)
				Throw New Exception(sMessage)
			End Try
		End Function

		''' <summary>
		''' Overridable, and every view builder calls it through Me, so an override changes the base
		''' list that all three views edit.
		''' </summary>
		Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
			' Each field's TabIndex is oFields.Count * 4, read before that field is added, so it
			' equals its position times four: Clave gets 0, BienesTransportados 4, Cantidad 12.
			' Inserting a field in the middle shifts the tab order of every field after it.
			Dim oFields As New CLS_Template_Field_Collection
			Dim oField As CLS_Template_Fields

			'Clave: Field(0)
			oField = New CLS_Template_Fields With {
					.Description = "Clave",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "Clave",
					.Coord_X = 5,
					.Coord_Y = 5,
					.Width = 102,
					.isMandatory = True
				}
			oFields.Add(oField)

			'Bienes Transportados: Field(1)
			oField = New CLS_Template_Fields With {
					.Description = "Bienes Transport.",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "BienesTransportados",
					.Coord_X = 240,
					.Coord_Y = 5,
					.Width = 102,
					.isMandatory = True
				}
			oFields.Add(oField)

			'Clave Unidad: Field(2)
			oField = New CLS_Template_Fields With {
					.Description = "Clave Unidad",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "ClaveUnidad",
					.Coord_X = 5,
					.Coord_Y = 26,
					.Width = 102,
					.isMandatory = True
				}
			oFields.Add(oField)

			'Cantidad: CP:Field(3)
			oField = New CLS_Template_Fields With {
					.Description = "Cantidad",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "A",
					.FieldName = "Cantidad",
					.Coord_X = 5,
					.Coord_Y = 47,
					.Width = 102,
					.isMandatory = True
				}
			' Numeric fields also receive a Letter. They run from A on Cantidad through J on
			' CartaPorteId, then L and M on the two linked fields, K on CantidadTransporta and N
			' on ComprobanteId.
			oFields.Add(oField)

			'Descripcion: Field(4)
			oField = New CLS_Template_Fields With {
					.Description = "Descripción",
					.SectionType = "E"c,
					.FieldType = "TEXTO",
					.Length = 1000,
					.TabIndex = oFields.Count * 4,
					.FieldName = "Descripcion",
					.Coord_X = 485,
					.Coord_Y = 5,
					.Width = 350
				}
			oFields.Add(oField)

			'Unidad: Field(5)
			oField = New CLS_Template_Fields With {
					.Description = "Unidad",
					.SectionType = "E"c,
					.FieldType = "TEXTO",
					.Length = 100,
					.TabIndex = oFields.Count * 4,
					.FieldName = "Unidad",
					.Coord_X = 240,
					.Coord_Y = 26,
					.Width = 350
				}
			oFields.Add(oField)

			'PesoEnKg: Field(6)
			oField = New CLS_Template_Fields With {
					.Description = "Peso (Kg)",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "B",
					.FieldName = "PesoEnKg",
					.Coord_X = 240,
					.Coord_Y = 47,
					.Width = 112,
					.isMandatory = True
				}
			oFields.Add(oField)

			'Valor Mercancia: Field(7)
			oField = New CLS_Template_Fields With {
					.Description = "Valor Merc.",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "C",
					.FieldName = "ValorMercancia",
					.Coord_X = 965,
					.Coord_Y = 47,
					.Width = 112
				}
			oFields.Add(oField)

			'Clave STCC: Field(8)
			oField = New CLS_Template_Fields With {
					.Description = "Clave STCC",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "ClaveSTCC",
					.Coord_X = 965,
					.Coord_Y = 5,
					.Width = 112
				}
			oFields.Add(oField)

			'Dimensiones: Field(9)
			oField = New CLS_Template_Fields With {
					.Description = "Dimensiones",
					.SectionType = "E"c,
					.FieldType = "TEXTO",
					.Length = 50,
					.TabIndex = oFields.Count * 4,
					.FieldName = "Dimensiones",
					.Coord_X = 725,
					.Coord_Y = 26,
					.Width = 112
				}
			oFields.Add(oField)

			'Moneda: Field(10)
			oField = New CLS_Template_Fields With {
					.Description = "Moneda",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "Moneda",
					.Coord_X = 725,
					.Coord_Y = 47,
					.Width = 112
				}
			oFields.Add(oField)

			'Material Peligroso: Field(11)
			oField = New CLS_Template_Fields With {
					.Description = "Material Peligroso",
					.SectionType = "E"c,
					.FieldType = "SINO",
					.TabIndex = oFields.Count * 4,
					.FieldName = "MaterialPeligroso",
					.DefaultValue = "False",
					.Coord_X = 5,
					.Coord_Y = 89,
					.Width = 112
				}
			' MaterialPeligroso is the only yes/no field, and it defaults to the text "False".
			oFields.Add(oField)

			'Clave Mat. Pelig: Field(12)
			oField = New CLS_Template_Fields With {
					.Description = "Clave Mat. Pelig.",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "CveMaterialPeligroso",
					.Coord_X = 245,
					.Coord_Y = 89,
					.Width = 112
				}
			oFields.Add(oField)

			'Embalaje: Field(13)
			oField = New CLS_Template_Fields With {
					.Description = "Embalaje",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "Embalaje",
					.Coord_X = 5,
					.Coord_Y = 110,
					.Width = 112
				}
			oFields.Add(oField)

			'Desc. Embalaje: Field(14)
			oField = New CLS_Template_Fields With {
					.Description = "Desc. Embalaje",
					.SectionType = "E"c,
					.FieldType = "TEXTO",
					.Length = 150,
					.TabIndex = oFields.Count * 4,
					.FieldName = "DescripcionEmbalaje",
					.Coord_X = 240,
					.Coord_Y = 110,
					.Width = 112
				}
			oFields.Add(oField)

			'Fracción Arancelaria: Field(15)
			oField = New CLS_Template_Fields With {
					.Description = "Fracción Arancelaria",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "FraccionArancelaria",
					.Coord_X = 5,
					.Coord_Y = 152,
					.Width = 112
				}
			oFields.Add(oField)

			'UUID Comercio Ext: Field(16)
			oField = New CLS_Template_Fields With {
					.Description = "UUID Comercio Ext.",
					.SectionType = "E"c,
					.FieldType = "TEXTO",
					.Length = 50,
					.TabIndex = oFields.Count * 4,
					.FieldName = "UUIDComercioExterior",
					.Coord_X = 240,
					.Coord_Y = 152,
					.Width = 112
				}
			oFields.Add(oField)

			'Unidad Peso: Field(17)
			oField = New CLS_Template_Fields With {
					.Description = "Unidad Peso",
					.SectionType = "E"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "DetUnidadPeso",
					.Coord_X = 5,
					.Coord_Y = 194,
					.Width = 92
				}
			oFields.Add(oField)

			'Peso Bruto: Field(18)
			oField = New CLS_Template_Fields With {
					.Description = "Peso Bruto",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "D",
					.FieldName = "DetPesoBruto",
					.Coord_X = 5,
					.Coord_Y = 215,
					.Width = 92
				}
			oFields.Add(oField)

			'Peso Neto: Field(19)
			oField = New CLS_Template_Fields With {
					.Description = "Peso Neto",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "E",
					.FieldName = "DetPesoNeto",
					.Coord_X = 240,
					.Coord_Y = 215,
					.Width = 92
				}
			oFields.Add(oField)

			'Peso Tara: Field(20)
			oField = New CLS_Template_Fields With {
					.Description = "Peso Tara",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "F",
					.FieldName = "DetPesoTara",
					.Coord_X = 240,
					.Coord_Y = 194,
					.Width = 92
				}
			oFields.Add(oField)

			'Núm Piezas: Field(21)
			oField = New CLS_Template_Fields With {
					.Description = "Núm. Piezas",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "G",
					.FieldName = "DetNumPiezas",
					.Coord_X = 5,
					.Coord_Y = 236,
					.Width = 92
				}
			oFields.Add(oField)

			'OperacionBookId: Field(22)
			oField = New CLS_Template_Fields With {
					.Description = "OperacionBookId",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "H",
					.FieldName = "OperacionBookId",
					.Coord_X = 5,
					.Coord_Y = 5 + (oFields.Count * 21),
					.Width = 112,
					.Hide = True
				}
			' The hidden bookkeeping fields take Coord_Y from their own position, not from a fixed
			' value. OperacionBookId is added at index 22, so its Y is 5 + 22*21 = 467.
			' OperacionId follows at 488 and CartaPorteId at 509.
			oFields.Add(oField)

			'OperacionId: Field(23)
			oField = New CLS_Template_Fields With {
					.Description = "OperacionId",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "I",
					.FieldName = "OperacionId",
					.Coord_X = 5,
					.Coord_Y = 5 + (oFields.Count * 21),
					.Width = 112,
					.Hide = True
				}
			oFields.Add(oField)

			'CartaPorteId: Field(24)
			oField = New CLS_Template_Fields With {
					.Description = "CartaPorteId",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "J",
					.FieldName = "CartaPorteId",
					.Coord_X = 5,
					.Coord_Y = 5 + (oFields.Count * 21),
					.Width = 112,
					.Hide = True
				}
			oFields.Add(oField)

			'Pedimentos.Id: Field(25)
			oField = New CLS_Template_Fields With {
					.Description = "Pedimentos",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "L",
					.FieldName = "PedimentosId",
					.Coord_X = 5,
					.Coord_Y = 307,
					.LinkToBook = GetOrCreateTabEstId((New CLS_CartaPortePedimento_BAL()).BookName)
				}
			' LinkToBook holds a TabEst Id for the pedimento book, or 0 when that book is not yet
			' registered. Building this list therefore touches the database each time it is
			' called.
			oFields.Add(oField)

			'GuiasIdentificacion.Id: Field(26)
			oField = New CLS_Template_Fields With {
					.Description = "Guías de Identif.",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "M",
					.FieldName = "GuiasIdentificacionId",
					.Coord_X = 240,
					.Coord_Y = 307,
					.LinkToBook = GetOrCreateTabEstId((New CLS_CartaPorteGuiaIdentificacion_BAL()).BookName)
				}
			' Same link rule as the field above, here for the guía de identificación book. Neither
			' linked field sets a Width.
			oFields.Add(oField)

			'Cantidad Transporta: CP:Field(27)
			oField = New CLS_Template_Fields With {
					.Description = "Cantidad Transporta",
					.SectionType = "D"c,
					.FieldType = "NUMERO",
					.Letter = "K",
					.FieldName = "CantidadTransporta",
					.Width = 112,
					.isMandatory = True
				}
			' CantidadTransporta is the first "D" field and the only one without a TabIndex. None
			' of the four "D" fields has coordinates.
			oFields.Add(oField)

			'ID Origen: Cartas Porte v3.0
			oField = New CLS_Template_Fields With {
					.Description = "ID Origen",
					.SectionType = "D"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "IDOrigen",
					.Width = 112,
					.isMandatory = True
				}
			' IDOrigen sits at index 28, so its TabIndex is 112. IDDestino follows with 116 and
			' CveTransporte with 120.
			oFields.Add(oField)

			'ID Destino: Cartas Porte v3.0
			oField = New CLS_Template_Fields With {
					.Description = "ID Destino",
					.SectionType = "D"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "IDDestino",
					.Width = 112,
					.isMandatory = True
				}
			oFields.Add(oField)

			'CveTransporte: Field(30)
			oField = New CLS_Template_Fields With {
					.Description = "Clave Transporte",
					.SectionType = "D"c,
					.FieldType = "CLAVE",
					.TabIndex = oFields.Count * 4,
					.FieldName = "CveTransporte",
					.Width = 112
				}
			oFields.Add(oField)

			'ComprobanteId: Field(31)
			oField = New CLS_Template_Fields With {
					.Description = "ComprobanteId",
					.SectionType = "E"c,
					.FieldType = "NUMERO",
					.TabIndex = oFields.Count * 4,
					.Letter = "N",
					.FieldName = "ComprobanteId",
					.Coord_X = 5,
					.Coord_Y = 5 + (oFields.Count * 21),
					.Width = 112,
					.Hide = True
				}
			' ComprobanteId returns to section "E" after the "D" fields. At index 31 it gets
			' Coord_Y 5 + 31*21 = 656 and TabIndex 124.
			oFields.Add(oField)

			' The list always holds 32 fields in this order. The view builders find fields by
			' FieldName, not by position.
			Return oFields
		End Function

		''' <summary>
		''' Loads one goods record by Id through the data-access object. No validation is done here.
		''' </summary>
		Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteMercancia_Info
			Return Me.m_CartaPorteMercancia_DAL.GetEntityObject(Id)

		End Function

		''' <summary>
		''' Maps a header row to the entity. The detail mapping below returns a CantidadTransporta
		''' item, matching the CantidadTransporta detail field in the template.
		''' </summary>
		Public Function GetEntityHeader(ByVal row As DataRow) As CLS_CartaPorteMercancia_Info
			Return Me.m_CartaPorteMercancia_DAL.GetEntityHeader(row)
		End Function

		Public Function GetEntityDetail(ByVal row As DataRow) As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
			Return Me.m_CartaPorteMercancia_DAL.GetEntityDetail(row)

		End Function

		'funcion para guardar una entidad de informacion (Insert/Update)
		Public Function Save(ByVal EntityObject As CLS_CartaPorteMercancia_Info) As Integer
			' Id 0 means insert, and the data layer's Insert result is returned as is. Any other
			' Id is updated. The method returns that same Id when Update reports a value above 0,
			' and 0 otherwise, so callers should treat 0 as nothing saved.
			Try

				If Not EntityObject Is Nothing Then
					With EntityObject
						'validando si es insert o update
						If .Id = 0 Then
							'insertar el registro
							Return Me.m_CartaPorteMercancia_DAL.Insert(EntityObject)
						Else
							'actualizar el registro
							Dim iReturn As Integer = Me.m_CartaPorteMercancia_DAL.Update(EntityObject)
							If iReturn > 0 Then
								Return .Id
							Else
								Return 0
							End If
						End If
					End With
				Else
					' This error is raised inside the Try, so callers receive it rewrapped as
					' "Save: " plus this message, like every other failure here.
					Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
				End If

			Catch ex As Exception
				Throw New Exception(String.Format("Save: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' Registers, for this book, one lookup help per catalog-backed field and then the
		''' bulk-import mapping. Each call is get-or-create by name, so the method can be rerun.
		''' </summary>
		Public Sub GetOrCreateHelpsMercancia()
			Try
				Dim oFuncs As New CLS_Funciones
				Dim ArrFields As New ArrayList

				'Help para la tabla maestra del libro, para este caso sería la tabla eMercancia.
				'DisplayMemberField y ValueMemberField son los campos que se mostrarán en la lista de ayuda.
				'DescriptionFieldsList son los campos que se mostrarán en la descripción del ValueMemberField.
				ArrFields.Add("Clave")
				ArrFields.Add("Descripcion")
				ArrFields.Add("MaterialPeligroso")
				' Each call takes the book, the source table, a help name, the field the help
				' fills, and the columns listed before it. ArrFields is replaced with a new list
				' before every later call, so column lists never carry over.
				oFuncs.GetOrCreateHelpFields(Me.BookName, "eMercancia", "CartaPorte-Mercancias", "Clave", ArrFields, "", "", 0)

				'Help para la tabla Bienes Transportados
				ArrFields = New ArrayList
				ArrFields.Add("CLAVE")
				ArrFields.Add("DESCRIPCION")
				ArrFields.Add("MATERIAL_PELIGROSO")
				oFuncs.GetOrCreateHelpFields(Me.BookName, "c_ClaveProdServCP", "Bienes-Transportados", "BienesTransportados", ArrFields, "", "", 0)

				'Help para la tabla Unidad
				ArrFields = New ArrayList
				ArrFields.Add("Clave")
				ArrFields.Add("Nombre")
				oFuncs.GetOrCreateHelpFields(Me.BookName, "CFDIClaveUnidad", "Clave-Unidad", "ClaveUnidad", ArrFields, "", "", 0)

				'Help para la tabla moneda
				ArrFields = New ArrayList
				ArrFields.Add("Clave")
				ArrFields.Add("Descripcion")
				oFuncs.GetOrCreateHelpFields(Me.BookName, "CFDIMoneda", "Moneda", "Moneda", ArrFields, "", "", 0)

				'Help para la tabla material peligroso
				ArrFields = New ArrayList
				ArrFields.Add("CLAVE")
				ArrFields.Add("DESCRIPCION")
				oFuncs.GetOrCreateHelpFields(Me.BookName, "c_MaterialPeligroso", "Materiales-Peligrosos", "CveMaterialPeligroso", ArrFields, "", "", 0)

				'Help para la tabla Clave de Embalaje
				ArrFields = New ArrayList
				ArrFields.Add("CLAVE")
				ArrFields.Add("DESCRIPCION")
				oFuncs.GetOrCreateHelpFields(Me.BookName, "c_TipoEmbalaje", "Tipo-de-Embalaje", "Embalaje", ArrFields, "", "", 0)

				'Help para la ubicación.
				ArrFields = New ArrayList
				ArrFields.Add("IDUbicacion")
				ArrFields.Add("RFC")
				ArrFields.Add("Nombre")
				' IDOrigen and IDDestino both draw from eUbicaciones under the same help name.
				' They are registered separately because the target field differs.
				oFuncs.GetOrCreateHelpFields(Me.BookName, "eUbicaciones", "Ubicación", "IDOrigen", ArrFields, "", "", 0)

				'Help para la ubicación.
				ArrFields = New ArrayList
				ArrFields.Add("IDUbicacion")
				ArrFields.Add("RFC")
				ArrFields.Add("Nombre")
				oFuncs.GetOrCreateHelpFields(Me.BookName, "eUbicaciones", "Ubicación", "IDDestino", ArrFields, "", "", 0)

				'Creando el Importador Masivo de documentos
				Dim oFunc As New CLS_Funciones
				' Maps 16 fields to import columns of the same name from eMercancia. Clave is the
				' only call passing True. Cantidad, PesoEnKg, ValorMercancia, FraccionArancelaria
				' and the "D" fields have no mapping.
				oFunc.GetOrCreateDocumentImport("Clave", "Clave", Me.BookName, "eMercancia", True)
				oFunc.GetOrCreateDocumentImport("BienesTransportados", "BienesTransportados", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("ClaveSTCC", "ClaveSTCC", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("Descripcion", "Descripcion", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("ClaveUnidad", "ClaveUnidad", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("Unidad", "Unidad", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("MaterialPeligroso", "MaterialPeligroso", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("CveMaterialPeligroso", "CveMaterialPeligroso", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("Embalaje", "Embalaje", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("DescripcionEmbalaje", "DescripcionEmbalaje", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("Moneda", "Moneda", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("DetUnidadPeso", "DetUnidadPeso", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("DetPesoBruto", "DetPesoBruto", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("DetPesoNeto", "DetPesoNeto", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("DetPesoTara", "DetPesoTara", Me.BookName, "eMercancia", False)
				oFunc.GetOrCreateDocumentImport("DetNumPiezas", "DetNumPiezas", Me.BookName, "eMercancia", False)

			Catch ex As Exception
				Throw New Exception(String.Format("GetOrCreateHelpsMercancia: {0}", ex.Message))
			End Try
		End Sub

		''' <summary>
		''' Finds the TabEst entry whose code is "NUM_PLLA" followed by the target book's Id, and
		''' creates it when missing. Shared because it uses no instance state.
		''' </summary>
		Private Shared Function GetOrCreateTabEstId(ByVal bookname As String) As Integer
			Try
				Dim oBook As New CLS_Book
				Dim iBookId As Integer = oBook.GetId(bookname)
				' When the named book has no positive Id, nothing is looked up or inserted and 0
				' is returned, leaving the field unlinked.
				If iBookId > 0 Then 'Si ya existe el libro al que se desea relacionar
					' For example, a book with Id 17 is searched under code "NUM_PLLA17", with the
					' book name as both description and table name.
					Dim oTabEstToSearch As New CLS_TabEstInfo With {
						.Code = "NUM_PLLA" & CStr(iBookId),
						.Description = bookname,
						.TableName = bookname
						}
					Dim oTabEstDAL As New CLS_TAB_EST
					Dim lstObjTabEst As List(Of CLS_TabEstInfo) = oTabEstDAL.FindBy(oTabEstToSearch)
					If lstObjTabEst IsNot Nothing AndAlso lstObjTabEst.Count > 0 Then
						' When FindBy returns several matches, the first one's Id is used.
						Return lstObjTabEst.Item(0).Id
					Else
						' The new entry's Id is whatever Insert returns, so the next call finds
						' this row instead of inserting again.
						Return oTabEstDAL.Insert(oTabEstToSearch)
					End If
				End If
				Return 0
			Catch ex As Exception
				Throw New Exception(String.Format("GetOrCreateTabEstId: {0}", ex.Message))
			End Try
		End Function


		''' <summary>
		''' National variant: starts from a fresh full field list and hides twelve fields, including
		''' FraccionArancelaria, UUIDComercioExterior and the bookkeeping Ids.
		''' </summary>
		Private Function GetTemplateFieldsCartaPorteATFMercanciaNacional() As CLS_Template_Field_Collection
			Dim oFields As CLS_Template_Field_Collection = Me.GetTemplateFields()
			For Each oField As CLS_Template_Fields In oFields
				With oField
					Select Case .FieldName
						' Each hidden field is also made optional, so a required field can never
						' be left hidden from entry. Fields not named here keep their base
						' settings.
						Case "UUIDComercioExterior", "DetPesoBruto", "DetPesoNeto", "DetPesoTara", "DetNumPiezas", "OperacionId",
							"OperacionBookId", "CartaPorteId", "ClaveSTCC", "FraccionArancelaria", "DetUnidadPeso", "Dimensiones"
							.Hide = True
							.isMandatory = False
					End Select

				End With
			Next

			Return oFields
		End Function

		''' <summary>
		''' Inbound international variant: the same hidden set as the national one, except
		''' FraccionArancelaria stays visible and becomes mandatory.
		''' </summary>
		Private Function GetTemplateFieldsCartaPorteATFMercanciaInternacionalEntrada() As CLS_Template_Field_Collection
			Dim oFields As CLS_Template_Field_Collection = Me.GetTemplateFields()
			For Each oField As CLS_Template_Fields In oFields
				With oField
					Select Case .FieldName
						Case "UUIDComercioExterior", "DetPesoBruto", "DetPesoNeto", "DetPesoTara", "DetNumPiezas", "OperacionId",
							"OperacionBookId", "CartaPorteId", "ClaveSTCC", "DetUnidadPeso", "Dimensiones"
							.Hide = True
							.isMandatory = False
						Case "FraccionArancelaria"
							.isMandatory = True
					End Select
				End With
			Next

			Return oFields
		End Function

		''' <summary>
		''' Outbound international variant: also keeps UUIDComercioExterior visible, and requires
		''' both it and FraccionArancelaria.
		''' </summary>
		Private Function GetTemplateFieldsCartaPorteATFMercanciaInternacionalSalida() As CLS_Template_Field_Collection
			Dim oFields As CLS_Template_Field_Collection = Me.GetTemplateFields()
			For Each oField As CLS_Template_Fields In oFields
				With oField
					Select Case .FieldName
						Case "DetPesoBruto", "DetPesoNeto", "DetPesoTara", "DetNumPiezas", "OperacionId",
							"OperacionBookId", "CartaPorteId", "ClaveSTCC", "DetUnidadPeso", "Dimensiones"
							.Hide = True
							.isMandatory = False
						Case "FraccionArancelaria", "UUIDComercioExterior"
							.isMandatory = True
					End Select
				End With
			Next

			Return oFields
		End Function

		''' <summary>
		''' Saves the national view as a child template of this book's template and returns Save's
		''' result. The book must already be registered, because oBookInfo.Id is read with no check.
		''' </summary>
		Public Function GetOrCreateViewCartaPorteATFMercanciaNacional() As Integer
			Try
				Dim oBookDAL As New CLS_Book
				Dim oBookInfo As CLS_BookInfo = oBookDAL.GetBook(Me.BookName)

				' The template is built from the view name. When its ParentTemplate is not
				' positive, it is swapped for a blank template. Otherwise the loaded template is
				' kept and all its settings are overwritten.
				Dim oTemplateView As New CLS_Template(DefaultView_CP_ATF_MER_NAC)
				If oTemplateView.ParentTemplate <= 0 Then oTemplateView = New CLS_Template
				With oTemplateView
					.BookId = oBookInfo.Id
					' Ties the view to the book's main template. Description keeps the view name,
					' so the name lookup above can find this template on the next run.
					.ParentTemplate = oBookInfo.TemplateId
					.Version = "1.0.0.0"
					.Description = DefaultView_CP_ATF_MER_NAC
					.Fields = Me.GetTemplateFieldsCartaPorteATFMercanciaNacional()
					Return .Save
				End With

			Catch ex As Exception
				Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaNacional: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' Same flow as the national builder, using the inbound view name and field list.
		''' </summary>
		Public Function GetOrCreateViewCartaPorteATFMercanciaInternacionalEntrada() As Integer
			Try
				Dim oBookDAL As New CLS_Book
				Dim oBookInfo As CLS_BookInfo = oBookDAL.GetBook(Me.BookName)

				Dim oTemplateView As New CLS_Template(DefaultView_CP_ATF_MER_INT_ENT)
				If oTemplateView.ParentTemplate <= 0 Then oTemplateView = New CLS_Template
				With oTemplateView
					.BookId = oBookInfo.Id
					.ParentTemplate = oBookInfo.TemplateId
					.Version = "1.0.0.0"
					.Description = DefaultView_CP_ATF_MER_INT_ENT
					.Fields = Me.GetTemplateFieldsCartaPorteATFMercanciaInternacionalEntrada()
					Return .Save
				End With

			Catch ex As Exception
				Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaInternacionalEntrada: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' Same flow again, using the outbound view name and field list.
		''' </summary>
		Public Function GetOrCreateViewCartaPorteATFMercanciaInternacionalSalida() As Integer
			Try
				Dim oBookDAL As New CLS_Book
				Dim oBookInfo As CLS_BookInfo = oBookDAL.GetBook(Me.BookName)

				Dim oTemplateView As New CLS_Template(DefaultView_CP_ATF_MER_INT_SAL)
				If oTemplateView.ParentTemplate <= 0 Then oTemplateView = New CLS_Template
				With oTemplateView
					.BookId = oBookInfo.Id
					.ParentTemplate = oBookInfo.TemplateId
					.Version = "1.0.0.0"
					.Description = DefaultView_CP_ATF_MER_INT_SAL
					.Fields = Me.GetTemplateFieldsCartaPorteATFMercanciaInternacionalSalida()
					Return .Save
				End With

			Catch ex As Exception
				Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaInternacionalSalida: {0}", ex.Message))
			End Try
		End Function


#End Region

	End Class

End Namespace
