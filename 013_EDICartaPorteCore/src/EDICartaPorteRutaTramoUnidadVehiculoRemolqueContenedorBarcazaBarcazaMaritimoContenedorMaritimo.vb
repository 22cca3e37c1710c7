' Carries three string values of a maritime container as attributes of its element, and each
' accessor just stores or returns its field. An attribute whose property is Nothing is not
' written, and one missing from the input XML leaves its property Nothing, so callers must handle
' absent values themselves.
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo
    Private s_MatriculaContenedorField As String

    Private s_TipoContenedorField As String

    Private s_NumPrecintoField As String

    ''' <summary>
    ''' The attribute name is the property name, S_MatriculaContenedor, because no explicit name is
    ''' given.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_MatriculaContenedor() As String
        Get
            Return Me.s_MatriculaContenedorField
        End Get
        Set(ByVal value As String)
            Me.s_MatriculaContenedorField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_TipoContenedor() As String
        Get
            Return Me.s_TipoContenedorField
        End Get
        Set(ByVal value As String)
            Me.s_TipoContenedorField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumPrecinto() As String
        Get
            Return Me.s_NumPrecintoField
        End Get
        Set(ByVal value As String)
            Me.s_NumPrecintoField = value
        End Set
    End Property
End Class
