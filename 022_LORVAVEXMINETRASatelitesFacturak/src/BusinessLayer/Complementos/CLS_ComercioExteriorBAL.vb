' Builds the definition of the book described as "Complemento comercio exterior" and hands it to
' the book framework. GetBookStructure pairs a CLS_BookInfo with a CLS_Template, and the
' template's fields come from GetTemplateFieldCollection. That field list is rebuilt on every
' call: 54 entries with TabIndex 1 to 54 and Coord_Y equal to 20 times the tab index. Reading
' stored complement rows is passed straight to CLS_ComercioExteriorDAO, which also owns the book
' name that both the instance field and the shared BookName property read. ChangeHelpMoneda uses
' none of the class's state: it walks the series book ids returned by CLS_OperacionDAO.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Namespace BusinessLayer.Complementos
''' <summary>
''' Each instance owns one DAO and three fixed settings. The public methods do not depend on each
''' other, so GetBookStructure, GetComplementoByOperationId and ChangeHelpMoneda can be called in
''' any order and any number of times.
''' </summary>
Public Class CLS_ComercioExteriorBAL

    ''' <summary>
    ''' Assigned once in the constructor and reused for every lookup. Within this class only
    ''' GetComplementoByOperationId uses it; building the template and ChangeHelpMoneda never touch
    ''' it.
    ''' </summary>
    Private _ComercioExteriorDAO As CLS_ComercioExteriorDAO
    ''' <summary>
    ''' GetBookStructure copies this into CLS_Template.Version, so it versions the template layout.
    ''' It is separate from the DefaultValue "1.0" given to the Version field below, and changing
    ''' one does not change the other.
    ''' </summary>
    Private _Version As String = "4.5.2.0"
    ''' <summary>
    ''' Read from the DAO's shared BookName when the object is created, so it holds the same text
    ''' the shared BookName property returns. GetBookStructure uses it both as the book's Name and
    ''' as the template's Description.
    ''' </summary>
    Private _BookName As String = CLS_ComercioExteriorDAO.BookName

    ''' <summary>
    ''' The DAO is the only collaborator created here. GetBookStructure builds everything it needs
    ''' locally, and ChangeHelpMoneda creates its own objects on each call.
    ''' </summary>
    Public Sub New()
        _ComercioExteriorDAO = New CLS_ComercioExteriorDAO
    End Sub

    ''' <summary>
    ''' Pure pass-through: both ids go to the DAO unchanged and its list comes back as is, with no
    ''' filtering, sorting or exception wrapping in this class, so DAO errors reach the caller
    ''' directly. The parameter names match the hidden OperacionBookId and OperacionID template
    ''' fields.
    ''' </summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_ComercioExteriorInfo)
        Return _ComercioExteriorDAO.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Shared, so callers can read the book name without creating an instance and therefore without
    ''' creating a DAO. It reads the DAO's shared member on every access rather than the _BookName
    ''' copy held by an instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return CLS_ComercioExteriorDAO.BookName
        End Get
    End Property

    ''' <summary>
    ''' Assembles what the framework registers for this book: a CLS_BookInfo naming the book and its
    ''' module, and a CLS_Template holding the field list and the version. The AssemblyName argument
    ''' is passed only to the CLS_BookStructure constructor, while ModuleName comes from the project
    ''' resources, so the two can differ.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' Holds Nothing only while the Try runs. The Catch always rethrows, so a normal return
        ' always carries a fully constructed structure.
        Dim v_BookStructure As CLS_BookStructure = Nothing

        Try
            Dim v_BookInfo As New CLS_BookInfo

            ' The book info is filled in completely before the template is built. A failure in the
            ' field list therefore leaves this object unused, and it is discarded with the
            ' exception.
            With v_BookInfo
                ' The same literal is passed again as the third argument of the CLS_BookStructure
                ' constructor. Editing only one of them gives the book info and the structure
                ' different descriptions.
                .Description = "Complemento comercio exterior"
                .IsForModule = True
                .Name = _BookName
                .IsForModule = True
                ' Taken from My.Resources rather than from the AssemblyName parameter, so it keeps
                ' the resource value whatever the caller passes in.
                .ModuleName = My.Resources.AssemblyName

            End With

            ' The template groups the display fields with a description and a version. It is built
            ' after the book info, and both must exist before the structure can be constructed.
            Dim v_Template As New CLS_Template
            With v_Template
                ' Reuses the book name so the template and the book are registered under the same
                ' text. For example, a DAO BookName of "X" yields Name "X" on the book info and
                ' Description "X" on the template.
                .Description = _BookName
                ' A new collection is built on every call, so callers never share field objects.
                ' If the builder throws, the Catch below wraps its message again with this
                ' method's prefix.
                .Fields = GetTemplateFieldCollection()
                .Version = _Version
            End With

            ' The structure is created only after both parts are complete, so a partly filled
            ' structure never leaves this method.
            v_BookStructure = New CLS_BookStructure(AssemblyName, v_BookInfo, "Complemento comercio exterior", v_Template)

        Catch ex As Exception
            ' Worked example: a failure with message "M" inside GetTemplateFieldCollection reaches
            ' here as a new exception with message "M". It is rethrown as "GetBookStructure: M",
            ' with the caught exception kept as InnerException.
            Dim v_Message As String = String.Format("GetBookStructure: {0}", ex.Message)

            Throw New Exception(v_Message, ex)
        End Try

        Return v_BookStructure
    End Function

    ''' <summary>
    ''' Returns the field definitions in display order. TabIndex runs from 1 to 54 without gaps, and
    ''' Coord_Y is always 20 × TabIndex: TabIndex 1 sits at Y 20, TabIndex 14 at Y 280 and TabIndex
    ''' 54 at Y 1080. Coord_X is 5 for every field except OperacionBookId, OperacionGenericId and
    ''' MotivoTraslado, which use 50. Every field has Width 112 and SectionType "E".
    ''' </summary>
    Private Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            ' Fields are appended in the order they appear. A field added after ResidenciaFiscal
            ' should take TabIndex 55 and Coord_Y 1100 to keep the column continuous and the tab
            ' order matching the vertical order.
            Dim v_Collection As New CLS_Template_Field_Collection

            ' Every block below reuses this one variable but assigns a fresh CLS_Template_Fields
            ' before its With. Each Add therefore stores a separate object. Setting properties
            ' again without New would change an entry that is already in the collection.
            Dim v_TemplateField As New CLS_Template_Fields
            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 20
                ' In every block, Description and FieldName carry the same text. Any renamed field
                ' needs both updated together.
                .Description = "Version"
                .FieldName = "Version"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = True
                .Letter = ""
                ' Mandatory but read-only, with the default below, so its value comes from the
                ' template rather than from typing. It and OperacionID are the only read-only
                ' fields in the list.
                .Read_Only = True
                .SectionType = "E"


                .TabIndex = 1
                .Width = 112
                ' The default text for the complement version. It is independent of _Version,
                ' which is written to the template itself.
                .DefaultValue = "1.0"
                .Documentation = "Version del complemento."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 40
                .Description = "TipoOperacion"
                .FieldName = "TipoOperacion"
                .FieldType = "TEXTO"
                .Hide = False
                ' Length 1 allows a single character, matching the one-character codes listed in
                ' Documentation. This is one of six mandatory fields: Version, TipoOperacion,
                ' ReceptorNumRegIdTrib, Calle, CalleEmisor and CalleReceptor.
                .Length = 1
                .isMandatory = TRUE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 2
                .Width = 112
                .Documentation = "Atributo requerido que indica el tipo de operación de comercio exterior que se realiza, puede ser importación o exportación, A = exportación de servicios. 2 = exportación."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 60
                .Description = "ClaveDePedimento"
                .FieldName = "ClaveDePedimento"
                .FieldType = "TEXTO"
                .Hide = False
                ' Two characters wide. The field is optional, so the template accepts it empty.
                .Length = 2
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 3
                .Width = 112
                .Documentation = "Atributo que indica la clave de pedimento que se haya declarado conforme al apéndice 2 del anexo 22 de las reglas generales de comercio exterior."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 80
                .Description = "CertificadoOrigen"
                .FieldName = "CertificadoOrigen"
                ' Numeric with Length 1, which fits the 0 or 1 values its Documentation describes.
                ' Subdivision below uses the same type and length.
                .FieldType = "NUMERO"
                .Hide = False
                .Length = 1
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                .Width = 112
                .Documentation = "Atributo derivado de la excepción de certificados de Origen de los Tratados de Libre Comercio que ha celebrado México con diversos países. 0 = No Funge como certificado de origen 1 = Funge como certificado de origen."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 100
                .Description = "NumCertificadoOrigen"
                .FieldName = "NumCertificadoOrigen"
                .FieldType = "TEXTO"
                .Hide = False
                ' Forty characters, the same length as the two tax-registration fields
                ' ReceptorNumRegIdTrib and DestinatarioNumRegIdTrib.
                .Length = 40
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 112
                .Documentation = "Atributo opcional para expresar el folio del certificado de origen o el folio fiscal del CFDI con el que se pagó la expedición del certificado de origen."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 120
                .Description = "NumeroExportadorConfiable"
                .FieldName = "NumeroExportadorConfiable"
                .FieldType = "TEXTO"
                .Hide = False
                ' Fifty characters and optional. The only difference from the surrounding text
                ' fields is the length.
                .Length = 50
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 6
                .Width = 112
                .Documentation = "Atributo opcional que indica el número de exportador confiable, conforme al artículo 22 del Anexo 1 del Tratado de Libre Comercio con la Asociación Europea y a la Decisión de la Comunidad Europea."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 140
                .Description = "Incoterm"
                .FieldName = "Incoterm"
                .FieldType = "TEXTO"
                .Hide = False
                ' Three characters, the same length as the three country fields Pais, PaisEmisor
                ' and PaisReceptor.
                .Length = 3
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 7
                .Width = 112
                .Documentation = "Atributo que indica la clave del INCOTERM aplicable a la factura."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 160
                .Description = "Subdivision"
                .FieldName = "Subdivision"
                ' A second one-digit numeric flag. Per its Documentation, 0 means no subdivision
                ' and 1 means subdivision.
                .FieldType = "NUMERO"
                .Hide = False
                .Length = 1
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 8
                .Width = 112
                .Documentation = "Atributo que indica si la factura tiene o no subdivisión. Valores posibles:0 - no tiene subdivisión,1 - si tiene subdivisión."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 180
                .Description = "Observaciones"
                .FieldName = "Observaciones"
                .FieldType = "TEXTO"
                .Hide = False
                ' Three hundred characters. Only Nombre shares this length, and it is the longest
                ' in the list.
                .Length = 300
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 9
                .Width = 112
                .Documentation = "Atributo opcional en caso de ingresar alguna información adicional, como alguna leyenda que debe incluir el CFDI."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 200
                .Description = "TipoCambioUSD"
                .FieldName = "TipoCambioUSD"
                ' Numeric with Length 50, like TotalUSD. The one-digit flags use Length 1 instead.
                .FieldType = "NUMERO"
                .Hide = False
                .Length = 50
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
                .Documentation = "Atributo que indica el número de pesos mexicanos que equivalen a un dólar de Estados Unidos, de acuerdo al artículo 20 del Código Fiscal de la Federación."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 220
                .Description = "TotalUSD"
                .FieldName = "TotalUSD"
                ' Nothing in this class derives this total from TipoCambioUSD. Both are separate
                ' optional inputs in the template.
                .FieldType = "NUMERO"
                .Hide = False
                .Length = 50
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 11
                .Width = 112
                .Documentation = "Atributo que indica el importe total del comprobante en dólares de Estados Unidos."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 240
                .Description = "EmisorCurp"
                .FieldName = "EmisorCurp"
                .FieldType = "TEXTO"
                .Hide = False
                ' Eighteen characters. ReceptorCurp and DestinatarioCurp use the same length, so
                ' the three CURP fields stay aligned.
                .Length = 18
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 12
                .Width = 112
                .Documentation = "Atributo opcional para expresar la CURP del emisor del CFDI cuando es una persona física."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 260
                .Description = "ReceptorCurp"
                .FieldName = "ReceptorCurp"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 18
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 13
                .Width = 112
                .Documentation = "Atributo opcional para expresar la CURP del receptor del CFDI cuando es una persona física."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 280
                .Description = "ReceptorNumRegIdTrib"
                .FieldName = "ReceptorNumRegIdTrib"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 40
                ' The only mandatory field among the identifiers. DestinatarioNumRegIdTrib below
                ' has the same length but is optional.
                .isMandatory = TRUE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 14
                .Width = 112
                .Documentation = "Atributo requerido para incorporar el número de identificación o registro fiscal del país de residencia para efectos fiscales del receptor del CFDI."
            End With
            v_Collection.Add(v_TemplateField)


            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 300
                .Description = "DestinatarioNumRegIdTrib"
                .FieldName = "DestinatarioNumRegIdTrib"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 40
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 15
                .Width = 112
                .Documentation = "Atributo opcional para incorporar el número de identificación o registro fiscal del país de residencia para efectos fiscales del destinatario de la mercancía exportada."
            End With
            v_Collection.Add(v_TemplateField)


            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 320
                .Description = "Rfc"
                .FieldName = "Rfc"
                .FieldType = "TEXTO"
                .Hide = False
                ' Thirteen characters. The name has no prefix, but it sits between
                ' DestinatarioNumRegIdTrib and DestinatarioCurp, and its Documentation ties it to
                ' the destinatario.
                .Length = 13
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 16
                .Width = 112
                .Documentation = "Atributo opcional para expresar el RFC del destinatario de la mercancía exportada."
            End With
            v_Collection.Add(v_TemplateField)


            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 340
                .Description = "DestinatarioCurp"
                .FieldName = "DestinatarioCurp"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 18
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 17
                .Width = 112
                .Documentation = "Atributo opcional para expresar la CURP del destinatario de la mercancía cuando es persona física."
            End With
            v_Collection.Add(v_TemplateField)


            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 360
                .Description = "Nombre"
                .FieldName = "Nombre"
                .FieldType = "TEXTO"
                .Hide = False
                ' Three hundred characters, the same as Observaciones. It is the last destinatario
                ' field before the first address block.
                .Length = 300
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 18
                .Width = 112
                .Documentation = "Atributo opcional para expresar el nombre completo, denominación o razón social del destinatario de la mercancía exportada."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 380
                .Description = "Calle"
                .FieldName = "Calle"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 100
                ' Starts the first of three address blocks. The blocks run Calle…CodigoPostal
                ' (TabIndex 19–28), the Emisor set (33–42) and the Receptor set (43–52). Each
                ' block has ten fields in the same order with lengths 100, 55, 55, 120, 120, 250,
                ' 120, 30, 3 and 12, and only the street is mandatory.
                .isMandatory = TRUE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 19
                .Width = 112
                .Documentation = "Atributo requerido sirve para precisar la calle en que está ubicado el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 400
                .Description = "NumeroExterior"
                .FieldName = "NumeroExterior"
                .FieldType = "TEXTO"
                .Hide = False
                ' Exterior and interior numbers are both 55 characters. The same lengths repeat in
                ' the Emisor and Receptor blocks.
                .Length = 55
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 20
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar el número exterior en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 420
                .Description = "NumeroInterior"
                .FieldName = "NumeroInterior"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 55
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 21
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar el número interior, en caso de existir, en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 440
                .Description = "Colonia"
                .FieldName = "Colonia"
                .FieldType = "TEXTO"
                .Hide = False
                ' Colonia, Localidad and Municipio are all 120 characters in every address block.
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 22
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar la colonia o dato análogo en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 460
                .Description = "Localidad"
                .FieldName = "Localidad"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 23
                .Width = 112
                .Documentation = "Atributo opcional que sirve para precisar la ciudad, población, distrito u otro análogo en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 480
                .Description = "Referencia"
                .FieldName = "Referencia"
                .FieldType = "TEXTO"
                .Hide = False
                ' Two hundred fifty characters, the widest address field. Its counterparts
                ' ReferenciaEmisor and ReferenciaReceptor match it.
                .Length = 250
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 24
                .Width = 112
                .Documentation = "Atributo opcional para expresar una referencia geográfica adicional que permita una más fácil o precisa ubicación del domicilio del destinatario de la mercancía, por ejemplo las coordenadas GPS."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 500
                .Description = "Municipio"
                .FieldName = "Municipio"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 25
                .Width = 112
                .Documentation = "Atributo opcional que sirve para precisar el municipio, delegación, condado u otro análogo en donde se encuentra ubicado el destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 520
                .Description = "Estado"
                .FieldName = "Estado"
                .FieldType = "TEXTO"
                .Hide = False
                ' isMandatory is False, so the template treats this field as optional whatever its
                ' Documentation text says. The same holds for Pais and CodigoPostal and for their
                ' Emisor and Receptor counterparts.
                .Length = 30
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 26
                .Width = 112
                .Documentation = "Atributo requerido para señalar el estado, entidad, región, comunidad u otra figura análoga en donde se encuentra ubicado el domicilio del destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-2."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 540
                .Description = "Pais"
                .FieldName = "Pais"
                .FieldType = "TEXTO"
                .Hide = False
                ' Three characters. The Emisor and Receptor country fields repeat this length.
                .Length = 3
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 27
                .Width = 112
                .Documentation = "Atributo requerido que sirve para precisar el país donde se encuentra ubicado el destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-1."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 560
                .Description = "CodigoPostal"
                .FieldName = "CodigoPostal"
                .FieldType = "TEXTO"
                .Hide = False
                ' Twelve characters. It closes the first address block at TabIndex 28, Y 560.
                .Length = 12
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 28
                .Width = 112
                .Documentation = "Atributo requerido que sirve para asentar el código postal (PO, BOX) en donde se encuentra ubicado el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            ' Starts the three hidden link fields, TabIndex 29 to 31. Their names match the ids
            ' that GetComplementoByOperationId receives.
            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 580
                .Description = "OperacionID"
                .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                .FieldName = "OperacionID"
                .FieldType = "NUMERO"
                ' Hidden and read-only. Neither Length nor DefaultValue is set in this block, so
                ' both keep the values a new CLS_Template_Fields starts with.
                .Hide = True
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"


                .TabIndex = 29
                .Width = 112
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                ' This field and the next two use Coord_X 50 instead of 5. Their Coord_Y still
                ' follows 20 × TabIndex: 600, 620 and 640.
                .Coord_X = 50
                .Coord_Y = 600
                .Description = "OperacionBookId"
                .Documentation = "Id del book de la prefactura a la que se relaciona este complemento."
                .FieldName = "OperacionBookId"
                .FieldType = "NUMERO"
                .Hide = True
                .Length = 50
                .isMandatory = FALSE
                .Letter = ""
                ' Unlike OperacionID, this one is hidden but not read-only. It starts at 0 through
                ' DefaultValue.
                .Read_Only = FALSE
                .SectionType = "E"


                .TabIndex = 30
                .Width = 112
                .DefaultValue = 0

            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 50
                .Coord_Y = 620
                .Description = "OperacionGenericId"
                .Documentation = "Numero de documento de la prefactura que se relaciona a este complemento."
                .FieldName = "OperacionGenericId"
                .FieldType = "NUMERO"
                .Hide = True
                .Length = 50
                .isMandatory = FALSE
                ' The only field whose Letter is not empty. Every other block sets it to "".
                .Letter = "AC"
                .Read_Only = FALSE
                .SectionType = "E"


                .TabIndex = 31
                .Width = 112
                ' Starts at 0 like OperacionBookId. Both are hidden numeric fields of Length 50.
                .DefaultValue = 0
            End With
            v_Collection.Add(v_TemplateField)

            ' Visible, unlike the three fields before it, but it shares their Coord_X of 50. Its
            ' Documentation only repeats the field name.
            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 50
                .Coord_Y = 640
                .Description = "MotivoTraslado"
                .Documentation = "MotivoTraslado"
                .FieldName = "MotivoTraslado"
                .FieldType = "TEXTO"
                .Hide = FALSE
                .Length = 100
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = FALSE
                .SectionType = "E"


                .TabIndex = 32
                .Width = 112
            End With
            v_Collection.Add(v_TemplateField)

            ' Starts the Emisor address block at TabIndex 33. It is mandatory like Calle and
            ' CalleReceptor.
            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 660
                .Description = "CalleEmisor"
                .FieldName = "CalleEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 100
                .isMandatory = TRUE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 33
                .Width = 112
                ' The Documentation texts in this block repeat those of the unprefixed address
                ' block word for word. Only the names, positions and tab indexes differ.
                .Documentation = "Atributo requerido sirve para precisar la calle en que está ubicado el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 680
                .Description = "NumeroExteriorEmisor"
                .FieldName = "NumeroExteriorEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 55
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 34
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar el número exterior en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 700
                .Description = "NumeroInteriorEmisor"
                .FieldName = "NumeroInteriorEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 55
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 35
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar el número interior, en caso de existir, en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 720
                .Description = "ColoniaEmisor"
                .FieldName = "ColoniaEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 36
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar la colonia o dato análogo en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 740
                .Description = "LocalidadEmisor"
                .FieldName = "LocalidadEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 37
                .Width = 112
                .Documentation = "Atributo opcional que sirve para precisar la ciudad, población, distrito u otro análogo en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 760
                .Description = "ReferenciaEmisor"
                .FieldName = "ReferenciaEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 250
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 38
                .Width = 112
                .Documentation = "Atributo opcional para expresar una referencia geográfica adicional que permita una más fácil o precisa ubicación del domicilio del destinatario de la mercancía, por ejemplo las coordenadas GPS."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 780
                .Description = "MunicipioEmisor"
                .FieldName = "MunicipioEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 39
                .Width = 112
                .Documentation = "Atributo opcional que sirve para precisar el municipio, delegación, condado u otro análogo en donde se encuentra ubicado el destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 800
                .Description = "EstadoEmisor"
                .FieldName = "EstadoEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 30
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 40
                .Width = 112
                .Documentation = "Atributo requerido para señalar el estado, entidad, región, comunidad u otra figura análoga en donde se encuentra ubicado el domicilio del destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-2."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 820
                .Description = "PaisEmisor"
                .FieldName = "PaisEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 3
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 41
                .Width = 112
                .Documentation = "Atributo requerido que sirve para precisar el país donde se encuentra ubicado el destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-1."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 840
                .Description = "CodigoPostalEmisor"
                .FieldName = "CodigoPostalEmisor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 12
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 42
                .Width = 112
                .Documentation = "Atributo requerido que sirve para asentar el código postal (PO, BOX) en donde se encuentra ubicado el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            ' Starts the Receptor address block at TabIndex 43, immediately after
            ' CodigoPostalEmisor at 42.
            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 860
                .Description = "CalleReceptor"
                .FieldName = "CalleReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 100
                .isMandatory = TRUE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 43
                .Width = 112
                .Documentation = "Atributo requerido sirve para precisar la calle en que está ubicado el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 880
                .Description = "NumeroExteriorReceptor"
                .FieldName = "NumeroExteriorReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 55
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 44
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar el número exterior en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 900
                .Description = "NumeroInteriorReceptor"
                .FieldName = "NumeroInteriorReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 55
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 45
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar el número interior, en caso de existir, en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 920
                .Description = "ColoniaReceptor"
                .FieldName = "ColoniaReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 46
                .Width = 112
                .Documentation = "Atributo opcional sirve para expresar la colonia o dato análogo en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 940
                .Description = "LocalidadReceptor"
                .FieldName = "LocalidadReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 47
                .Width = 112
                .Documentation = "Atributo opcional que sirve para precisar la ciudad, población, distrito u otro análogo en donde se ubica el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 960
                .Description = "ReferenciaReceptor"
                .FieldName = "ReferenciaReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 250
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 48
                .Width = 112
                .Documentation = "Atributo opcional para expresar una referencia geográfica adicional que permita una más fácil o precisa ubicación del domicilio del destinatario de la mercancía, por ejemplo las coordenadas GPS."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 980
                .Description = "MunicipioReceptor"
                .FieldName = "MunicipioReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 120
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 49
                .Width = 112
                .Documentation = "Atributo opcional que sirve para precisar el municipio, delegación, condado u otro análogo en donde se encuentra ubicado el destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 1000
                .Description = "EstadoReceptor"
                .FieldName = "EstadoReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 30
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 50
                .Width = 112
                .Documentation = "Atributo requerido para señalar el estado, entidad, región, comunidad u otra figura análoga en donde se encuentra ubicado el domicilio del destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-2."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 1020
                .Description = "PaisReceptor"
                .FieldName = "PaisReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 3
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 51
                .Width = 112
                .Documentation = "Atributo requerido que sirve para precisar el país donde se encuentra ubicado el destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-1."
            End With
            v_Collection.Add(v_TemplateField)

            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 1040
                .Description = "CodigoPostalReceptor"
                .FieldName = "CodigoPostalReceptor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 12
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 52
                .Width = 112
                .Documentation = "Atributo requerido que sirve para asentar el código postal (PO, BOX) en donde se encuentra ubicado el domicilio del destinatario de la mercancía."
            End With
            v_Collection.Add(v_TemplateField)

            ' After the three address blocks, two free-text fields of 100 characters follow, each
            ' documented only by its own name.
            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 1060
                .Description = "PropietarioNumRegIdTrib"
                .FieldName = "PropietarioNumRegIdTrib"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 100
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 53
                .Width = 112
                .Documentation = "PropietarioNumRegIdTrib"
            End With
            v_Collection.Add(v_TemplateField)

            ' The last field: TabIndex 54 at Y 1080. Whatever comes next should continue from
            ' these values.
            v_TemplateField = New CLS_Template_Fields()
            With v_TemplateField
                .Coord_X = 5
                .Coord_Y = 1080
                .Description = "ResidenciaFiscal"
                .FieldName = "ResidenciaFiscal"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 100
                .isMandatory = FALSE
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"


                .TabIndex = 54
                .Width = 112
                .Documentation = "ResidenciaFiscal"
            End With
            v_Collection.Add(v_TemplateField)

            ' Returned only after all 54 Add calls succeed. Any failure along the way goes to the
            ' Catch instead.
            Return v_Collection
        Catch ex As Exception
            ' Only the message text is carried into the new exception; the original is not kept as
            ' InnerException. GetBookStructure then wraps this exception, so its InnerException is
            ' this one and not the first failure.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Makes one ChangeHelpField call per series book id, always with the field name "Moneda". An
    ''' empty list makes no calls. Nothing here catches exceptions, so a failure stops the loop: ids
    ''' already processed stay changed and the remaining ones are skipped.
    ''' </summary>
    Public Sub ChangeHelpMoneda()
        ' One instance is created per call and shared by every iteration of the loop below.
        Dim v_Orbita As New AssemblyStructures.CLS_eFacturacion
        Dim v_Operacion As New CLS_OperacionDAO
        ' The ids are processed in the order returned. A repeated id would have ChangeHelpField
        ' called on it again.
        Dim v_Series As List(Of Integer) = v_Operacion.GetSeriesBookId()
        For Each v_SerieBookId As Integer In v_Series
            v_Orbita.ChangeHelpField(v_SerieBookId, "Moneda")
        Next
    End Sub
End Class
End Namespace
