' Defines the business layer for the federal motor-transport book of the Carta Porte module. It
' describes the book's tables and form layout, saves its records through a data-layer object,
' registers lookup helps and import mappings, and builds integrator configurations that group
' several books into one capture flow. All data access goes through the DAL instance created in
' the constructor, which also supplies the book name and connection string used across the class.
' Each getOrCreateIntegrador method finds or creates a configuration by key, then attaches a
' subset and a fixed sequence of pages through the SavePagesIntegrador methods, each of which
' saves a page only when none with that name exists under the configuration key. The
' TipoFrefactura field is state shared by those methods: it is set from OperationType and read
' when composing the key, name and description.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace BusinessLayer
''' <summary>
''' Each instance holds its own DAL and its own TipoFrefactura, so an instance reused for several
''' integrator calls carries the last operation type from one call into the next.
''' </summary>
Public Class CLS_CartaPorteAutoTransporteFederal_BAL
#Region "Constantes"
    ''' <summary>
    ''' Written as the template Version in GetBookStructure, so every structure built by this class
    ''' reports this value, whatever field list an override of GetTemplateFields returns.
    ''' </summary>
    Public Const TemplateVersion As String = "1.0.0.1"
    ''' <summary>
    ''' Created once in the constructor and never replaced. The ConnectionString and BookName
    ''' properties and all entity reads and writes delegate to it, so a connection string set on
    ''' this instance applies to every later call made through it.
    ''' </summary>
    Protected m_CartaPorteAutoTransporteFederal_DAL As DataLayer.CLS_CartaPorteAutoTransporteFederal_DAL
    ''' <summary>
    ''' Pure pass-through with no local copy, so reading after a set returns whatever the DAL
    ''' stores.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_CartaPorteAutoTransporteFederal_DAL.ConnectionString
        End Get
        Set(value As String)
            m_CartaPorteAutoTransporteFederal_DAL.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Comes from the DAL and is reused as the header table name, the label, the owner of the
    ''' helps, the target of the import mappings and the book of the ATF integrator page.
    ''' </summary>
    Public ReadOnly Property BookName As String
        Get
            Return m_CartaPorteAutoTransporteFederal_DAL.BookName
        End Get
    End Property
    ''' <summary>
    ''' Key prefixes for the integrator configurations. The serie name and the first letter of the
    ''' operation type are appended to each one, so this prefix with serie A and OperationType 1
    ''' gives CP_PTP_ATF_NAC_A_I.
    ''' </summary>
    Public Const DefaultIntegrator_PropietarioTP_ATF_NAC As String = "CP_PTP_ATF_NAC_"
    Public Const DefaultIntegrator_PropietarioTC_ATF_NAC As String = "CP_PTC_ATF_NAC_"
    ''' <summary>
    ''' Unlike the other prefixes it has no trailing underscore.
    ''' getOrCreateIntegradorPropietarioPL_ATF_NAC uses it unchanged as the whole key and appends
    ''' nothing, so every call of that method resolves to the same configuration.
    ''' </summary>
    Public Const DefaultIntegrator_PropietarioPL_ATF_NAC As String = "CP_PPL_ATF_NAC"
    Public Const DefaultIntegrator_TransportistaTP_ATF_NAC As String = "CP_TTP_ATF_NAC_"
    Public Const DefaultIntegrator_LogisticaTC_ATF_NAC As String = "CP_LTC_ATF_NAC_"
    ''' <summary>
    ''' Holds INGRESO or TRASLADO once an integrator method has run with OperationType 1 or 5. It
    ''' starts empty and is never reset, so a later call with any other OperationType reuses the
    ''' previous value. While it is still empty, Remove(1) in the key expression throws
    ''' ArgumentOutOfRangeException, and the caller receives that exception wrapped with the method
    ''' name.
    ''' </summary>
    Private TipoFrefactura As String
#Region "Constructor"
    ''' <summary>
    ''' Setting TipoFrefactura to an empty string rather than Nothing, and creating the DAL here,
    ''' lets the properties and delegating methods work as soon as the object is constructed.
    ''' </summary>
    Sub New()
        TipoFrefactura = String.Empty
        Me.m_CartaPorteAutoTransporteFederal_DAL = New CartaPorteCore.DataLayer.CLS_CartaPorteAutoTransporteFederal_DAL
    End Sub
#End Region

#End Region
#Region "Funciones generales"
    ''' <summary>
    ''' Assembles the registration description of this book. The header table is the book name and
    ''' the detail table is the book name plus DET, so a book named ABC gets ABCDET. The template
    ''' carries TemplateVersion and the fields from GetTemplateFields, which an override may
    ''' replace.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim LabelName As String = String.Format("Book {0}", Me.BookName)
            Dim BookInfo As New CLS_BookInfo With
            {
                .Name = Me.BookName,
                .Description = "Información de autotransporte de carga federal, por medio del cual se transportan los bienes o mercancías.",
                .HeaderTableName = Me.BookName,
                .DetailTableName = String.Format("{0}{1}", Me.BookName, "DET"),
                .Status = CLS_BookInfo.eStatus.Active
            }
            Dim template As New CLS_Template With
            {
                .Version = TemplateVersion,
                .Description = Me.BookName,
                .Fields = GetTemplateFields()
            }
            Return New CLS_BookStructure(AssemblyName, BookInfo, LabelName, template)
        Catch ex As Exception
            Dim Message As String = String.Format("GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds the form layout. Section E fields form the header and carry screen coordinates, while
    ''' the two section D fields, SubTipoRemolque and Placa, set none. Order matters because
    ''' TabIndex is computed as fields.Count * 4 before each Add. Inserting or moving a field
    ''' therefore shifts the TabIndex of every later field and the Y position of the hidden fields.
    ''' </summary>
    Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
        'Creando las columnas de la cabecera
        Dim fields As New CLS_Template_Field_Collection()
        ' The first field sets no TabIndex and keeps whatever CLS_Template_Fields defaults to.
        ' From the second field on, TabIndex runs 4, 8, 12 and so on.
        Dim field As New CLS_Template_Fields With
            {
                .Description = "AutoTransp. Federal",
                .SectionType = "E",
                .FieldType = "CLAVE",
                .FieldName = "AutoTransporteFederal",
                .Coord_X = 15,
                .Coord_Y = 5,
                .Width = 112
            }
        fields.Add(field)
        ' Added when Count is 1, so its TabIndex is 4, and the next field gets 8. The visible
        ' fields that set isMandatory are the permit, configuration, plate, model year and
        ' civil-liability policy fields. AutoTransporteFederal, the environmental and cargo policy
        ' and insurer fields, and PrimaSeguro leave it unset.
        field = New CLS_Template_Fields With
            {
                .Description = "Permiso SCT",
                .SectionType = "E",
                .FieldType = "CLAVE",
                .TabIndex = fields.Count * 4,
                .FieldName = "PermisoSCT",
                .Coord_X = 300,
                .Coord_Y = 5,
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)
        ' TEXTO fields carry a Length of 50 here and 30 for the policy numbers, while CLAVE fields
        ' carry none. Each of the four CLAVE fields has a help registered under the same field
        ' name in GetOrCreateHelpsAutoTransporteFederal.
        field = New CLS_Template_Fields With
            {
                .Description = "Núm. Permiso SCT",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 50,
                .TabIndex = fields.Count * 4,
                .FieldName = "NumPermisoSCT",
                .Coord_X = 600,
                .Coord_Y = 5,
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)

        ' The visible header fields are placed in rows by fixed Coord_Y values of 5, 26, 68, 89,
        ' 110 and 131, with X near 13, 300 and 600. The hidden fields further down instead derive
        ' their Y from the field count.
        field = New CLS_Template_Fields With
            {
                .Description = "Config. Vehicular",
                .SectionType = "E",
                .FieldType = "CLAVE",
                .TabIndex = fields.Count * 4,
                .FieldName = "ConfigVehicular",
                .Coord_X = 13,
                .Coord_Y = 26,
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)
        field = New CLS_Template_Fields With
            {
                .Description = "Placa VM",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 50,
                .TabIndex = fields.Count * 4,
                .FieldName = "PlacaVM",
                .Coord_X = 300,
                .Coord_Y = 26,
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)
        ' NUMERO fields set a Letter instead of a Length.
        field = New CLS_Template_Fields With
            {
                .Description = "Año Modelo VM",
                .SectionType = "E",
                .FieldType = "NUMERO",
                .TabIndex = fields.Count * 4,
                .Letter = "D",
                .FieldName = "AnioModeloVM",
                .Coord_X = 600,
                .Coord_Y = 26,
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)
        ' The header FieldName strings also appear in the GetOrCreateDocumentImport calls, so
        ' renaming a field here means renaming it there too.
        field = New CLS_Template_Fields With
            {
                .Description = "Póliza Seg. Resp. Civ.",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 30,
                .TabIndex = fields.Count * 4,
                .FieldName = "NumPolizaSeguro",
                .Coord_X = 11,
                .Coord_Y = 68,
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)
        field = New CLS_Template_Fields With
            {
                .Description = "Nombre Aseg. Resp. Civ.",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 50,
                .TabIndex = fields.Count * 4,
                .FieldName = "NombreAseguradora",
                .Coord_X = 278,
                .Coord_Y = 68,
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)
        field = New CLS_Template_Fields With
            {
                .Description = "Póliza Seg. Med. Amb.",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 30,
                .TabIndex = fields.Count * 4,
                .FieldName = "PolizaMedAmbiente",
                .Coord_X = 5,
                .Coord_Y = 89,
                .Width = 112
            }
        fields.Add(field)
        field = New CLS_Template_Fields With
            {
                .Description = "Nombre Aseg. Med. Amb.",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 50,
                .TabIndex = fields.Count * 4,
                .FieldName = "AseguraMedAmbiente",
                .Coord_X = 272,
                .Coord_Y = 89,
                .Width = 112
            }
        fields.Add(field)
        field = New CLS_Template_Fields With
            {
                .Description = "Póliza Seg. Car.",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 30,
                .TabIndex = fields.Count * 4,
                .FieldName = "PolizaCarga",
                .Coord_X = 13,
                .Coord_Y = 110,
                .Width = 112
            }
        fields.Add(field)
        field = New CLS_Template_Fields With
            {
                .Description = "Nombre Aseg. Car.",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .Length = 50,
                .TabIndex = fields.Count * 4,
                .FieldName = "AseguraCarga",
                .Coord_X = 300,
                .Coord_Y = 110,
                .Width = 112
            }
        fields.Add(field)
        ' Last visible header field. It is added when Count is 12, which gives a TabIndex of 48.
        field = New CLS_Template_Fields With
            {
                .Description = "Prima Seguro",
                .SectionType = "E",
                .FieldType = "NUMERO",
                .TabIndex = fields.Count * 4,
                .Letter = "E",
                .FieldName = "PrimaSeguro",
                .Coord_X = 13,
                .Coord_Y = 131,
                .Width = 112
            }
        fields.Add(field)

        ' Hidden field added when Count is 13, giving TabIndex 52 and Coord_Y 5 + 13 * 21 = 278.
        ' Every integrator page built in this class relates the parent's CVE_BLOQ to
        ' OperacionBookId and NUM_DOC to OperacionId, so these two names must stay as they are.
        field = New CLS_Template_Fields With
                {
                    .Description = "OperacionBookId",
                    .SectionType = "E",
                    .FieldType = "NUMERO",
                    .TabIndex = fields.Count * 4,
                    .Letter = "A",
                    .FieldName = "OperacionBookId",
                    .Coord_X = 5,
                    .Coord_Y = 5 + (fields.Count * (21)),
                    .Width = 112,
                    .Hide = True
                }
        fields.Add(field)
        ' Added when Count is 14, giving TabIndex 56 and Coord_Y 5 + 14 * 21 = 299.
        field = New CLS_Template_Fields With
                {
                    .Description = "OperacionId",
                    .SectionType = "E",
                    .FieldType = "NUMERO",
                    .TabIndex = fields.Count * 4,
                    .Letter = "B",
                    .FieldName = "OperacionId",
                    .Coord_X = 5,
                    .Coord_Y = 5 + (fields.Count * (21)),
                    .Width = 112,
                    .Hide = True
                }
        fields.Add(field)
        ' Added when Count is 15, giving TabIndex 60 and Coord_Y 320.
        field = New CLS_Template_Fields With
                {
                    .Description = "CartaPorteId",
                    .SectionType = "E",
                    .FieldType = "NUMERO",
                    .TabIndex = fields.Count * 4,
                    .Letter = "C",
                    .FieldName = "CartaPorteId",
                    .Coord_X = 5,
                    .Coord_Y = 5 + (fields.Count * (21)),
                    .Width = 112,
                    .Hide = True
                }
        fields.Add(field)
        ' Section D field added when Count is 16, giving TabIndex 64. It sets no coordinates, and
        ' its help reads from c_SubTipoRem.
        field = New CLS_Template_Fields With
            {
                .Description = "Sub-Tipo Remolque",
                .SectionType = "D",
                .FieldType = "CLAVE",
                .TabIndex = fields.Count * 4,
                .FieldName = "SubTipoRemolque",
                .Width = 112,
                .isMandatory = True
            }
        fields.Add(field)
        ' Added when Count is 17, giving TabIndex 68. Its width is 110, against 112 for every
        ' other field.
        field = New CLS_Template_Fields With
               {
                   .Description = "Placa",
                   .SectionType = "D",
                   .FieldType = "TEXTO",
                   .Length = 50,
                   .TabIndex = fields.Count * 4,
                   .FieldName = "Placa",
                   .Width = 110,
                   .isMandatory = True
               }
        fields.Add(field)
        ' Although it follows the detail fields, this is a hidden header field. Added when Count
        ' is 18, it gets TabIndex 72 and Coord_Y 5 + 18 * 21 = 383, so the two D fields still
        ' advance the hidden layout by one step each.
        field = New CLS_Template_Fields With
                {
                    .Description = "ComprobanteId",
                    .SectionType = "E",
                    .FieldType = "NUMERO",
                    .TabIndex = fields.Count * 4,
                    .Letter = "D",
                    .FieldName = "ComprobanteId",
                    .Coord_X = 5,
                    .Coord_Y = 5 + (fields.Count * (21)),
                    .Width = 112,
                    .Hide = True
                }
        fields.Add(field)
        ' The list returned holds 19 fields: 17 in section E, 4 of them hidden, and 2 in section
        ' D.
        Return fields
    End Function
    ''' <summary>
    ''' Straight delegation to the DAL with no wrapping. Missing rows and errors surface however the
    ''' DAL handles them.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteAutoTransporteFederal_Info
        Return Me.m_CartaPorteAutoTransporteFederal_DAL.GetEntityObject(Id)
    End Function
    ''' <summary>
    ''' Maps one header DataRow to the entity through the DAL.
    ''' </summary>
    Public Function GetEntityHeader(ByVal row As DataRow) As CLS_CartaPorteAutoTransporteFederal_Info
        Return Me.m_CartaPorteAutoTransporteFederal_DAL.GetEntityHeader(row)
    End Function
    ''' <summary>
    ''' Maps one detail row to the nested CLS_Remolque_Info type through the DAL.
    ''' </summary>
    Public Function GetEntityDetail(ByVal row As DataRow) As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info
        Return Me.m_CartaPorteAutoTransporteFederal_DAL.GetEntityDetail(row)
    End Function

    ''' <summary>
    ''' Guarda o actualiza un registro.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_CartaPorteAutoTransporteFederal_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    ' An Id of 0 marks a new record, and the DAL's Insert result is returned as
                    ' is. Any other Id, including a negative one, goes to Update. A positive row
                    ' count returns the existing Id, and a count of 0 or less returns 0, so a
                    ' result of 0 can come from either path.
                    If .Id = 0 Then
                        Return Me.m_CartaPorteAutoTransporteFederal_DAL.Insert(EntityObject)
                    Else
                        Dim result As Integer = Me.m_CartaPorteAutoTransporteFederal_DAL.Update(EntityObject)
                        If result > 0 Then Return .Id
                        Return 0
                    End If
                End With
            Else
                ' A Nothing argument raises this message. The Catch below rewraps it, so the
                ' caller sees it prefixed with Save:.
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            ' Every failure, DAL errors included, leaves as a plain Exception with the Save:
            ' prefix, and only the message text is kept.
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function
#End Region
#Region "Ayudas"
    ''' <summary>
    ''' Registers the lookup helps for the four CLAVE template fields, then the mappings that import
    ''' header fields from eAutoTransporteFederal into this book. The first exception stops the
    ''' remaining registrations and is rethrown with the method name. Anything registered before it
    ''' stays in place.
    ''' </summary>
    Public Sub GetOrCreateHelpsAutoTransporteFederal()
        Try
            Dim helpfunc As New CLS_Funciones()
            Dim fields As ArrayList
            ' Gets or creates a filter on CLAVE_TRANSPORTE LIKE '%01%' over the c_TipoPermiso
            ' catalogue and keeps its Integer result. Only the PermisoSCT help below receives this
            ' value, while the other helps pass 0 in the same position.
            Dim filterpermiso As Integer = helpfunc.GetOrCreateFilterHelp("Permiso SCT-AutoTransporteFederal", String.Format("[{0}] LIKE '%01%'", "CLAVE_TRANSPORTE"), "@ftro1", "CLAVE_TRANSPORTE", "Clave de Transporte", "TEXTO", "LIKE", "01", "c_TipoPermiso")
            ' A fresh ArrayList is built for each help, so each help gets only its own columns.
            ' Adding to the same list would carry earlier columns into the next help.
            fields = New ArrayList
            fields.Add("CLAVE")
            fields.Add("DESCRIPCION")
            helpfunc.GetOrCreateHelpFields(Me.BookName, "c_TipoPermiso", "Permiso-SCT-AutoTransporteFederal", "PermisoSCT", fields, "", "", filterpermiso)
            fields = New ArrayList
            fields.Add("CLAVE")
            fields.Add("DESCRIPCION")
            fields.Add("NUMERO_EJES")
            fields.Add("NUMERO_LLANTAS")
            ' The vehicle configuration help lists four catalogue columns, adding NUMERO_EJES and
            ' NUMERO_LLANTAS to key and description.
            helpfunc.GetOrCreateHelpFields(Me.BookName, "c_ConfigAutoTransporte", "Configuración-de-Autotransporte", "ConfigVehicular", fields, "", "", 0)
            fields = New ArrayList
            fields.Add("Clave")
            fields.Add("PlacaVM")
            ' This help reads from eAutoTransporteFederal with mixed-case columns Clave and
            ' PlacaVM, unlike the upper-case catalogue columns of the other helps. The import
            ' mappings below use the same source.
            helpfunc.GetOrCreateHelpFields(Me.BookName, "eAutoTransporteFederal", "AutoTransporte-Federal", "AutoTransporteFederal", fields, "", "", 0)
            fields = New ArrayList
            fields.Add("CLAVE")
            fields.Add("DESCRIPCION")
            helpfunc.GetOrCreateHelpFields(Me.BookName, "c_SubTipoRem", "SubTipo_de_Remolque", "SubTipoRemolque", fields, "", "", 0)
            Dim helpimport As New CLS_Funciones
            ' This mapping is the only one that passes True, and it pairs AutoTransporteFederal
            ' with the Clave column. The calls that follow pass False and each pair a column with
            ' the field of the same name.
            helpimport.GetOrCreateDocumentImport("AutoTransporteFederal", "Clave", Me.BookName, "eAutoTransporteFederal", True)
            helpimport.GetOrCreateDocumentImport("PermisoSCT", "PermisoSCT", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("NumPolizaSeguro", "NumPolizaSeguro", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("ConfigVehicular", "ConfigVehicular", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("NumPermisoSCT", "NumPermisoSCT", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("NombreAseguradora", "NombreAseguradora", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("PlacaVM", "PlacaVM", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("AnioModeloVM", "AnioModeloVM", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("AseguraMedAmbiente", "AseguraMedAmbiente", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("PolizaMedAmbiente", "PolizaMedAmbiente", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("AseguraCarga", "AseguraCarga", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("PolizaCarga", "PolizaCarga", Me.BookName, "eAutoTransporteFederal", False)
            helpimport.GetOrCreateDocumentImport("PrimaSeguro", "PrimaSeguro", Me.BookName, "eAutoTransporteFederal", False)
        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateHelpsAutoTransporteFederal: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Finds or creates the TAB_EST row of a book, identified by the code NUM_PLLA followed by the
    ''' book id, so book id 7 gives NUM_PLLA7. The book name is used as both description and table
    ''' name. When GetId returns 0 or less, the method returns 0 without querying or writing
    ''' TAB_EST.
    ''' </summary>
    Private Shared Function GetOrCreateTabEstId(bookname As String) As Integer
        Try
            Dim BookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim bookId As Integer
            bookId = BookBAL.GetId(bookname)
            If bookId > 0 Then
                Dim tabestinfo As New CLS_TabEstInfo
                tabestinfo.Code = "NUM_PLLA" & bookId
                tabestinfo.Description = bookname
                tabestinfo.TableName = bookname
                Dim tabestdal As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST()
                ' The filled info object serves as the search criteria. When several rows match,
                ' the first one's Id is returned. When none match, the return value of Insert is
                ' taken as the new Id.
                Dim tabests As Generic.List(Of CLS_TabEstInfo) = tabestdal.FindBy(tabestinfo)
                If tabests IsNot Nothing AndAlso tabests.Count > 0 Then
                    Return tabests.Item(0).Id
                Else
                    Return tabestdal.Insert(tabestinfo)
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateTabEstId: {0}", ex.Message))
        End Try
    End Function
#End Region
#Region "Integradores"
    ''' <summary>
    ''' Owner with own transport. Gets or creates the configuration keyed by prefix, serie and
    ''' operation letter, then attaches the caller's subset and five pages in this order: general,
    ''' goods, locations, motor transport and operators. The subset and page steps run on both
    ''' branches, so calling again adds any missing subset link or page and leaves the saved ones
    ''' untouched.
    ''' </summary>
    Public Function getOrCreateIntegradorPropietarioTP_ATF_NAC(BookNameSerie As String, SerieName As String, OperationType As Integer,
                                                                   Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
        Try

            ' Only 1 and 5 change TipoFrefactura. Any other value leaves it as an earlier call set
            ' it, or empty on a fresh instance.
            If OperationType = 1 Then
                Me.TipoFrefactura = "INGRESO"
            ElseIf OperationType = 5 Then
                Me.TipoFrefactura = "TRASLADO"
            End If
            Dim IntegratorConfig_Info As CLS_IntegratorConfig_Info
            Dim Key As String = $"{DefaultIntegrator_PropietarioTP_ATF_NAC}{SerieName}_{Me.TipoFrefactura.Remove(1)}"
            Dim IntegratorConfigBal As New CLS_IntegratorConfig_BAL
            ' A result of 0 or less is treated as not found and leads to creation.
            Dim integratorconfigid As Integer = IntegratorConfigBal.GetId(Key)
            If integratorconfigid <= 0 Then
                Dim integradorconfig As New CLS_IntegratorConfig_Info With
                {
                    .Key = Key,
                    .Name = $"PROP TRANSP PROPIO ATF NAC {SerieName} {Me.TipoFrefactura.Remove(1)}",
                    .Description = $"CAPTURA PROPIETARIO CON TRASNPORTE PROPIO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {SerieName} DE TIPO {Me.TipoFrefactura}",
                    .ViewKey = $"CP_{SerieName}",
                    .BookName = BookNameSerie,
                    .UseSchedule = False,
                    .ScheduleKey = String.Empty,
                    .ShowEmailButton = False
                }
                ' The Id returned by Save is stored on the new object, so the returned
                ' configuration carries its Id just like the one loaded on the other branch.
                integradorconfig.Id = IntegratorConfigBal.Save(integradorconfig)
                IntegratorConfig_Info = integradorconfig
            Else
                ' An existing configuration is loaded as stored. Its name, description, view and
                ' book are not compared with the values built above.
                IntegratorConfig_Info = IntegratorConfigBal.GetIntegratorConfig(integratorconfigid)
            End If

            '---Guardando el subset en el integrador
            SaveSubsetIntegrador(Subset_Info, IntegratorConfig_Info.Key)
            'CARTA PORTE GENERAL
            SavePagesIntegradorCartaPorteGeneral(IntegratorConfig_Info)
            'MERCANCIAS
            SavePagesIntegradorMercancias(IntegratorConfig_Info)
            'UBICACIONES
            SavePagesIntegradorUbicaciones(IntegratorConfig_Info)
            'AUTOTRANSPORTE_FEDERAL
            SavePagesIntegradorATF(IntegratorConfig_Info)
            'OPERADORES
            SavePagesIntegradorOperadores(IntegratorConfig_Info)
            ' Reached only when every page step succeeds. An exception in any step skips the rest,
            ' leaves the configuration and the pages already saved in place, and is rethrown with
            ' the method name.
            Return IntegratorConfig_Info
        Catch ex As Exception
            Throw New Exception($"getOrCreateIntegradorPropietarioTP_ATF_NAC: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Owner with contracted transport. The key scheme uses its own prefix, and the page sequence
    ''' matches the own-transport owner variant with an Arrendatarios page added last.
    ''' </summary>
    Public Function getOrCreateIntegradorPropietarioTC_ATF_NAC(BookNameSerie As String, SerieName As String, OperationType As Integer,
                                                                   Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
        Try

            If OperationType = 1 Then
                Me.TipoFrefactura = "INGRESO"
            ElseIf OperationType = 5 Then
                Me.TipoFrefactura = "TRASLADO"
            End If
            Dim IntegratorConfig_Info As CLS_IntegratorConfig_Info
            ' With serie B and OperationType 1 the key is CP_PTC_ATF_NAC_B_I, so the own and
            ' contracted owner variants of one serie never share a key.
            Dim Key As String = $"{DefaultIntegrator_PropietarioTC_ATF_NAC}{SerieName}_{Me.TipoFrefactura.Remove(1)}"
            Dim IntegratorConfigBal As New CLS_IntegratorConfig_BAL
            Dim integratorconfigid As Integer = IntegratorConfigBal.GetId(Key)
            If integratorconfigid <= 0 Then
                Dim integradorconfig As New CLS_IntegratorConfig_Info With
                {
                    .Key = Key,
                    .Name = $"PROP TRASNP CONTRATADO ATF NAC {SerieName} {Me.TipoFrefactura.Remove(1)}",
                    .Description = $"CAPTURA PROPIETARIO CON TRASNPORTE CONTRATADO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {SerieName} DE TIPO {Me.TipoFrefactura}",
                    .ViewKey = $"CP_{SerieName}",
                    .BookName = BookNameSerie,
                    .UseSchedule = False,
                    .ScheduleKey = String.Empty,
                    .ShowEmailButton = False
                }
                integradorconfig.Id = IntegratorConfigBal.Save(integradorconfig)
                IntegratorConfig_Info = integradorconfig
            Else
                IntegratorConfig_Info = IntegratorConfigBal.GetIntegratorConfig(integratorconfigid)
            End If

            '---Guardando el subset en el integrador
            SaveSubsetIntegrador(Subset_Info, IntegratorConfig_Info.Key)
            'CARTA PORTE GENERAL
            SavePagesIntegradorCartaPorteGeneral(IntegratorConfig_Info)
            'MERCANCIAS
            SavePagesIntegradorMercancias(IntegratorConfig_Info)
            'UBICACIONES
            SavePagesIntegradorUbicaciones(IntegratorConfig_Info)
            'AUTOTRANSPORTE_FEDERAL
            SavePagesIntegradorATF(IntegratorConfig_Info)
            'OPERADORES
            SavePagesIntegradorOperadores(IntegratorConfig_Info)
            'ARRENDATARIOS
            SavePagesIntegradorArrendatarios(IntegratorConfig_Info)
            ' As in the own-transport variant, a failure in any page step skips the later steps,
            ' including Arrendatarios.
            Return IntegratorConfig_Info
        Catch ex As Exception
            Throw New Exception($"getOrCreateIntegradorPropietarioTC_ATF_NAC: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Owner acting as logistics provider. Takes no serie or operation type and neither reads nor
    ''' changes TipoFrefactura. It ties the configuration to the complement book and view
    ''' CP_ATF_COMP, attaches the complement's default subset, and adds only the general, goods and
    ''' locations pages.
    ''' </summary>
    Public Function getOrCreateIntegradorPropietarioPL_ATF_NAC() As CLS_IntegratorConfig_Info
        Try
            Dim CartaPorteComplementoBAL As New CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL
            ' Runs before the configuration lookup, so the complement view is requested on every
            ' call, even when the configuration already exists.
            CartaPorteComplementoBAL.GetOrCreateViewCartaPorteATFComplemento()
            Dim IntegratorConfig_Info As CLS_IntegratorConfig_Info
            Dim IntegratorConfigBal As New CLS_IntegratorConfig_BAL
            Dim integratorconfigid As Integer = IntegratorConfigBal.GetId(DefaultIntegrator_PropietarioPL_ATF_NAC)
            If integratorconfigid <= 0 Then
                Dim integradorconfig As New CLS_IntegratorConfig_Info With
                {
                    .Key = DefaultIntegrator_PropietarioPL_ATF_NAC,
                    .Name = $"PROP PROVEEDOR DE LOGÍSTICA ATF NAC",
                    .Description = $"CAPTURA PROPIETARIO, PROVEEDOR DE LOGÍSTICA DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL",
                    .ViewKey = $"CP_ATF_COMP",
                    .BookName = New CartaPorteCore.DataLayer.CLS_ComplementoCartaPorte_DAL().BookName,
                    .UseSchedule = False,
                    .ScheduleKey = String.Empty,
                    .ShowEmailButton = False
                }
                integradorconfig.Id = IntegratorConfigBal.Save(integradorconfig)
                IntegratorConfig_Info = integradorconfig
            Else
                IntegratorConfig_Info = IntegratorConfigBal.GetIntegratorConfig(integratorconfigid)
            End If
            ' The subset comes from the complement BAL, whereas the other integrator methods take
            ' it from the caller.
            Dim subset_Info As CLS_SubsetInfo = CartaPorteComplementoBAL.GetOrCreateDefaultSubset()
            '---Guardando el subset en el integrador
            SaveSubsetIntegrador(subset_Info, IntegratorConfig_Info.Key)
            'CARTA PORTE GENERAL
            SavePagesIntegradorCartaPorteGeneral(IntegratorConfig_Info)
            'MERCANCIAS
            SavePagesIntegradorMercancias(IntegratorConfig_Info)
            'UBICACIONES
            SavePagesIntegradorUbicaciones(IntegratorConfig_Info)
            Return IntegratorConfig_Info
        Catch ex As Exception
            Throw New Exception($"getOrCreateIntegradorPropietarioPL_ATF_NAC: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Carrier with own transport. The flow and the five pages match the own-transport owner
    ''' variant, and only the key prefix, name and description differ. Both share the ViewKey CP_
    ''' plus serie and the caller's book name.
    ''' </summary>
    Public Function getOrCreateIntegradorTransportistaTP_ATF_NAC(BookNameSerie As String, SerieName As String, OperationType As Integer,
                                                                   Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
        Try

            If OperationType = 1 Then
                Me.TipoFrefactura = "INGRESO"
            ElseIf OperationType = 5 Then
                Me.TipoFrefactura = "TRASLADO"
            End If
            Dim IntegratorConfig_Info As CLS_IntegratorConfig_Info
            ' With serie A and OperationType 5 the key is CP_TTP_ATF_NAC_A_T.
            Dim Key As String = $"{DefaultIntegrator_TransportistaTP_ATF_NAC}{SerieName}_{Me.TipoFrefactura.Remove(1)}"
            Dim IntegratorConfigBal As New CLS_IntegratorConfig_BAL
            Dim integratorconfigid As Integer = IntegratorConfigBal.GetId(Key)
            If integratorconfigid <= 0 Then
                Dim integradorconfig As New CLS_IntegratorConfig_Info With
                {
                    .Key = Key,
                    .Name = $"TRANSP PROPIO ATF NAC {SerieName} {Me.TipoFrefactura.Remove(1)}",
                    .Description = $"CAPTURA TRANSPORTISTA CON TRASNPORTE PROPIO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {SerieName} DE TIPO {Me.TipoFrefactura}",
                    .ViewKey = $"CP_{SerieName}",
                    .BookName = BookNameSerie,
                    .UseSchedule = False,
                    .ScheduleKey = String.Empty,
                    .ShowEmailButton = False
                }
                integradorconfig.Id = IntegratorConfigBal.Save(integradorconfig)
                IntegratorConfig_Info = integradorconfig
            Else
                IntegratorConfig_Info = IntegratorConfigBal.GetIntegratorConfig(integratorconfigid)
            End If

            '---Guardando el subset en el integrador
            SaveSubsetIntegrador(Subset_Info, IntegratorConfig_Info.Key)
            'CARTA PORTE GENERAL
            SavePagesIntegradorCartaPorteGeneral(IntegratorConfig_Info)
            'MERCANCIAS
            SavePagesIntegradorMercancias(IntegratorConfig_Info)
            'UBICACIONES
            SavePagesIntegradorUbicaciones(IntegratorConfig_Info)
            'AUTOTRANSPORTE_FEDERAL
            SavePagesIntegradorATF(IntegratorConfig_Info)
            'OPERADORES
            SavePagesIntegradorOperadores(IntegratorConfig_Info)
            Return IntegratorConfig_Info
        Catch ex As Exception
            Throw New Exception($"getOrCreateIntegradorTransportistaTP_ATF_NAC: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Logistics with contracted transport. It uses the same six pages as the contracted owner
    ''' variant, under its own key prefix.
    ''' </summary>
    Public Function getOrCreateIntegradorLogisticaTC_ATF_NAC(BookNameSerie As String, SerieName As String, OperationType As Integer,
                                                                   Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
        Try

            If OperationType = 1 Then
                Me.TipoFrefactura = "INGRESO"
            ElseIf OperationType = 5 Then
                Me.TipoFrefactura = "TRASLADO"
            End If
            Dim IntegratorConfig_Info As CLS_IntegratorConfig_Info
            ' With serie C and OperationType 1 the key is CP_LTC_ATF_NAC_C_I.
            Dim Key As String = $"{DefaultIntegrator_LogisticaTC_ATF_NAC}{SerieName}_{Me.TipoFrefactura.Remove(1)}"
            Dim IntegratorConfigBal As New CLS_IntegratorConfig_BAL
            Dim integratorconfigid As Integer = IntegratorConfigBal.GetId(Key)
            If integratorconfigid <= 0 Then
                Dim integradorconfig As New CLS_IntegratorConfig_Info With
                {
                    .Key = Key,
                    .Name = $"LOGISTICA TRASNP CONTRATADO ATF NAC {SerieName} {Me.TipoFrefactura.Remove(1)}",
                    .Description = $"CAPTURA LOGISTICA CON TRASNPORTE CONTRATADO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {SerieName} DE TIPO {Me.TipoFrefactura}",
                    .ViewKey = $"CP_{SerieName}",
                    .BookName = BookNameSerie,
                    .UseSchedule = False,
                    .ScheduleKey = String.Empty,
                    .ShowEmailButton = False
                }
                integradorconfig.Id = IntegratorConfigBal.Save(integradorconfig)
                IntegratorConfig_Info = integradorconfig
            Else
                IntegratorConfig_Info = IntegratorConfigBal.GetIntegratorConfig(integratorconfigid)
            End If

            '---Guardando el subset en el integrador
            SaveSubsetIntegrador(Subset_Info, IntegratorConfig_Info.Key)
            'CARTA PORTE GENERAL
            SavePagesIntegradorCartaPorteGeneral(IntegratorConfig_Info)
            'MERCANCIAS
            SavePagesIntegradorMercancias(IntegratorConfig_Info)
            'UBICACIONES
            SavePagesIntegradorUbicaciones(IntegratorConfig_Info)
            'AUTOTRANSPORTE_FEDERAL
            SavePagesIntegradorATF(IntegratorConfig_Info)
            'OPERADORES
            SavePagesIntegradorOperadores(IntegratorConfig_Info)
            'ARRENDATARIOS
            SavePagesIntegradorArrendatarios(IntegratorConfig_Info)
            Return IntegratorConfig_Info
        Catch ex As Exception
            Throw New Exception($"getOrCreateIntegradorLogisticaTC_ATF_NAC: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Adds the one-to-one page for the complement book, shown through view CP_ATF_COMP_NAC. The
    ''' page is looked up by configuration key and name and saved only when absent. An existing page
    ''' keeps its stored settings even if the values below are changed.
    ''' </summary>
    Public Sub SavePagesIntegradorCartaPorteGeneral(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "CartaPorteGeneral"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "Carta Porte General"
                    .BookName = New CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL().BookName
                    .ViewKey = "CP_ATF_COMP_NAC"
                    ' Every page built in this class sets OrderIndex 0, so this value does not
                    ' distinguish their order.
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.ONE_TO_ONE
                    .ConfigurationKey = IntegradorConfig.Key
                    ' Pairs the parent's CVE_BLOQ with OperacionBookId and its NUM_DOC with
                    ' OperacionId, the hidden fields of the same names. Every page method in this
                    ' class repeats these two relations.
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Goods page. It differs from the general page in its book, its view CP_ATF_MER_NAC and its
    ''' PARENT_CHILD relation type.
    ''' </summary>
    Public Sub SavePagesIntegradorMercancias(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "Mercancias"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "Mercancias"
                    ' A BAL is created only to read its BookName.
                    .BookName = New CartaPorteCore.BusinessLayer.CLS_CartaPorteMercancia_BAL().BookName
                    .ViewKey = "CP_ATF_MER_NAC"
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.PARENT_CHILD
                    .ConfigurationKey = IntegradorConfig.Key
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Locations page. It uses a PARENT_CHILD relation, view CP_ATF_UBICACION and the same two
    ''' field relations.
    ''' </summary>
    Public Sub SavePagesIntegradorUbicaciones(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "Ubicaciones"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "Ubicaciones"
                    ' The book name comes from a newly created locations BAL.
                    .BookName = New CartaPorteCore.BusinessLayer.CLS_CartaPorteUbicacion_BAL().BookName
                    .ViewKey = "CP_ATF_UBICACION"
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.PARENT_CHILD
                    .ConfigurationKey = IntegradorConfig.Key
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Page for this class's own book. It has an empty view key and a ONE_TO_ONE relation, and it
    ''' is the only page whose book name comes from Me rather than from another BAL.
    ''' </summary>
    Public Sub SavePagesIntegradorATF(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "AutoTrasporteFederal"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "AutoTrasporte Federal"
                    .BookName = Me.BookName
                    .ViewKey = String.Empty
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.ONE_TO_ONE
                    .ConfigurationKey = IntegradorConfig.Key
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Operators page. It uses a PARENT_CHILD relation, no view key and the same field relations.
    ''' </summary>
    Public Sub SavePagesIntegradorOperadores(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "Operadores"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "Operadores"
                    .BookName = New CartaPorteCore.BusinessLayer.CLS_CartaPorteOperador_BAL().BookName
                    .ViewKey = String.Empty
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.PARENT_CHILD
                    .ConfigurationKey = IntegradorConfig.Key
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Owners page, built on the same pattern as the operators page, for the owners book.
    ''' </summary>
    Public Sub SavePagesIntegradorPropietarios(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "Propietarios"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "Propietarios"
                    .BookName = New CartaPorteCore.BusinessLayer.CLS_CartaPortePropietario_BAL().BookName
                    .ViewKey = String.Empty
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.PARENT_CHILD
                    .ConfigurationKey = IntegradorConfig.Key
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Lessees page, appended by the two contracted-transport integrator methods.
    ''' </summary>
    Public Sub SavePagesIntegradorArrendatarios(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "Arrendatarios"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "Arrendatarios"
                    .BookName = New CartaPorteCore.BusinessLayer.CLS_CartaPorteArrendatario_BAL().BookName
                    .ViewKey = String.Empty
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.PARENT_CHILD
                    .ConfigurationKey = IntegradorConfig.Key
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Notified-parties page, built on the same pattern for the notified book.
    ''' </summary>
    Public Sub SavePagesIntegradorNotificados(IntegradorConfig As CLS_IntegratorConfig_Info)
        Try
            Dim IntegratorPageBAL As New CLS_IntegratorPage_BAL
            Dim integrator_page_info As New CLS_IntegratorPage_Info With
            {
                .Name = "Notificados"
            }
            If IntegratorPageBAL.GetPage(IntegradorConfig.Key, integrator_page_info.Name) Is Nothing Then
                With integrator_page_info
                    .Description = "Notificados"
                    .BookName = New CartaPorteCore.BusinessLayer.CLS_CartaPorteNotificado_BAL().BookName
                    .ViewKey = String.Empty
                    .OrderIndex = 0
                    .PageType = CLS_IntegratorPage_Info.ePageType.FORM
                    .RelationType = CLS_IntegratorPage_Info.eRelationType.PARENT_CHILD
                    .ConfigurationKey = IntegradorConfig.Key
                    .FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info) From {
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "CVE_BLOQ", '//// BOOK REFERENCE
                                            .FieldName = "OperacionBookId" '////Carta Porte BOOK REFERENCE
                                        },
                                    New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With
                                        {
                                            .ParentFieldName = "NUM_DOC", '/// DOCUMENT REFERENCE
                                            .FieldName = "OperacionId" '///  DOCUMENT REFERENCE
                                        }
                                    }
                End With
                IntegratorPageBAL.Save(integrator_page_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SavePagesIntegradorMercancias: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Links a subset to an integrator configuration, looked up by configuration key and the
    ''' subset's Code, with the subset Title stored as SubsetName. An existing link is left as it
    ''' is. A Nothing Subset_Info throws on the Code access, and that exception is rethrown with the
    ''' method name.
    ''' </summary>
    Public Sub SaveSubsetIntegrador(Subset_Info As CLS_SubsetInfo, IntegradorKey As String)
        Try
            Dim IntegratorSubsetBal As New CLS_IntegratorSubset_BAL
            Dim integratorsubset_info As New CLS_IntegratorSubset_Info
            If IntegratorSubsetBal.GetSubset(IntegradorKey, Subset_Info.Code) Is Nothing Then
                integratorsubset_info.SubsetKey = Subset_Info.Code
                integratorsubset_info.SubsetName = Subset_Info.Title
                integratorsubset_info.ConfigurationKey = IntegradorKey
                ' The new link records only key, name and configuration key. Any other properties
                ' of CLS_IntegratorSubset_Info keep their defaults.
                IntegratorSubsetBal.Save(integratorsubset_info)
            End If
        Catch ex As Exception
            Throw New Exception($"SaveSubsetIntegrador: {ex.Message}")
        End Try
    End Sub
#End Region
End Class
End Namespace
