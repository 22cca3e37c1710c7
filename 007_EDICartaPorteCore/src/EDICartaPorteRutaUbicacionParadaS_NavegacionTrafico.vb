' Two-valued choice written under its member name, so the XML carries exactly Altura or Cabotaje,
' case-sensitively, and any other text fails deserialization.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteRutaUbicacionParadaS_NavegacionTrafico
    
    '''<remarks/>
    Altura
    
    '''<remarks/>
    Cabotaje
End Enum
End Namespace
