' Describes a barge entry: the optional ContenedorMaritimo part is written as a child element and
' Matricula as an attribute, and neither accessor validates anything. Leaving either one Nothing
' drops it from the serialized XML, and an absent element or attribute reads back as Nothing.
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo

    Private contenedorMaritimoField As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo

    Private matriculaField As String

    ''' <summary>
    ''' Has no XML attribute marker, so it serializes as a ContenedorMaritimo child element named
    ''' after the property.
    ''' </summary>
    Public Property ContenedorMaritimo() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo
        Get
            Return Me.contenedorMaritimoField
        End Get
        Set(ByVal value As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo)
            Me.contenedorMaritimoField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Matricula() As String
        Get
            Return Me.matriculaField
        End Get
        Set(ByVal value As String)
            Me.matriculaField = value
        End Set
    End Property
End Class
