' Builds the definition of the "Retencion_Captura" book, the master table of withholdings, so the
' eBook framework can create it. GetBookStructure fills a CLS_BookInfo, an open book with folios
' starting at 1 and the current user as last user. It then fills a CLS_Template whose field list
' comes from GetTemplateFieldCollection and wraps both, with the caller's assembly name, into a
' CLS_BookStructure. GetTemplateFieldCollection returns a fixed, ordered list of field
' definitions: visible capture fields with screen coordinates, tab order, lengths, mandatory
' flags, validation and display formats, plus hidden fields for stamping, certificate, XML and
' cancellation data. The book name and version come from the class fields, so both methods agree
' on them.
Imports System.Drawing.Printing
Imports System.Xml
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Library
Imports LORVAVEX.MINETRA.CoreFoundation.Data

Namespace BusinessLayer
Partial Public Class CLS_RetencionesBAL

#Region "CLS_BookCFDBAL Members"

#Region "Declarations "

    ''' <summary>
    ''' Read once, when the instance is created, from the process working directory; later changes
    ''' to the current directory do not update it.
    ''' </summary>
    Private m_TempPath As String = System.Environment.CurrentDirectory
    ''' <summary>
    ''' Serves as the book's Name, its HeaderTableName and the template's Description, so changing
    ''' this one value renames all three together.
    ''' </summary>
    Private m_BookName As String = "Retencion_Captura"
    ''' <summary>
    ''' Copied onto the template's Version property in GetBookStructure; the template built here
    ''' always carries this fixed value.
    ''' </summary>
    Private m_Version As String = "4.2.0.3"
    ''' <summary>
    ''' A new data-layer object is created with every instance of this class, as part of field
    ''' initialization.
    ''' </summary>
    Private m_RetencionesDAL As New DataLayer.CLS_Retencion_DAL

#End Region

