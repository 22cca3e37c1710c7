' Describes one record type for goods being moved: its book metadata, a positioned field template
' and three trimmed views of that template. Loading and saving records is forwarded to a
' data-access object. GetBookStructure wraps the list from GetTemplateFields in a book definition.
' The three GetOrCreateView methods start from that same list, hide or require certain fields, and
' save the result as a child of the book's registered template. Building the list can write rows
' through GetOrCreateTabEstId, and GetOrCreateHelpsMercancia separately registers lookup helps and
' import mappings keyed by the same field names.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General

Namespace BusinessLayer

    ''' <summary>
    ''' Business-layer class for this record type. Its only state is the data-access object. Every
    ''' other collaborator (book lookup, template, tab table, help and import helpers) is created
    ''' inside the method that uses it, so calls share nothing beyond what those helpers persist.
    ''' </summary>
    Public Class CLS_CartaPorteMercancia_BAL

        ''' <summary>
        ''' Version stamped on the main template in GetBookStructure. The three derived views set
        ''' their own version string instead, so changing this value does not affect them.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.5"

        ''' <summary>
        ''' Created once in the constructor and never replaced. The connection string, the book name
        ''' and all record reads and writes go through it. It is protected so a subclass overriding
        ''' GetTemplateFields can reach it.
        ''' </summary>
        Protected m_CartaPorteMercancia_DAL As DataLayer.CLS_CartaPorteMercancia_DAL

        ''' <summary>
        ''' Because the data-access object exists from construction on, BookName can be read right
        ''' away, even before any connection string is set.
        ''' </summary>
        Public Sub New()
            m_CartaPorteMercancia_DAL = New DataLayer.CLS_CartaPorteMercancia_DAL
        End Sub

        ''' <summary>
        ''' Pass-through only: the value is stored in the data-access object, not in this class.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_CartaPorteMercancia_DAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                m_CartaPorteMercancia_DAL.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Read-only here and supplied by the data-access object. This name drives every table
        ''' name, template lookup, help registration and import mapping below.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                Return m_CartaPorteMercancia_DAL.BookName
            End Get
        End Property

        ''' <summary>
        ''' Assembles the book definition needed to register this record type: book info, a template
        ''' carrying the full field list, the assembly name passed in unchanged, and a namespace
        ''' label.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                ' The label is the book name with "Book " in front, so a book named X gives "Book
                ' X".
                Dim [nameSpace] As String = String.Format("Book {0}", BookName)

                Dim bInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                bInfo.Name = BookName
                bInfo.Description = "Información de los bienes o mercancías que se trasladan en los distintos medios de transporte."
                bInfo.HeaderTableName = BookName
                ' The header table takes the book name and the detail table adds DET, so a book X
                ' pairs table X with XDET. Renaming the book renames both tables together.
                bInfo.DetailTableName = BookName & "DET"
                bInfo.Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active

                Dim bTemplate As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
                bTemplate.Version = TemplateVersion
                bTemplate.Description = BookName
                ' Goes through the overridable field builder, so a subclass override also changes
                ' the registered template. Building the list may create link rows via
                ' GetOrCreateTabEstId.
                bTemplate.Fields = GetTemplateFields()

                Dim bs As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bInfo, [nameSpace], bTemplate)
                Return bs
            Catch ex As Exception
                Dim msg As String = String.Format("GetBookStructure: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the complete, ordered field list for the record template. Order matters:
        ''' TabIndex, and Coord_Y for a few hidden fields, are computed from how many fields were
        ''' already added. Inserting or removing a field therefore shifts every later value. The
        ''' view builders call this method through Me, so an override feeds them too.
        ''' </summary>
        Public Overridable Function GetTemplateFields() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' A new collection with new field objects is made on every call. That lets each view
            ' builder edit its own copy without touching the template registered by
            ' GetBookStructure.
            Dim flds As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ''Campos de cabeza armados de izquerda a derecha y de arriba a abajo
            ''-------------------------------------------------------------------

            'Renglón 1

            Dim fld As New CLS_Template_Fields
            ' Each field gets a caption (Description), a section code, a type code and a stored
            ' name (FieldName). FieldName is the exact string that the help registrations, import
            ' mappings and view builders match on.
            fld.Description = "Clave"
            ' 'E' is used for every positioned field. Only four fields near the end use 'D', and
            ' those get no coordinates.
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            ' TabIndex is four times the number of fields already in the list. This first field
            ' gets 0, the next gets 4, Cantidad gets 12, and ComprobanteId, the 55th and last
            ' field, gets 216.
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "Clave"
            ' Coordinates are absolute. Visible rows step by 21 (5, 26, 47), and columns sit
            ' mostly at 5, 240, 485, 725 and 965.
            fld.Coord_X = 5
            fld.Coord_Y = 5
            fld.Width = 102
            ' Only eight fields are mandatory in the base template: the first four, PesoEnKg,
            ' CantidadTransporta, IDOrigen and IDDestino. The view builders change this flag for
            ' specific fields.
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Bienes Transport."
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "BienesTransportados"
            fld.Coord_X = 240
            fld.Coord_Y = 5
            fld.Width = 102
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Clave Unidad"
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "ClaveUnidad"
            fld.Coord_X = 5
            fld.Coord_Y = 26
            fld.Width = 102
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Cantidad"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            ' Numeric fields also get a Letter. The letters are distinct across the list and run
            ' from A to O, with K given to the detail field CantidadTransporta near the end.
            fld.Letter = "A"
            fld.FieldName = "Cantidad"
            fld.Coord_X = 5
            fld.Coord_Y = 47
            fld.Width = 102
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Descripción"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            ' Length is set only on TEXTO fields, where it caps the stored text; fields of the
            ' other types leave it unset.
            fld.Length = 1000
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "Descripcion"
            fld.Coord_X = 485
            fld.Coord_Y = 5
            fld.Width = 350
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Unidad"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 100
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "Unidad"
            fld.Coord_X = 240
            fld.Coord_Y = 26
            fld.Width = 350
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Peso (Kg)"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "B"
            fld.FieldName = "PesoEnKg"
            fld.Coord_X = 240
            fld.Coord_Y = 47
            fld.Width = 112
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Valor Merc."
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "C"
            fld.FieldName = "ValorMercancia"
            fld.Coord_X = 965
            fld.Coord_Y = 47
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Clave STCC"
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "ClaveSTCC"
            fld.Coord_X = 965
            fld.Coord_Y = 5
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Dimensiones"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "Dimensiones"
            fld.Coord_X = 725
            fld.Coord_Y = 26
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Moneda"
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "Moneda"
            fld.Coord_X = 725
            fld.Coord_Y = 47
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Material Peligroso"
            fld.SectionType = "E"c
            fld.FieldType = "SINO"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "MaterialPeligroso"
            ' This SINO field is the only one given a default, and that default is the string
            ' "False", not a Boolean.
            fld.DefaultValue = "False"
            fld.Coord_X = 5
            fld.Coord_Y = 89
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Clave Mat. Pelig."
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "CveMaterialPeligroso"
            fld.Coord_X = 245
            fld.Coord_Y = 89
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Embalaje"
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "Embalaje"
            fld.Coord_X = 5
            fld.Coord_Y = 110
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Desc. Embalaje"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 150
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DescripcionEmbalaje"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Fracción Arancelaria"
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "FraccionArancelaria"
            fld.Coord_X = 5
            fld.Coord_Y = 152
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "UUID Comercio Ext."
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "UUIDComercioExterior"
            fld.Coord_X = 240
            fld.Coord_Y = 152
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Sector COFEPRIS"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 150
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "SectorCOFEPRIS"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            ' From here through DescripcionMateria, every field carries Hide = True and shares
            ' position 240,110 with DescripcionEmbalaje. None of them is mandatory, so they add
            ' columns to the template without adding required input.
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Nombre Ingrediente Activo"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 1000
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "NombreIngredienteActivo"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Nombre Químico"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 150
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "NomQuimico"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Denominación Genérica Prod"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DenominacionGenericaProd"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Denominación Distintiva Prod"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DenominacionDistintivaProd"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Fabricante"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 240
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "Fabricante"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Fecha Caducidad"
            fld.SectionType = "E"c
            fld.FieldType = "FECHA"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "FechaCaducidad"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Lote Medicamento"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 10
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "LoteMedicamento"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Forma Farmacéutica"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "FormaFarmaceutica"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Condiciones Especiales de Transporte"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "CondicionesEspTransp"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Registro Sanitario Folio Autorización"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 15
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "RegistroSanitarioFolioAutorizacion"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Permiso Importación"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 6
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "PermisoImportacion"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Folio Importación VUCEM"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 25
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "FolioImpoVUCEM"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Número CAS"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 15
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "NumCAS"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Razón Social Empresa Importadora"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 80
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "RazonSocialEmpImp"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Número Registro Sanitario Plaguicidas COFEPRIS"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 60
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "NumRegSanPlagCOFEPRIS"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Datos Fabricante"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 600
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DatosFabricante"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Datos Formulador"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 600
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DatosFormulador"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "DatosMaquilador"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 600
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DatosMaquilador"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Uso Autorizado"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 1000
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "UsoAutorizado"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Tipo Materia"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "TipoMateria"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Descripción Materia"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 50
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DescripcionMateria"
            fld.Coord_X = 240
            fld.Coord_Y = 110
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            ' The unit, weight and piece fields occupy rows at Y 194, 215 and 236. All three views
            ' hide these again and clear their mandatory flag.
            fld.Description = "Unidad Peso"
            fld.SectionType = "E"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "DetUnidadPeso"
            fld.Coord_X = 5
            fld.Coord_Y = 194
            fld.Width = 92
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Peso Bruto"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "D"
            fld.FieldName = "DetPesoBruto"
            fld.Coord_X = 5
            fld.Coord_Y = 215
            fld.Width = 92
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Peso Neto"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "E"
            fld.FieldName = "DetPesoNeto"
            fld.Coord_X = 240
            fld.Coord_Y = 215
            fld.Width = 92
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Peso Tara"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "F"
            fld.FieldName = "DetPesoTara"
            fld.Coord_X = 240
            fld.Coord_Y = 194
            fld.Width = 92
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Núm. Piezas"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "G"
            fld.FieldName = "DetNumPiezas"
            fld.Coord_X = 5
            fld.Coord_Y = 236
            fld.Width = 92
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "OperacionBookId"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "H"
            fld.FieldName = "OperacionBookId"
            fld.Coord_X = 5
            ' The Y position here is 5 plus 21 per field already added instead of a fixed row.
            ' With 44 fields before this one it lands at 929, and OperacionId and CartaPorteId
            ' follow at 950 and 971. Adding a field above moves all of them down.
            fld.Coord_Y = 5 + (flds.Count * 21)
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "OperacionId"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "I"
            fld.FieldName = "OperacionId"
            fld.Coord_X = 5
            fld.Coord_Y = 5 + (flds.Count * 21)
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "CartaPorteId"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "J"
            fld.FieldName = "CartaPorteId"
            fld.Coord_X = 5
            fld.Coord_Y = 5 + (flds.Count * 21)
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Pedimentos"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "L"
            fld.FieldName = "PedimentosId"
            fld.Coord_X = 5
            fld.Coord_Y = 307
            ' LinkToBook is the id of a tab-table row for the related book. GetOrCreateTabEstId
            ' finds or creates that row using the BookName of a fresh instance of the related
            ' class, and returns 0 when that book is not registered. Since this runs on every call
            ' to GetTemplateFields, building the list can write to the database.
            fld.LinkToBook = GetOrCreateTabEstId((New CLS_CartaPortePedimento_BAL).BookName)
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Guías de Identif."
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "M"
            fld.FieldName = "GuiasIdentificacionId"
            fld.Coord_X = 240
            fld.Coord_Y = 307
            ' Unlike the other two linked fields, this one is left visible.
            fld.LinkToBook = GetOrCreateTabEstId((New CLS_CartaPorteGuiaIdentificacion_BAL).BookName)
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Documentacion Aduaneras"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "N"
            fld.FieldName = "DocumentacionAduanerasId"
            fld.Coord_X = 240
            fld.Coord_Y = 307
            fld.LinkToBook = GetOrCreateTabEstId((New CLS_CartaPorteDocumentacionAduanera_BAL).BookName)
            fld.Hide = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Cantidad Transporta"
            ' The four 'D' fields get no coordinates. CantidadTransporta also gets no TabIndex,
            ' yet it still counts, so the three fields after it get 204, 208 and 212 and the value
            ' 200 is never used.
            fld.SectionType = "D"c
            fld.FieldType = "NUMERO"
            fld.Letter = "K"
            fld.FieldName = "CantidadTransporta"
            fld.Width = 112
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "ID Origen"
            fld.SectionType = "D"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "IDOrigen"
            fld.Width = 112
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "ID Destino"
            fld.SectionType = "D"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "IDDestino"
            fld.Width = 112
            fld.isMandatory = True
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "Clave Transporte"
            fld.SectionType = "D"c
            fld.FieldType = "CLAVE"
            fld.TabIndex = flds.Count * 4
            fld.FieldName = "CveTransporte"
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields()
            fld.Description = "ComprobanteId"
            fld.SectionType = "E"c
            fld.FieldType = "NUMERO"
            fld.TabIndex = flds.Count * 4
            fld.Letter = "O"
            fld.FieldName = "ComprobanteId"
            fld.Coord_X = 5
            ' ComprobanteId is appended after the 'D' fields but is itself an 'E' field. Its Y
            ' follows the counting rule: 54 fields precede it, giving 5 + 54 × 21 = 1139.
            fld.Coord_Y = 5 + (flds.Count * 21)
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            ' The returned list holds 55 fields in insertion order.
            Return flds
        End Function

        ''' <summary>
        ''' Record reads are straight delegations to the data-access object; nothing is validated or
        ''' cached in this layer.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.CLS_CartaPorteMercancia_Info
            Return m_CartaPorteMercancia_DAL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Maps an already loaded header row to the entity; the row must match what the data-access
        ''' object expects.
        ''' </summary>
        Public Function GetEntityHeader(ByVal row As DataRow) As EntityObjects.CLS_CartaPorteMercancia_Info
            Return m_CartaPorteMercancia_DAL.GetEntityHeader(row)
        End Function

        ''' <summary>
        ''' Maps a detail row to the record's nested quantity entity, which pairs with the 'D'
        ''' section fields of the template.
        ''' </summary>
        Public Function GetEntityDetail(ByVal row As DataRow) As EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
            Return m_CartaPorteMercancia_DAL.GetEntityDetail(row)
        End Function

        ''' <summary>
        ''' Inserts or updates depending on Id. It returns a record id, or 0 when an update affects
        ''' no rows.
        ''' </summary>
        Public Function Save(ByVal EntityObject As EntityObjects.CLS_CartaPorteMercancia_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        ' Id 0 marks a record that has never been saved; in that case the result
                        ' is whatever Insert returns.
                        If .Id = 0 Then
                            Return m_CartaPorteMercancia_DAL.Insert(EntityObject)
                        Else
                            ' Update reports an affected-row count. With Id 15 and one row
                            ' changed, the method returns 15; with no row affected, it returns 0.
                            Return If(m_CartaPorteMercancia_DAL.Update(EntityObject) > 0, .Id, 0)
                        End If
                    End With
                Else
                    ' A Nothing argument raises here, but the Catch below re-wraps it, so the
                    ' caller sees the same text prefixed with "Save: ".
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                ' Both validation and data-access failures arrive as a plain Exception whose
                ' message starts with the method name.
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Registers lookup helps and import mappings for this book, using FieldName strings that
        ''' must match GetTemplateFields exactly. A renamed field would leave its help or mapping
        ''' pointing at the old name.
        ''' </summary>
        Public Sub GetOrCreateHelpsMercancia()
            Try
                Dim ayuda As New CLS_Funciones
                ' Each list names columns of the help source. Casing differs between sources
                ' (Clave versus CLAVE) and is passed exactly as written.
                Dim flds As New ArrayList From {"Clave", "Descripcion", "MaterialPeligroso"}
                ' Arguments are book, source, caption, target field, columns, then two empty
                ' strings and 0. Every help registered here uses that same tail.
                ayuda.GetOrCreateHelpFields(BookName, "eMercancia", "CartaPorte-Mercancias", "Clave", flds, "", "", 0)

                flds = New ArrayList From {"CLAVE", "DESCRIPCION", "MATERIAL_PELIGROSO"}
                ayuda.GetOrCreateHelpFields(BookName, "c_ClaveProdServCP", "Bienes-Transportados", "BienesTransportados", flds, "", "", 0)

                flds = New ArrayList From {"Clave", "Nombre"}
                ayuda.GetOrCreateHelpFields(BookName, "CFDIClaveUnidad", "Clave-Unidad", "ClaveUnidad", flds, "", "", 0)

                flds = New ArrayList From {"Clave", "Descripcion"}
                ayuda.GetOrCreateHelpFields(BookName, "CFDIMoneda", "Moneda", "Moneda", flds, "", "", 0)

                flds = New ArrayList From {"CLAVE", "DESCRIPCION"}
                ayuda.GetOrCreateHelpFields(BookName, "c_MaterialPeligroso", "Materiales-Peligrosos", "CveMaterialPeligroso", flds, "", "", 0)

                flds = New ArrayList From {"CLAVE", "DESCRIPCION"}
                ayuda.GetOrCreateHelpFields(BookName, "c_TipoEmbalaje", "Tipo-de-Embalaje", "Embalaje", flds, "", "", 0)

                ' IDOrigen and IDDestino are registered separately against the same source and
                ' columns, one registration per target field.
                flds = New ArrayList From {"IDUbicacion", "RFC", "Nombre"}
                ayuda.GetOrCreateHelpFields(BookName, "eUbicaciones", "Ubicación", "IDOrigen", flds, "", "", 0)

                flds = New ArrayList From {"IDUbicacion", "RFC", "Nombre"}
                ayuda.GetOrCreateHelpFields(BookName, "eUbicaciones", "Ubicación", "IDDestino", flds, "", "", 0)

                ' A second instance of the same helper class handles the import mappings; the two
                ' instances share no state here.
                Dim Funciones As New CLS_Funciones

                ' Both name arguments are identical in every mapping call, and only this first
                ' mapping, for Clave, passes True as the last argument.
                Funciones.GetOrCreateDocumentImport("Clave", "Clave", BookName, "eMercancia", True)
                ' Sixteen columns are mapped in all. Visible fields such as Cantidad, PesoEnKg,
                ' ValorMercancia and FraccionArancelaria are not among them.
                Funciones.GetOrCreateDocumentImport("BienesTransportados", "BienesTransportados", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("ClaveSTCC", "ClaveSTCC", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("Descripcion", "Descripcion", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("ClaveUnidad", "ClaveUnidad", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("Unidad", "Unidad", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("MaterialPeligroso", "MaterialPeligroso", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("CveMaterialPeligroso", "CveMaterialPeligroso", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("Embalaje", "Embalaje", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("DescripcionEmbalaje", "DescripcionEmbalaje", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("Moneda", "Moneda", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("DetUnidadPeso", "DetUnidadPeso", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("DetPesoBruto", "DetPesoBruto", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("DetPesoNeto", "DetPesoNeto", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("DetPesoTara", "DetPesoTara", BookName, "eMercancia", False)
                Funciones.GetOrCreateDocumentImport("DetNumPiezas", "DetNumPiezas", BookName, "eMercancia", False)


            Catch ex As Exception
                ' Any helper failure stops the remaining registrations and is re-raised with the
                ' method name in front of the message.
                Throw New Exception(String.Format("GetOrCreateHelpsMercancia: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Returns the id of the tab-table row representing a book, creating the row on first use.
        ''' It is Shared because it uses no instance state, and GetTemplateFields calls it once per
        ''' linked field.
        ''' </summary>
        Private Shared Function GetOrCreateTabEstId(bookname As String) As Integer
            Try
                Dim bk As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                ' A bookId of 0 or less counts as not found. The method then returns 0 without
                ' creating anything, which leaves the calling field's LinkToBook at 0.
                Dim bookId As Integer = bk.GetId(bookname)
                If bookId > 0 Then
                    Dim tabEstInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    ' The lookup code is the fixed prefix plus the book id, so book id 12 gives
                    ' NUM_PLLA12. The description and table name both take the book name.
                    tabEstInfo.Code = String.Format("NUM_PLLA{0}", bookId)
                    tabEstInfo.Description = bookname
                    tabEstInfo.TableName = bookname

                    Dim tabestDal As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST
                    ' When the search returns rows, the first row's id is used, so duplicate rows
                    ' do not cause an error.
                    Dim tabEst = tabestDal.FindBy(tabEstInfo)
                    If Not tabEst Is Nothing AndAlso tabEst.Count > 0 Then
                        Return tabEst(0).Id
                    Else
                        ' When there is no match or the search yields Nothing, a row is inserted
                        ' and Insert's result is returned as the id.
                        Return tabestDal.Insert(tabEstInfo)
                    End If
                Else
                    Return 0
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateTabEstId: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' National view. It starts from a fresh base list, hides twelve fields (the weight and
        ''' piece fields, the identifiers, ClaveSTCC, FraccionArancelaria, DetUnidadPeso,
        ''' Dimensiones and UUIDComercioExterior) and clears their mandatory flag. Any other field
        ''' keeps its base settings.
        ''' </summary>
        Private Function GetTemplateFieldsCartaPorteATFMercanciaNacional() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim flds As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = Me.GetTemplateFields()
            For Each fld As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In flds
                Select Case fld.FieldName
                    ' Matching is by exact FieldName, so a field renamed in GetTemplateFields
                    ' would no longer match here and would keep its base settings.
                    Case "DetPesoBruto", "DetPesoNeto", "DetPesoTara", "DetNumPiezas", "OperacionId", "OperacionBookId", "CartaPorteId",
                        "ClaveSTCC", "FraccionArancelaria", "DetUnidadPeso", "Dimensiones", "UUIDComercioExterior"
                        ' Hiding and un-requiring go together so a hidden field is never left
                        ' mandatory. For the identifier fields, which are already hidden in the
                        ' base list, only the mandatory flag changes.
                        fld.Hide = True
                        fld.isMandatory = False
                End Select
            Next
            Return flds
        End Function

        ''' <summary>
        ''' Creates or updates the national view as a child template of the book's main template and
        ''' returns what Save returns. It reads the book's Id and TemplateId, so the book must be
        ''' findable under BookName.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFMercanciaNacional() As Integer
            Try
                Dim bUtil As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = bUtil.GetBook(BookName)

                ' Loads a template by its description key. A ParentTemplate of 0 or less is taken
                ' to mean no saved view exists, and a blank template replaces the loaded one.
                Dim TemplateATF As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template(Me.DefaultView_CP_ATF_MER_NAC)
                If TemplateATF.ParentTemplate <= 0 Then
                    TemplateATF = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template
                End If
                TemplateATF.BookId = bInfo.Id
                ' Setting ParentTemplate to the book's template id is what lets the check above
                ' recognise a saved view on the next call. Repeat calls then update the existing
                ' view instead of adding another, as long as that id is positive.
                TemplateATF.ParentTemplate = bInfo.TemplateId
                ' Views carry their own version string, independent of TemplateVersion.
                TemplateATF.Version = "1.0.0.0"
                TemplateATF.Description = Me.DefaultView_CP_ATF_MER_NAC
                TemplateATF.Fields = GetTemplateFieldsCartaPorteATFMercanciaNacional()
                ' The field list is rebuilt on every call, so the saved view reflects the current
                ' GetTemplateFields plus this view's changes.
                Return TemplateATF.Save()
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaNacional: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' These values are passed to the template constructor for lookup and stored as
        ''' Description. Changing one means the next GetOrCreate call no longer finds the view saved
        ''' under the old value.
        ''' </summary>
        Public Const DefaultView_CP_ATF_MER_NAC As String = "CP_ATF_MER_NAC"
        Public Const DefaultView_CP_ATF_MER_INT_ENT As String = "CP_ATF_MER_INT_ENT"
        Public Const DefaultView_CP_ATF_MER_INT_SAL As String = "CP_ATF_MER_INT_SAL"

        ''' <summary>
        ''' International inbound view. It hides the same fields as the national view except
        ''' FraccionArancelaria, which stays visible and becomes mandatory; UUIDComercioExterior is
        ''' still hidden.
        ''' </summary>
        Private Function GetTemplateFieldsCartaPorteATFMercanciaInternacionalEntrada() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim flds As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = Me.GetTemplateFields()
            For Each fld As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In flds
                Select Case fld.FieldName
                    Case "DetPesoBruto", "DetPesoNeto", "DetPesoTara", "DetNumPiezas", "OperacionId", "OperacionBookId", "CartaPorteId",
                        "ClaveSTCC", "DetUnidadPeso", "Dimensiones", "UUIDComercioExterior"
                        fld.Hide = True
                        fld.isMandatory = False
                    ' Hide is not touched here, so the field keeps the base template's visibility
                    ' and only becomes required.
                    Case "FraccionArancelaria"
                        fld.isMandatory = True
                End Select
            Next
            Return flds
        End Function

        ''' <summary>
        ''' International outbound view. It works like the inbound view but also keeps
        ''' UUIDComercioExterior and makes it mandatory, so only ten fields are hidden.
        ''' </summary>
        Private Function GetTemplateFieldsCartaPorteATFMercanciaInternacionalSalida() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim flds As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = Me.GetTemplateFields()
            For Each fld As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In flds
                Select Case fld.FieldName
                    Case "DetPesoBruto", "DetPesoNeto", "DetPesoTara", "DetNumPiezas", "OperacionId", "OperacionBookId", "CartaPorteId",
                        "ClaveSTCC", "DetUnidadPeso", "Dimensiones"
                        fld.Hide = True
                        fld.isMandatory = False
                    ' Both fields keep their base visibility and become required in this view
                    ' only.
                    Case "FraccionArancelaria",
                        "UUIDComercioExterior"
                        fld.isMandatory = True
                End Select
            Next
            Return flds
        End Function

        ''' <summary>
        ''' Same get-or-create sequence as the national view, keyed by the inbound description and
        ''' using the inbound field list.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFMercanciaInternacionalEntrada() As Integer
            Try
                Dim bUtil As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = bUtil.GetBook(BookName)

                Dim TemplateATF As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template(Me.DefaultView_CP_ATF_MER_INT_ENT)
                If TemplateATF.ParentTemplate <= 0 Then
                    TemplateATF = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template
                End If
                TemplateATF.BookId = bInfo.Id
                TemplateATF.ParentTemplate = bInfo.TemplateId
                TemplateATF.Version = "1.0.0.0"
                TemplateATF.Description = Me.DefaultView_CP_ATF_MER_INT_ENT
                TemplateATF.Fields = GetTemplateFieldsCartaPorteATFMercanciaInternacionalEntrada()
                Return TemplateATF.Save()
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaInternacionalEntrada: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same sequence again for the outbound view. The three methods differ only in the
        ''' description key and the field-list builder, so any change to the shared steps has to be
        ''' made in all three.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFMercanciaInternacionalSalida() As Integer
            Try
                Dim bUtil As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = bUtil.GetBook(BookName)

                Dim TemplateATF As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template(Me.DefaultView_CP_ATF_MER_INT_SAL)
                If TemplateATF.ParentTemplate <= 0 Then
                    TemplateATF = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template
                End If
                TemplateATF.BookId = bInfo.Id
                TemplateATF.ParentTemplate = bInfo.TemplateId
                TemplateATF.Version = "1.0.0.0"
                TemplateATF.Description = Me.DefaultView_CP_ATF_MER_INT_SAL
                TemplateATF.Fields = GetTemplateFieldsCartaPorteATFMercanciaInternacionalSalida()
                Return TemplateATF.Save()
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaInternacionalSalida: {0}", ex.Message))
            End Try
        End Function
    End Class

End Namespace
