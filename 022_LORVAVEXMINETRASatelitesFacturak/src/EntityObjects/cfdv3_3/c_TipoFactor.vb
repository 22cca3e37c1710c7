' Factor-type catalog whose members serialize to XML under their own names: Tasa, Cuota or Exento.
Namespace EntityObjects.cfdv3_3
    <System.Serializable(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")>
    Public Enum c_TipoFactor
        Tasa
        Cuota
        Exento
    End Enum
End Namespace
