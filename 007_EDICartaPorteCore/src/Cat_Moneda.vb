Namespace EDICartaPorte30
''' <summary>
''' Members are ISO 4217 currency codes, written to XML by member name. TRY is bracketed because it
''' is a Visual Basic keyword; the brackets are not part of the name, so the XML text is still
''' "TRY".
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute()>
Public Enum Cat_Moneda
    
    '''<remarks/>
    AED
    
    '''<remarks/>
    AFN
    
    '''<remarks/>
    ALL
    
    '''<remarks/>
    AMD
    
    '''<remarks/>
    ANG
    
    '''<remarks/>
    AOA
    
    '''<remarks/>
    ARS
    
    '''<remarks/>
    AUD
    
    '''<remarks/>
    AWG
    
    '''<remarks/>
    AZN
    
    '''<remarks/>
    BAM
    
    '''<remarks/>
    BBD
    
    '''<remarks/>
    BDT
    
    '''<remarks/>
    BGN
    
    '''<remarks/>
    BHD
    
    '''<remarks/>
    BIF
    
    '''<remarks/>
    BMD
    
    '''<remarks/>
    BND
    
    '''<remarks/>
    BOB
    
    '''<remarks/>
    BOV
    
    '''<remarks/>
    BRL
    
    '''<remarks/>
    BSD
    
    '''<remarks/>
    BTN
    
    '''<remarks/>
    BWP
    
    '''<remarks/>
    BYR
    
    '''<remarks/>
    BZD
    
    '''<remarks/>
    CAD
    
    '''<remarks/>
    CDF
    
    '''<remarks/>
    CHE
    
    '''<remarks/>
    CHF
    
    '''<remarks/>
    CHW
    
    '''<remarks/>
    CLF
    
    '''<remarks/>
    CLP
    
    '''<remarks/>
    CNY
    
    '''<remarks/>
    COP
    
    '''<remarks/>
    COU
    
    '''<remarks/>
    CRC
    
    '''<remarks/>
    CUC
    
    '''<remarks/>
    CUP
    
    '''<remarks/>
    CVE
    
    '''<remarks/>
    CZK
    
    '''<remarks/>
    DJF
    
    '''<remarks/>
    DKK
    
    '''<remarks/>
    DOP
    
    '''<remarks/>
    DZD
    
    '''<remarks/>
    EGP
    
    '''<remarks/>
    ERN
    
    '''<remarks/>
    ETB
    
    '''<remarks/>
    EUR
    
    '''<remarks/>
    FJD
    
    '''<remarks/>
    FKP
    
    '''<remarks/>
    GBP
    
    '''<remarks/>
    GEL
    
    '''<remarks/>
    GHS
    
    '''<remarks/>
    GIP
    
    '''<remarks/>
    GMD
    
    '''<remarks/>
    GNF
    
    '''<remarks/>
    GTQ
    
    '''<remarks/>
    GYD
    
    '''<remarks/>
    HKD
    
    '''<remarks/>
    HNL
    
    '''<remarks/>
    HRK
    
    '''<remarks/>
    HTG
    
    '''<remarks/>
    HUF
    
    '''<remarks/>
    IDR
    
    '''<remarks/>
    ILS
    
    '''<remarks/>
    INR
    
    '''<remarks/>
    IQD
    
    '''<remarks/>
    IRR
    
    '''<remarks/>
    ISK
    
    '''<remarks/>
    JMD
    
    '''<remarks/>
    JOD
    
    '''<remarks/>
    JPY
    
    '''<remarks/>
    KES
    
    '''<remarks/>
    KGS
    
    '''<remarks/>
    KHR
    
    '''<remarks/>
    KMF
    
    '''<remarks/>
    KPW
    
    '''<remarks/>
    KRW
    
    '''<remarks/>
    KWD
    
    '''<remarks/>
    KYD
    
    '''<remarks/>
    KZT
    
    '''<remarks/>
    LAK
    
    '''<remarks/>
    LBP
    
    '''<remarks/>
    LKR
    
    '''<remarks/>
    LRD
    
    '''<remarks/>
    LSL
    
    '''<remarks/>
    LYD
    
    '''<remarks/>
    MAD
    
    '''<remarks/>
    MDL
    
    '''<remarks/>
    MGA
    
    '''<remarks/>
    MKD
    
    '''<remarks/>
    MMK
    
    '''<remarks/>
    MNT
    
    '''<remarks/>
    MOP
    
    '''<remarks/>
    MRO
    
    '''<remarks/>
    MUR
    
    '''<remarks/>
    MVR
    
    '''<remarks/>
    MWK
    
    '''<remarks/>
    MXN
    
    '''<remarks/>
    MXV
    
    '''<remarks/>
    MYR
    
    '''<remarks/>
    MZN
    
    '''<remarks/>
    NAD
    
    '''<remarks/>
    NGN
    
    '''<remarks/>
    NIO
    
    '''<remarks/>
    NOK
    
    '''<remarks/>
    NPR
    
    '''<remarks/>
    NZD
    
    '''<remarks/>
    OMR
    
    '''<remarks/>
    PAB
    
    '''<remarks/>
    PEN
    
    '''<remarks/>
    PGK
    
    '''<remarks/>
    PHP
    
    '''<remarks/>
    PKR
    
    '''<remarks/>
    PLN
    
    '''<remarks/>
    PYG
    
    '''<remarks/>
    QAR
    
    '''<remarks/>
    RON
    
    '''<remarks/>
    RSD
    
    '''<remarks/>
    RUB
    
    '''<remarks/>
    RWF
    
    '''<remarks/>
    SAR
    
    '''<remarks/>
    SBD
    
    '''<remarks/>
    SCR
    
    '''<remarks/>
    SDG
    
    '''<remarks/>
    SEK
    
    '''<remarks/>
    SGD
    
    '''<remarks/>
    SHP
    
    '''<remarks/>
    SLL
    
    '''<remarks/>
    SOS
    
    '''<remarks/>
    SRD
    
    '''<remarks/>
    SSP
    
    '''<remarks/>
    STD
    
    '''<remarks/>
    SVC
    
    '''<remarks/>
    SYP
    
    '''<remarks/>
    SZL
    
    '''<remarks/>
    THB
    
    '''<remarks/>
    TJS
    
    '''<remarks/>
    TMT
    
    '''<remarks/>
    TND
    
    '''<remarks/>
    TOP
    
    '''<remarks/>
    [TRY]
    
    '''<remarks/>
    TTD
    
    '''<remarks/>
    TWD
    
    '''<remarks/>
    TZS
    
    '''<remarks/>
    UAH
    
    '''<remarks/>
    UGX
    
    '''<remarks/>
    USD
    
    '''<remarks/>
    USN
    
    '''<remarks/>
    UYI
    
    '''<remarks/>
    UYU
    
    '''<remarks/>
    UZS
    
    '''<remarks/>
    VEF
    
    '''<remarks/>
    VND
    
    '''<remarks/>
    VUV
    
    '''<remarks/>
    WST
    
    '''<remarks/>
    XAF
    
    '''<remarks/>
    XAG
    
    '''<remarks/>
    XAU
    
    '''<remarks/>
    XBA
    
    '''<remarks/>
    XBB
    
    '''<remarks/>
    XBC
    
    '''<remarks/>
    XBD
    
    '''<remarks/>
    XCD
    
    '''<remarks/>
    XDR
    
    '''<remarks/>
    XOF
    
    '''<remarks/>
    XPD
    
    '''<remarks/>
    XPF
    
    '''<remarks/>
    XPT
    
    '''<remarks/>
    XSU
    
    '''<remarks/>
    XTS
    
    '''<remarks/>
    XUA
    
    '''<remarks/>
    XXX
    
    '''<remarks/>
    YER
    
    '''<remarks/>
    ZAR
    
    '''<remarks/>
    ZMW
    
    '''<remarks/>
    ZWL
End Enum
End Namespace
