' Holds the XML data model for two kinds of unit entry:
' EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura, and
' EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza, which nests
' RemolqueAutoTransporteFederal, BarcazaMaritimo (itself nesting ContenedorMaritimo), Seguros and
' an array of its own TipoFigura entries. Every class is private fields exposed through
' pass-through properties with no checks, so XmlSerializer takes the whole mapping from
' attributes. XmlAttribute properties become XML attributes, and the others become child elements
' named after the property. Optional value-typed attributes are paired with an XmlIgnore'd
' Specified flag that decides whether the value is written. Nothing here validates or defaults
' values.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura

    ''' <summary>
    ''' SerializableAttribute lets runtime serializers copy these private fields, while
    ''' XmlSerializer works through the public properties. Both see the same data because the
    ''' properties only pass values through.
    ''' </summary>
    Private datoContactoField As Domicilio

    ''' <summary>
    ''' String fields from here down are written as XML attributes. A Nothing value omits the
    ''' attribute, while an empty string writes it with no text, so the two are not interchangeable.
    ''' </summary>
    Private s_TipoFiguraField As String

    Private s_RFCFiguraField As String

    Private s_NumLicenciaField As String

    Private s_NombreFiguraField As String

    Private s_NumRegIdTribFiguraField As String

    ''' <summary>
    ''' An enum field starts at its first member (value 0), so an unset residence is never Nothing,
    ''' and only the flag below separates unset from set.
    ''' </summary>
    Private s_ResidenciaFiscalFiguraField As Cat_Pais

    ''' <summary>
    ''' XmlSerializer pairs this flag with S_ResidenciaFiscalFigura through the Specified suffix of
    ''' the property name, so renaming either property breaks the pairing.
    ''' </summary>
    Private s_ResidenciaFiscalFiguraFieldSpecified As Boolean

    '''<remarks/>
    Public Property DatoContacto() As Domicilio
        Get
            ' DatoContacto is written as a child element of that name holding a Domicilio, and
            ' when it is left Nothing the element is left out entirely. The class is marked
            ' DebuggerStepThrough, so the debugger steps over these accessors rather than into
            ' them.
            Return Me.datoContactoField
        End Get
        Set
            Me.datoContactoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_TipoFigura() As String
        Get
            Return Me.s_TipoFiguraField
        End Get
        Set
            Me.s_TipoFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_RFCFigura() As String
        Get
            Return Me.s_RFCFiguraField
        End Get
        Set
            Me.s_RFCFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_NumLicencia() As String
        Get
            Return Me.s_NumLicenciaField
        End Get
        Set
            Me.s_NumLicenciaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_NombreFigura() As String
        Get
            Return Me.s_NombreFiguraField
        End Get
        Set
            Me.s_NombreFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_NumRegIdTribFigura() As String
        Get
            Return Me.s_NumRegIdTribFiguraField
        End Get
        Set
            Me.s_NumRegIdTribFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_ResidenciaFiscalFigura() As Cat_Pais
        Get
            ' Assigning a value here does not touch the flag. A figure given a residence while
            ' S_ResidenciaFiscalFiguraSpecified is still False serializes with no
            ' S_ResidenciaFiscalFigura attribute at all.
            Return Me.s_ResidenciaFiscalFiguraField
        End Get
        Set
            Me.s_ResidenciaFiscalFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property S_ResidenciaFiscalFiguraSpecified() As Boolean
        Get
            ' XmlIgnore keeps the flag itself out of the XML. When reading, the serializer sets it
            ' True if the attribute is present and otherwise leaves it False.
            Return Me.s_ResidenciaFiscalFiguraFieldSpecified
        End Get
        Set
            Me.s_ResidenciaFiscalFiguraFieldSpecified = value
        End Set
    End Property
End Class


