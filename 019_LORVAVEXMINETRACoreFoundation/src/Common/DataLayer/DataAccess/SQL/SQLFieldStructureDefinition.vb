' Describes one table column: its name, its SqlDbType, and whether it is nullable, an identity
' column or part of the primary key, with FieldName starting empty.
Imports System.Data.SqlClient

Namespace Common.DataLayer.DataAccess.SQL
Public Class SQLFieldStructureDefinition

    Public Sub New()
        _FieldName = String.Empty
    End Sub


    Public Property FieldName As String
    Public Property FieldType As SqlDbType
    Public Property IsNullable As Boolean
    Public Property IsIdentity As Boolean

    Public Property IsPrimaryKey As Boolean

End Class
End Namespace
