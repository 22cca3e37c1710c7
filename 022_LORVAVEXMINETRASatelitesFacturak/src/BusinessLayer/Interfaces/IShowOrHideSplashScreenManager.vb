' One method taking a Boolean, by which implementers show or hide the splash screen around the
' import process.
Namespace BusinessLayer.Interfaces
    Public Interface IShowOrHideSplashScreenManager
        Sub ChangeShowOrHideSplashScreenManagerForImportProcess(Show As Boolean)
    End Interface
End Namespace
