' Declares the enums that XmlSerializer uses for the fixed-choice attributes of the SAT CartaPorte
' schema. Each enum is bound to the CartaPorte XML namespace through XmlTypeAttribute. There is no
' XmlEnumAttribute on any member, so each member name is written to the XML unchanged.
Imports System.Xml.Serialization
' The CP 1.0 schema classes; their own namespace keeps them from hiding CFDLib's CartaPorte20/30 classes that the converters import.
Namespace CartaPorte10

<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteEntradaSalidaMerc
    Entrada
    Salida
End Enum

<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteMercanciasMercanciaMaterialPeligroso
    ''' <summary>
    ''' The accented Sí must keep its accent, because the member name itself becomes the attribute
    ''' text that is written and parsed.
    ''' </summary>
    Sí
    No
End Enum

<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteTranspInternac
    Sí
    No
End Enum

<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteUbicacionDestinoNavegacionTrafico
    Altura
    Cabotaje
End Enum

<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteUbicacionOrigenNavegacionTrafico
    Altura
    Cabotaje
End Enum
End Namespace
