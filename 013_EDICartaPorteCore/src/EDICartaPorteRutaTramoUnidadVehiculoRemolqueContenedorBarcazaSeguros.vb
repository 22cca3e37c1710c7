' Holds the insurance values of a trailer, container or barge entry, all written as attributes of
' one element. Six are strings that are omitted when Nothing. The premium is a Decimal, which
' cannot be Nothing, so its presence is governed by the paired S_PrimaSeguroSpecified flag; the
' XML serializer reads that flag on output and sets it on input. A caller filling in the premium
' must set both properties, or the attribute silently disappears.
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaSeguros
    Private s_PolizaCargaField As String

    Private s_AseguraCargaField As String

    Private s_AseguraRespCivilField As String

    Private s_PolizaRespCivilField As String

    Private s_AseguraMedAmbienteField As String

    Private s_PolizaMedAmbienteField As String

    ''' <summary>
    ''' Backing store for the premium; its default of 0 can be told apart from an explicit zero only
    ''' through the flag below.
    ''' </summary>
    Private s_PrimaSeguroField As Decimal

    Private s_PrimaSeguroFieldSpecified As Boolean

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PolizaCarga() As String
        Get
            Return Me.s_PolizaCargaField
        End Get
        Set(ByVal value As String)
            Me.s_PolizaCargaField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AseguraCarga() As String
        Get
            Return Me.s_AseguraCargaField
        End Get
        Set(ByVal value As String)
            Me.s_AseguraCargaField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AseguraRespCivil() As String
        Get
            Return Me.s_AseguraRespCivilField
        End Get
        Set(ByVal value As String)
            Me.s_AseguraRespCivilField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PolizaRespCivil() As String
        Get
            Return Me.s_PolizaRespCivilField
        End Get
        Set(ByVal value As String)
            Me.s_PolizaRespCivilField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AseguraMedAmbiente() As String
        Get
            Return Me.s_AseguraMedAmbienteField
        End Get
        Set(ByVal value As String)
            Me.s_AseguraMedAmbienteField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PolizaMedAmbiente() As String
        Get
            Return Me.s_PolizaMedAmbienteField
        End Get
        Set(ByVal value As String)
            Me.s_PolizaMedAmbienteField = value
        End Set
    End Property

    ''' <summary>
    ''' Example: S_PrimaSeguro = 1250.5 with S_PrimaSeguroSpecified left False writes no attribute,
    ''' while setting the flag True writes S_PrimaSeguro="1250.5". On reading, a missing attribute
    ''' leaves this at 0 and the flag False.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PrimaSeguro() As Decimal
        Get
            Return Me.s_PrimaSeguroField
        End Get
        Set(ByVal value As Decimal)
            Me.s_PrimaSeguroField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML; the serializer pairs it with S_PrimaSeguro
    ''' purely by the Specified name suffix.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_PrimaSeguroSpecified() As Boolean
        Get
            Return Me.s_PrimaSeguroFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.s_PrimaSeguroFieldSpecified = value
        End Set
    End Property
End Class
