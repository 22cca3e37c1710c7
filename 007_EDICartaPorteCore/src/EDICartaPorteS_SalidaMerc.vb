' Repeats the members of EDICartaPorteS_EntradaMerc as a distinct type, and matching names give
' the same XML text, Entrada or Salida.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteS_SalidaMerc
    
    '''<remarks/>
    Entrada
    
    '''<remarks/>
    Salida
End Enum
End Namespace
