''' <summary>
''' Messages of the data layer; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Errors
    Public Const BUSINESSLOGIC_ERROR_INESPERADO As String = "BUSINESSLOGIC_ERROR_INESPERADO"
    Public Const DATALAYER_NO_TABLE_OR_BOOK_TYPE As String = "DATALAYER_NO_TABLE_OR_BOOK_TYPE"
    Public Const DATALAYER_NULL_OBJECT As String = "DATALAYER_NULL_OBJECT"
    Public Const DATALAYER_UPDATE_ARG_NULL As String = "DATALAYER_UPDATE_ARG_NULL"
End Class
