' Holds licence details for one client and project: limits on projects and users, expiry, status,
' type, code and the last verification date. The FieldName keys are the opaque strings "FIELD01"
' to "FIELD15", numbered in the same order as the properties are declared, so the key for a value
' cannot be read from its name.
Imports LORVAVEX.MINETRA.Common

Namespace CHK_NET.EntityObjects
    Public Class CLS_LocalLicenseInfo
        ''' <summary>
        ''' A new value would take the next number, FIELD16; renumbering an existing key changes
        ''' which property it pairs with.
        ''' </summary>
        Public class FieldName
            Public const LicenseId                   As String = "FIELD01"
            Public const ClientId                    As String = "FIELD02"
            Public const ClientType                  As String = "FIELD03"
            Public const ProjectId                   As String = "FIELD04"
            Public const ProjectName                 As String = "FIELD05"
            Public const ExpirationDate              As String = "FIELD06"
            Public const MaxProjects                 As String = "FIELD07"
            Public const MaxUsers                    As String = "FIELD08"
            Public const LicenseStatus               As String = "FIELD09"
            Public const LastVerification            As String = "FIELD10"
            Public const LicenseType                 As String = "FIELD11"
            Public const LicenseCode                 As String = "FIELD12"
            Public const IsLibrary                   As String = "FIELD13"
            Public const ProductVersion              As String = "FIELD14"
            Public const Enabled                     As String = "FIELD15"
        End Class
        
        Public Property LicenseId                        As Integer
        Public Property ClientId                         As Integer
        ''' <summary>
        ''' ClientType, LicenseStatus and LicenseType use enums declared in CLS_ClientInfo and
        ''' CLS_LicenseInfo; left unset, each holds the underlying value 0, whether or not that enum
        ''' names a member for 0.
        ''' </summary>
        Public Property ClientType                       As CLS_ClientInfo.eClientType
        Public Property ProjectId                        As Integer
        Public Property ProjectName                      As String
        ''' <summary>
        ''' No property here has an initializer, so unset dates are Date.MinValue, unset strings are
        ''' Nothing and unset booleans are False.
        ''' </summary>
        Public Property ExpirationDate                   As Date
        Public Property MaxProjects                      As Integer
        Public Property MaxUsers                         As Integer
        Public Property LicenseStatus                    As CLS_LicenseInfo.eStatus
        Public Property LastVerification                 As Date
        Public Property LicenseType                      As CLS_LicenseInfo.eType
        Public Property LicenseCode                      As String
        Public Property IsLibrary                        As Boolean
        Public Property ProductVersion                   As String
        Public Property Enabled                          As Boolean
        
    End Class
End Namespace
