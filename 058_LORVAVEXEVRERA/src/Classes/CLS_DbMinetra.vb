' Records an import relation by executing a stored procedure against the DbMinetra connection
' string from the CORP configuration.
Imports System.Data.SqlClient
Namespace Classes
Public Class CLS_DBMINETRA
    Public Shared Function SaveRelationImport(Initials As String, UserId As Integer, LocalId As Integer, ServerId As Integer, ProjectId As Integer, License As String) As Integer
        Try
            ' Text goes inside quoted literals, so single quotes are doubled, e.g. O'Neil becomes
            ' 'O''Neil', and Nothing becomes an empty string; integers are inserted as plain
            ' numbers.
            Dim safeInitials As String = If(Initials, String.Empty).Replace("'", "''")
            Dim safeLicense As String = If(License, String.Empty).Replace("'", "''")
            Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("PROCNASA_SaveRelationImports '{0}', {1}, {2}, {3}, {4}, '{5}'", New Object() {safeInitials, UserId, LocalId, ServerId, ProjectId, safeLicense}), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("ERROR.SaveRelationImport : {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
