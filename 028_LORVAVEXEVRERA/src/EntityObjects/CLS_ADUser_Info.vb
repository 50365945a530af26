' Holds a snapshot of one user account: its identity values, name parts, description, enabled
' flag, and its creation, change and last logon times.
Namespace EntityObjects
	Public Class CLS_ADUser_Info

		Public Property Enabled As Boolean
		Public Property Guid As System.Guid
		Public Property SamAccountName As String
		Public Property UserPrincipalName As String
		Public Property Name As String
		Public Property GivenName As String
		Public Property Surname As String
		Public Property DisplayName As String
		Public Property Description As String
		Public Property WhenCreated As DateTime
		Public Property WhenChanged As DateTime
		''' <summary>
		''' This is a non-nullable DateTime, so it reads as DateTime.MinValue until it is set.
		''' </summary>
		Public Property LastLogon As DateTime

	End Class
End Namespace
