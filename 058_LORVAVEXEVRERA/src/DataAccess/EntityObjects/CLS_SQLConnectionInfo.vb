' Holds server, user name, password and database name for a SQL database. The constructor sets all
' four together, and each stays a plain settable property with no validation.
Namespace DataAccess.EntityObjects

Public Class CLS_SQLConnectionInfo

#Region "Properties"

    Public Property Server As String
    Public Property UserName As String
    Public Property Password As String
    Public Property Database As String

#End Region

#Region "Function/Subs"

    Sub New(pServer As String, pUserName As String, pPassword As String, pDatabase As String)
        Me.Server = pServer
        Me.UserName = pUserName
        Me.Password = pPassword
        Me.Database = pDatabase
    End Sub

#End Region

End Class

End Namespace
