' Describes three linked data books for a foreign trade invoice complement (a header book, a goods
' book and a book of specific descriptions per item) and passes reads, inserts and deletes of
' their rows to one data-access object. Each public GetBookStructure method pairs a book record
' named after one of the three book names with a template whose field list comes from the matching
' private builder, and all three templates get the same version string. Every field key is read
' through the FieldName properties, so the keys follow whatever the entity FieldNames classes
' define. The data-access object is made in the constructor and holds the only copy of the
' connection string. The save methods, the lookup and the delete path all work through that object
' and that string.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.MinetraCoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.MinetraLogic.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Zalrevik
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures

Namespace BusinessLayer.Zalrevik
    ''' <summary>
    ''' Holds no data rows of its own. Apart from the data-access object, every field is set by an
    ''' initializer and no method here changes it, so one instance can build the three book
    ''' structures as often as needed.
    ''' </summary>
    Public Class CLS_gComercioExteriorBAL
        ''' <summary>
        ''' Public, so a caller can swap it. The ConnectionString and ComercioExteriorDAO properties
        ''' and every data method except ChangeHelpMoneda go through whatever object this holds at
        ''' call time. Replacing it therefore also drops the connection string that was set on the
        ''' old object.
        ''' </summary>
        Public _ComercioExteriorDAO As CLS_gComercioExteriorDAO
        ''' <summary>
        ''' Written into the Version of each of the three templates. The builders read this field
        ''' directly rather than through an overridable property, so the only way for a subclass to
        ''' change it is to assign the field.
        ''' </summary>
        Public _Version As String = "4.5.2.0"
        ''' <summary>
        ''' Read from the assembly's resources when the object is made and returned by Modulo, which
        ''' fills ModuleName on each of the three book records built here.
        ''' </summary>
        Public _Modulo As String = My.Resources.AssemblyName
        ''' <summary>
        ''' Name of the header book. GetBookStructure uses it as the Name and Description of the
        ''' book record and as the template Description, so changing it renames all three at once.
        ''' </summary>
        Public _BookName As String = "gComercioExterior"
        ''' <summary>
        ''' Name of the goods book, used the same way by GetBookStructure2 through BookName2.
        ''' </summary>
        Public _BookName2 As String = "gComercioExteriorMercancia"
        ''' <summary>
        ''' Name of the specific-description book, used the same way by GetBookStructure3 through
        ''' BookName3.
        ''' </summary>
        Public _BookName3 As String = "gMercanciaDescripcionEspecifica"
        ''' <summary>
        ''' These ten fields have no As clause, so they are held as Object even though each one gets
        ''' a FieldNames instance. The typed FieldName properties below convert them when read, and
        ''' the template builders get every key through those properties. This one holds the header
        ''' keys.
        ''' </summary>
        Public m_FieldName = New CLS_ComercioExteriorInfo.FieldNames
        ''' <summary>
        ''' Goods keys, read through FieldName2 by GetTemplateFieldCollection2.
        ''' </summary>
        Public m_FieldName2 = New CLS_Mercancia.FieldNames
        ''' <summary>
        ''' Specific-description keys, read through FieldName3 by GetTemplateFieldCollection3.
        ''' </summary>
        Public m_FieldName3 = New CLS_DescripcionEspecifica.FieldNames
        ''' <summary>
        ''' Issuer keys. Only the Curp key is used, for the header field at tab index 12.
        ''' </summary>
        Public m_FieldName4 = New CLS_Emisor.FieldNames
        ''' <summary>
        ''' Owner keys. They supply the last two header fields, at tab indexes 53 and 54.
        ''' </summary>
        Public m_FieldName5 = New CLS_Propietario.FieldNames
        ''' <summary>
        ''' Receiver keys. They supply the Curp and NumRegIdTrib header fields at tab indexes 13 and
        ''' 14.
        ''' </summary>
        Public m_FieldName6 = New CLS_Receptor.FieldNames
        ''' <summary>
        ''' Recipient keys. They supply four header fields, at tab indexes 15 to 18.
        ''' </summary>
        Public m_FieldName7 = New CLS_Destinatario.FieldNames
        ''' <summary>
        ''' Issuer address keys. They supply the ten address fields at tab indexes 33 to 42.
        ''' </summary>
        Public m_FieldName8 = New CLS_DomicilioEmisor.FieldNames
        ''' <summary>
        ''' Receiver address keys. They supply the ten address fields at tab indexes 43 to 52.
        ''' </summary>
        Public m_FieldName9 = New CLS_DomicilioReceptor.FieldNames
        ''' <summary>
        ''' Recipient address keys. They supply the ten address fields at tab indexes 19 to 28.
        ''' </summary>
        Public m_FieldName10 = New CLS_DomicilioDestinatario.FieldNames
        ''' <summary>
        ''' Only the data-access object is created here and no connection string is given to it.
        ''' Callers set ConnectionString afterwards, and the template builders need neither.
        ''' </summary>
        Public Sub New()
            _ComercioExteriorDAO = New CLS_gComercioExteriorDAO
        End Sub
        ''' <summary>
        ''' A pure pass-through with no filtering and no error wrapping, so whatever the DAO returns
        ''' or throws reaches the caller unchanged. The result type is written with its full
        ''' namespace, so it does not depend on the Imports that resolve the short entity names used
        ''' by the save methods.
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo)
            Return _ComercioExteriorDAO.GetComplementoByOperationId(OperationBookId, OperationId)
        End Function
        ''' <summary>
        ''' Has no backing field of its own. Reading and writing both go straight to the DAO, so the
        ''' value belongs to that object and is lost if _ComercioExteriorDAO is replaced.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return _ComercioExteriorDAO.ConnectionString
            End Get
            Set(ByVal Value As String)
                _ComercioExteriorDAO.ConnectionString = Value
            End Set
        End Property
        ''' <summary>
        ''' Declared without a type, so callers get the DAO as Object and need a cast or late
        ''' binding to reach its members.
        ''' </summary>
        Public Overridable ReadOnly Property ComercioExteriorDAO()
            Get
                Return _ComercioExteriorDAO
            End Get
        End Property
        ''' <summary>
        ''' The three book builders read the name through these overridable properties, not through
        ''' the fields. A subclass override therefore changes the name written into both the book
        ''' record and the template.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return _BookName
            End Get
        End Property
        Public Overridable ReadOnly Property BookName2() As String
            Get
                Return _BookName2
            End Get
        End Property
        Public Overridable ReadOnly Property BookName3() As String
            Get
                Return _BookName3
            End Get
        End Property
        ''' <summary>
        ''' No code in this class reads these three properties. The template builders use the
        ''' FieldName properties further down instead.
        ''' </summary>
        Public Overridable ReadOnly Property FieldNames() As CLS_ComercioExteriorInfo
            Get
                Return m_FieldName
            End Get
        End Property
        Public Overridable ReadOnly Property FieldNames2() As CLS_Mercancia
            Get
                Return m_FieldName2
            End Get
        End Property
        Public Overridable ReadOnly Property FieldNames3() As CLS_DescripcionEspecifica
            Get
                Return m_FieldName3
            End Get
        End Property
        ''' <summary>
        ''' The header builder reads its keys here. FieldName through FieldName10 each return the
        ''' matching m_FieldName field, converted from Object to the declared FieldNames type on
        ''' every read.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName() As CLS_ComercioExteriorInfo.FieldNames
            Get
                Return m_FieldName
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName2() As CLS_Mercancia.FieldNames
            Get
                Return m_FieldName2
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName3() As CLS_DescripcionEspecifica.FieldNames
            Get
                Return m_FieldName3
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName4() As CLS_Emisor.FieldNames
            Get
                Return m_FieldName4
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName5() As CLS_Propietario.FieldNames
            Get
                Return m_FieldName5
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName6() As CLS_Receptor.FieldNames
            Get
                Return m_FieldName6
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName7() As CLS_Destinatario.FieldNames
            Get
                Return m_FieldName7
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName8() As CLS_DomicilioEmisor.FieldNames
            Get
                Return m_FieldName8
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName9() As CLS_DomicilioReceptor.FieldNames
            Get
                Return m_FieldName9
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName10() As CLS_DomicilioDestinatario.FieldNames
            Get
                Return m_FieldName10
            End Get
        End Property
        ''' <summary>
        ''' Supplies ModuleName for each of the three book records.
        ''' </summary>
        Public Overridable ReadOnly Property Modulo() As String
            Get
                Return _Modulo
            End Get
        End Property
        ''' <summary>
        ''' Assembles the header book: a book record tied to this module and a template that carries
        ''' the header field list and _Version. The two are combined with the assembly name the
        ''' caller passes in, which is forwarded unchanged. On success a new structure is returned.
        ''' Any failure is rethrown, so the initial Nothing never reaches the caller.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

            Dim BookStruct As CLS_BookStructure = Nothing

            Try
                Dim BookInfo As New CLS_BookInfo
                Dim Template As CLS_Template

                ' Name and Description both receive BookName, so the book is identified and
                ' described by the same text. ModuleName comes from Modulo.
                With BookInfo
                    .Description = BookName
                    .IsForModule = True
                    .Name = BookName
                    .IsForModule = True
                    .ModuleName = Modulo
                End With

                Template = New CLS_Template
                With Template
                    .Description = BookName
                    ' The field list is built anew on every call. Two structures from two calls
                    ' never share field objects, and a change to one list does not reach the
                    ' other.
                    .Fields = GetTemplateFieldCollection()
                    .Version = _Version
                End With

                ' This display label is the same literal in all three GetBookStructure methods.
                ' Only the book record and the template tell the three books apart.
                BookStruct = New CLS_BookStructure(AssemblyName, BookInfo, "gComplemento Comercio Exterior", Template)

            Catch ex As Exception

                ' Keeps the caught exception as the inner one and prefixes the message. A failure
                ' inside the field builder arrives here already rethrown by that builder with only
                ' its message, so at this level the inner exception is that rethrown one.
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)

            End Try

            Return BookStruct

        End Function

        ''' <summary>
        ''' Builds the 54 header fields in tab order 1 to 54. Every field sits at Coord_Y = 20 ×
        ''' TabIndex (tab 14 at 280, tab 54 at 1080). Coord_X is 5 except for tabs 30 to 32, which
        ''' sit at 50, and every field is 112 wide. The order runs: header data, then issuer,
        ''' receiver and recipient identity, then the recipient address, the hidden invoice links
        ''' and the transfer reason, then the issuer address, the receiver address and the owner.
        ''' </summary>
        Private Function GetTemplateFieldCollection() As CLS_Template_Field_Collection

            Try

                Dim _TemplateFieldCollection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
                Dim _field As CLS_Template_Fields = Nothing
                _field = New CLS_Template_Fields
                'Datos Iniciales
                _field = New CLS_Template_Fields
                ' The Version field is the only field in the three builders that is both mandatory
                ' and read-only. It is one of three with a DefaultValue; the other two are the
                ' hidden link fields at tabs 30 and 31, which default to 0. Description and
                ' FieldName get the same key here, as in every field these builders create.
                _field.Coord_X = 5
                _field.Coord_Y = 20
                _field.Description = FieldName.Version
                _field.FieldName = FieldName.Version
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 50
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = True
                _field.SectionType = "E"
                _field.TabIndex = 1
                _field.Width = 112
                _field.DefaultValue = "1.0"
                _field.Documentation = "Version del complemento."
                ' Every entry gets its own new object before Add. If _field were reused without
                ' New, later assignments could alter an entry already placed in the collection.
                _TemplateFieldCollection.Add(_field)

                ' Operation type is mandatory and limited to one character, so only
                ' single-character codes fit. The codes are listed in its Documentation text, and
                ' nothing here checks them.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 40
                _field.Description = FieldName.TipoOperacion
                _field.FieldName = FieldName.TipoOperacion
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 1
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 2
                _field.Width = 112
                _field.Documentation = "Atributo requerido que indica el tipo de operación de comercio exterior que se realiza, puede ser importación o exportación, A = exportación de servicios. 2 = exportación."
                _TemplateFieldCollection.Add(_field)


                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 60
                ' Customs declaration key: optional text of at most two characters.
                _field.Description = FieldName.ClaveDePedimento
                _field.FieldName = FieldName.ClaveDePedimento
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 2
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 3
                _field.Width = 112
                _field.Documentation = "Atributo que indica la clave de pedimento que se haya declarado conforme al apéndice 2 del anexo 22 de las reglas generales de comercio exterior."
                _TemplateFieldCollection.Add(_field)

                ' CertificadoOrigen is NUMERO with Length 1, which leaves room for one digit, such
                ' as the 0 or 1 its documentation describes.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 80
                _field.Description = FieldName.CertificadoOrigen
                _field.FieldName = FieldName.CertificadoOrigen
                _field.FieldType = "NUMERO"
                _field.Hide = False
                _field.Length = 1
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 4
                _field.Width = 112
                _field.Documentation = "Atributo derivado de la excepción de certificados de Origen de los Tratados de Libre Comercio que ha celebrado México con diversos países. 0 = No Funge como certificado de origen 1 = Funge como certificado de origen."
                _TemplateFieldCollection.Add(_field)


                ' Holds the origin certificate folio as free text of up to 40 characters. Nothing
                ' here makes it depend on the CertificadoOrigen flag just above.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 100
                _field.Description = FieldName.NumCertificadoOrigen
                _field.FieldName = FieldName.NumCertificadoOrigen
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 40
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 5
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar el folio del certificado de origen o el folio fiscal del CFDI con el que se pagó la expedición del certificado de origen."
                _TemplateFieldCollection.Add(_field)

                ' Reliable exporter number: optional text of up to 50 characters.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 120
                _field.Description = FieldName.NumeroExportadorConfiable
                _field.FieldName = FieldName.NumeroExportadorConfiable
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 50
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 6
                _field.Width = 112
                _field.Documentation = "Atributo opcional que indica el número de exportador confiable, conforme al artículo 22 del Anexo 1 del Tratado de Libre Comercio con la Asociación Europea y a la Decisión de la Comunidad Europea."
                _TemplateFieldCollection.Add(_field)


                ' Incoterm is limited to three characters, the size of the trade-term codes it
                ' documents.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 140
                _field.Description = FieldName.Incoterm
                _field.FieldName = FieldName.Incoterm
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 3
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 7
                _field.Width = 112
                _field.Documentation = "Atributo que indica la clave del INCOTERM aplicable a la factura."
                _TemplateFieldCollection.Add(_field)

                ' Subdivision follows the same NUMERO, Length 1 pattern as CertificadoOrigen, for
                ' a 0 or 1 flag.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 160
                _field.Description = FieldName.Subdivision
                _field.FieldName = FieldName.Subdivision
                _field.FieldType = "NUMERO"
                _field.Hide = False
                _field.Length = 1
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 8
                _field.Width = 112
                _field.Documentation = "Atributo que indica si la factura tiene o no subdivisión. Valores posibles:0 - no tiene subdivisión,1 - si tiene subdivisión."
                _TemplateFieldCollection.Add(_field)

                ' Observaciones allows 300 characters. Together with the recipient name at tab 18,
                ' that is the longest text limit in the header book.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 180
                _field.Description = FieldName.Observaciones
                _field.FieldName = FieldName.Observaciones
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 300
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 9
                _field.Width = 112
                _field.Documentation = "Atributo opcional en caso de ingresar alguna información adicional, como alguna leyenda que debe incluir el CFDI."
                _TemplateFieldCollection.Add(_field)


                ' The exchange rate and the total in US dollars are both NUMERO with Length 50.
                ' Nothing here ties TotalUSD to TipoCambioUSD, so keeping them consistent is left
                ' to whoever fills the book.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 200
                _field.Description = FieldName.TipoCambioUSD
                _field.FieldName = FieldName.TipoCambioUSD
                _field.FieldType = "NUMERO"
                _field.Hide = False
                _field.Length = 50
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 10
                _field.Width = 112
                _field.Documentation = "Atributo que indica el número de pesos mexicanos que equivalen a un dólar de Estados Unidos, de acuerdo al artículo 20 del Código Fiscal de la Federación."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 220
                _field.Description = FieldName.TotalUSD
                _field.FieldName = FieldName.TotalUSD
                _field.FieldType = "NUMERO"
                _field.Hide = False
                _field.Length = 50
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 11
                _field.Width = 112
                _field.Documentation = "Atributo que indica el importe total del comprobante en dólares de Estados Unidos."
                _TemplateFieldCollection.Add(_field)

                ' Three Curp fields follow, each keyed by a different FieldNames object (issuer,
                ' receiver, recipient), and each is 18 characters long. The keys are whatever
                ' strings those classes return. Nothing in this method checks that the keys in the
                ' collection are distinct.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 240
                _field.Description = FieldName4.Curp
                _field.FieldName = FieldName4.Curp
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 18
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 12
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar la CURP del emisor del CFDI cuando es una persona física."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 260
                _field.Description = FieldName6.Curp
                _field.FieldName = FieldName6.Curp
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 18
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 13
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar la CURP del receptor del CFDI cuando es una persona física."
                _TemplateFieldCollection.Add(_field)

                ' The receiver's tax registration number is mandatory, while the recipient's at
                ' tab 15 is optional. Both allow 40 characters.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 280
                _field.Description = FieldName6.NumRegIdTrib
                _field.FieldName = FieldName6.NumRegIdTrib
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 40
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 14
                _field.Width = 112
                _field.Documentation = "Atributo requerido para incorporar el número de identificación o registro fiscal del país de residencia para efectos fiscales del receptor del CFDI."
                _TemplateFieldCollection.Add(_field)


                ' This is the first of four recipient identity fields, and all four are optional.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 300
                _field.Description = FieldName7.NumRegIdTrib
                _field.FieldName = FieldName7.NumRegIdTrib
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 40
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 15
                _field.Width = 112
                _field.Documentation = "Atributo opcional para incorporar el número de identificación o registro fiscal del país de residencia para efectos fiscales del destinatario de la mercancía exportada."
                _TemplateFieldCollection.Add(_field)

                ' The recipient RFC is limited to 13 characters.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 320
                _field.Description = FieldName7.Rfc
                _field.FieldName = FieldName7.Rfc
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 13
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 16
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar el RFC del destinatario de la mercancía exportada."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 340
                _field.Description = FieldName7.Curp
                _field.FieldName = FieldName7.Curp
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 18
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 17
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar la CURP del destinatario de la mercancía cuando es persona física."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 360
                _field.Description = FieldName7.Nombre
                _field.FieldName = FieldName7.Nombre
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 300
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 18
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar el nombre completo, denominación o razón social del destinatario de la mercancía exportada."
                _TemplateFieldCollection.Add(_field)

                ' Recipient address block, tab indexes 19 to 28. Only Calle is mandatory. The
                ' issuer and receiver address blocks later repeat the same ten fields with the
                ' same lengths, flags and Documentation, in the same order, each reading keys from
                ' its own FieldNames object.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 380
                _field.Description = FieldName10.Calle
                _field.FieldName = FieldName10.Calle
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 100
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 19
                _field.Width = 112
                _field.Documentation = "Atributo requerido sirve para precisar la calle en que está ubicado el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 400
                _field.Description = FieldName10.NumeroExterior
                _field.FieldName = FieldName10.NumeroExterior
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 55
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 20
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar el número exterior en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 420
                _field.Description = FieldName10.NumeroInterior
                _field.FieldName = FieldName10.NumeroInterior
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 55
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 21
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar el número interior, en caso de existir, en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)


                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 440
                _field.Description = FieldName10.Colonia
                _field.FieldName = FieldName10.Colonia
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 22
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar la colonia o dato análogo en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 460
                _field.Description = FieldName10.Localidad
                _field.FieldName = FieldName10.Localidad
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 23
                _field.Width = 112
                _field.Documentation = "Atributo opcional que sirve para precisar la ciudad, población, distrito u otro análogo en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 480
                _field.Description = FieldName10.Referencia
                _field.FieldName = FieldName10.Referencia
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 250
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 24
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar una referencia geográfica adicional que permita una más fácil o precisa ubicación del domicilio del destinatario de la mercancía, por ejemplo las coordenadas GPS."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 500
                _field.Description = FieldName10.Municipio
                _field.FieldName = FieldName10.Municipio
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 25
                _field.Width = 112
                _field.Documentation = "Atributo opcional que sirve para precisar el municipio, delegación, condado u otro análogo en donde se encuentra ubicado el destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 520
                _field.Description = FieldName10.Estado
                _field.FieldName = FieldName10.Estado
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 30
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 26
                _field.Width = 112
                _field.Documentation = "Atributo requerido para señalar el estado, entidad, región, comunidad u otra figura análoga en donde se encuentra ubicado el domicilio del destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-2."
                _TemplateFieldCollection.Add(_field)

                ' Pais is limited to three characters, as Estado is to thirty. These lengths are
                ' the only limits set here, and this class does no catalog lookup.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 540
                _field.Description = FieldName10.Pais
                _field.FieldName = FieldName10.Pais
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 3
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 27
                _field.Width = 112
                _field.Documentation = "Atributo requerido que sirve para precisar el país donde se encuentra ubicado el destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-1."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 560
                _field.Description = FieldName10.CodigoPostal
                _field.FieldName = FieldName10.CodigoPostal
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 12
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 28
                _field.Width = 112
                _field.Documentation = "Atributo requerido que sirve para asentar el código postal (PO, BOX) en donde se encuentra ubicado el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                ' Tabs 29 to 31 are hidden number fields that carry the link to the invoice
                ' document this complement belongs to. OperacionId is also read-only, and unlike
                ' the next two it sets no Length, so it keeps the field class's default.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 580
                _field.Description = FieldName.OperacionId
                _field.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                _field.FieldName = FieldName.OperacionId
                _field.FieldType = "NUMERO"
                _field.Hide = True
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = True
                _field.SectionType = "E"
                _field.TabIndex = 29
                _field.Width = 112
                _TemplateFieldCollection.Add(_field)


                ' OperacionBookId is hidden but not read-only, and it defaults to 0. The delete
                ' statement in DeleteComercioExterior filters only on an OperacionId column, so
                ' this book id plays no part there.
                _field = New CLS_Template_Fields
                _field.Coord_X = 50
                _field.Coord_Y = 600
                _field.Description = FieldName.OperacionBookId
                _field.Documentation = "Id del book de la prefactura a la que se relaciona este complemento."
                _field.FieldName = FieldName.OperacionBookId
                _field.FieldType = "NUMERO"
                _field.Hide = True
                _field.Length = 50
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 30
                _field.Width = 112
                _field.DefaultValue = 0
                _TemplateFieldCollection.Add(_field)

                ' Same settings as the book id field above, except Letter. Letter is "AC" here and
                ' empty on every other field of the three builders.
                _field = New CLS_Template_Fields
                _field.Coord_X = 50
                _field.Coord_Y = 620
                _field.Description = FieldName.OperacionGenericId
                _field.Documentation = "Numero de documento de la prefactura que se relaciona a este complemento."
                _field.FieldName = FieldName.OperacionGenericId
                _field.FieldType = "NUMERO"
                _field.Hide = True
                _field.Length = 50
                _field.isMandatory = False
                _field.Letter = "AC"
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 31
                _field.Width = 112
                _field.DefaultValue = 0
                _TemplateFieldCollection.Add(_field)

                ' MotivoTraslado is the only visible field at Coord_X 50. Its Documentation is
                ' just the key text.
                _field = New CLS_Template_Fields
                _field.Coord_X = 50
                _field.Coord_Y = 640
                _field.Description = FieldName.MotivoTraslado
                _field.Documentation = "MotivoTraslado"
                _field.FieldName = FieldName.MotivoTraslado
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 100
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 32
                _field.Width = 112
                _TemplateFieldCollection.Add(_field)

                ' Issuer address block, tab indexes 33 to 42, with the same ten fields and flags
                ' as the recipient block.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 660
                _field.Description = FieldName8.Calle
                _field.FieldName = FieldName8.Calle
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 100
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 33
                _field.Width = 112
                _field.Documentation = "Atributo requerido sirve para precisar la calle en que está ubicado el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 680
                _field.Description = FieldName8.NumeroExterior
                _field.FieldName = FieldName8.NumeroExterior
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 55
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 34
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar el número exterior en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 700
                _field.Description = FieldName8.NumeroInterior
                _field.FieldName = FieldName8.NumeroInterior
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 55
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 35
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar el número interior, en caso de existir, en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)


                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 720
                _field.Description = FieldName8.Colonia
                _field.FieldName = FieldName8.Colonia
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 36
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar la colonia o dato análogo en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 740
                _field.Description = FieldName8.Localidad
                _field.FieldName = FieldName8.Localidad
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 37
                _field.Width = 112
                _field.Documentation = "Atributo opcional que sirve para precisar la ciudad, población, distrito u otro análogo en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 760
                _field.Description = FieldName8.Referencia
                _field.FieldName = FieldName8.Referencia
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 250
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 38
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar una referencia geográfica adicional que permita una más fácil o precisa ubicación del domicilio del destinatario de la mercancía, por ejemplo las coordenadas GPS."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 780
                _field.Description = FieldName8.Municipio
                _field.FieldName = FieldName8.Municipio
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 39
                _field.Width = 112
                _field.Documentation = "Atributo opcional que sirve para precisar el municipio, delegación, condado u otro análogo en donde se encuentra ubicado el destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 800
                _field.Description = FieldName8.Estado
                _field.FieldName = FieldName8.Estado
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 30
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 40
                _field.Width = 112
                _field.Documentation = "Atributo requerido para señalar el estado, entidad, región, comunidad u otra figura análoga en donde se encuentra ubicado el domicilio del destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-2."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 820
                _field.Description = FieldName8.Pais
                _field.FieldName = FieldName8.Pais
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 3
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 41
                _field.Width = 112
                _field.Documentation = "Atributo requerido que sirve para precisar el país donde se encuentra ubicado el destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-1."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 840
                _field.Description = FieldName8.CodigoPostal
                _field.FieldName = FieldName8.CodigoPostal
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 12
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 42
                _field.Width = 112
                _field.Documentation = "Atributo requerido que sirve para asentar el código postal (PO, BOX) en donde se encuentra ubicado el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                ' Receiver address block, tab indexes 43 to 52. Its layout matches the other two
                ' address blocks.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 860
                _field.Description = FieldName9.Calle
                _field.FieldName = FieldName9.Calle
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 100
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 43
                _field.Width = 112
                _field.Documentation = "Atributo requerido sirve para precisar la calle en que está ubicado el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 880
                _field.Description = FieldName9.NumeroExterior
                _field.FieldName = FieldName9.NumeroExterior
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 55
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 44
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar el número exterior en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 900
                _field.Description = FieldName9.NumeroInterior
                _field.FieldName = FieldName9.NumeroInterior
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 55
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 45
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar el número interior, en caso de existir, en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)


                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 920
                _field.Description = FieldName9.Colonia
                _field.FieldName = FieldName9.Colonia
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 46
                _field.Width = 112
                _field.Documentation = "Atributo opcional sirve para expresar la colonia o dato análogo en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 940
                _field.Description = FieldName9.Localidad
                _field.FieldName = FieldName9.Localidad
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 47
                _field.Width = 112
                _field.Documentation = "Atributo opcional que sirve para precisar la ciudad, población, distrito u otro análogo en donde se ubica el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 960
                _field.Description = FieldName9.Referencia
                _field.FieldName = FieldName9.Referencia
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 250
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 48
                _field.Width = 112
                _field.Documentation = "Atributo opcional para expresar una referencia geográfica adicional que permita una más fácil o precisa ubicación del domicilio del destinatario de la mercancía, por ejemplo las coordenadas GPS."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 980
                _field.Description = FieldName9.Municipio
                _field.FieldName = FieldName9.Municipio
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 120
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 49
                _field.Width = 112
                _field.Documentation = "Atributo opcional que sirve para precisar el municipio, delegación, condado u otro análogo en donde se encuentra ubicado el destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 1000
                _field.Description = FieldName9.Estado
                _field.FieldName = FieldName9.Estado
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 30
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 50
                _field.Width = 112
                _field.Documentation = "Atributo requerido para señalar el estado, entidad, región, comunidad u otra figura análoga en donde se encuentra ubicado el domicilio del destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-2."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 1020
                _field.Description = FieldName9.Pais
                _field.FieldName = FieldName9.Pais
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 3
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 51
                _field.Width = 112
                _field.Documentation = "Atributo requerido que sirve para precisar el país donde se encuentra ubicado el destinatario de la mercancía. El catálogo se publicará en el portal del SAT y será conforme con la especificación ISO 3166-1."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 1040
                _field.Description = FieldName9.CodigoPostal
                _field.FieldName = FieldName9.CodigoPostal
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 12
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 52
                _field.Width = 112
                _field.Documentation = "Atributo requerido que sirve para asentar el código postal (PO, BOX) en donde se encuentra ubicado el domicilio del destinatario de la mercancía."
                _TemplateFieldCollection.Add(_field)


                ' The two owner fields end the list. Both are optional text of up to 100
                ' characters, and each uses its key text as Documentation.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 1060
                _field.Description = FieldName5.PropietarioNumRegIdTrib
                _field.FieldName = FieldName5.PropietarioNumRegIdTrib
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 100
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 53
                _field.Width = 112
                _field.Documentation = "PropietarioNumRegIdTrib"
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 1080
                _field.Description = FieldName5.ResidenciaFiscal
                _field.FieldName = FieldName5.ResidenciaFiscal
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 100
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 54
                _field.Width = 112
                _field.Documentation = "ResidenciaFiscal"
                _TemplateFieldCollection.Add(_field)

                ' Fields were added in TabIndex order 1 to 54. A new field placed at the end
                ' should take tab 55 with Coord_Y 1100 to keep the layout rule.
                Return _TemplateFieldCollection

            Catch ex As Exception
                ' Only the message is carried over; the original exception and its stack trace are
                ' not attached. GetBookStructure then adds its own prefix, so a failure here
                ' surfaces as "GetBookStructure: " followed by the original message.
                Throw New Exception(ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Builds the goods book the same way GetBookStructure builds the header book, using
        ''' BookName2 and the goods field list. Its error prefix is also "GetBookStructure:", so the
        ''' message alone does not show which of the three builders failed.
        ''' </summary>
        Public Function GetBookStructure2(ByVal AssemblyName As String) As CLS_BookStructure

            Dim BookStruct As CLS_BookStructure = Nothing

            Try

                Dim BookInfo As New CLS_BookInfo
                Dim Template As CLS_Template

                ' Same record layout as the header book, with BookName2 as both name and
                ' description and the same module name.
                With BookInfo
                    .Description = BookName2
                    .IsForModule = True
                    .Name = BookName2
                    .IsForModule = True
                    .ModuleName = Modulo
                End With

                Template = New CLS_Template
                With Template
                    .Description = BookName2
                    .Fields = GetTemplateFieldCollection2()
                    .Version = _Version
                End With

                BookStruct = New CLS_BookStructure(AssemblyName, BookInfo, "gComplemento Comercio Exterior", Template)

            Catch ex As Exception

                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)

            End Try

            Return BookStruct

        End Function
        ''' <summary>
        ''' Seven goods fields, tabs 1 to 7, with Coord_Y = 20 × TabIndex running from 20 to 140.
        ''' NoIdentificacion and ValorDolares are the only mandatory ones. The list ends with the
        ''' hidden, read-only OperacionId that ties each goods row to its invoice document.
        ''' </summary>
        Private Function GetTemplateFieldCollection2() As CLS_Template_Field_Collection

            Try

                Dim _TemplateFieldCollection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
                Dim _field As CLS_Template_Fields = Nothing
                _field = New CLS_Template_Fields
                'Datos Iniciales
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 20
                _field.Description = FieldName2.NoIdentificacion
                _field.FieldName = FieldName2.NoIdentificacion
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 100
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 1
                _field.Width = 112
                _field.Documentation = "Atributo requerido que sirve para expresar el número de parte, la clave de identificación que asigna la empresa o el número de serie de la mercancía exportada."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 40
                _field.Description = FieldName2.FraccionArancelaria
                _field.FieldName = FieldName2.FraccionArancelaria
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 8
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 2
                _field.Width = 112
                _field.Documentation = "Atributo opcional que sirve para expresar la fracción arancelaria correspondiente a la descripción de la mercancía exportada, este dato se vuelve requerido cuando se cuente con él o se esté obligado legalmente a contar con él."
                _TemplateFieldCollection.Add(_field)


                ' CantidadAduana and ValorUnitarioAduana are NUMERO with Length 20. UnidadAduana,
                ' which sits between them, is a two-character text code.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 60
                _field.Description = FieldName2.CantidadAduana
                _field.FieldName = FieldName2.CantidadAduana
                _field.FieldType = "NUMERO"
                _field.Hide = False
                _field.Length = 20
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 3
                _field.Width = 112
                _field.Documentation = "Atributo opcional para precisar la cantidad de bienes en la aduana conforme a la UnidadAduana cuando en el nodo Comprobante:Conceptos:Concepto se hubiera registrado información comercial."
                _TemplateFieldCollection.Add(_field)


                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 80
                _field.Description = FieldName2.UnidadAduana
                _field.FieldName = FieldName2.UnidadAduana
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 2
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 4
                _field.Width = 112
                _field.Documentation = "Atributo opcional para precisar la unidad de medida aplicable para la cantidad expresada en la mercancía en la aduana."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 100
                _field.Description = FieldName2.ValorUnitarioAduana
                _field.FieldName = FieldName2.ValorUnitarioAduana
                _field.FieldType = "NUMERO"
                _field.Hide = False
                _field.Length = 20
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 5
                _field.Width = 112
                _field.Documentation = "Atributo opcional para precisar el valor o precio unitario del bien en la aduana. Se expresa en dólares de Estados Unidos (USD)."
                _TemplateFieldCollection.Add(_field)


                ' ValorDolares is mandatory even though the customs quantity and unit value are
                ' optional. Nothing here computes it from those two fields, so it is entered on
                ' its own.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 120
                _field.Description = FieldName2.ValorDolares
                _field.FieldName = FieldName2.ValorDolares
                _field.FieldType = "NUMERO"
                _field.Hide = False
                _field.Length = 20
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 6
                _field.Width = 112
                _field.Documentation = "Atributo requerido que indica el valor total en dólares de Estados Unidos."
                _TemplateFieldCollection.Add(_field)

                ' Same hidden, read-only link field as in the header book, with no Length set.
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 140
                _field.Description = FieldName2.OperacionId
                _field.Documentation = "Numero de documento de la prefactura a la cual se relaciona este documento."
                _field.FieldName = FieldName2.OperacionId
                _field.FieldType = "NUMERO"
                _field.Hide = True
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = True
                _field.SectionType = "E"
                _field.TabIndex = 7
                _field.Width = 112
                _TemplateFieldCollection.Add(_field)

                Return _TemplateFieldCollection

            Catch ex As Exception
                ' Same message-only rethrow as the header builder. GetBookStructure2 then adds the
                ' "GetBookStructure:" prefix.
                Throw New Exception(ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Builds the specific-description book from BookName3 and the third field list, with the
        ''' same shape and the same error handling as the other two builders.
        ''' </summary>
        Public Function GetBookStructure3(ByVal AssemblyName As String) As CLS_BookStructure

            Dim BookStruct As CLS_BookStructure = Nothing

            Try

                Dim BookInfo As New CLS_BookInfo
                Dim Template As CLS_Template

                With BookInfo
                    .Description = BookName3
                    .IsForModule = True
                    .Name = BookName3
                    .IsForModule = True
                    .ModuleName = Modulo
                End With

                Template = New CLS_Template
                With Template
                    .Description = BookName3
                    .Fields = GetTemplateFieldCollection3()
                    .Version = _Version
                End With

                BookStruct = New CLS_BookStructure(AssemblyName, BookInfo, "gComplemento Comercio Exterior", Template)

            Catch ex As Exception

                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)

            End Try

            Return BookStruct

        End Function
        ''' <summary>
        ''' Five fields at Coord_Y 20 to 100. Marca is the only mandatory one. Modelo, SubModelo and
        ''' NumeroSerie are optional, with limits of 80, 50 and 40 characters, and the hidden
        ''' OperacionId ends the list.
        ''' </summary>
        Private Function GetTemplateFieldCollection3() As CLS_Template_Field_Collection

            Try

                Dim _TemplateFieldCollection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
                Dim _field As CLS_Template_Fields = Nothing
                _field = New CLS_Template_Fields
                'Datos Iniciales
                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 20
                _field.Description = FieldName3.Marca
                _field.FieldName = FieldName3.Marca
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 35
                _field.isMandatory = True
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 1
                _field.Width = 112
                _field.Documentation = "Atributo requerido que indica la marca de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 40
                _field.Description = FieldName3.Modelo
                _field.FieldName = FieldName3.Modelo
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 80
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 2
                _field.Width = 112
                _field.Documentation = "Atributo opcional que indica el modelo de la mercancía."
                _TemplateFieldCollection.Add(_field)


                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 60
                _field.Description = FieldName3.SubModelo
                _field.FieldName = FieldName3.SubModelo
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 50
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 3
                _field.Width = 112
                _field.Documentation = "Atributo opcional que indica el submodelo de la mercancía."
                _TemplateFieldCollection.Add(_field)


                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 80
                _field.Description = FieldName3.NumeroSerie
                _field.FieldName = FieldName3.NumeroSerie
                _field.FieldType = "TEXTO"
                _field.Hide = False
                _field.Length = 40
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = False
                _field.SectionType = "E"
                _field.TabIndex = 4
                _field.Width = 112
                _field.Documentation = "Atributo opcional que indica el número de serie de la mercancía."
                _TemplateFieldCollection.Add(_field)

                _field = New CLS_Template_Fields
                _field.Coord_X = 5
                _field.Coord_Y = 100
                _field.Description = FieldName3.OperacionId
                _field.Documentation = "Numero de documento de la prefactura a la cual se relaciona este documento."
                _field.FieldName = FieldName3.OperacionId
                _field.FieldType = "NUMERO"
                _field.Hide = True
                _field.isMandatory = False
                _field.Letter = ""
                _field.Read_Only = True
                _field.SectionType = "E"
                _field.TabIndex = 5
                _field.Width = 112
                _TemplateFieldCollection.Add(_field)

                Return _TemplateFieldCollection

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Walks each series book id returned by a new CLS_OperacionDAO and, for each one, calls
        ''' ChangeHelpField with the field name "Moneda" on a single CLS_eFacturacion. It uses
        ''' neither this class's DAO nor its connection string. There is no error handling, so a
        ''' failure on one series stops the loop: earlier series stay changed and later ones are
        ''' left untouched.
        ''' </summary>
        Public Sub ChangeHelpMoneda()
            Dim cFact As New CLS_eFacturacion
            Dim OpDAO As New CLS_OperacionDAO
            For Each _serie In OpDAO.GetSeriesBookId()
                cFact.ChangeHelpField(_serie, "Moneda")
            Next
        End Sub
        ''' <summary>
        ''' Inserts the header row through the DAO and writes the returned id onto the entity, so
        ''' afterwards the same object carries its stored Id; the id is also returned. Exceptions
        ''' from the DAO pass straight to the caller.
        ''' </summary>
        Public Function Save_ComercioExterior(ByVal ComercioExterior As CLS_ComercioExteriorInfo, ByVal IdMaestra As Integer) As Integer
            Dim oId As Integer = 0
            oId = _ComercioExteriorDAO.Insert_ComercioExterior(ComercioExterior)
            ComercioExterior.Id = oId
            Return oId
        End Function
        ''' <summary>
        ''' Same insert-and-write-back pattern as Save_ComercioExterior, for one goods row. The
        ''' entity's Id is overwritten with whatever Insert_Mercancia returns.
        ''' </summary>
        Public Function Save_Mercancia(ByVal Mercancia As CLS_Mercancia, ByVal IdComercioExterior As Integer) As Integer
            Dim oId As Integer = 0
            oId = _ComercioExteriorDAO.Insert_Mercancia(Mercancia)
            Mercancia.Id = oId
            Return oId
        End Function
        ''' <summary>
        ''' Same pattern for one specific-description row. The returned id is whatever
        ''' Insert_DescripcionEspecifica reports.
        ''' </summary>
        Public Function Save_DescripcionEspecifica(ByVal DescripcionEspecifica As CLS_DescripcionEspecifica, ByVal IdMercancia As Integer) As Integer
            Dim oId As Integer = 0
            oId = _ComercioExteriorDAO.Insert_DescripcionEspecifica(DescripcionEspecifica)
            DescripcionEspecifica.Id = oId
            Return oId
        End Function
        ''' <summary>
        ''' Deletes every row in one complement table whose OperacionId equals Id, so it clears all
        ''' rows tied to one invoice at once, not a single record. Opcion picks the table. The
        ''' result is 0 when nothing is reported deleted or when the option is unknown. Errors are
        ''' rethrown with the original exception attached.
        ''' </summary>
        Public Function DeleteComercioExterior(ByVal Opcion As String, ByVal Id As Integer) As Integer

            ' Starting at 0 gives the result for an unmatched Opcion, since no query runs in that
            ' case.
            Dim RecordsAffected As Integer = 0

            Try
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' Stays empty until an option matches. The emptiness check below depends on that
                ' to skip the delete.
                Dim TableName As String = String.Empty

                ' Matching is on the exact string. Under the default binary comparison,
                ' "mercancia" in lower case matches no case, leaves TableName empty, and the
                ' method returns 0 without touching the database.
                Select Case Opcion
                    Case "ComercioExterior"
                        ' Table names come from the DAO, so this class keeps no table names of its
                        ' own. The three options map to the header, goods and specific-description
                        ' books, in that order.
                        TableName = _ComercioExteriorDAO.GetHeaderTableName()

                    Case "Mercancia"
                        TableName = _ComercioExteriorDAO.GetHeaderTableName2()

                    Case "DescripcionEspecifica"
                        TableName = _ComercioExteriorDAO.GetHeaderTableName3()

                End Select

                ' IsNullOrEmpty also covers a known option for which the DAO returns Nothing or an
                ' empty name. No delete runs in that case either.
                If Not String.IsNullOrEmpty(TableName) Then

                    Dim SQLQuery As String
                    ' Example: with Opcion "Mercancia" and Id 57, the statement is DELETE FROM
                    ' followed by the goods table name from GetHeaderTableName2, then WHERE
                    ' OperacionId = 57. Id is an Integer, so the value part is always a plain
                    ' number.
                    SQLQuery = String.Format("DELETE FROM {0} WHERE OperacionId = {1}",
                            TableName, Id)

                    ' The count comes from SqlHelper.ExecuteNonQuery. The query runs on this class's
                    ' ConnectionString, which is the DAO's own setting.
                    RecordsAffected = SqlHelper.ExecuteNonQuery(SQLQuery, Me.ConnectionString)

                End If

            Catch ex As Exception
                ' The prefix names this method, and the exception raised by the DAO or by
                ' SqlHelper is kept as the inner exception.
                Throw New Exception(String.Format("DeleteComercioExterior: {0}", ex.Message), ex)
            End Try

            ' IIf turns zero and negative results into 0. A failing delete is rethrown above and
            ' does not reach here.
            Return IIf(RecordsAffected > 0, RecordsAffected, 0)

        End Function

    End Class

End Namespace
