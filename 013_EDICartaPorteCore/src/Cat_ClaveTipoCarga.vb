''' <summary>
''' Six cargo-type keys, each serialized to XML under its member name.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
Public Enum Cat_ClaveTipoCarga

    CGS

    CGC

    GMN

    GAG

    OFL

    PYD
End Enum
