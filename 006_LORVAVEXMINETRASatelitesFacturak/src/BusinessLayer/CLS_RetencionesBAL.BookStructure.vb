' Defines the capture form and storage layout of the withholdings book. GetTemplateFieldCollection
' builds, block by block, a list of field descriptors; each gives a column its name, data type,
' screen position, width, length, tab order, visibility, mandatory flag and help text.
' GetBookStructure puts that list into a CLS_Template, pairs it with a CLS_BookInfo header, and
' returns both inside a CLS_BookStructure. Both methods read the shared book-name and version
' fields, so the header table name, the book name and the template description always match. Every
' call to GetBookStructure builds a new field collection. Its outside reads are the global
' gUsuario login, the book-id lookup and the help-id lookup for the two SAT month fields.
Imports MinetraData.v5._2._4._2.DatabaseManager
Imports ClosedXML
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer
    Partial Public Class CLS_RetencionesBAL
        ''' <summary>
        ''' Read once, when the instance is created, so later changes to the process's current
        ''' directory do not reach this field.
        ''' </summary>
        Dim m_TempPath As String = Environment.CurrentDirectory
        ''' <summary>
        ''' GetBookStructure uses this one value as the book name, the header table name and the
        ''' template description, so changing it renames all three together.
        ''' </summary>
        Dim m_BookName As String = "Retencion_Captura"
        ''' <summary>
        ''' Copied as a plain string into the template's Version by GetBookStructure; no parsing or
        ''' comparison of it happens here.
        ''' </summary>
        Dim m_Version As String = "4.2.0.3"
        ''' <summary>
        ''' The field initializer creates one DAL instance with every instance of this class, before
        ''' any constructor body runs.
        ''' </summary>
        Private m_RetencionesDAL As New CLS_Retencion_DAL

#Region "Constructor"

#End Region

#Region "Propiedades"

