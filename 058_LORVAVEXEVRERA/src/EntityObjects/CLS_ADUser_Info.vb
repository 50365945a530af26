Namespace EntityObjects

    ''' <summary>
    ''' Information of an Active Directory user account
    ''' </summary>
    Public Class CLS_ADUser_Info

        ' - Guid
        Public Property Guid As System.Guid = Nothing

        ' - Account Name
        Public Property SamAccountName As String = Nothing

        ' - User principal name
        Public Property UserPrincipalName As String = Nothing

        ' - Name
        Public Property Name As String = Nothing

        ' - given name
        Public Property GivenName As String = Nothing

        ' - surname
        Public Property Surname As String = Nothing

        ' - display name
        Public Property DisplayName As String = Nothing

        ' - Description
        Public Property Description As String = Nothing

        ' - Enabled ?
        Public Property Enabled As Boolean = Nothing

        ' - When Created ?
        Public Property WhenCreated As Date = Nothing

        ' - When Changed ?
        Public Property WhenChanged As Date = Nothing

        ' - Last logon the user
        Public Property LastLogon As Date = Nothing

    End Class

End Namespace
