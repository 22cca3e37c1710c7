' The screens' "please wait" form that their SplashScreenManagers show (caption and description come from the base WaitForm).
Public Class WaitForm1
    Inherits DevExpress.XtraWaitForm.WaitForm
End Class