#End Region

        ''' <summary>
        ''' Returns a new collection of 37 field definitions on every call. Entries appear in the
        ''' order they are added, and each FieldName is distinct. Insertion order is not tab order:
        ''' serie is added late but has TabIndex 0, and DomicilioFiscalR is added last with the
        ''' highest TabIndex, 124. Every entry is tagged SectionType "E". Fields that never set
        ''' isMandatory, Letter or Documentation keep whatever CLS_Template_Fields holds by default.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection

            Dim m_formasPago As CLS_Template_Field_Collection
            m_formasPago = New CLS_Template_Field_Collection
            Dim ofield As New CLS_Template_Fields
            Dim oDaoHeader As New CLS_Book()
            ' Asks a new CLS_Book for the id stored under the key "eTipoRetencion"; this lookup
            ' runs each time the collection is built.
            Dim idBook As Integer = oDaoHeader.GetBookId("eTipoRetencion")
            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 26
            ofield.Description = "Clave"
            ' CveRet is the only entry flagged isKeyField, and it is mandatory. Its TabIndex of 4
            ' puts it straight after serie (0) in the left-hand column at X=40.
            ofield.FieldName = "CveRet"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo requerido para expresar la clave de la retención e información de pagos de acuerdo al catálogo por el SAT. Presione la tecla F4 para mostrar ayuda"
            ofield.Hide = False
            ofield.Length = 50
            ofield.isMandatory = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 4
            ofield.Width = 112
            ofield.isKeyField = True
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 0
            ofield.Coord_Y = 48
            ofield.Description = "Descripcion de la Retención"
            ofield.FieldName = "CveDescript"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo para visualizar la descripcion de la clave de una retención"
            ofield.Hide = False
            ' This is the only entry with Read_Only set to True, so it is the one field in the
            ' list that cannot be edited. It sits at X=0, left of the X=40 column, and is the
            ' widest field along with Descr (412).
            ofield.Read_Only = True
            ofield.SectionType = "E"
            ofield.TabIndex = 8
            ofield.Length = 200
            ofield.Width = 412
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 69
            ofield.Description = "Descripción"
            ofield.FieldName = "Descr"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo opcional que expresa la descripción de la retención e información de pagos en caso de que se haya elegido el valor para 'Otro tipo de Retenciones'"
            ofield.Hide = False
            ofield.Length = 100
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 12
            ofield.Width = 412
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 92
            ofield.Description = "CURP Emisor"
            ofield.FieldName = "CURPE"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo opcional para la Clave Única del Registro Poblacional del contribuyente emisor del documento de Retención e Información de Pagos."
            ofield.Hide = False
            ofield.Length = 50
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 16
            ofield.Width = 400
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ' The receiver block starts here at X of about 605 to 664, with tab indexes 48 to 65.
            ' In tab order it follows the left column (4 to 28) and the amounts (32 to 44). No
            ' Validation string is set, so the two allowed values named in the documentation text
            ' are not checked by this definition.
            ofield.Coord_X = 655
            ofield.Coord_Y = 4
            ofield.Description = "Nacionalidad Receptor"
            ofield.FieldName = "NacionalidadRec"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo requerido para expresar la nacionalidad del receptor del documento. Los únicos valores permitidos son 'Nacional' y 'Extranjero'"
            ofield.Hide = False
            ofield.Length = 112
            ofield.Read_Only = False
            ofield.isMandatory = True
            ofield.SectionType = "E"
            ofield.TabIndex = 48
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 664
            ofield.Coord_Y = 25
            ofield.Description = "RFC Receptor"
            ofield.FieldName = "RFCReceptor"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo requerido para la clave del Registro Federal de Contribuyentes correspondiente al contribuyente receptor del documento en caso de ser 'Nacional'."
            ofield.Hide = False
            ' Set to False explicitly. The documentation ties the requirement to a 'Nacional'
            ' receiver, and this flat field definition has no way to express that condition.
            ofield.isMandatory = False
            ofield.Length = 100
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 52
            ofield.Width = 212
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 655
            ofield.Coord_Y = 46
            ofield.Description = "Razón Social Receptor"
            ofield.FieldName = "RaznSocialRecep"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo opcional para el nombre, denominación o razón social del contribuyente receptor del documento."
            ofield.Hide = False
            ofield.Length = 100
            ofield.Read_Only = False
            ofield.isMandatory = True
            ofield.SectionType = "E"
            ofield.TabIndex = 56
            ofield.Width = 300
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 664
            ofield.Coord_Y = 68
            ofield.Description = "CURP Receptor"
            ofield.FieldName = "CurpReceptor"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo opcional para la Clave Única del Registro Poblacional del contribuyente receptor del documento en cao de que éste sea 'Nacional'."
            ofield.Hide = False
            ofield.Length = 50
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 60
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 605
            ofield.Coord_Y = 111
            ofield.Description = "Registro de identificación fiscal"
            ofield.FieldName = "Registrodeident"
            ofield.FieldType = "TEXTO"
            ' At Length 20 this is the shortest text field in the list; CertSAT and
            ' DomicilioFiscalR follow at 30.
            ofield.Documentation = "Atributo opcional para expresar el número de registro de identificación fiscal del receptor del documento cuando sea residente en el extranjero."
            ofield.Hide = False
            ofield.Length = 20
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 64
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 664
            ofield.Coord_Y = 90
            ofield.Description = "eMail Receptor"
            ofield.FieldName = "email"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo opcional para expresar el correo electrónico del receptor del documento cuando sea residente en el extranjero."
            ofield.Hide = False
            ofield.Length = 100
            ' The only entry with IsEmail set. Its TabIndex of 65 breaks the step-of-four pattern,
            ' so it falls between Registrodeident (64) and FechaTimb (68).
            ofield.IsEmail = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 65
            ofield.Width = 212
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 128
            ofield.Description = "Mes Inicial"
            ofield.FieldName = "Mesinicial"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo requerido para la expresión del mes inicial del periodo de la Retención e Información de Pagos."
            ofield.Hide = False
            ofield.Length = 50
            ofield.Letter = "A"
            ofield.Read_Only = False
            ofield.isMandatory = True
            ofield.SectionType = "E"
            ofield.TabIndex = 20
            ofield.Width = 112
            ' Only Mesinicial, MesFinal and Ejercicio carry a Validation string. Each string is
            ' stored here exactly as written, and this method does no checking of its own.
            ofield.Validation = ">0^"
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 150
            ofield.Description = "Mes Final"
            ofield.FieldName = "MesFinal"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo requerido para la expresión del mes final del periodo de la Retención e Información de Pagos."
            ofield.Hide = False
            ' The Length here is 24, while Mesinicial uses 50; the two month fields do not share a
            ' length.
            ofield.Length = 24
            ofield.isMandatory = True
            ofield.Letter = "B"
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 24
            ofield.Width = 112
            ofield.Validation = "<13^"
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 170
            ofield.Description = "Ejercicio"
            ofield.FieldName = "Ejercicio"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo requerido para la expresión del ejercicio fiscal (año)."
            ofield.Hide = False
            ofield.isMandatory = True
            ofield.Length = 50
            ofield.Letter = "C"
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 28
            ofield.Width = 112
            ' The lower bound for the fiscal year is stored in the same ">value^" form as the
            ' month bounds.
            ofield.Validation = ">2020^"
            m_formasPago.Add(ofield)

            ' A hidden TEXTO companion to the numeric Mesinicial. It has the same coordinates
            ' (40,128) and TabIndex 20, but its own Letter "Y" and a HelpId. The visible field
            ' takes the numeric month, and this one holds the text-type month value.
            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 128
            ofield.Description = "Mes Inicial"
            ofield.FieldName = "MesinicialSAT"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo requerido para la expresión del mes inicial del periodo de la Retención e Información de Pagos."
            ofield.Hide = True
            ofield.Length = 50
            ofield.Letter = "Y"
            ofield.Read_Only = False
            ofield.isMandatory = True
            ofield.SectionType = "E"
            ofield.TabIndex = 20
            ofield.Width = 112
            ' The help id comes from a static call on CLS_CDFIMesesBAL. Each SAT month block makes
            ' its own call, so the call runs twice per build of the collection.
            ofield.HelpId = CLS_CDFIMesesBAL.GetOrCreateHelpMesesRetencion()
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 150
            ofield.Description = "Mes Final"
            ' Mirrors MesFinal in the same way MesinicialSAT mirrors Mesinicial: same position
            ' (40,150), same TabIndex 24, Letter "Z", hidden.
            ofield.FieldName = "MesFinalSAT"
            ofield.FieldType = "TEXTO"
            ofield.Documentation = "Atributo requerido para la expresión del mes final del periodo de la Retención e Información de Pagos."
            ofield.Hide = True
            ofield.Length = 24
            ofield.isMandatory = True
            ofield.Letter = "Z"
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 24
            ofield.Width = 112
            ofield.HelpId = CLS_CDFIMesesBAL.GetOrCreateHelpMesesRetencion()
            m_formasPago.Add(ofield)


            ofield = New CLS_Template_Fields
            ofield.Coord_X = 328
            ofield.Coord_Y = 128
            ofield.Description = "Monto Total Operación"
            ofield.FieldName = "Montototal"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo requerido para expresar el total del monto de la operación que se relaciona en el comprobante."
            ofield.Hide = False
            ofield.Length = 50
            ofield.Letter = "D"
            ofield.isMandatory = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 32
            ofield.Width = 112
            ' "c2" is the standard .NET currency format with two decimals. When applied through
            ' .NET formatting, 1234.5 shows as $1,234.50 under a Mexican culture, and the symbol
            ' and separators follow the current culture.
            ofield.DisplayFormat = "c2"
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 339
            ofield.Coord_Y = 150
            ofield.Description = "Monto Total Gravado"
            ofield.FieldName = "Montogravado"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo requerido para expresar el total del monto gravado de la operación que se relaciona en el comprobante."
            ofield.Hide = False
            ofield.Length = 50
            ofield.isMandatory = True
            ofield.Letter = "E"
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 36
            ofield.Width = 112
            ofield.DisplayFormat = "c2"
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 338
            ofield.Coord_Y = 170
            ofield.Description = "Monto Total Exento"
            ofield.FieldName = "Montoexento"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo requerido para expresar el total del monto exento de la operación que se relaciona en el comprobante."
            ofield.Hide = False
            ofield.Length = 50
            ofield.Letter = "F"
            ofield.isMandatory = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 40
            ofield.Width = 112
            ofield.DisplayFormat = "c2"
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 335
            ofield.Coord_Y = 191
            ofield.Description = "Monto Total Retenido"
            ofield.FieldName = "Montototalreten"
            ofield.FieldType = "NUMERO"
            ' The documentation describes this as the sum of the ImpRetenidos amounts, but no
            ' formula links the two fields in this definition. Both are plain NUMERO entries.
            ofield.Documentation = "Atributo requerido para expresar el monto total de las retenciones. Sumatoria de los montos de retención del nodo ImpRetenidos."
            ofield.Hide = False
            ofield.Length = 50
            ofield.Letter = "G"
            ofield.isMandatory = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 44
            ofield.Width = 112
            ofield.DisplayFormat = "c2"
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 339
            ofield.Coord_Y = 212
            ofield.Description = "Utilidad Bimestral"
            ofield.FieldName = "UtilidadBimestral"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo condicional para expresar el monto de la utilidad bimestral."
            ' UtilidadBimestral and ISRCorrespondiente are the only hidden, non-mandatory amount
            ' fields. Both reuse TabIndex 44, which Montototalreten also uses.
            ofield.Hide = True
            ofield.Length = 50
            ofield.Letter = "H"
            ofield.isMandatory = False
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 44
            ofield.Width = 112
            ofield.DisplayFormat = "c2"
            m_formasPago.Add(ofield)


            ofield = New CLS_Template_Fields
            ofield.Coord_X = 337
            ofield.Coord_Y = 234
            ofield.Description = "ISR Correspondiente"
            ofield.FieldName = "ISRCorrespondiente"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo opcional para expresar el monto de ISR correspondiente al bimestre."
            ofield.Hide = True
            ofield.Length = 50
            ofield.Letter = "I"
            ofield.isMandatory = False
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 44
            ofield.Width = 112
            ofield.DisplayFormat = "c2"
            m_formasPago.Add(ofield)


            ofield = New CLS_Template_Fields
            ' From here the X=1000 column holds hidden stamping, status, certificate and seal
            ' fields. Their tab indexes run 68 to 116 in steps of four. None of these hidden
            ' entries sets Documentation.
            ofield.Coord_X = 1000
            ofield.Coord_Y = 5
            ofield.Description = "Fecha de timbrado"
            ofield.FieldName = "FechaTimb"
            ofield.FieldType = "FECHA"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 68
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 25
            ofield.Description = "UUID"
            ofield.FieldName = "uuid"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 72
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 45
            ofield.Description = "IsGenerated"
            ofield.FieldName = "isGenerated"
            ' isGenerated and isCancelled are the only two SINO fields in the collection.
            ofield.FieldType = "SINO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 76
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 65
            ofield.Description = "IsCancelled"
            ofield.FieldName = "isCancelled"
            ofield.FieldType = "SINO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 80
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 85
            ofield.Description = "CancelledOn"
            ofield.FieldName = "cancelledOn"
            ' cancelledOn is one of the three FECHA fields, with FechaTimb and FechaExp; all three
            ' are hidden.
            ofield.FieldType = "FECHA"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 84
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 40
            ofield.Coord_Y = 4
            ofield.Description = "Serie"
            ' serie is visible, mandatory and placed top-left at (40,4). Its TabIndex of 0 makes
            ' it the first stop in tab order, even though it is added after most other fields.
            ofield.FieldName = "serie"
            ofield.FieldType = "TEXTO"
            ofield.Hide = False
            ofield.isMandatory = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 0
            ofield.Width = 112
            m_formasPago.Add(ofield)


            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 125
            ofield.Description = "folio"
            ' Folio is hidden, unlike serie, and continues the hidden tab sequence at 88.
            ofield.FieldName = "Folio"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 88
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 145
            ofield.Description = "xml"
            ofield.FieldName = "xml"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 92
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 165
            ofield.Description = "Certificado"
            ofield.FieldName = "Cert"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 96
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ' NumCert uses the same coordinates as Cert, (1000,165), and only its TabIndex (100
            ' against 96) tells them apart in layout terms.
            ofield.Coord_Y = 165
            ofield.Description = "Num Certificado"
            ofield.FieldName = "NumCert"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 100
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 185
            ofield.Description = "sello"
            ofield.FieldName = "Sello"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 104
            ofield.Width = 112
            m_formasPago.Add(ofield)


            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 205
            ofield.Description = "selloSAT"
            ofield.FieldName = "SelloSAT"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 100
            ofield.TabIndex = 108
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ofield.Coord_Y = 225
            ofield.Description = "CertificadoSAT"
            ofield.FieldName = "CertSAT"
            ofield.FieldType = "TEXTO"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ' CertSAT is the only hidden text field whose Length is not 100.
            ofield.Length = 30
            ofield.TabIndex = 112
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 1000
            ' FechaExp reuses xml's coordinates (1000,145). It carries the last hidden tab index,
            ' 116.
            ofield.Coord_Y = 145
            ofield.Description = "FechaExp"
            ofield.FieldName = "FechaExp"
            ofield.FieldType = "FECHA"
            ofield.Hide = True
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 116
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ofield = New CLS_Template_Fields
            ofield.Coord_X = 631
            ofield.Coord_Y = 189
            ofield.Description = "Total Impuestos retenidos"
            ofield.FieldName = "ImpRetenidos"
            ofield.FieldType = "NUMERO"
            ofield.Documentation = "Atributo requerido para expresar el total de los impuestos retenidos que se desprenden de los conceptos expresados en el comprobante que ampara retenciones e información de pagos."
            ofield.Hide = False
            ofield.Length = 50
            ofield.Letter = ""
            ofield.isMandatory = False
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.TabIndex = 120
            ofield.Width = 112
            ofield.DisplayFormat = "c2"
            m_formasPago.Add(ofield)


            ' The last entry added, and its TabIndex of 124 is the highest, so it is the final
            ' stop in tab order. It sets no isMandatory value.
            ofield = New CLS_Template_Fields
            ofield.Coord_X = 648
            ofield.Coord_Y = 132
            ofield.Description = "Domicilio Fiscal Receptor"
            ofield.FieldName = "DomicilioFiscalR"
            ofield.Documentation = "Atributo requerido para registrar el código postal del domicilio fiscal del receptor del comprobante que ampara retenciones e información de pagos."
            ofield.FieldType = "TEXTO"
            ofield.Hide = False
            ofield.Read_Only = False
            ofield.SectionType = "E"
            ofield.Length = 30
            ofield.TabIndex = 124
            ofield.Width = 112
            m_formasPago.Add(ofield)

            ' The caller gets a new collection, so changes made to it do not affect later calls.
            Return m_formasPago
        End Function

        ''' <summary>
        ''' Builds the book header and template and passes assamblyName, without checking it, to the
        ''' CLS_BookStructure constructor. A failure in any step, including building the field list,
        ''' comes back as an Exception wrapping the original.
        ''' </summary>
        Public Function GetBookStructure(ByVal assamblyName As String) As CLS_BookStructure
            Dim st As CLS_BookStructure = Nothing
            Try
                Dim bi As New CLS_BookInfo

                ' Both the actual and initial folio start at 1 in the header built here.
                bi.ActualFolio = 1
                bi.InitialFolio = 1
                ' Reads the login of the global gUsuario when the structure is built. If gUsuario
                ' is Nothing, this line raises a NullReferenceException, which the Catch block
                ' wraps as "GetBookStructure: Object reference not set to an instance of an
                ' object."
                bi.LastUser = gUsuario.Login
                bi.Description = "Retenciones"
                ' The header table name and the book name both come from m_BookName, so they are
                ' always identical here.
                bi.HeaderTableName = m_BookName
                bi.Status = CLS_BookInfo.eStatus.Disponible
                bi.Name = m_BookName

                Dim t As New CLS_Template
                t.Description = m_BookName
                ' Each call builds a new field list through GetTemplateFieldCollection, so two
                ' structures never share one collection instance.
                t.Fields = GetTemplateFieldCollection()
                t.Version = m_Version
                st = New CLS_BookStructure(assamblyName, bi, "Tabla maestra de Retenciones", t)
            Catch ex As Exception
                ' Prefixes the message with the method name and keeps the original exception as
                ' InnerException, so the first cause and its stack trace stay available.
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try
            ' This line is reached only after the constructor call has assigned st, so the initial
            ' Nothing is never returned.
            Return st
        End Function

    End Class
End Namespace
