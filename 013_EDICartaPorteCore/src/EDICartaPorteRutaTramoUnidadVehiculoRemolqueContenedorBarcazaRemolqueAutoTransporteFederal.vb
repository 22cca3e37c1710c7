' Holds two string attributes, S_SubTipoRem and S_Placa, for a trailer entry and stores them as
' given with no checks. A Nothing value omits the attribute on write, and a missing attribute
' reads back as Nothing.
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal
    Private s_SubTipoRemField As String

    Private s_PlacaField As String

    ''' <summary>
    ''' The serializer uses the property name verbatim as the attribute name, so renaming the
    ''' property changes the XML.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_SubTipoRem() As String
        Get
            Return Me.s_SubTipoRemField
        End Get
        Set(ByVal value As String)
            Me.s_SubTipoRemField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Placa() As String
        Get
            Return Me.s_PlacaField
        End Get
        Set(ByVal value As String)
            Me.s_PlacaField = value
        End Set
    End Property
End Class
