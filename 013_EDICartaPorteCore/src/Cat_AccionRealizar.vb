''' <summary>
''' Fixed set of fourteen codes; XML serialization writes each member's name verbatim.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
Public Enum Cat_AccionRealizar

    T10

    T20

    T30

    T40

    T50

    T60

    T70

    T80

    T90

    T100

    T120

    T130

    T140

    T900
End Enum
