' Declares a one-sub contract that takes a Boolean Show flag for the import process.
Namespace BusinessLayer.Interfaces
    Public Interface IShowOrHideSplashScreenManager
        Sub ChangeShowOrHideSplashScreenManagerForImportProcess(ByVal Show As Boolean)
    End Interface
End Namespace
