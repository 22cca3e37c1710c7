' Describes one party tied to a vehicle unit: contact data goes in a DatoContacto child element
' and the other details are attributes of the same element. String attributes are skipped when
' Nothing. The fiscal-residence attribute is emitted only when S_ResidenciaFiscalFiguraSpecified
' is True, and the serializer sets that flag when the attribute is read. Its shape matches the
' trailer-level TipoFigura class exactly, yet because it is a separate type, values must be copied
' property by property between the two.
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
    Private datoContactoField As Domicilio

    Private s_TipoFiguraField As String

    Private s_RFCFiguraField As String

    Private s_NumLicenciaField As String

    Private s_NombreFiguraField As String

    Private s_NumRegIdTribFiguraField As String

    Private s_ResidenciaFiscalFiguraField As Cat_Pais

    Private s_ResidenciaFiscalFiguraFieldSpecified As Boolean

    ''' <summary>
    ''' Has no XML attribute marker, so this is written as a nested DatoContacto element and omitted
    ''' when Nothing.
    ''' </summary>
    Public Property DatoContacto() As Domicilio
        Get
            Return Me.datoContactoField
        End Get
        Set(ByVal value As Domicilio)
            Me.datoContactoField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_TipoFigura() As String
        Get
            Return Me.s_TipoFiguraField
        End Get
        Set(ByVal value As String)
            Me.s_TipoFiguraField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_RFCFigura() As String
        Get
            Return Me.s_RFCFiguraField
        End Get
        Set(ByVal value As String)
            Me.s_RFCFiguraField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumLicencia() As String
        Get
            Return Me.s_NumLicenciaField
        End Get
        Set(ByVal value As String)
            Me.s_NumLicenciaField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NombreFigura() As String
        Get
            Return Me.s_NombreFiguraField
        End Get
        Set(ByVal value As String)
            Me.s_NombreFiguraField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumRegIdTribFigura() As String
        Get
            Return Me.s_NumRegIdTribFiguraField
        End Get
        Set(ByVal value As String)
            Me.s_NumRegIdTribFiguraField = value
        End Set
    End Property

    ''' <summary>
    ''' Assign the country and set S_ResidenciaFiscalFiguraSpecified to True together; the flag
    ''' alone decides whether this attribute is written.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ResidenciaFiscalFigura() As Cat_Pais
        Get
            Return Me.s_ResidenciaFiscalFiguraField
        End Get
        Set(ByVal value As Cat_Pais)
            Me.s_ResidenciaFiscalFiguraField = value
        End Set
    End Property

    ''' <summary>
    ''' The serializer never writes this flag as data, but it consults the flag through the
    ''' Specified naming convention to decide whether S_ResidenciaFiscalFigura is present.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_ResidenciaFiscalFiguraSpecified() As Boolean
        Get
            Return Me.s_ResidenciaFiscalFiguraFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.s_ResidenciaFiscalFiguraFieldSpecified = value
        End Set
    End Property
End Class
