' Stand-in for DevExpress.XtraSplashScreen.ParentType (kind of control a wait form covers).
Namespace DevExpress.XtraSplashScreen
    Public Enum ParentType
        Form
        UserControl
    End Enum
End Namespace
