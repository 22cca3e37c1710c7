' Adds a splash screen manager and three public settings to the ribbon form; IsReciboNet reads and
' writes the m_IsReciboNet field.
Partial Public Class xFEC540011
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

    Public Property IsReciboNet As Boolean
        Get
            Return Me.m_IsReciboNet
        End Get
        Set(value As Boolean)
            Me.m_IsReciboNet = value
        End Set
    End Property

    ''' <summary>
    ''' ViewSeries and FieldOperation are auto-properties and stay Nothing until a caller assigns
    ''' them.
    ''' </summary>
    Public Property ViewSeries As String

    Public Property FieldOperation As String

End Class
