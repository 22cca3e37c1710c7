' Defines the location book for the carta porte: the shape of its screen template, its data
' access, and the lookup and import setup it needs. The book and template builders lay out every
' field. A business object with an inner data object carries the connection string, book name,
' reads and saves. A separate routine registers the lookup lists and import mappings against those
' same field names. A reduced view for federal road transport reuses the full field list and hides
' the station-related fields. Field names are shared keys across all these steps, so a rename must
' be made everywhere at once.
Imports MinetraCore
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports System.Reflection
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.General

Namespace BusinessLayer
''' <summary>
''' Business object for the location book. Every data operation and the book name come from the
''' single data-layer instance created in the constructor.
''' </summary>
Public Class CLS_CartaPorteUbicacion_BAL
#Region "Atributos"
    ''' <summary>
    ''' Version stamped on both the book template and the road-transport view, so both report the
    ''' same template version.
    ''' </summary>
    Public Const TemplateVersion As String = "1.0.0.0"

    ''' <summary>
    ''' Protected so derived classes can use the same data-layer instance. It is created in the
    ''' constructor and never replaced, so the properties and data methods below can use it without
    ''' a null check.
    ''' </summary>
    Protected m_CartaPorteUbicacion_DAL As CLS_CartaPorteUbicacion_DAL
#End Region 'Atributos

#Region "Propiedades"
    ''' <summary>
    ''' Define o devuelve el connectionstring utilizado para abrir la conexión a la base de datos
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property ConnectionString() As String
        Get
            ' Both accessors go straight to the data layer, so setting the connection string here
            ' changes the one the data methods use.
            Return m_CartaPorteUbicacion_DAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_CartaPorteUbicacion_DAL.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Nombre del libro al que pertenecen los objetos de negocio
    ''' </summary>
    Public ReadOnly Property BookName() As String
        Get
            ' The book name comes from the data layer. It names the header table, the detail table
            ' and the book used to register lookups, views and imports.
            Return m_CartaPorteUbicacion_DAL.BookName
        End Get
    End Property

