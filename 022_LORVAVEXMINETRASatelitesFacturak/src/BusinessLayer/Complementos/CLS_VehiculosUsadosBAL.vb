' Describes the used-vehicle complement book to a book framework and looks up stored complements
' for an operation. A caller constructs the class once. That fixes the template version, takes the
' book name from the data-access class and creates the DAO. GetBookStructure then returns book
' info plus a template whose fields come from GetTemplateFieldCollection, which defines seventeen
' fields in code with their layout position, tab order, type, length and default.
' GetComplementoByOperationId goes straight to the DAO created in the constructor, so reading
' complements shares no other state with building the structure.
Imports System.Exception
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
''' <summary>
''' Keeps no per-call state: its three fields are set once in the constructor and only read
''' afterwards by the public methods.
''' </summary>
Public Class CLS_VehiculosUsadosBAL
    ''' <summary>
    ''' Used only by GetComplementoByOperationId; building the book structure never goes through the
    ''' DAO.
    ''' </summary>
    Private _VehiculosUsadosDAO As CLS_VehiculosUsadosDAO
    ''' <summary>
    ''' Written onto the template as CLS_Template.Version. It is separate from the DefaultValue of
    ''' the Version field, which GetTemplateFieldCollection sets to "1.0".
    ''' </summary>
    Private _Version As String

    ''' <summary>
    ''' Public and writable, and read each time GetBookStructure runs. Replacing it after
    ''' construction therefore changes both BookInfo.Name and the template Description of later
    ''' structures.
    ''' </summary>
    Public _BookName As String
    ''' <summary>
    ''' Fills _BookName before any method can run, which GetBookStructure relies on. BookName is
    ''' read through the DAO type, not an instance, so every instance of this class starts with the
    ''' same name.
    ''' </summary>
    Sub New()
        _Version = "4.1.1.2"
        _BookName = CLS_VehiculosUsadosDAO.BookName
        _VehiculosUsadosDAO = New CLS_VehiculosUsadosDAO
    End Sub

    ''' <summary>
    ''' Passes both ids unchanged to the DAO and returns its result as is, with no checks here. The
    ''' pair corresponds to the hidden OperacionBookId and OperacionId template fields that tie a
    ''' complement to its prefactura.
    ''' </summary>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_VehiculoUsadoInfo
        Return _VehiculosUsadosDAO.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Any failure while building is rethrown wrapped, so a normal return always carries a
    ''' constructed CLS_BookStructure, never Nothing.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure


        Dim _BookStructure As CLS_BookStructure = Nothing
        Try
            Dim _BookInfo As New CLS_BookInfo()
            With _BookInfo
                .Description = "Complemento Autos Usados"
                .IsForModule = True ' O si es que no lo requiere modulo
                ' Taken from the project resource, not from the AssemblyName parameter, which goes
                ' only to the CLS_BookStructure constructor; the two values can differ.
                .ModuleName = My.Resources.AssemblyName
                .Name = _BookName
            End With
            Dim _TemplateX As New CLS_Template
            With _TemplateX
                .Description = _BookName
                ' A new field collection is built on every call, so separate book structures never
                ' share field objects.
                .Fields = GetTemplateFieldCollection()
                .Version = _Version
            End With
            _BookStructure = New CLS_BookStructure(AssemblyName, _BookInfo, "Complemento Autos Usados", _TemplateX)


        Catch ex As Exception
            ' Keeps the original as InnerException and prefixes the message. For example, a
            ' failure with message "X" reaches the caller as "GetBookStructure: X".
            Dim mesg As String = String.Format("GetBookStructure: {0}", ex.Message)
            Throw New Exception(mesg, ex)
        End Try
        Return _BookStructure
    End Function

    ''' <summary>
    ''' Fields stack at Coord_X 5 with Coord_Y stepping by 20, from Version at 20 to aduana at 300.
    ''' The exceptions are the three hidden operation-link fields, placed at Coord_X 50 with Coord_Y
    ''' 240, 260 and 280.
    ''' </summary>
    Private Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try

            Dim _TemplateFieldCollection As New CLS_Template_Field_Collection()
            Dim _TemplateField As New CLS_Template_Fields()

            ' Each block assigns a new instance before setting properties and adding it, so every
            ' collection entry is a distinct object. Reusing one instance would leave every entry
            ' holding the last block's settings.
            _TemplateField = New CLS_Template_Fields()
            ' Hidden and read-only, and the only field with isMandatory True. Every other field
            ' sets it False, whatever its Documentation text says.
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 20
                .Description = "Version"
                .FieldName = "Version"
                .FieldType = "TEXTO"
                .Hide = True
                .Length = 50
                .isMandatory = True
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
                .DefaultValue = "1.0"
                .Documentation = "Version del complemento."
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 40
                .Description = "montoAdquisicion"
                .Documentation = "Atributo requerido para expresar el monto de adquisición del vehículo usado según factura original, primera venta"
                .FieldName = "montoAdquisicion"
                ' The three visible NUMERO amount fields take Letter "A", "B" and "C" in order
                ' (this one, montoEnajenacion, then valor) and an Integer 0 default. The text
                ' fields take an empty-string default and an empty Letter.
                .FieldType = "NUMERO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .DefaultValue = 0
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 60
                .Description = "montoEnajenacion"
                .Documentation = "Atributo requerido para expresar el monto de enajenación del vehículo usado"
                .FieldName = "montoEnajenacion"
                .FieldType = "NUMERO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
                .Width = 112
                .DefaultValue = 0
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 80
                .Description = "claveVehicular"
                .Documentation = "Atributo requerido para expresar la clave vehicular del vehículo usado"
                .FieldName = "claveVehicular"
                .FieldType = "TEXTO"
                .Hide = False
                ' At 30 this is the shortest text limit. Most fields use 50 and aduana uses 500.
                .Length = 30
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 112
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 100
                .Description = "marca"
                .Documentation = "Atributo requerido para expresar la marca del vehículo usado"
                .FieldName = "marca"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 25
                ' Width is set independently of Length. marca and aduana are drawn at 250,
                ' numeroMotor, numeroSerie and NIV at 150, and the rest at 112.
                .Width = 250
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 120
                .Description = "tipo"
                .Documentation = "Atributo requerido para expresar el tipo del vehículo usado."
                .FieldName = "tipo"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 30
                .Width = 112
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 140
                .Description = "modelo"
                .Documentation = "Atributo requerido para expresar el año modelo del vehículo usado"
                .FieldName = "modelo"
                .FieldType = "TEXTO"
                ' The model year is declared TEXTO rather than NUMERO, so it gets the same
                ' empty-string default as the other text fields.
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 35
                .Width = 112
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 160
                .Description = "numeroMotor"
                .Documentation = "Atributo opcional para expresar el número de motor del vehículo usado (en caso de contar con dicho número se deberá ingresar)"
                .FieldName = "numeroMotor"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 150
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 180
                .Description = "numeroSerie"
                .Documentation = "Atributo opcional para expresar el número de serie de la carrocería del vehículo usado (en caso de contar con dicho número se deberá ingresar)."
                .FieldName = "numeroSerie"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 45
                .Width = 150
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 200
                .Description = "NIV"
                .Documentation = "Atributo opcional para expresar el número de identificación vehicular del vehículo usado (Cuando exista el NIV deberá incluirse este invariablemente)"
                .FieldName = "NIV"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 50
                .Width = 150
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 220
                .Description = "valor"
                .Documentation = "Atributo requerido para expresar el valor del vehículo, establecido en la Guía EBC o Libro Azul (Guía de Información a Comerciantes de Automóviles y Camiones y Aseguradores de la República Mexicana) vigente, emitida por la Asociación Nacional de Comerciantes en Automóviles y Camiones nuevos y usados A.C."
                .FieldName = "valor"
                .FieldType = "NUMERO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 55
                .Width = 112
                .DefaultValue = 0
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 50
                .Coord_Y = 240
                .Description = "OperacionId"
                ' The three hidden link fields take Letters "AA", "AB" and "AC" and default to 0.
                ' The operation id and book id carry the same pair that
                ' GetComplementoByOperationId receives.
                .Documentation = "Número de documento de la prefactura que se relaciona este complemento."
                .FieldName = "OperacionId"
                .FieldType = "NUMERO"
                .Hide = True
                .Length = 50
                .isMandatory = False
                .Letter = "AA"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 60
                .Width = 112
                .DefaultValue = 0
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 50
                .Coord_Y = 260
                .Description = "OperacionBookId"
                .Documentation = "Id del book de la prefactura a la cual se relaciona este complemento."
                .FieldName = "OperacionBookId"
                .FieldType = "NUMERO"
                .Hide = True
                .Length = 50
                .isMandatory = False
                .Letter = "AB"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 65
                .Width = 112
                .DefaultValue = 0
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 50
                .Coord_Y = 280
                .Description = "OperacionGenericId"
                .Documentation = "Numero de documento de la prefactura a la cual se relaciona este complemento."
                .FieldName = "OperacionGenericId"
                .FieldType = "NUMERO"
                .Hide = True
                .Length = 50
                .isMandatory = False
                .Letter = "AC"
                .Read_Only = False
                .SectionType = "E"c
                ' Tab order follows TabIndex, not insertion order. aduanaNumero (70) is added
                ' after this field, yet it precedes this field in TabIndex.
                .TabIndex = 75
                .Width = 112
                .DefaultValue = 0
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                ' Shares Coord_Y 260 with the hidden OperacionBookId but sits at Coord_X 5.
                ' aduanaFecha and OperacionGenericId pair up the same way at 280.
                .Coord_Y = 260
                .Description = "aduanaNumero"
                .Documentation = "Atributo requerido para expresar el número del documento aduanero que ampara la importación del bien"
                .FieldName = "aduanaNumero"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 70
                .Width = 112
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 280
                .Description = "aduanaFecha"
                .Documentation = "Atributo requerido para expresar la fecha de expedición del documento aduanero que ampara la importación del bien"
                .FieldName = "aduanaFecha"
                ' The only FECHA field, and the only block that sets no DefaultValue, so it keeps
                ' whatever CLS_Template_Fields starts with.
                .FieldType = "FECHA"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 75
                .Width = 112
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields()
            With _TemplateField
                .Coord_X = 5
                .Coord_Y = 300
                .Description = "aduana"
                .Documentation = "Atributo opcional para precisar la aduana por la que se efectuó la importación del bien"
                .FieldName = "aduana"
                .FieldType = "TEXTO"
                .Hide = False
                ' Length 500 lets the customs-office text run ten times longer than most other
                ' fields.
                .Length = 500
                .isMandatory = False
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 80
                .Width = 250
                .DefaultValue = ""
            End With
            _TemplateFieldCollection.Add(_TemplateField)

            ' Reached only after all seventeen Add calls succeed. Entries keep the order of the
            ' blocks above, which is the order a caller iterating the collection sees.
            Return _TemplateFieldCollection
        Catch ex As Exception
            ' The new exception carries only the message, without the original as InnerException.
            ' When called from GetBookStructure it is wrapped once more with that method's prefix.
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
End Namespace