#Region "Methods "

    ''' ===========================================================================
    ''' <summary>
    '''Generates and returns a structure object of the Retenciones master table whose components can be used to create the same table
    ''' </summary>
    ''' <returns>A CLS_BookStructure object</returns>
    ''' ===========================================================================
    Function GetBookStructure(ByVal assamblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        ' Starts as Nothing and is assigned only after the book, the template and the structure
        ' have all been built. The catch block rethrows rather than swallowing, so a normal return
        ' always carries a constructed object.
        Dim [structure] As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
        Try
            Dim book As New eBook.EntityObjects.CLS_BookInfo
            With book
                ' Both the current and the initial folio start at 1, so a newly created book
                ' numbers its first record 1.
                .ActualFolio = 1
                .InitialFolio = 1
                ' Reads the login from the global gUsuario object; if that object is not yet set,
                ' the resulting exception is wrapped by the catch below.
                .LastUser = gUsuario.Login
                .Description = "Retenciones"
                ' The header table takes the same name as the book, so the physical master table
                ' is named "Retencion_Captura" while m_BookName keeps that value.
                .HeaderTableName = m_BookName
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Open
                .Name = m_BookName

            End With

            Dim template As eBook.BusinessLayer.CLS_Template
            template = New eBook.BusinessLayer.CLS_Template

            With template
                .Description = m_BookName
                ' The field list is built inside the Try block. Any failure in
                ' GetTemplateFieldCollection, such as the book-id lookup or the help-id creation
                ' for the month fields, surfaces with the "GetBookStructure:" prefix.
                .Fields = GetTemplateFieldCollection()
                .Version = m_Version
            End With

            'luego creamos la estructura y la pasamos al objeto
            [structure] = New CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure(assamblyName, _
                                                                        book, _
                                                                        "Tabla maestra de Retenciones", _
                                                                        template)
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes its message with the
            ' method name, so the underlying cause and stack stay available to callers.
            Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
        End Try

        Return [structure]
    End Function

    ''' ===========================================================================
    ''' <summary>
    ''' Obtiene la colección de campos que conforman al libro
    ''' </summary>
    ''' ===========================================================================
    Function GetTemplateFieldCollection() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
        ' Fields are added in the order they are built here; that order is separate from TabIndex,
        ' which sets keyboard order.
        Dim oCollection As New eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim oTemplateField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' Created only to look up a book id by name through CLS_Book.GetBookId.
        Dim oLibro As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

        ' Runs a lookup of the book named "eTipoRetencion" each time the field collection is
        ' built, so building the template needs that lookup to succeed.
        Dim gIDTipoRetencion As Integer = oLibro.GetBookId("eTipoRetencion")
        ' Withholding key field: the only field marked as key and mandatory in the upper-left
        ' column. TabIndex values here mostly advance in steps of 4 (serie 0, CveRet 4,
        ' CveDescript 8, Descr 12, CURPE 16), so a new field can take an in-between value without
        ' renumbering the rest.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 26
            .Description = "Clave"
            .FieldName = "CveRet"
            .FieldType = "TEXTO"
            .Documentation = "Atributo requerido para expresar la clave de la retención e información de pagos de acuerdo al catálogo por el SAT. Presione la tecla F4 para mostrar ayuda"
            .Hide = False
            .Length = 50
            .isMandatory = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 4
            .Width = 112
            .isKeyField = True
        End With
        oCollection.Add(oTemplateField)

        ' Read-only display of the key's description, placed at X 0 with width 412 so it spans
        ' under the key. It sets no isMandatory, so it keeps the field class default.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 0
            .Coord_Y = 48
            .Description = "Descripcion de la Retención"
            .FieldName = "CveDescript"
            .FieldType = "TEXTO"
            .Documentation = "Atributo para visualizar la descripcion de la clave de una retención"
            .Hide = False
            .Read_Only = True
            .SectionType = "E"
            .TabIndex = 8
            .Length = 200
            .Width = 412
        End With
        oCollection.Add(oTemplateField)

        ' Optional free-text description; Length 100 caps the stored text, while Width 412 only
        ' sets its on-screen size.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 69
            .Description = "Descripción"
            .FieldName = "Descr"
            .FieldType = "TEXTO"
            .Documentation = "Atributo opcional que expresa la descripción de la retención e información de pagos en caso de que se haya elegido el valor para 'Otro tipo de Retenciones'"
            .Hide = False
            .Length = 100
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 12
            .Width = 412
        End With
        oCollection.Add(oTemplateField)

        ' Issuer CURP, optional; it shares the left column (X 40) with the key and description
        ' fields, stacked by Coord_Y 26, 48, 69, 92.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 92
            .Description = "CURP Emisor"
            .FieldName = "CURPE"
            .FieldType = "TEXTO"
            .Documentation = "Atributo opcional para la Clave Única del Registro Poblacional del contribuyente emisor del documento de Retención e Información de Pagos."
            .Hide = False
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 16
            .Width = 400
        End With
        oCollection.Add(oTemplateField)

        ' Receiver block begins here in a right-hand column around X 605 to 664, with tab indexes
        ' 48 through 65, after the left-column fields. Nationality is mandatory; its documentation
        ' limits it to 'Nacional' or 'Extranjero', but this template sets no validation string for
        ' it.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 655
            .Coord_Y = 4
            .Description = "Nacionalidad Receptor"
            .FieldName = "NacionalidadRec"
            .FieldType = "TEXTO"
            .Documentation = "Atributo requerido para expresar la nacionalidad del receptor del documento. Los únicos valores permitidos son 'Nacional' y 'Extranjero'"
            .Hide = False
            .Length = 112
            .Read_Only = False
            .isMandatory = True
            .SectionType = "E"
            .TabIndex = 48
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' Explicitly not mandatory at template level; its documentation ties the RFC to a
        ' 'Nacional' receiver, and that condition is not expressed in these properties.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 664
            .Coord_Y = 25
            .Description = "RFC Receptor"
            .FieldName = "RFCReceptor"
            .FieldType = "TEXTO"
            .Documentation = "Atributo requerido para la clave del Registro Federal de Contribuyentes correspondiente al contribuyente receptor del documento en caso de ser 'Nacional'."
            .Hide = False
            .isMandatory = False
            .Length = 100
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 52
            .Width = 212
        End With
        oCollection.Add(oTemplateField)

        ' Marked mandatory even though its documentation text calls it optional; the isMandatory
        ' flag is what the template carries.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 655
            .Coord_Y = 46
            .Description = "Razón Social Receptor"
            .FieldName = "RaznSocialRecep"
            .FieldType = "TEXTO"
            .Documentation = "Atributo opcional para el nombre, denominación o razón social del contribuyente receptor del documento."
            .Hide = False
            .Length = 100
            .Read_Only = False
            .isMandatory = True
            .SectionType = "E"
            .TabIndex = 56
            .Width = 300
        End With
        oCollection.Add(oTemplateField)

        ' Receiver CURP, optional. Length 50 matches the issuer CURP field above.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 664
            .Coord_Y = 68
            .Description = "CURP Receptor"
            .FieldName = "CurpReceptor"
            .FieldType = "TEXTO"
            .Documentation = "Atributo opcional para la Clave Única del Registro Poblacional del contribuyente receptor del documento en cao de que éste sea 'Nacional'."
            .Hide = False
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 60
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' Foreign tax registration number. It sits at X 605, left of the other receiver fields at
        ' 655 to 664, with a 20-character limit.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 605
            .Coord_Y = 111
            .Description = "Registro de identificación fiscal"
            .FieldName = "Registrodeident"
            .FieldType = "TEXTO"
            .Documentation = "Atributo opcional para expresar el número de registro de identificación fiscal del receptor del documento cuando sea residente en el extranjero."
            .Hide = False
            .Length = 20
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 64
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' IsEmail is set only on this field, marking it for e-mail handling by the template
        ' library.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 664
            .Coord_Y = 90
            .Description = "eMail Receptor"
            .FieldName = "email"
            .FieldType = "TEXTO"
            .Documentation = "Atributo opcional para expresar el correo electrónico del receptor del documento cuando sea residente en el extranjero."
            .Hide = False
            .Length = 100
            .IsEmail = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 65
            .Width = 212
        End With
        oCollection.Add(oTemplateField)

        ' Numeric period fields get letters in sequence: Mesinicial A, MesFinal B, Ejercicio C,
        ' then the amounts D to I. Validation strings such as ">0^" are stored exactly as written
        ' and interpreted by the template library.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 128
            .Description = "Mes Inicial"
            .FieldName = "Mesinicial"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para la expresión del mes inicial del periodo de la Retención e Información de Pagos."
            .Hide = False
            .Length = 50
            .Letter = "A"
            .Read_Only = False
            .isMandatory = True
            .SectionType = "E"
            .TabIndex = 20
            .Width = 112
            .Validation = ">0^"
        End With
        oCollection.Add(oTemplateField)

        ' Length here is 24 instead of 50; its hidden SAT counterpart below repeats the same
        ' length.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 150
            .Description = "Mes Final"
            .FieldName = "MesFinal"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para la expresión del mes final del periodo de la Retención e Información de Pagos."
            .Hide = False
            .Length = 24
            .isMandatory = True
            .Letter = "B"
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 24
            .Width = 112
            .Validation = "<13^"
        End With
        oCollection.Add(oTemplateField)

        ' Fiscal-year field; its validation string ">2020^" is passed through unchanged like the
        ' month validations.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 170
            .Description = "Ejercicio"
            .FieldName = "Ejercicio"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para la expresión del ejercicio fiscal (año)."
            .Hide = False
            .isMandatory = True
            .Length = 50
            .Letter = "C"
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 28
            .Width = 112
            .Validation = ">2020^"
        End With
        oCollection.Add(oTemplateField)

        ' Hidden text companion of Mesinicial, with identical coordinates (40,128), TabIndex 20
        ' and length. It uses letter Y instead of A and gets a help id for the month catalog.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 128
            .Description = "Mes Inicial"
            .FieldName = "MesinicialSAT"
            .FieldType = "TEXTO"
            .Documentation = "Atributo requerido para la expresión del mes inicial del periodo de la Retención e Información de Pagos."
            .Hide = True
            .Length = 50
            .Letter = "Y"
            .Read_Only = False
            .isMandatory = True
            .SectionType = "E"
            .TabIndex = 20
            .Width = 112
            ' CLS_CDFIMesesBAL.GetOrCreateHelpMesesRetencion is called once here and again for
            ' MesFinalSAT, so each build of the collection makes two calls.
            .HelpId = CLS_CDFIMesesBAL.GetOrCreateHelpMesesRetencion()
        End With
        oCollection.Add(oTemplateField)

        ' Hidden companion of MesFinal, mirroring its coordinates (40,150), TabIndex 24 and length
        ' 24, with letter Z and the same month help id.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 150
            .Description = "Mes Final"
            .FieldName = "MesFinalSAT"
            .FieldType = "TEXTO"
            .Documentation = "Atributo requerido para la expresión del mes final del periodo de la Retención e Información de Pagos."
            .Hide = True
            .Length = 24
            .isMandatory = True
            .Letter = "Z"
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 24
            .Width = 112
            .HelpId = CLS_CDFIMesesBAL.GetOrCreateHelpMesesRetencion()
        End With
        oCollection.Add(oTemplateField)

        ' Amount fields use DisplayFormat "c2", the .NET currency format with two decimals; for
        ' example, 1234.5 displays as 1,234.50 with the current culture's currency symbol. They
        ' sit in a middle column near X 335 to 339, with Y stepping roughly 21 per row from 128.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 328
            .Coord_Y = 128
            .Description = "Monto Total Operación"
            .FieldName = "Montototal"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para expresar el total del monto de la operación que se relaciona en el comprobante."
            .Hide = False
            .Length = 50
            .Letter = "D"
            .isMandatory = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 32
            .Width = 112
            .DisplayFormat = "c2"
        End With
        oCollection.Add(oTemplateField)

        ' Gravado and the next field, exento, are both mandatory, alongside the total at D; the
        ' template stores no rule relating the three amounts.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 339
            .Coord_Y = 150
            .Description = "Monto Total Gravado"
            .FieldName = "Montogravado"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para expresar el total del monto gravado de la operación que se relaciona en el comprobante."
            .Hide = False
            .Length = 50
            .isMandatory = True
            .Letter = "E"
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 36
            .Width = 112
            .DisplayFormat = "c2"
        End With
        oCollection.Add(oTemplateField)

        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 338
            .Coord_Y = 170
            .Description = "Monto Total Exento"
            .FieldName = "Montoexento"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para expresar el total del monto exento de la operación que se relaciona en el comprobante."
            .Hide = False
            .Length = 50
            .Letter = "F"
            .isMandatory = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 40
            .Width = 112
            .DisplayFormat = "c2"
        End With
        oCollection.Add(oTemplateField)

        ' The documentation describes this as the sum of the ImpRetenidos amounts; the template
        ' only declares the field, and nothing in this collection computes that sum.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 335
            .Coord_Y = 191
            .Description = "Monto Total Retenido"
            .FieldName = "Montototalreten"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para expresar el monto total de las retenciones. Sumatoria de los montos de retención del nodo ImpRetenidos."
            .Hide = False
            .Length = 50
            .Letter = "G"
            .isMandatory = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 44
            .Width = 112
            .DisplayFormat = "c2"
        End With
        oCollection.Add(oTemplateField)

        ' Hidden and not mandatory; it shares TabIndex 44 with Montototalreten and
        ' ISRCorrespondiente.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 339
            .Coord_Y = 212
            .Description = "Utilidad Bimestral"
            .FieldName = "UtilidadBimestral"
            .FieldType = "NUMERO"
            .Documentation = "Atributo condicional para expresar el monto de la utilidad bimestral."
            .Hide = True
            .Length = 50
            .Letter = "H"
            .isMandatory = False
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 44
            .Width = 112
            .DisplayFormat = "c2"
        End With
        oCollection.Add(oTemplateField)

        ' Hidden, optional ISR amount with letter I, the last letter in the visible-amount
        ' sequence that began with D.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 337
            .Coord_Y = 234
            .Description = "ISR Correspondiente"
            .FieldName = "ISRCorrespondiente"
            .FieldType = "NUMERO"
            .Documentation = "Atributo opcional para expresar el monto de ISR correspondiente al bimestre."
            .Hide = True
            .Length = 50
            .Letter = "I"
            .isMandatory = False
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 44
            .Width = 112
            .DisplayFormat = "c2"
        End With
        oCollection.Add(oTemplateField)

        ' Hidden system fields start here, all at Coord_X 1000 with Coord_Y mostly stepping by 20
        ' and TabIndex by 4 from 68. These carry stamping date, UUID, generated and cancelled
        ' flags, and certificate and XML data, and have no Documentation text.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 5
            .Description = "Fecha de timbrado"
            .FieldName = "FechaTimb"
            .FieldType = "FECHA"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 68
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 25
            .Description = "UUID"
            .FieldName = "uuid"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 72
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' SINO fields set no Length, as do the FECHA fields, so their size is left to the template
        ' library defaults.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 45
            .Description = "IsGenerated"
            .FieldName = "isGenerated"
            .FieldType = "SINO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 76
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' The cancellation flag and the following cancelledOn date form a pair at Y 65 and 85.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 65
            .Description = "IsCancelled"
            .FieldName = "isCancelled"
            .FieldType = "SINO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 80
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 85
            .Description = "CancelledOn"
            .FieldName = "cancelledOn"
            .FieldType = "FECHA"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 84
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' Visible and mandatory despite appearing among the hidden block; TabIndex 0 makes it
        ' first in keyboard order, at the top-left position (40,4), although it is added late in
        ' the collection.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 40
            .Coord_Y = 4
            .Description = "Serie"
            .FieldName = "serie"
            .FieldType = "TEXTO"
            .Hide = False
            .isMandatory = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 0
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' Hidden text field for the document's folio, stored per record and distinct from the
        ' book-level ActualFolio set in GetBookStructure.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 125
            .Description = "folio"
            .FieldName = "Folio"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 88
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' Hidden storage for the document XML, declared TEXTO with Length 100 like the other
        ' hidden text fields here.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 145
            .Description = "xml"
            .FieldName = "xml"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 92
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' Cert and the following NumCert share coordinates (1000,165); both are hidden, so they
        ' differ only by name and TabIndex 96 versus 100.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 165
            .Description = "Certificado"
            .FieldName = "Cert"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 96
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 165
            .Description = "Num Certificado"
            .FieldName = "NumCert"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 100
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' Sello and SelloSAT continue the hidden column at Y 185 and 205 with lengths of 100.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 185
            .Description = "sello"
            .FieldName = "Sello"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 104
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 205
            .Description = "selloSAT"
            .FieldName = "SelloSAT"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 100
            .TabIndex = 108
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' The SAT certificate field is limited to 30 characters, shorter than the 100 used by the
        ' other hidden text fields.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 225
            .Description = "CertificadoSAT"
            .FieldName = "CertSAT"
            .FieldType = "TEXTO"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .Length = 30
            .TabIndex = 112
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' FechaExp reuses coordinates (1000,145) from the xml field; it is the last hidden field,
        ' with TabIndex 116.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 1000
            .Coord_Y = 145
            .Description = "FechaExp"
            .FieldName = "FechaExp"
            .FieldType = "FECHA"
            .Hide = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 116
            .Width = 112
        End With
        oCollection.Add(oTemplateField)
        '=============================================================================
        '          Termina los campos ocultos
        '=============================================================================

        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        ' Visible total of withheld taxes placed after the hidden block, with TabIndex 120 so it
        ' comes late in keyboard order. It is not mandatory, despite its documentation calling it
        ' required.
        With oTemplateField
            .Coord_X = 631
            .Coord_Y = 189
            .Description = "Total Impuestos retenidos"
            .FieldName = "ImpRetenidos"
            .FieldType = "NUMERO"
            .Documentation = "Atributo requerido para expresar el total de los impuestos retenidos que se desprenden de los conceptos expresados en el comprobante que ampara retenciones e información de pagos."
            .Hide = False
            .Length = 50
            .Letter = ""
            .isMandatory = False
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 120
            .Width = 112
            .DisplayFormat = "c2"
        End With
        oCollection.Add(oTemplateField)

        ' Receiver fiscal-address postal code with a 30-character limit. It sets no isMandatory,
        ' so it keeps the field class default, while its documentation describes it as required.
        oTemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With oTemplateField
            .Coord_X = 648
            .Coord_Y = 132
            .Description = "Domicilio Fiscal Receptor"
            .FieldName = "DomicilioFiscalR"
            .Documentation = "Atributo requerido para registrar el código postal del domicilio fiscal del receptor del comprobante que ampara retenciones e información de pagos."
            .FieldType = "TEXTO"
            .Hide = False
            .Read_Only = False
            .SectionType = "E"
            .Length = 30
            .TabIndex = 124
            .Width = 112
        End With
        oCollection.Add(oTemplateField)

        ' A new collection is built on every call, repeating the book-id lookup and both help-id
        ' calls each time.
        Return oCollection

    End Function

#End Region

#End Region

End Class
End Namespace
