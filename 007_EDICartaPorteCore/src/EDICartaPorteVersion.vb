' Selects the version text written to XML: XmlEnum maps Item20 to 2.0 and Item30 to 3.0.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>
Public Enum EDICartaPorteVersion
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("2.0")>
    Item20
    
    ''' <summary>
    ''' This is value 1, so unassigned fields still default to Item20 and write 2.0.
    ''' </summary>
    <System.Xml.Serialization.XmlEnumAttribute("3.0")>
    Item30
End Enum
End Namespace
