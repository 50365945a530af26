Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ABCP.DataLayer
    ''' <summary>Which groups a user belongs to (table RelGroupUser).</summary>
    Public Class CLS_RelGroupUser
        Public Const TableName As String = "RelGroupUser"

        Public Property ConnectionString As String

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Public Function Insert(ByVal RelationInfo As CLS_RelGroupUserInfo) As Integer
            Return InsertEntity(ConnectionString, TableName, RelationInfo, "Id")
        End Function

        ''' <summary>Stores the membership of a licence's super user, whose group is given by its code.</summary>
        Public Function Insert(ByVal RelationInfo As CLS_RelGroupUserInfo, ByVal License As String) As Integer
            Dim Id As Integer = InsertEntity(ConnectionString, TableName, RelationInfo, "Id")
            Execute(ConnectionString, String.Format("UPDATE [{0}] SET [License] = @p1 WHERE [{1}] = @p0", TableName, CLS_RelGroupUserInfo.FieldName.Id), Id, License)
            Return Id
        End Function

        Public Function FindBy(ByVal RelationInfo As CLS_RelGroupUserInfo) As List(Of CLS_RelGroupUserInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, RelationInfo)
        End Function
    End Class
End Namespace
