Imports DevExpress.XtraReports.UI

''' <summary>
''' Bands, columns and field bindings are defined in the designer partial.
''' </summary>
Public Class ValidationResultsXtraReport

    ''' <summary>
    ''' Without InitializeComponent the report renders empty.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
