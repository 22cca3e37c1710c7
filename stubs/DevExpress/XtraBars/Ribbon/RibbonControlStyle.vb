' Stand-in for DevExpress.XtraBars.Ribbon.RibbonControlStyle.
Namespace DevExpress.XtraBars.Ribbon
    Public Enum RibbonControlStyle
        [Default]
        Office2007
        Office2010
        Office2013
        MacOffice
        TabletOffice
        OfficeUniversal
        Office2019
    End Enum
End Namespace
