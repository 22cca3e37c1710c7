' Two-valued code for the Tipo attribute of RemolqueContenedorBarcaza. XmlEnum maps Item01 and
' Item02 to the text 01 and 02, and an unassigned field holds Item01.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipo
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("01")>  _
    Item01
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("02")>  _
    Item02
End Enum
End Namespace
