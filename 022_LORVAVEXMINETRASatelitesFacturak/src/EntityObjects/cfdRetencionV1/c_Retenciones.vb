' Retention catalog as an enum whose 25 members each carry an XmlEnum name, so XmlSerializer
' writes and reads the two-digit texts "01" through "25" in the retention catalog namespace, not
' the Item member names.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdRetencionV1
	<Serializable(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),
	 XmlType([Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1/catalogos")>
	Public Enum c_Retenciones
		''' <summary>
		''' Ordinals start at 0, so Item01 has integer value 0 and Item25 has 24. A number cast to
		''' this enum is one lower than its XML code.
		''' </summary>
		<XmlEnum(Name:="01")>
		Item01
		<XmlEnum(Name:="02")>
		Item02
		<XmlEnum(Name:="03")>
		Item03
		<XmlEnum(Name:="04")>
		Item04
		<XmlEnum(Name:="05")>
		Item05
		<XmlEnum(Name:="06")>
		Item06
		<XmlEnum(Name:="07")>
		Item07
		<XmlEnum(Name:="08")>
		Item08
		<XmlEnum(Name:="09")>
		Item09
		<XmlEnum(Name:="10")>
		Item10
		<XmlEnum(Name:="11")>
		Item11
		<XmlEnum(Name:="12")>
		Item12
		<XmlEnum(Name:="13")>
		Item13
		<XmlEnum(Name:="14")>
		Item14
		<XmlEnum(Name:="15")>
		Item15
		<XmlEnum(Name:="16")>
		Item16
		<XmlEnum(Name:="17")>
		Item17
		<XmlEnum(Name:="18")>
		Item18
		<XmlEnum(Name:="19")>
		Item19
		<XmlEnum(Name:="20")>
		Item20
		<XmlEnum(Name:="21")>
		Item21
		<XmlEnum(Name:="22")>
		Item22
		<XmlEnum(Name:="23")>
		Item23
		<XmlEnum(Name:="24")>
		Item24
		<XmlEnum(Name:="25")>
		Item25
	End Enum
End Namespace
