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

        ' The other pieces look a book of the list up by Book, TableName or Identificador: the name
        ' it was added under.
        Public ReadOnly Property Book As String
            Get
                Return BookName
            End Get
        End Property

        Public ReadOnly Property TableName As String
            Get
                Return BookName
            End Get
        End Property

        Public ReadOnly Property Identificador As String
            Get
                Return BookName
            End Get
        End Property
    End Structure

#End Region

End Class
End Namespace
