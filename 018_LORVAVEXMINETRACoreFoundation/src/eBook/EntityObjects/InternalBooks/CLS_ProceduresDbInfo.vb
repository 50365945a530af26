' Describes one row of the stored-procedure table, with a code, name, description and procedure
' name, and uses DataBaseFieldNames to give each property's column.
Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Entidad de la tabla de procedimientos de la base de datos
    ''' </summary>
    Public Class CLS_ProceduresDbInfo

#Region "Members "
        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Description As String
        Public Property StoredProcedure As String
#End Region

#Region "Enum"
        ''' <summary>
        ''' Only Id maps to a column with a different name, "NUM_DOC"; every other constant matches
        ''' its property name.
        ''' </summary>
        Public Class DataBaseFieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Code As String = "Code"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
            Public Const StoredProcedure As String = "StoredProcedure"
        End Class
#End Region

    End Class
End Namespace
