' Two-valued direction written under its member name, Entrada or Salida. An unassigned field holds
' Entrada, which is value 0.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteS_EntradaMerc
    
    '''<remarks/>
    Entrada
    
    '''<remarks/>
    Salida
End Enum
End Namespace
