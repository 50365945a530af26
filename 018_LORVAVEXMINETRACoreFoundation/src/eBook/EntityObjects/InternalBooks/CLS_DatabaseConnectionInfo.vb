' Holds one database connection setting for a program and program section: server, database, user
' name, password and kind of database. FieldName maps each property to its stored column. Every
' string property starts as String.Empty, so none of them is Nothing on a new instance.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_DatabaseConnectionInfo

    Public Property Id As Integer
    Public Property ProgramName As String = String.Empty
    Public Property ProgramSectionName As String = String.Empty
    Public Property DatabaseType As eDatabaseType
    Public Property Server As String = String.Empty
    Public Property Database As String = String.Empty
    Public Property UserName As String = String.Empty
    Public Property Password As String = String.Empty

    Public Class FieldName
        ''' <summary>
        ''' Id uses "num_doc", while every other column name adds an "e" prefix to its property
        ''' name.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const ProgramName As String = "eProgramName"
        Public Const ProgramSectionName As String = "eProgramSectionName"
        Public Const DatabaseType As String = "eDatabaseType"
        Public Const Server As String = "eServer"
        Public Const Database As String = "eDatabase"
        Public Const UserName As String = "eUserName"
        Public Const Password As String = "ePassword"
    End Class

    ''' <summary>
    ''' SQL (also named SQLServer) is the only kind and its value is 0, so DatabaseType is SQL on every new instance.
    ''' </summary>
    Public Enum eDatabaseType
        SQL
        ''' <summary>
        ''' Both names share the value 0, so code can test either one and get the same result.
        ''' </summary>
        SQLServer = SQL
    End Enum

End Class
End Namespace
