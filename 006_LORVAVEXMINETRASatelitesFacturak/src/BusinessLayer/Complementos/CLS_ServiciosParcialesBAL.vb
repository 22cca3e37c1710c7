' Supplies the book definition for the partial construction services complement and looks up
' stored complement records by operation. A CLS_ServiciosPacialesDAO created in the constructor
' serves the lookups. The book name for both the shared BookName property and the _BookName field
' is read from that DAO class. GetBookStructure combines a CLS_BookInfo and a CLS_Template,
' stamped with _Version and filled by GetTemplateFieldCollection, into a CLS_BookStructure. The
' fields are eleven visible entries (the complement version, a permit number and the property
' address) plus three hidden ones that link the complement to its pre-invoice.
Option Explicit On
Option Infer Off

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos
   Public Class CLS_ServiciosParcialesBAL
      ''' <summary>
      ''' Created once per instance in New and reused by every lookup on that instance.
      ''' </summary>
      Private _ServiciosParcialesDAO As CLS_ServiciosPacialesDAO
      ''' <summary>
      ''' This is the template version stamped by GetBookStructure. It is separate from the Version
      ''' field's default "1.0", which its Documentation describes as the complement's version.
      ''' </summary>
      Private _Version As String = "4.2.0.1"
      ''' <summary>
      ''' Holds the same value as the shared BookName property, since both read
      ''' CLS_ServiciosPacialesDAO.BookName.
      ''' </summary>
      Private _BookName As String = CLS_ServiciosPacialesDAO.BookName
      Public Sub New()
         _ServiciosParcialesDAO = New CLS_ServiciosPacialesDAO
      End Sub

      ''' <summary>
      ''' Passes both ids straight to the DAO and returns its list unchanged, so results for unknown
      ''' ids are whatever the DAO produces.
      ''' </summary>
      Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, OperationId As Integer) As List(Of CLS_ServiciosParcialesInfo)
         Return _ServiciosParcialesDAO.GetComplementoByOperationId(OperationBookId, OperationId)
      End Function

      ''' <summary>
      ''' Shared so that callers can get the book name without creating an instance, which would
      ''' also create a DAO.
      ''' </summary>
      Public Shared ReadOnly Property BookName() As String
         Get
            Return CLS_ServiciosPacialesDAO.BookName
         End Get
      End Property

      ''' <summary>
      ''' The AssemblyName parameter goes only to the CLS_BookStructure constructor, while
      ''' ModuleName comes from My.Resources.AssemblyName. Failures are rethrown as
      ''' "GetBookStructure: &lt;message&gt;" with the original exception as InnerException.
      ''' </summary>
      Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
         Dim TemplateComplementoServiciosParciales As CLS_BookStructure = Nothing
         Try
            Dim _BookInfo As New CLS_BookInfo
            _BookInfo.Description = "Complemento servicios parciales de construcción"
            _BookInfo.ModuleName = My.Resources.AssemblyName
            _BookInfo.IsForModule = True
            _BookInfo.Name = _BookName

            Dim Template As New CLS_Template
            Template.Description = _BookName
            ' A fresh field collection is built on each call, so templates never share field
            ' objects.
            Template.Fields = GetTemplateFieldCollection()
            Template.Version = _Version
            ' Creamos el objeto del book libre.
            TemplateComplementoServiciosParciales = New CLS_BookStructure(AssemblyName, _BookInfo, "Complemento servicios parciales de construcción", Template)
         Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
         End Try
         Return TemplateComplementoServiciosParciales
      End Function

      ''' <summary>
      ''' Builds 14 header fields in section "E", each 112 wide. Most sit at X=5 with Y rising by 20
      ''' from 20 to 220. Six are mandatory: Version, NumPerLicoAut, Calle, Municipio, Estado and
      ''' CodigoPostal. TabIndex runs 1 to 11 through the visible fields, then 11, 15 and 20 for the
      ''' three hidden link fields.
      ''' </summary>
      Private Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
         Dim dt_header_fields As New CLS_Template_Field_Collection
         Try
            Dim _fld As CLS_Template_Fields
            _fld = New CLS_Template_Fields
            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 20
            _fld.Description = "Version"
            _fld.FieldName = "Version"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 50
            ' Mandatory but read-only, so users cannot replace the DefaultValue "1.0" assigned
            ' below.
            _fld.isMandatory = True
            _fld.Letter = ""
            _fld.Read_Only = True
            _fld.SectionType = "E"
            _fld.TabIndex = 1
            _fld.Width = 112
            _fld.DefaultValue = "1.0"
            _fld.Documentation = "Version del complemento."
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 40
            _fld.Description = "NumPerLicoAut"
            _fld.Documentation = "Atributo requerido para expresar el número de permiso, licencia o autorización de construcción proporcionado por el prestatario de los servicios parciales de construcción."
            _fld.FieldName = "NumPerLicoAut"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 40
            _fld.isMandatory = True
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 2
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 60
            _fld.Description = "Calle"
            _fld.Documentation = "Este atributo requerido sirve para precisar la avenida, calle, camino o carretera del inmueble"
            _fld.FieldName = "Calle"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 150
            _fld.isMandatory = True
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 3
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            ' NoExterior, NoInterior, Colonia, Localidad and Referencia are optional. Their Length
            ' ranges from 55 to 100.
            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 80
            _fld.Description = "NoExterior"
            _fld.Documentation = "Este atributo opcional sirve para expresar el número particular en donde se da la ubicación del inmueble en una calle dada"
            _fld.FieldName = "NoExterior"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 55
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 4
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 100
            _fld.Description = "NoInterior"
            _fld.Documentation = "Este atributo opcional sirve para expresar información adicional para especificar la ubicación cuando calle y número exterior (noExterior) no resulten suficientes para determinar la ubicación precisa del inmueble"
            _fld.FieldName = "NoInterior"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 55
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 5
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 120
            _fld.Description = "Colonia"
            _fld.Documentation = "Este atributo opcional sirve para precisar la colonia en donde se da la ubicación del inmueble cuando se desea ser más específico en casos de ubicaciones urbanas"
            _fld.FieldName = "Colonia"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 100
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 6
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 140
            _fld.Description = "Localidad"
            _fld.Documentation = "Atributo opcional que sirve para precisar la ciudad o población donde se da la ubicación del inmueble"
            _fld.FieldName = "Localidad"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 100
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 7
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 160
            _fld.Description = "Referencia"
            _fld.Documentation = "Atributo opcional para expresar una referencia adicional de ubicación del inmueble"
            _fld.FieldName = "Referencia"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 100
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 8
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 180
            _fld.Description = "Municipio"
            _fld.Documentation = "Atributo requerido que sirve para precisar el municipio o delegación (en el caso del Distrito Federal) en donde se da la ubicación del inmueble"
            _fld.FieldName = "Municipio"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 100
            _fld.isMandatory = True
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 9
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 200
            _fld.Description = "Estado"
            _fld.Documentation = "Entidad Federativa donde se ubica el inmueble conforme al catálogo publicado en el portal del SAT en Internet"
            _fld.FieldName = "Estado"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            ' Length 2 is the shortest of any field in this template. The Documentation ties the
            ' value to the state catalogue published by the SAT.
            _fld.Length = 2
            _fld.isMandatory = True
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 10
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 220
            _fld.Description = "CodigoPostal"
            _fld.Documentation = "Atributo requerido que sirve para asentar el código postal en donde se da la ubicación del inmueble."
            _fld.FieldName = "CodigoPostal"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 100
            _fld.isMandatory = True
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 11
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            ' OperacionID reuses CodigoPostal's Y=220 and TabIndex 11, but it is hidden and
            ' read-only.
            _fld.Coord_Y = 220
            _fld.Description = "OperacionID"
            _fld.Documentation = "Número de documento de la prefactura a la cual se relaciona este documento."
            _fld.FieldName = "OperacionID"
            _fld.FieldType = "NUMERO"
            _fld.Hide = True
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = True
            _fld.SectionType = "E"
            _fld.TabIndex = 11
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            ' The last two hidden fields move to X=50 and continue the Y sequence at 240 and 260.
            _fld.Coord_X = 50
            _fld.Coord_Y = 240
            _fld.Description = "OperacionBookId"
            _fld.Documentation = "Id del book de la prefactura a la cual está relacionada este complemento."
            _fld.FieldName = "OperacionBookId"
            _fld.FieldType = "NUMERO"
            _fld.Hide = True
            _fld.Length = 50
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 15
            _fld.Width = 112
            ' The numeric 0 is the default for both OperacionBookId and OperacionGenericId, while
            ' Version's default is the string "1.0".
            _fld.DefaultValue = 0
            dt_header_fields.Add(_fld)

            _fld = New CLS_Template_Fields
            _fld.Coord_X = 50
            _fld.Coord_Y = 260
            _fld.Description = "OperacionGenericId"
            _fld.Documentation = "Número de documento de la prefactura que se relaciona con este complemento."
            _fld.FieldName = "OperacionGenericId"
            _fld.FieldType = "NUMERO"
            _fld.Hide = True
            _fld.Length = 50
            _fld.isMandatory = False
            ' This is the only field in either file that sets a non-empty Letter.
            _fld.Letter = "AC"
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 20
            _fld.Width = 112
            _fld.DefaultValue = 0
            dt_header_fields.Add(_fld)

            Return dt_header_fields
         Catch ex As Exception
            ' Only the message is carried over. GetBookStructure then adds its prefix, so an error
            ' X reaches callers as "GetBookStructure: X".
            Throw New Exception(ex.Message)
         End Try
      End Function

   End Class
End Namespace
