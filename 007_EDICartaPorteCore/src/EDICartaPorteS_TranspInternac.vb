' Two-valued flag written under its member name, so the XML text is the accented Sí or No. An
' unassigned field means Sí.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteS_TranspInternac
    
    '''<remarks/>
    Sí
    
    '''<remarks/>
    No
End Enum
End Namespace
