''' <summary>
''' Shared licensing values: startup sets LibraryName and LicenseSerial and reads LicenseKey.
''' </summary>
Module AppSettings
    Public IsAuthorized As Boolean = False

    Public LicenseKey As String = ResourceStrings.GetString(589860429)
    Public LibraryName As String = String.Empty
    Public LicenseSerial As String = String.Empty
End Module