'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza

    ''' <summary>
    ''' Each nested object below becomes a child element when it is set and is omitted when it is
    ''' Nothing. An instance whose members are all unset still writes an empty element.
    ''' </summary>
    Private remolqueAutoTransporteFederalField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal

    Private barcazaMaritimoField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo

    Private segurosField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaSeguros

    ''' <summary>
    ''' The array's length is fixed once assigned, so adding an entry means assigning a new, longer
    ''' array.
    ''' </summary>
    Private tipoFiguraField() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipoFigura

    Private iDUnidadField As String

    ''' <summary>
    ''' Tipo has no Specified flag, so it is always written. An instance never given a Tipo still
    ''' emits Tipo="01", because Item01 is the enum's value 0 and its XmlEnum text is 01.
    ''' </summary>
    Private tipoField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipo

    ''' <summary>
    ''' S_ParteTransporte is a free string tied to none of the enum catalogs here, and whatever text
    ''' is assigned is written as it is.
    ''' </summary>
    Private s_ParteTransporteField As String

    '''<remarks/>
    Public Property RemolqueAutoTransporteFederal() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal
        Get
            Return Me.remolqueAutoTransporteFederalField
        End Get
        Set
            Me.remolqueAutoTransporteFederalField = value
        End Set
    End Property

    '''<remarks/>
    Public Property BarcazaMaritimo() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo
        Get
            Return Me.barcazaMaritimoField
        End Get
        Set
            Me.barcazaMaritimoField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Seguros() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaSeguros
        Get
            Return Me.segurosField
        End Get
        Set
            Me.segurosField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("TipoFigura")>  _
    Public Property TipoFigura() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipoFigura()
        Get
            ' XmlElement("TipoFigura") writes each array item as its own TipoFigura element
            ' directly inside this one, with no wrapping list element. Nothing or a zero-length
            ' array writes none.
            Return Me.tipoFiguraField
        End Get
        Set
            ' The setter keeps the caller's array, not a copy, so later edits to that array's
            ' items show up in this object.
            Me.tipoFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property IDUnidad() As String
        Get
            Return Me.iDUnidadField
        End Get
        Set
            Me.iDUnidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Tipo() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipo
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_ParteTransporte() As String
        Get
            Return Me.s_ParteTransporteField
        End Get
        Set
            Me.s_ParteTransporteField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal

    ''' <summary>
    ''' Both attributes are optional strings. With both Nothing, this class still yields an empty
    ''' RemolqueAutoTransporteFederal element as long as the parent holds an instance.
    ''' </summary>
    Private s_SubTipoRemField As String

    Private s_PlacaField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_SubTipoRem() As String
        Get
            Return Me.s_SubTipoRemField
        End Get
        Set
            Me.s_SubTipoRemField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_Placa() As String
        Get
            Return Me.s_PlacaField
        End Get
        Set
            Me.s_PlacaField = value
        End Set
    End Property
End Class


