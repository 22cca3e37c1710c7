' Voucher-type catalog codes. No member has an XmlEnum attribute, so XmlSerializer writes each
' member name itself, for example E for the Egreso member.
Namespace EntityObjects.cfdv3_3
    <System.Serializable(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")>
    Public Enum c_TipoDeComprobante
        'Ingreso
        I
        'Egreso
        E
        'Traslado
        T
        'Nomina
        N
        'Pago
        P
    End Enum
End Namespace
