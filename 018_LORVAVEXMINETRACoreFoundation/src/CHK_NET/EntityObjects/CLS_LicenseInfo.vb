' Holds one license's record as plain properties, with its own type and status enums and a client
' type that uses CLS_ClientInfo's enum.
Namespace CHK_NET.EntityObjects
Public Class CLS_LicenseInfo

#Region "Nested Classes"
    ''' <summary>
    ''' These nested enums have no access modifier, so they are Public. Status and LicenseType start
    ''' at 0, which means a new license reads as Active and Demo.
    ''' </summary>
    Enum eType
        Demo = 0
        Definitive = 1
    End Enum

    Enum eStatus
        Active = 0
        Expired = 1
    End Enum
#End Region

#Region "Properties"
    Public Property Id As Int32
    Public Property SerialKey As String = String.Empty
    Public Property ClientId As Int32
    ''' <summary>
    ''' Until assigned, each of the three dates holds Date's default value.
    ''' </summary>
    Public Property CreationDate As Date
    Public Property ExpirationDate As Date
    Public Property MaximumProjects As Int32
    Public Property MaximumUsers As Int32
    Public Property Status As eStatus
    Public Property VerificationDate As Date
    Public Property LicenseType As eType
    Public Property LicenseKey As String = String.Empty
    Public Property Initial As Boolean
    Public Property SecurityCode As String = String.Empty
    Public Property Email As String = String.Empty
    Public Property SecretQuestion As String = String.Empty
    Public Property SecretAnswer As String = String.Empty
    Public Property IsLibrary As Boolean
    Public Property LibraryName As String = String.Empty
    Public Property Comment As String = String.Empty
    Public Property IsMaster As Boolean
    Public Property ClientType As CLS_ClientInfo.eClientType
#End Region

End Class
End Namespace
