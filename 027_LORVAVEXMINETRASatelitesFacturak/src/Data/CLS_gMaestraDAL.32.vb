Namespace Data
Partial Public Class CLS_gMaestraDAL

#Region "Nested Types"

    ''' <summary>
    ''' Value type: copies share the same DataTable, since only its reference is copied.
    ''' </summary>
    Public Structure GuardataBooks
        Public BookName As String
        Public DataContent As DataTable
        Public GenericNumDoc As Integer
        Public CurrentNumDoc As Integer
        Public NextNumDoc As Integer
    End Structure

#End Region

End Class
End Namespace
