Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ABCP.DataLayer
    ''' <summary>
    ''' The super users of a licence, kept in the corporate DbMinetra database (table
    ''' tbl_SuperUsers, one row per user and licence).
    ''' </summary>
    Public Class CLS_SuperUser
        Public Const TableName As String = "tbl_SuperUsers"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG_CORP?.DbMinetraConnectionString

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        ''' <summary>Stores the user under the licence; returns its Id.</summary>
        Public Function Insert(ByVal UserInfo As CLS_SuperUserInfo, ByVal License As String) As Integer
            InsertEntity(ConnectionString, TableName, UserInfo, Nothing)
            Execute(ConnectionString, String.Format("UPDATE [{0}] SET [License] = @p1 WHERE [{1}] = @p0", TableName, CLS_SuperUserInfo.FieldName.Id), UserInfo.Id, License)
            Return UserInfo.Id
        End Function

        Public Function Update(ByVal UserInfo As CLS_SuperUserInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, UserInfo, "Id")
        End Function

        Public Function FindBy(ByVal UserInfo As CLS_SuperUserInfo) As List(Of CLS_SuperUserInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, UserInfo)
        End Function
    End Class
End Namespace
