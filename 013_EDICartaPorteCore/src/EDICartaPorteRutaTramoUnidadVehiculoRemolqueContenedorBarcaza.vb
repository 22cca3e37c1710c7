' Holds one trailer, container or barge entry as an inline XML element. The optional trailer,
' barge and insurance parts become child elements, each TipoFigura item becomes a repeated sibling
' element, and IDUnidad, Tipo and S_ParteTransporte become attributes on this element. Every
' member is a plain field-backed property with no checks, so the object only carries data between
' callers and the XML serializer. Any reference-typed part left Nothing is left out of the output.
Imports System.Xml.Serialization

''' <summary>
''' AnonymousType marks this as a type defined inline inside its parent element, so it has no XML
''' type name of its own; DebuggerStepThrough makes the debugger step over these accessors.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza
    Private remolqueAutoTransporteFederalField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal

    Private barcazaMaritimoField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo

    Private segurosField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaSeguros

    Private tipoFiguraField() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipoFigura

    Private iDUnidadField As String

    Private tipoField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipo

    Private s_ParteTransporteField As String

    Public Property RemolqueAutoTransporteFederal() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal
        Get
            Return Me.remolqueAutoTransporteFederalField
        End Get
        Set(ByVal value As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal)
            Me.remolqueAutoTransporteFederalField = value
        End Set
    End Property

    Public Property BarcazaMaritimo() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo
        Get
            Return Me.barcazaMaritimoField
        End Get
        Set(ByVal value As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo)
            Me.barcazaMaritimoField = value
        End Set
    End Property

    Public Property Seguros() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaSeguros
        Get
            Return Me.segurosField
        End Get
        Set(ByVal value As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaSeguros)
            Me.segurosField = value
        End Set
    End Property

    ''' <summary>
    ''' With no wrapper element, each array item is written as its own TipoFigura element and a
    ''' Nothing array writes none; on reading, the serializer builds the array from however many
    ''' such elements appear.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute("TipoFigura")> _
    Public Property TipoFigura() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipoFigura()
        Get
            Return Me.tipoFiguraField
        End Get
        Set(ByVal value As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipoFigura())
            Me.tipoFiguraField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property IDUnidad() As String
        Get
            Return Me.iDUnidadField
        End Get
        Set(ByVal value As String)
            Me.iDUnidadField = value
        End Set
    End Property

    ''' <summary>
    ''' No TipoSpecified member exists, so the serializer offers callers no presence switch for this
    ''' attribute.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Tipo() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipo
        Get
            Return Me.tipoField
        End Get
        Set(ByVal value As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipo)
            Me.tipoField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ParteTransporte() As String
        Get
            Return Me.s_ParteTransporteField
        End Get
        Set(ByVal value As String)
            Me.s_ParteTransporteField = value
        End Set
    End Property
End Class
