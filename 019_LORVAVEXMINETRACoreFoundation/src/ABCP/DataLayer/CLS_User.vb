Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ABCP.DataLayer
    ''' <summary>The users of the Pass database (table dbTABPASS).</summary>
    Public Class CLS_User
        Public Const TableName As String = "dbTABPASS"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.PassConnectionString

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_UserInfo
            Return FirstOrNothing(Of CLS_UserInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_UserInfo.FieldName.Id), Id))
        End Function

        Public Function GetEntityObject(ByVal UserName As String) As CLS_UserInfo
            Return FirstOrNothing(Of CLS_UserInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_UserInfo.FieldName.Login), UserName))
        End Function

        Public Function FindBy(ByVal UserInfo As CLS_UserInfo) As List(Of CLS_UserInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, UserInfo)
        End Function

        Public Function Insert(ByVal UserInfo As CLS_UserInfo) As Integer
            UserInfo.Id = InsertEntity(ConnectionString, TableName, UserInfo, "Id")
            Return UserInfo.Id
        End Function

        Public Function Update(ByVal UserInfo As CLS_UserInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, UserInfo, "Id")
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [{1}] AS [Id], [{2}] AS [Iniciales], [{3}] AS [Nombre], [{4}] AS [Login] FROM [{0}] ORDER BY [{3}]",
                                                            TableName, CLS_UserInfo.FieldName.Id, CLS_UserInfo.FieldName.Initials, CLS_UserInfo.FieldName.Name, CLS_UserInfo.FieldName.Login))
        End Function
    End Class
End Namespace