'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo

    ''' <summary>
    ''' The ContenedorMaritimo child element sits inside the BarcazaMaritimo element, one level
    ''' below RemolqueContenedorBarcaza, and Nothing omits it.
    ''' </summary>
    Private contenedorMaritimoField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo

    ''' <summary>
    ''' Matricula is written as an attribute of the BarcazaMaritimo element, next to
    ''' ContenedorMaritimo rather than inside it.
    ''' </summary>
    Private matriculaField As String

    '''<remarks/>
    Public Property ContenedorMaritimo() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo
        Get
            Return Me.contenedorMaritimoField
        End Get
        Set
            Me.contenedorMaritimoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Matricula() As String
        Get
            Return Me.matriculaField
        End Get
        Set
            Me.matriculaField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo

    ''' <summary>
    ''' All three values are plain string attributes on ContenedorMaritimo with no format checks in
    ''' this class, so S_NumPrecinto, for instance, is written exactly as assigned.
    ''' </summary>
    Private s_MatriculaContenedorField As String

    Private s_TipoContenedorField As String

    Private s_NumPrecintoField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_MatriculaContenedor() As String
        Get
            Return Me.s_MatriculaContenedorField
        End Get
        Set
            Me.s_MatriculaContenedorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_TipoContenedor() As String
        Get
            Return Me.s_TipoContenedorField
        End Get
        Set
            Me.s_TipoContenedorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_NumPrecinto() As String
        Get
            Return Me.s_NumPrecintoField
        End Get
        Set
            Me.s_NumPrecintoField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaSeguros

    ''' <summary>
    ''' The six policy and insurer strings are independent attributes. Nothing here requires a
    ''' policy to come with its insurer, so any subset of them can be written.
    ''' </summary>
    Private s_PolizaCargaField As String

    Private s_AseguraCargaField As String

    Private s_AseguraRespCivilField As String

    Private s_PolizaRespCivilField As String

    Private s_AseguraMedAmbienteField As String

    Private s_PolizaMedAmbienteField As String

    ''' <summary>
    ''' A Decimal starts at 0, so a premium of zero and no premium look the same until the flag
    ''' below is consulted.
    ''' </summary>
    Private s_PrimaSeguroField As Decimal

    ''' <summary>
    ''' This flag controls whether S_PrimaSeguro is written, and XmlIgnore on its property keeps the
    ''' flag itself out of the XML.
    ''' </summary>
    Private s_PrimaSeguroFieldSpecified As Boolean

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_PolizaCarga() As String
        Get
            Return Me.s_PolizaCargaField
        End Get
        Set
            Me.s_PolizaCargaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_AseguraCarga() As String
        Get
            Return Me.s_AseguraCargaField
        End Get
        Set
            Me.s_AseguraCargaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_AseguraRespCivil() As String
        Get
            Return Me.s_AseguraRespCivilField
        End Get
        Set
            Me.s_AseguraRespCivilField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_PolizaRespCivil() As String
        Get
            Return Me.s_PolizaRespCivilField
        End Get
        Set
            Me.s_PolizaRespCivilField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_AseguraMedAmbiente() As String
        Get
            Return Me.s_AseguraMedAmbienteField
        End Get
        Set
            Me.s_AseguraMedAmbienteField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_PolizaMedAmbiente() As String
        Get
            Return Me.s_PolizaMedAmbienteField
        End Get
        Set
            Me.s_PolizaMedAmbienteField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_PrimaSeguro() As Decimal
        Get
            ' For example, S_PrimaSeguro = 1500.50D with the flag False writes no attribute. With
            ' the flag set True, the attribute reads S_PrimaSeguro="1500.50", keeping its decimal
            ' digits and using a period separator regardless of culture.
            Return Me.s_PrimaSeguroField
        End Get
        Set
            Me.s_PrimaSeguroField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property S_PrimaSeguroSpecified() As Boolean
        Get
            ' After reading XML the flag is True only if the attribute was present, so check it
            ' before trusting a zero S_PrimaSeguro.
            Return Me.s_PrimaSeguroFieldSpecified
        End Get
        Set
            Me.s_PrimaSeguroFieldSpecified = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipoFigura

    ''' <summary>
    ''' This class has the same members and XML layout as
    ''' EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura but is a separate type. An
    ''' instance of one cannot be stored where the other is expected, so data moves between them
    ''' field by field.
    ''' </summary>
    Private datoContactoField As Domicilio

    Private s_TipoFiguraField As String

    Private s_RFCFiguraField As String

    Private s_NumLicenciaField As String

    Private s_NombreFiguraField As String

    Private s_NumRegIdTribFiguraField As String

    ''' <summary>
    ''' This field holds the first Cat_Pais member until set, and it is written only when
    ''' S_ResidenciaFiscalFiguraSpecified is True.
    ''' </summary>
    Private s_ResidenciaFiscalFiguraField As Cat_Pais

    Private s_ResidenciaFiscalFiguraFieldSpecified As Boolean

    '''<remarks/>
    Public Property DatoContacto() As Domicilio
        Get
            Return Me.datoContactoField
        End Get
        Set
            Me.datoContactoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_TipoFigura() As String
        Get
            Return Me.s_TipoFiguraField
        End Get
        Set
            Me.s_TipoFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_RFCFigura() As String
        Get
            Return Me.s_RFCFiguraField
        End Get
        Set
            Me.s_RFCFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_NumLicencia() As String
        Get
            Return Me.s_NumLicenciaField
        End Get
        Set
            Me.s_NumLicenciaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_NombreFigura() As String
        Get
            Return Me.s_NombreFiguraField
        End Get
        Set
            Me.s_NombreFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_NumRegIdTribFigura() As String
        Get
            Return Me.s_NumRegIdTribFiguraField
        End Get
        Set
            Me.s_NumRegIdTribFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property S_ResidenciaFiscalFigura() As Cat_Pais
        Get
            ' Setting the residence alone writes nothing, so S_ResidenciaFiscalFiguraSpecified
            ' must also be set True, as in the vehicle figure class.
            Return Me.s_ResidenciaFiscalFiguraField
        End Get
        Set
            Me.s_ResidenciaFiscalFiguraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property S_ResidenciaFiscalFiguraSpecified() As Boolean
        Get
            ' The serializer sets this True when reading an element that carries
            ' S_ResidenciaFiscalFigura, so a read-modify-write round trip keeps the attribute.
            Return Me.s_ResidenciaFiscalFiguraFieldSpecified
        End Get
        Set
            Me.s_ResidenciaFiscalFiguraFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
