' Maps three enum members to the XML texts "01", "02" and "03" in the retention catalog namespace,
' so the XML carries those codes and not the Item names.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdRetencionV1
	<Serializable(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),
	 XmlType([Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1/catalogos")>
	Public Enum RetencionesTotalesImpRetenidosImpuesto
		<XmlEnum(Name:="01")>
		Item01
		<XmlEnum(Name:="02")>
		Item02
		<XmlEnum(Name:="03")>
		Item03
	End Enum
End Namespace
