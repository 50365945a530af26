''' <summary>
''' Statement texts of the operations' data class, filled with String.Format by their callers
''' ({0} is the book's header table; the callers double the quotes of the values).
''' </summary>
Friend NotInheritable Class Sql

    ''' <summary>The operation of a book by its first remarks: {0} table, {1} remarks.</summary>
    Public Const selectel07 As String = "SELECT * FROM {0} WHERE OBSERVA1 = '{1}'"

    ''' <summary>The operation of a book by series and folio: {0} table, {1} series, {2} folio.</summary>
    Public Const selectel23 As String = "SELECT * FROM {0} WHERE SERIE = '{1}' AND FOLIO = {2}"

    ''' <summary>The operations of a book whose label column holds a UUID: {0} table, {1} column, {2} UUID.</summary>
    Public Const validateLabel3 As String = "SELECT * FROM {0} WHERE {1} = '{2}'"

End Class
