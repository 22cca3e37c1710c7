' Stands in for CrystalDecisions.Shared.ExportOptions and its destination/format option classes.
Namespace CrystalDecisions.Shared
    Public Class ExportOptions
        Public Property ExportDestinationType As ExportDestinationType
        Public Property ExportFormatType As ExportFormatType
        Public Property ExportFormatOptions As Object

        ''' <summary>The same setting as ExportFormatOptions, under its other name.</summary>
        Public Property FormatOptions As Object
            Get
                Return ExportFormatOptions
            End Get
            Set(value As Object)
                ExportFormatOptions = value
            End Set
        End Property
        Public Property DestinationOptions As Object
    End Class

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String
    End Class

    ''' <summary>
    ''' Export in this stub never reads these settings, so a page range has no effect, unlike in
    ''' Crystal.
    ''' </summary>
    Public Class PdfRtfWordFormatOptions
        Public Property FirstPageNumber As Integer
        Public Property LastPageNumber As Integer
        Public Property UsePageRange As Boolean
    End Class
End Namespace
