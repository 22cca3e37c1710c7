' Stands in for CrystalDecisions.Shared enums: ExportFormatType, ExportDestinationType, PaperOrientation, PrinterDuplex.
Namespace CrystalDecisions.Shared
    ''' <summary>
    ''' Only a few of the library's export formats are declared.
    ''' </summary>
    Public Enum ExportFormatType
        NoFormat = 0
        WordForWindows = 3
        PortableDocFormat = 5
    End Enum

    Public Enum ExportDestinationType
        NoDestination = 0
        DiskFile = 1
    End Enum

    Public Enum PaperOrientation
        DefaultPaperOrientation = 0
        Portrait = 1
        Landscape = 2
    End Enum

    Public Enum PrinterDuplex
        [Default] = 0
        Simplex = 1
        Vertical = 2
        Horizontal = 3
    End Enum
End Namespace
