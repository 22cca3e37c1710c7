' Lists the six codes CGS, CGC, GMN, GAG, OFL and PYD. Without XmlEnum attributes, each is written
' to XML under its member name.
Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute()>
Public Enum Cat_ClaveTipoCarga
    
    '''<remarks/>
    CGS
    
    '''<remarks/>
    CGC
    
    '''<remarks/>
    GMN
    
    '''<remarks/>
    GAG
    
    '''<remarks/>
    OFL
    
    '''<remarks/>
    PYD
End Enum
End Namespace
