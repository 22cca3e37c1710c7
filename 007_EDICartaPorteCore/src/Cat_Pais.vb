Namespace EDICartaPorte30
''' <summary>
''' Members are ISO 3166-1 alpha-3 country codes, written to XML by member name. They are not in
''' code order (DEU follows ALB, USA follows ESP), so find entries by search, not by position. AND
''' is bracketed because it is a Visual Basic keyword, and the XML text is still "AND".
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")>
<System.SerializableAttribute()>
Public Enum Cat_Pais
    
    '''<remarks/>
    AFG
    
    '''<remarks/>
    ALA
    
    '''<remarks/>
    ALB
    
    '''<remarks/>
    DEU
    
    '''<remarks/>
    [AND]
    
    '''<remarks/>
    AGO
    
    '''<remarks/>
    AIA
    
    '''<remarks/>
    ATA
    
    '''<remarks/>
    ATG
    
    '''<remarks/>
    SAU
    
    '''<remarks/>
    DZA
    
    '''<remarks/>
    ARG
    
    '''<remarks/>
    ARM
    
    '''<remarks/>
    ABW
    
    '''<remarks/>
    AUS
    
    '''<remarks/>
    AUT
    
    '''<remarks/>
    AZE
    
    '''<remarks/>
    BHS
    
    '''<remarks/>
    BGD
    
    '''<remarks/>
    BRB
    
    '''<remarks/>
    BHR
    
    '''<remarks/>
    BEL
    
    '''<remarks/>
    BLZ
    
    '''<remarks/>
    BEN
    
    '''<remarks/>
    BMU
    
    '''<remarks/>
    BLR
    
    '''<remarks/>
    MMR
    
    '''<remarks/>
    BOL
    
    '''<remarks/>
    BIH
    
    '''<remarks/>
    BWA
    
    '''<remarks/>
    BRA
    
    '''<remarks/>
    BRN
    
    '''<remarks/>
    BGR
    
    '''<remarks/>
    BFA
    
    '''<remarks/>
    BDI
    
    '''<remarks/>
    BTN
    
    '''<remarks/>
    CPV
    
    '''<remarks/>
    KHM
    
    '''<remarks/>
    CMR
    
    '''<remarks/>
    CAN
    
    '''<remarks/>
    QAT
    
    '''<remarks/>
    BES
    
    '''<remarks/>
    TCD
    
    '''<remarks/>
    CHL
    
    '''<remarks/>
    CHN
    
    '''<remarks/>
    CYP
    
    '''<remarks/>
    COL
    
    '''<remarks/>
    COM
    
    '''<remarks/>
    PRK
    
    '''<remarks/>
    KOR
    
    '''<remarks/>
    CIV
    
    '''<remarks/>
    CRI
    
    '''<remarks/>
    HRV
    
    '''<remarks/>
    CUB
    
    '''<remarks/>
    CUW
    
    '''<remarks/>
    DNK
    
    '''<remarks/>
    DMA
    
    '''<remarks/>
    ECU
    
    '''<remarks/>
    EGY
    
    '''<remarks/>
    SLV
    
    '''<remarks/>
    ARE
    
    '''<remarks/>
    ERI
    
    '''<remarks/>
    SVK
    
    '''<remarks/>
    SVN
    
    '''<remarks/>
    ESP
    
    '''<remarks/>
    USA
    
    '''<remarks/>
    EST
    
    '''<remarks/>
    ETH
    
    '''<remarks/>
    PHL
    
    '''<remarks/>
    FIN
    
    '''<remarks/>
    FJI
    
    '''<remarks/>
    FRA
    
    '''<remarks/>
    GAB
    
    '''<remarks/>
    GMB
    
    '''<remarks/>
    GEO
    
    '''<remarks/>
    GHA
    
    '''<remarks/>
    GIB
    
    '''<remarks/>
    GRD
    
    '''<remarks/>
    GRC
    
    '''<remarks/>
    GRL
    
    '''<remarks/>
    GLP
    
    '''<remarks/>
    GUM
    
    '''<remarks/>
    GTM
    
    '''<remarks/>
    GUF
    
    '''<remarks/>
    GGY
    
    '''<remarks/>
    GIN
    
    '''<remarks/>
    GNB
    
    '''<remarks/>
    GNQ
    
    '''<remarks/>
    GUY
    
    '''<remarks/>
    HTI
    
    '''<remarks/>
    HND
    
    '''<remarks/>
    HKG
    
    '''<remarks/>
    HUN
    
    '''<remarks/>
    IND
    
    '''<remarks/>
    IDN
    
    '''<remarks/>
    IRQ
    
    '''<remarks/>
    IRN
    
    '''<remarks/>
    IRL
    
    '''<remarks/>
    BVT
    
    '''<remarks/>
    IMN
    
    '''<remarks/>
    CXR
    
    '''<remarks/>
    NFK
    
    '''<remarks/>
    ISL
    
    '''<remarks/>
    CYM
    
    '''<remarks/>
    CCK
    
    '''<remarks/>
    COK
    
    '''<remarks/>
    FRO
    
    '''<remarks/>
    SGS
    
    '''<remarks/>
    HMD
    
    '''<remarks/>
    FLK
    
    '''<remarks/>
    MNP
    
    '''<remarks/>
    MHL
    
    '''<remarks/>
    PCN
    
    '''<remarks/>
    SLB
    
    '''<remarks/>
    TCA
    
    '''<remarks/>
    UMI
    
    '''<remarks/>
    VGB
    
    '''<remarks/>
    VIR
    
    '''<remarks/>
    ISR
    
    '''<remarks/>
    ITA
    
    '''<remarks/>
    JAM
    
    '''<remarks/>
    JPN
    
    '''<remarks/>
    JEY
    
    '''<remarks/>
    JOR
    
    '''<remarks/>
    KAZ
    
    '''<remarks/>
    KEN
    
    '''<remarks/>
    KGZ
    
    '''<remarks/>
    KIR
    
    '''<remarks/>
    KWT
    
    '''<remarks/>
    LAO
    
    '''<remarks/>
    LSO
    
    '''<remarks/>
    LVA
    
    '''<remarks/>
    LBN
    
    '''<remarks/>
    LBR
    
    '''<remarks/>
    LBY
    
    '''<remarks/>
    LIE
    
    '''<remarks/>
    LTU
    
    '''<remarks/>
    LUX
    
    '''<remarks/>
    MAC
    
    '''<remarks/>
    MDG
    
    '''<remarks/>
    MYS
    
    '''<remarks/>
    MWI
    
    '''<remarks/>
    MDV
    
    '''<remarks/>
    MLI
    
    '''<remarks/>
    MLT
    
    '''<remarks/>
    MAR
    
    '''<remarks/>
    MTQ
    
    '''<remarks/>
    MUS
    
    '''<remarks/>
    MRT
    
    '''<remarks/>
    MYT
    
    '''<remarks/>
    MEX
    
    '''<remarks/>
    FSM
    
    '''<remarks/>
    MDA
    
    '''<remarks/>
    MCO
    
    '''<remarks/>
    MNG
    
    '''<remarks/>
    MNE
    
    '''<remarks/>
    MSR
    
    '''<remarks/>
    MOZ
    
    '''<remarks/>
    NAM
    
    '''<remarks/>
    NRU
    
    '''<remarks/>
    NPL
    
    '''<remarks/>
    NIC
    
    '''<remarks/>
    NER
    
    '''<remarks/>
    NGA
    
    '''<remarks/>
    NIU
    
    '''<remarks/>
    NOR
    
    '''<remarks/>
    NCL
    
    '''<remarks/>
    NZL
    
    '''<remarks/>
    OMN
    
    '''<remarks/>
    NLD
    
    '''<remarks/>
    PAK
    
    '''<remarks/>
    PLW
    
    '''<remarks/>
    PSE
    
    '''<remarks/>
    PAN
    
    '''<remarks/>
    PNG
    
    '''<remarks/>
    PRY
    
    '''<remarks/>
    PER
    
    '''<remarks/>
    PYF
    
    '''<remarks/>
    POL
    
    '''<remarks/>
    PRT
    
    '''<remarks/>
    PRI
    
    '''<remarks/>
    GBR
    
    '''<remarks/>
    CAF
    
    '''<remarks/>
    CZE
    
    '''<remarks/>
    MKD
    
    '''<remarks/>
    COG
    
    '''<remarks/>
    COD
    
    '''<remarks/>
    DOM
    
    '''<remarks/>
    REU
    
    '''<remarks/>
    RWA
    
    '''<remarks/>
    ROU
    
    '''<remarks/>
    RUS
    
    '''<remarks/>
    ESH
    
    '''<remarks/>
    WSM
    
    '''<remarks/>
    ASM
    
    '''<remarks/>
    BLM
    
    '''<remarks/>
    KNA
    
    '''<remarks/>
    SMR
    
    '''<remarks/>
    MAF
    
    '''<remarks/>
    SPM
    
    '''<remarks/>
    VCT
    
    '''<remarks/>
    SHN
    
    '''<remarks/>
    LCA
    
    '''<remarks/>
    STP
    
    '''<remarks/>
    SEN
    
    '''<remarks/>
    SRB
    
    '''<remarks/>
    SYC
    
    '''<remarks/>
    SLE
    
    '''<remarks/>
    SGP
    
    '''<remarks/>
    SXM
    
    '''<remarks/>
    SYR
    
    '''<remarks/>
    SOM
    
    '''<remarks/>
    LKA
    
    '''<remarks/>
    SWZ
    
    '''<remarks/>
    ZAF
    
    '''<remarks/>
    SDN
    
    '''<remarks/>
    SSD
    
    '''<remarks/>
    SWE
    
    '''<remarks/>
    CHE
    
    '''<remarks/>
    SUR
    
    '''<remarks/>
    SJM
    
    '''<remarks/>
    THA
    
    '''<remarks/>
    TWN
    
    '''<remarks/>
    TZA
    
    '''<remarks/>
    TJK
    
    '''<remarks/>
    IOT
    
    '''<remarks/>
    ATF
    
    '''<remarks/>
    TLS
    
    '''<remarks/>
    TGO
    
    '''<remarks/>
    TKL
    
    '''<remarks/>
    TON
    
    '''<remarks/>
    TTO
    
    '''<remarks/>
    TUN
    
    '''<remarks/>
    TKM
    
    '''<remarks/>
    TUR
    
    '''<remarks/>
    TUV
    
    '''<remarks/>
    UKR
    
    '''<remarks/>
    UGA
    
    '''<remarks/>
    URY
    
    '''<remarks/>
    UZB
    
    '''<remarks/>
    VUT
    
    '''<remarks/>
    VAT
    
    '''<remarks/>
    VEN
    
    '''<remarks/>
    VNM
    
    '''<remarks/>
    WLF
    
    '''<remarks/>
    YEM
    
    '''<remarks/>
    DJI
    
    '''<remarks/>
    ZMB
    
    '''<remarks/>
    ZWE
    
    '''<remarks/>
    ZZZ
End Enum
End Namespace
