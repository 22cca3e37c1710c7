' Two-valued flag written to XML under its member name, so the first value goes out as the
' accented text Sí, and readers must match that spelling exactly.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteRutaMercanciaS_MaterialPeligroso
    
    '''<remarks/>
    Sí
    
    '''<remarks/>
    No
End Enum
End Namespace
