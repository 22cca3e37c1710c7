' Serves the partial construction services complement in two ways. It looks up stored complement
' records for a pre-invoice operation through its DAO, and it describes the complement as an eBook
' book structure with fourteen template fields. The constructor creates the DAO that
' GetComplementoByOperationId delegates to; no other code in the class sets it. GetBookStructure
' combines a CLS_BookInfo, the field list from GetTemplateFieldCollection and the version held in
' _Version into a CLS_BookStructure. The book name comes from the DAO's shared BookName, which is
' read both into the _BookName field and by the shared BookName property.
Imports System.Xml.Serialization

Namespace BusinessLayer.Complementos

    Public Class CLS_ServiciosParcialesBAL
        ''' <summary>
        ''' Created once in the constructor and used only by GetComplementoByOperationId; the
        ''' book-structure methods do not touch it.
        ''' </summary>
        Private _ServiciosParcialesDAO As DataLayer.Complementos.CLS_ServiciosPacialesDAO

        ''' <summary>
        ''' This version is stamped on the template in GetBookStructure. It is separate from the
        ''' DefaultValue "1.0" given to the complement's own Version field.
        ''' </summary>
        Private _Version As String = "4.2.0.1"
        ''' <summary>
        ''' Copied from the DAO's shared BookName when the instance is created, and used both as the
        ''' book name and as the template description.
        ''' </summary>
        Private _BookName As String = DataLayer.Complementos.CLS_ServiciosPacialesDAO.BookName