#End Region 'Propiedades

    ''' <summary>
    ''' Creates the data-layer instance before any property or method can run. Every member of this
    ''' class depends on it.
    ''' </summary>
    Public Sub New()
        m_CartaPorteUbicacion_DAL = New CLS_CartaPorteUbicacion_DAL
    End Sub

    ''' <summary>
    ''' Genera el libro al que pertenece el objeto de negocios
    ''' </summary>
    ''' <param name="AssemblyName">Nombre de la mácro que es ejecutada</param>
    ''' <returns>CLS_BookStructure</returns>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: GetBookStructure
    ''' Fecha: 09/Nov/06
    ''' </remarks>
    Public Function GetBookStructure(ByVal AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        ' Builds the full book definition from book info plus a template whose fields come from
        ' GetTemplateFields. Because that method is Overridable, a derived class can change the
        ' layout without touching this method.
        Try
            ' The header label is the book name with "Book " in front of it.
            Dim HeaderBookName As String = String.Format("Book {0}", BookName)

            Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            oBookInfo.Name = BookName
            oBookInfo.Description = "Ubicaciones que sirven para reflejar el domicilio del origen y/o destino parcial o final que tienen los bienes o mercancías que se trasladan."
            oBookInfo.HeaderTableName = BookName
            ' The detail table name is the header table name with "DET" appended. Any table
            ' created for the details must follow this pattern.
            oBookInfo.DetailTableName = BookName & "DET"
            oBookInfo.Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Inicializado

            Dim oTemplate As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
            oTemplate.Version = TemplateVersion
            oTemplate.Description = BookName
            ' Takes a newly built field collection, so the book template and the road-transport
            ' view each get their own field objects.
            oTemplate.Fields = GetTemplateFields()

            Return (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, HeaderBookName, oTemplate))
        Catch ex As Exception
            ' On failure the caller receives a new Exception whose message is the original one
            ' prefixed with "GetBookStructure: ". The same text is also written to the console.
            Dim ErrMessage As String = String.Format("GetBookStructure: {0}", ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function

    ''' <summary>
    ''' Devuelve los campos que tendrá la plantilla de información del libro Carta Porte
    ''' </summary>
    ''' <returns>CLS_Template_Field_Collection</returns>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: GetTemplateFields
    ''' Fecha: 16/Nov/06
    ''' </remarks>
    Public Overridable Function GetTemplateFields() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        ' Lays out the form on three columns at X = 5, 260 and 500, with rows 21 units apart (86,
        ' 107; 181, 202; 273, 294, 315, 336). Every field after the first sets TabIndex to four
        ' times the number of fields already added, so tab order follows the order of the Add
        ' calls, not screen position. For example, Colonia is the 18th field: 17 are already
        ' added, so its TabIndex is 68 and it sits at (500, 294). Municipio, on the same row at
        ' (5, 294), is the 21st field and gets 80. Moving an Add block renumbers every later
        ' TabIndex.
        Dim oFields As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim oTemplate_Field As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

        'IDUbicacion_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' This first field sets no TabIndex, so it keeps the default of CLS_Template_Fields. It
        ' sits at the top-left origin (5, 5).
        oTemplate_Field.Description = "ID Ubicación"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "CLAVE"
        oTemplate_Field.FieldName = "IDUbicacion"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 5
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'TipoUbicacion_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Tipo Ubicación"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        ' The collection holds one field here, so this field gets TabIndex 4. The next field gets
        ' 8, and so on in steps of 4.
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "TipoUbicacion"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 5
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'Intermedio_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Ubic. Intermedia"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "SINO"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Intermedio"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 5
        oTemplate_Field.Width = 112
        ' The field stays in the template but is hidden and optional. Fields that never set Hide
        ' or isMandatory keep whatever default CLS_Template_Fields provides.
        oTemplate_Field.Hide = True
        oTemplate_Field.isMandatory = False
        oFields.Add(oTemplate_Field)

        'Extranjero_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Extranjero"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "SINO"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Extranjero"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 107
        oTemplate_Field.Width = 112
        ' The special function gets the string "NumRegIdTrib;ResidenciaFiscal", built by joining
        ' with a semicolon. Both entries must match the FieldName values of fields added further
        ' down, or the link breaks.
        oTemplate_Field.SpecialFunction = "Habilitar_Deshabilitar_Campos"
        oTemplate_Field.FunctionInParameters = String.Join(";", New String() {"NumRegIdTrib", "ResidenciaFiscal"})
        oFields.Add(oTemplate_Field)

        'RFC_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "RFC"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "CLAVE"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "RFC"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 86
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'Nombre_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Nombre"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        ' Length limits the text for TEXTO fields. Fields that never set it keep the default of
        ' CLS_Template_Fields.
        oTemplate_Field.Length = 254
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Nombre"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 86
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'NumRegIdTrib_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Núm. Reg. Id Trib."
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 40
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "NumRegIdTrib"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 107
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'ResidenciaFiscal_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Residencia Fiscal"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "CLAVE"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "ResidenciaFiscal"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 107
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'Estacion_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Núm. Estación"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "CLAVE"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "NumEstacion"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 181
        oTemplate_Field.Width = 112

        ' This station field sets no isMandatory, unlike its neighbours on the same rows. The
        ' road-transport view still sets it to False explicitly.
        oFields.Add(oTemplate_Field)

        'NombreEstacion_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Nombre Estación"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 50
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "NombreEstacion"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 181
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'Navegacion_Trafico_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Navegación Tráfico"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "CLAVE"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "NavegacionTrafico"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 202
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'FechaHora_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Fecha/Hora"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "FECHA"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "FechaHora"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 202
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'TipoEstacion_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Tipo Estación"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "CLAVE"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "TipoEstacion"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 181
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'Distancia_Recorrida_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Dist. Recorrida"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "NUMERO"
        oTemplate_Field.TabIndex = oFields.Count * 4
        ' Letter is set only on NUMERO fields. This one uses "D", and ComprobanteId below also
        ' uses "D".
        oTemplate_Field.Letter = "D"
        oTemplate_Field.FieldName = "DistanciaRecorrida"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 202
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        '**************************************
        'Datos de la dirección de la ubicacion
        '**************************************

        'Calle_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Calle"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 100
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Calle"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 315
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = False
        oFields.Add(oTemplate_Field)

        'NumeroExterior_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Número Exterior"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 55
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "NumeroExterior"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 315
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'NumeroInterior_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Número Interior"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 55
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "NumeroInterior"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 315
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'Colonia_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Colonia"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 120
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Colonia"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 294
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'Localidad_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Localidad"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 120
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Localidad"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 294
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'Referencia_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Referencia"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 250
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Referencia"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 336
        ' Width 366 spans the first two columns. Starting at X = 5, it ends at 371, one unit
        ' before the right edge (372) of the middle column's 112-wide boxes.
        oTemplate_Field.Width = 366
        oFields.Add(oTemplate_Field)

        'Municipio_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Municipio"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 120
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Municipio"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 294
        oTemplate_Field.Width = 112
        oFields.Add(oTemplate_Field)

        'Estado_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Estado"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 30
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Estado"
        oTemplate_Field.Coord_X = 260
        oTemplate_Field.Coord_Y = 273
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'Pais_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "País"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "CLAVE"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "Pais"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 273
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        'CodigoPostal_CP
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "Código Postal"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "TEXTO"
        oTemplate_Field.Length = 50
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.FieldName = "CodigoPostal"
        oTemplate_Field.Coord_X = 500
        oTemplate_Field.Coord_Y = 273
        oTemplate_Field.Width = 112
        oTemplate_Field.isMandatory = True
        oFields.Add(oTemplate_Field)

        '*************************
        ' Campos que pueden heredarse comumente de las operaciones
        '*************************
        'OPERACION_BOOK_ID
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' The four hidden numeric fields link a location to its operation, carta porte and
        ' voucher. They are stacked down the left column by position rather than by fixed
        ' coordinates.
        oTemplate_Field.Description = "OperacionBookId"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "NUMERO"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.Letter = "A"
        oTemplate_Field.FieldName = "OperacionBookId"
        oTemplate_Field.Coord_X = 5
        ' Y is 5 plus 21 for each field already added. At this point 24 fields exist, so Y = 5 +
        ' 504 = 509 and TabIndex = 96. The next three fields land at Y = 530, 551 and 572, with
        ' TabIndex 100, 104 and 108.
        oTemplate_Field.Coord_Y = 5 + oFields.Count * 21
        oTemplate_Field.Width = 112
        oTemplate_Field.Hide = True
        oFields.Add(oTemplate_Field)

        'OPERACION_ID
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "OperacionId"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "NUMERO"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.Letter = "B"
        oTemplate_Field.FieldName = "OperacionId"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 5 + oFields.Count * 21
        oTemplate_Field.Width = 112
        oTemplate_Field.Hide = True
        oFields.Add(oTemplate_Field)

        'CPID
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "CartaPorteId"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "NUMERO"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.Letter = "C"
        oTemplate_Field.FieldName = "CartaPorteId"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 5 + oFields.Count * 21
        oTemplate_Field.Width = 112
        oTemplate_Field.Hide = True
        oFields.Add(oTemplate_Field)

        'COMPROBANTE_ID
        oTemplate_Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        oTemplate_Field.Description = "ComprobanteId"
        oTemplate_Field.SectionType = "E"
        oTemplate_Field.FieldType = "NUMERO"
        oTemplate_Field.TabIndex = oFields.Count * 4
        oTemplate_Field.Letter = "D"
        oTemplate_Field.FieldName = "ComprobanteId"
        oTemplate_Field.Coord_X = 5
        oTemplate_Field.Coord_Y = 5 + oFields.Count * 21
        oTemplate_Field.Width = 112
        oTemplate_Field.Hide = True
        oFields.Add(oTemplate_Field)

        ' The collection ends with 28 fields. The base version creates new field objects on every
        ' call, so callers may modify them without affecting other calls.
        Return oFields
    End Function

    ''' <summary>
    ''' Devuelve el objeto de negocios de un documento por su Id
    ''' </summary>
    ''' <param name="Id">Id del documento</param>
    ''' <returns>CLS_CartaPorteUbicacion_BAL</returns>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: GetEntityObject
    ''' Fecha: 09/Nov/06
    ''' </remarks>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteUbicacion_Info
        ' Pure pass-through to the data layer. Lookup and mapping behaviour, including an Id with
        ' no row, is decided there.
        Return Me.m_CartaPorteUbicacion_DAL.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' Devuelve una lista de objetos CLS_CartaPorteUbicacion_BAL
    ''' </summary>
    ''' <param name="operacion_bookid">Id del libro de Operaciones al que pertence el documento</param>
    ''' <param name="operacion_id">Id del libro de Operaciones al que pertence el documento</param>
    ''' <returns>Listado de Operaciones</returns>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: GetEntityObjects
    ''' Fecha: 02/Apr/07
    ''' </remarks>
    Public Function GetEntityObjects(ByVal operacion_bookid As Integer, ByVal operacion_id As Integer) As List(Of CLS_CartaPorteUbicacion_Info)
        ' Returns the locations that belong to one operation, identified by the operation book id
        ' and the operation id. The filtering happens in the data layer.
        Return Me.m_CartaPorteUbicacion_DAL.GetEntityObjects(operacion_bookid, operacion_id)
    End Function


    ''' <summary>
    ''' Devuelve los datos principales de un documento del libro de CLS_CartaPorteUbicacion_BAL
    ''' </summary>
    ''' <param name="row">DataRow</param>
    ''' <returns>CLS_CartaPorteUbicacion_BAL</returns>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: GetEntityHeader
    ''' Fecha: 25/Nov/16
    ''' </remarks>
    Public Function GetEntityHeader(ByVal row As DataRow) As CLS_CartaPorteUbicacion_Info
        ' Maps an already loaded DataRow to the entity object through the data layer. No query is
        ' run here.
        Return m_CartaPorteUbicacion_DAL.GetEntityHeader(row)
    End Function
    ''' <summary>
    ''' Guarda un documento
    ''' </summary>
    ''' <param name="EntityObject">Documento</param>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: Save
    ''' Fecha: 09/Nov/06
    ''' </remarks>
    Public Function Save(ByVal EntityObject As CLS_CartaPorteUbicacion_Info) As Integer
        Try
            ' A null argument raises an exception inside this Try. The Catch below rewraps it, so
            ' the caller sees "Save: " followed by that message.
            If EntityObject IsNot Nothing Then
                With EntityObject
                    ' An Id of 0 marks a new record. The value Insert returns becomes the result,
                    ' which is expected to be the new Id.
                    If .Id = 0 Then
                        Return Me.m_CartaPorteUbicacion_DAL.Insert(EntityObject)
                    Else
                        ' The existing Id is returned only if Update reports at least one affected
                        ' row. Otherwise execution runs past the If to End Function, and the
                        ' Integer result keeps its default of 0. Callers can therefore treat 0 as
                        ' "nothing saved" for both paths.
                        If Me.m_CartaPorteUbicacion_DAL.Update(EntityObject) > 0 Then
                            Return .Id
                        End If
                    End If
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            ' Every failure, including the null check above, reaches the caller as a new
            ' Exception. Its message is the original text prefixed with "Save: ".
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Realiza el proceso pare generar la plantilla HTML para el libro Carta Porte al momento de importar
    ''' </summary>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: GetOrCreateHelpsUbicacion
    ''' </remarks>
    Public Sub GetOrCreateHelpsUbicacion()
        Try
            ' Registers the lookup lists for this book's fields, then the import mappings from the
            ' source tables. Each call targets a field by its FieldName from GetTemplateFields, so
            ' these strings must stay in step with the template.
            Dim oFuncs As New CLS_Funciones

            Dim FieldList As New ArrayList
            FieldList.Add("IDUbicacion")
            FieldList.Add("RFC")
            FieldList.Add("Nombre")
            ' The arguments are the book, the source table, the help caption, the target field and
            ' the columns to show. The two empty strings and the trailing 0 mean no linked field
            ' and no filter help.
            oFuncs.GetOrCreateHelpFields(BookName, "eUbicaciones", "Ubicación", "IDUbicacion", FieldList, "", "", 0)

            FieldList = New ArrayList
            FieldList.Add("Clave")
            FieldList.Add("Descripcion")
            ' The same source, CFDIPais, feeds two separate helps: this one for ResidenciaFiscal
            ' and a later one for Pais. Column name casing differs between sources (Clave versus
            ' CLAVE) and is passed through exactly as written.
            oFuncs.GetOrCreateHelpFields(BookName, "CFDIPais", "Residencia-Fiscal", "ResidenciaFiscal", FieldList, "", "", 0)

            FieldList = New ArrayList
            FieldList.Add("CLAVE")
            FieldList.Add("DESCRIPCION")
            oFuncs.GetOrCreateHelpFields(BookName, "c_Estaciones", "Estaciones", "NumEstacion", FieldList, "", "", 0)

            FieldList = New ArrayList
            FieldList.Add("CLAVE")
            FieldList.Add("DESCRIPCION")
            oFuncs.GetOrCreateHelpFields(BookName, "c_TipoEstacion", "Tipo-Estaciones", "TipoEstacion", FieldList, "", "", 0)

            FieldList = New ArrayList
            FieldList.Add("Clave")
            FieldList.Add("Descripcion")
            oFuncs.GetOrCreateHelpFields(BookName, "CFDIPais", "País", "Pais", FieldList, "", "", 0)

            FieldList = New ArrayList
            FieldList.Add("Municipio")
            FieldList.Add("Estado")
            FieldList.Add("Descripcion")
            ' Municipio, and Localidad and Estado further down, pass another template field
            ' (Estado, or Pais) as the two trailing strings. Colonia passes CodigoPostal. This
            ' ties each help to a second field of the same form, where the independent helps pass
            ' empty strings.
            oFuncs.GetOrCreateHelpFields(BookName, "CCEMunicipio", "Municipio", "Municipio", FieldList, "Estado", "Estado", 0)

            FieldList = New ArrayList
            FieldList.Add("Clave")
            FieldList.Add("Pais")
            FieldList.Add("NombreEstado")
            oFuncs.GetOrCreateHelpFields(BookName, "CCEEstado", "Estado", "Estado", FieldList, "Pais", "Pais", 0)

            FieldList = New ArrayList
            FieldList.Add("Localidad")
            FieldList.Add("Estado")
            FieldList.Add("Descripcion")
            oFuncs.GetOrCreateHelpFields(BookName, "CCELocalidad", "Localidad", "Localidad", FieldList, "Estado", "Estado", 0)

            FieldList = New ArrayList
            FieldList.Add("Colonia")
            FieldList.Add("CodigoPostal")
            FieldList.Add("NombreAsentamiento")
            oFuncs.GetOrCreateHelpFields(BookName, "CCEColonia", "Colonia", "Colonia", FieldList, "CodigoPostal", "CodigoPostal", 0)

            Dim SearchValue As String
            Dim HelpId As Integer

            ' Produces the filter text "[Clasificacion] = 'ALTURA_CABOTAJE'" over the general-help
            ' table.
            SearchValue = String.Format("[{0}] = 'ALTURA_CABOTAJE'", "Clasificacion")
            ' The filter help must be created first, because its returned Id is the last argument
            ' of the help registered next. This is the only way these two shared-table helps
            ' receive a non-zero filter.
            HelpId = oFuncs.GetOrCreateFilterHelp("altura / cabotaje", SearchValue, "@ftro1", "Clasificacion", "Clasificacion", "TEXTO", "=", "ALTURA_CABOTAJE", "AyudasGenerales")
            FieldList = New ArrayList
            FieldList.Add("Clave")
            ' This help uses the general-help table, restricted by HelpId to one classification.
            ' The TIPO_UBICACION block below follows the same create-filter-then-help order for
            ' TipoUbicacion.
            oFuncs.GetOrCreateHelpFields(BookName, "AyudasGenerales", "ALTURA-CABOTAJE", "NavegacionTrafico", FieldList, "", "", HelpId)

            SearchValue = String.Format("[{0}] = 'TIPO_UBICACION'", "Clasificacion")
            HelpId = oFuncs.GetOrCreateFilterHelp("Origen / Destino", SearchValue, "@ftro1", "Clasificacion", "Clasificacion", "TEXTO", "=", "TIPO_UBICACION", "AyudasGenerales")
            FieldList = New ArrayList
            FieldList.Add("Clave")
            oFuncs.GetOrCreateHelpFields(BookName, "AyudasGenerales", "TIPO_UBICACION", "TipoUbicacion", FieldList, "", "", HelpId)

            Dim oFunctions As New CartaPorteCore.General.CLS_Funciones
            ' Maps template fields to source columns for import, field name first and source
            ' column second. The final flag is True only for the first mapping of each source:
            ' IDUbicacion for eUbicaciones and NumEstacion for c_Estaciones.
            oFunctions.GetOrCreateDocumentImport("IDUbicacion", "IDUbicacion", BookName, "eUbicaciones", True)
            oFunctions.GetOrCreateDocumentImport("RFC", "RFC", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Nombre", "Nombre", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Pais", "Pais", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Estado", "Estado", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("CodigoPostal", "CodigoPostal", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Municipio", "Municipio", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Localidad", "Localidad", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Colonia", "Colonia", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Calle", "Calle", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("NumeroInterior", "NumeroInterior", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("NumeroExterior", "NumeroExterior", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("Referencia", "Referencia", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("NumRegIdTrib", "NumRegIdTrib", BookName, "eUbicaciones", False)
            oFunctions.GetOrCreateDocumentImport("ResidenciaFiscal", "ResidenciaFiscal", BookName, "eUbicaciones", False)

            ' The station fields import from c_Estaciones, so the field names differ from the
            ' columns. NumEstacion reads CLAVE and NombreEstacion reads DESCRIPCION.
            oFunctions.GetOrCreateDocumentImport("NumEstacion", "CLAVE", BookName, "c_Estaciones", True)
            oFunctions.GetOrCreateDocumentImport("NombreEstacion", "DESCRIPCION", BookName, "c_Estaciones", False)

        Catch ex As Exception
            ' Any failure in the chain stops the remaining registrations. The caller sees the
            ' message prefixed with "GetOrCreateHelpsUbicacion: ".
            Throw New Exception(String.Format("GetOrCreateHelpsUbicacion: {0}", ex.Message))
        End Try

    End Sub

#Region "VISTAS"
    ''' <summary>
    ''' Name of the road-transport view. It is used both to look the view up and as its Description
    ''' when saved.
    ''' </summary>
    Public Const DefaultView_CP_ATF_UBICACION As String = "CP_ATF_UBICACION"

    ''' <summary>
    ''' Devuelve los Campos de la vista de Ubicaciones para el Transporte Terrestre
    ''' </summary>
    ''' <returns>CLS_Template_Field_Collection</returns>
    ''' <remarks>
    ''' Módulo: GetTemplateFieldsCartaPorteATFUbicacion
    ''' Fecha: 2018-1-24
    ''' </remarks>
    Private Function GetTemplateFieldsCartaPorteATFUbicacion() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        ' Starts from the full, newly built field list and changes only the four station fields:
        ' they become hidden and optional. Every other field keeps the layout, tab order and flags
        ' of the book template.
        Dim Fields As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = GetTemplateFields()

        Dim oField As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

        For Each oField In Fields
            Select Case oField.FieldName
                ' Matching is by FieldName, so if one of these names is renamed in
                ' GetTemplateFields, that field would silently stay visible in the view.
                Case "NombreEstacion", "TipoEstacion", "NavegacionTrafico", "NumEstacion"
                    oField.Hide = True
                    oField.isMandatory = False
            End Select
        Next
        Return Fields
    End Function

    ''' <summary>
    ''' Obtiene o crea la vista para el libro de Ubicacion para el Autotransporte Federal (ATF)
    ''' </summary>
    ''' <returns>Integer Id del template</returns>
    ''' <remarks>
    ''' Clase: CLS_CartaPorteUbicacion_BAL
    ''' Módulo: GetOrCreateViewCartaPorteATFUbicacion
    ''' Fecha: 2018-01-24 Creación
    ''' </remarks>
    Public Function GetOrCreateViewCartaPorteATFUbicacion() As Integer
        Try
            ' Reads the book by name to obtain its Id and the Id of its main template. The view is
            ' attached to both.
            Dim oBookInfo As CLS_BookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName)
            Dim oTemplate As New CLS_Template(DefaultView_CP_ATF_UBICACION)
            ' A loaded template whose ParentTemplate is zero or negative is treated as not found
            ' and replaced by a blank one. An existing view object is kept, and its properties are
            ' overwritten below.
            If oTemplate.ParentTemplate <= 0 Then oTemplate = New CLS_Template
            oTemplate.BookId = oBookInfo.Id
            ' The view's parent is set to the book's template, making the view a child of the
            ' template built from GetBookStructure.
            oTemplate.ParentTemplate = oBookInfo.TemplateId
            oTemplate.Version = TemplateVersion
            oTemplate.Description = DefaultView_CP_ATF_UBICACION
            oTemplate.Fields = GetTemplateFieldsCartaPorteATFUbicacion()

            ' The result is whatever Save returns, which is documented as the template Id.
            Return oTemplate.Save
        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaNacional: {0}", ex.Message))
        End Try
    End Function

#End Region
End Class
End Namespace
