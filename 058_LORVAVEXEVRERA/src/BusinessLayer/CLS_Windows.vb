' Reports whether the process runs on NT-family Windows at version 6.2 or later: 6.1 fails the
' minor test, while 10.0 passes on the major number alone.
Namespace BusinessLayer
Public Class CLS_Windows
    Public Shared Function IsWindows8OrNewer() As Boolean
        Dim currentPlatform As OperatingSystem = Environment.OSVersion
        Return ((currentPlatform.Platform = PlatformID.Win32NT) AndAlso
                ((currentPlatform.Version.Major > 6) OrElse
                ((currentPlatform.Version.Major = 6) AndAlso
                (currentPlatform.Version.Minor >= 2))))
    End Function

End Class
End Namespace