#Region "Operaciones para copiar retenciones a la factura"

        Public Sub New()
            _ServiciosParcialesDAO = New DataLayer.Complementos.CLS_ServiciosPacialesDAO()
        End Sub

        ''' <summary>
        ''' Passes both ids straight to the DAO and returns its list. No filtering, validation or
        ''' error wrapping happens here, so DAO exceptions reach the caller as they are.
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of EntityObjects.Complementos.CLS_ServiciosParcialesInfo)

            Return _ServiciosParcialesDAO.GetComplementoByOperationId(OperationBookId, OperationId)

        End Function

#End Region

#Region "GetBookstructure"

        ''' <summary>
        ''' Shared, so callers can get the book name without creating an instance and therefore
        ''' without creating the DAO. It reads the same DAO value that _BookName copies.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return DataLayer.Complementos.CLS_ServiciosPacialesDAO.BookName
            End Get
        End Property

        ''' <summary>
        ''' Builds a new structure on each call, and any failure is rethrown with a
        ''' "GetBookStructure: " prefix and the original exception as InnerException. As in the
        ''' payment-receipt books, ModuleName comes from the project resources, while the
        ''' AssemblyName argument only goes to the CLS_BookStructure constructor.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            GetBookStructure = Nothing

            Try
                Dim info As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With info
                    .Description = "Complemento servicios parciales de construcción"
                    .ModuleName = My.Resources.AssemblyName
                    .IsForModule = True
                    .Name = _BookName
                End With

                'Campos del Template-------------------------------
                Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With template
                    .Description = _BookName
                    .Fields = GetTemplateFieldCollection()
                    .Version = _Version
                End With
                'Campos del Template-------------------------------

                'INICIALIZAR
                GetBookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, info, "Complemento servicios parciales de construcción", template)

            Catch ex As Exception
                Dim msg As String = String.Format("GetBookStructure: {0}", ex.Message)
                Throw New Exception(msg, ex)
            End Try

        End Function

        ''' <summary>
        ''' Builds fourteen fields. The eleven visible fields run down Coord_X 5, with Coord_Y
        ''' stepping by 20 from 20 (Version) to 220 (CodigoPostal) and TabIndex running from 1 to
        ''' 11. Three hidden linking fields follow. Six fields are mandatory: Version,
        ''' NumPerLicoAut, Calle, Municipio, Estado and CodigoPostal. Failures are rethrown as a
        ''' plain Exception that carries only the message.
        ''' </summary>
        Private Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                'Creamos la coleccion
                Dim FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                'Inicializacion de variables
                Dim Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                'Campos del Template-------------------------------
                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "Version"
                    .FieldName = "Version"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    ' Version is both mandatory and read-only, so the user cannot type it; the
                    ' DefaultValue "1.0" set below supplies its value.
                    .isMandatory = True
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .DefaultValue = "1.0"
                    .Documentation = "Version del complemento."
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "NumPerLicoAut"
                    .Documentation = "Atributo requerido para expresar el número de permiso, licencia o autorización de construcción proporcionado por el prestatario de los servicios parciales de construcción."
                    .FieldName = "NumPerLicoAut"
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' Length is 40 for the permit number. The address fields below use 150 for
                    ' Calle, 55 for NoExterior and NoInterior, and 100 for Colonia, Localidad,
                    ' Referencia, Municipio and CodigoPostal.
                    .Length = 40
                    .isMandatory = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 2
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = "Calle"
                    .Documentation = "Este atributo requerido sirve para precisar la avenida, calle, camino o carretera del inmueble"
                    .FieldName = "Calle"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 150
                    .isMandatory = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 3
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = "NoExterior"
                    .Documentation = "Este atributo opcional sirve para expresar el número particular en donde se da la ubicación del inmueble en una calle dada"
                    .FieldName = "NoExterior"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 55
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "NoInterior"
                    .Documentation = "Este atributo opcional sirve para expresar información adicional para especificar la ubicación cuando calle y número exterior (noExterior) no resulten suficientes para determinar la ubicación precisa del inmueble"
                    .FieldName = "NoInterior"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 55
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = "Colonia"
                    .Documentation = "Este atributo opcional sirve para precisar la colonia en donde se da la ubicación del inmueble cuando se desea ser más específico en casos de ubicaciones urbanas"
                    .FieldName = "Colonia"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 6
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 140
                    .Description = "Localidad"
                    .Documentation = "Atributo opcional que sirve para precisar la ciudad o población donde se da la ubicación del inmueble"
                    .FieldName = "Localidad"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 7
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 160
                    .Description = "Referencia"
                    .Documentation = "Atributo opcional para expresar una referencia adicional de ubicación del inmueble"
                    .FieldName = "Referencia"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 180
                    .Description = "Municipio"
                    .Documentation = "Atributo requerido que sirve para precisar el municipio o delegación (en el caso del Distrito Federal) en donde se da la ubicación del inmueble"
                    .FieldName = "Municipio"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .isMandatory = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 9
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 200
                    .Description = "Estado"
                    .Documentation = "Entidad Federativa donde se ubica el inmueble conforme al catálogo publicado en el portal del SAT en Internet"
                    .FieldName = "Estado"
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' Estado is the only field here with Length 2, and like Municipio and
                    ' CodigoPostal it is mandatory.
                    .Length = 2
                    .isMandatory = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 220
                    .Description = "CodigoPostal"
                    .Documentation = "Atributo requerido que sirve para asentar el código postal en donde se da la ubicación del inmueble."
                    .FieldName = "CodigoPostal"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .isMandatory = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 11
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 220
                    .Description = "OperacionID"
                    .Documentation = "Número de documento de la prefactura a la cual se relaciona este documento."
                    .FieldName = "OperacionID"
                    .FieldType = "NUMERO"
                    ' OperacionID is hidden and read-only, so the user neither sees nor edits it.
                    ' Unlike the two hidden fields after it, it sets no Length or DefaultValue.
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 11
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    ' OperacionBookId and OperacionGenericId move to Coord_X 50 and continue the
                    ' Coord_Y steps at 240 and 260. Both are hidden but not read-only, and their
                    ' DefaultValue is the number 0 rather than a string like Version's "1.0".
                    .Coord_X = 50
                    .Coord_Y = 240
                    .Description = "OperacionBookId"
                    .Documentation = "Id del book de la prefactura a la cual está relacionada este complemento."
                    .FieldName = "OperacionBookId"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 112
                    .DefaultValue = 0
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 50
                    .Coord_Y = 260
                    .Description = "OperacionGenericId"
                    .Documentation = "Número de documento de la prefactura que se relaciona con este complemento."
                    .FieldName = "OperacionGenericId"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    ' OperacionGenericId is the only field in this list with a non-empty Letter,
                    ' set to "AC"; it also sits at TabIndex 20, after OperacionBookId at 15.
                    .Letter = "AC"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                    .Width = 112
                    .DefaultValue = 0
                End With
                FieldCollection.Add(Field)

                ' Fields are added one after another and no positions are computed. Inserting a
                ' field therefore means shifting the later Coord_Y and TabIndex values by hand.
                Return FieldCollection

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try
        End Function

#End Region

    End Class

End Namespace
