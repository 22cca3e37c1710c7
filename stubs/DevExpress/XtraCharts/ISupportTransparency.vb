' Stand-in for DevExpress.XtraCharts.ISupportTransparency: a series view whose fill can be made transparent.
Namespace DevExpress.XtraCharts
    Public Interface ISupportTransparency
        Property Transparency As Byte
    End Interface
End Namespace
