Namespace EDICartaPorte30
''' <summary>
''' Written to XML by member name, e.g. "T120". Integer values follow declaration order, so T120 is
''' 10 and T900 is 13.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute()>
Public Enum Cat_AccionRealizar
    
    '''<remarks/>
    T10
    
    '''<remarks/>
    T20
    
    '''<remarks/>
    T30
    
    '''<remarks/>
    T40
    
    '''<remarks/>
    T50
    
    '''<remarks/>
    T60
    
    '''<remarks/>
    T70
    
    '''<remarks/>
    T80
    
    '''<remarks/>
    T90
    
    '''<remarks/>
    T100
    
    '''<remarks/>
    T120
    
    '''<remarks/>
    T130
    
    '''<remarks/>
    T140
    
    '''<remarks/>
    T900
End Enum
End Namespace
