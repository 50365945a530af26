Namespace eBOOK.DataLayer
    ''' <summary>The book a dashboard works on, by its Id.</summary>
    Public Class CLS_WorkSpace
        Public Property Id As Integer
        Public ReadOnly Property TableName As String

        Public Sub New(ByVal WorkSpaceId As Integer)
            Id = WorkSpaceId
            TableName = Functions.GetHeaderTableName(WorkSpaceId)
        End Sub
    End Class
End Namespace
