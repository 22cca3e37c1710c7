' Three-valued code written to XML as 00, 01 or 02 through XmlEnum, since those strings are not
' valid identifiers. Item00 has value 0, so an unassigned field serializes as 00.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("00")>  _
    Item00
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("01")>  _
    Item01
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("02")>  _
    Item02
End Enum
End Namespace
