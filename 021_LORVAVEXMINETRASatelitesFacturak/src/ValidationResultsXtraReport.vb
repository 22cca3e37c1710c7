' Declares a report class whose only constructor simply calls InitializeComponent.
Imports DevExpress.XtraReports.UI

Public Class ValidationResultsXtraReport

#Region "Constructores"

    Sub New()
        InitializeComponent()
    End Sub

#End Region

End Class
