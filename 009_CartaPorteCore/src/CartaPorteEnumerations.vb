' Defines the fixed value sets that XmlSerializer uses for items in the CartaPorte XML namespace:
' yes/no flags for international transport and hazardous material, entry or exit of goods, and the
' traffic kind of origin and destination locations. They hold no logic. Each enum only limits
' which text may appear in the XML.
Imports System
#Region "SERIALIZABLE"
''' <summary>
''' XmlSerializer writes and reads each member's name as its text, so the accented Sí must keep its
''' exact spelling; renaming a member changes the XML that is produced and accepted.
''' </summary>
<CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteTranspInternac
    ''' <remarks/>
    Sí
    ''' <remarks/>
    No
End Enum
<CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteEntradaSalidaMerc
    ''' <remarks/>
    Entrada
    ''' <remarks/>
    Salida
End Enum
<CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteMercanciasMercanciaMaterialPeligroso
    ''' <remarks/>
    Sí
    ''' <remarks/>
    No
End Enum
''' <summary>
''' Origin and destination have separate enums with identical members, so a value of one cannot be
''' assigned to the other without conversion; keep both member lists the same.
''' </summary>
<CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteUbicacionOrigenNavegacionTrafico
    ''' <remarks/>
    Altura
    ''' <remarks/>
    Cabotaje
End Enum
<CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")> _
Public Enum CartaPorteUbicacionDestinoNavegacionTrafico
    ''' <remarks/>
    Altura
    ''' <remarks/>
    Cabotaje
End Enum
#End Region
