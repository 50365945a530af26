Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>Default column names of the tree-structured books.</summary>
    Friend NotInheritable Class StrConst
        Private Sub New()
        End Sub

        ''' <summary>The column that holds a node's parent.</summary>
        Friend Const ParentKeyCol As String = "ParentId"
    End Class
End Namespace
