Namespace DataLayer
    ''' <summary>
    ''' Fragments of the series' SELECT statements (the table's name goes between them).
    ''' </summary>
    Public NotInheritable Class CONFIG
        Public Const SelectWhereFormat As String = " WHERE "
        Public Const TableExistsFormat As String = "SELECT * FROM "
    End Class
End Namespace
