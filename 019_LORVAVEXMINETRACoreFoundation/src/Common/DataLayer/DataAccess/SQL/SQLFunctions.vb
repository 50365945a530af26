' Builds SQL Server maintenance and metadata statements as text and runs them through
' SQLDisconectedSchema or SqlHelper. Restoring a backup is a two-step sequence:
' InfoBackUpToRestore reads the file list of a .bak file, and RestoreDatabase uses that DataTable
' to name the files it relocates. Both restore helpers connect to master with server credentials
' from the global configuration. The backup and server-name functions build their connection
' string from their own arguments. Each function echoes failures to the console and rethrows them
' as a new Exception.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess

Namespace Common.DataLayer.DataAccess.SQL
Public Class SQLFunctions

    ''' <summary>
    ''' Returns the largest FieldName value in TableName, optionally limited by SQLFilter. It
    ''' returns 0 when no row matches, because ISNULL replaces the NULL that MAX gives over an empty
    ''' set. Names and filter are inserted exactly as given, e.g. Orders, Id and "Status = 1" give
    ''' SELECT ISNULL(MAX(Id),0) FROM Orders WHERE Status = 1.
    ''' </summary>
    Public Shared Function GetLastAssignedKey(ByVal TableName As String, ByVal FieldName As String, ByVal SQLFilter As String, ByVal ConnectionString As String) As Object

        Try

            If Not String.IsNullOrEmpty(TableName) AndAlso Not String.IsNullOrEmpty(FieldName) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then

                Dim SQL As String

                If Not String.IsNullOrEmpty(SQLFilter) Then

                    SQL = String.Format("SELECT ISNULL(MAX({0}),0) FROM {1} WHERE {2}", FieldName, TableName, SQLFilter)

                Else

                    SQL = String.Format("SELECT ISNULL(MAX({0}),0) FROM {1}", FieldName, TableName)

                End If

                Dim Result As Object = SQLDisconectedSchema.ExecuteScalar(SQL, ConnectionString)

                Return Result

            Else

                Throw New Exception("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception

            Dim Msg As String = String.Format("Clsql.Functions (C) GetLastAssignedKey error with SQL {0} ", ex.Message)

            Console.WriteLine(Msg)

            Throw New Exception(Msg)

        End Try

    End Function

    ''' <summary>
    ''' Returns True once BACKUP completes; any failure throws rather than returning False. A ] in
    ''' the database name is doubled to stay inside the brackets, and a ' in the path is doubled to
    ''' stay inside the literal. The disk path is resolved by the SQL Server instance, and timeout 0
    ''' lets a long backup finish.
    ''' </summary>
    Public Shared Function BackupDatabase(ByVal BackupFileFullName As String, ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try

            Dim ConnectionString As String = SqlHelper.BuildSQLConnectionString(Server, User, Password, Database)

            SQLDisconectedSchema.ExecuteNonQuery(String.Format("BACKUP DATABASE [{0}] TO DISK ='{1}'", Replace(Database, "]", "]]"), Replace(BackupFileFullName, "'", "''")), ConnectionString, 0)

            Return True

        Catch ex As Exception
            Dim Msg As String = String.Format("Clsql.Functions (C) BackupDatabase() error {0} ", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' RESTORE FILELISTONLY returns one row per file stored in the backup, and RestoreDatabase
    ''' reads these rows.
    ''' </summary>
    Public Shared Function InfoBackUpToRestore(ByVal archivoBAK As String) As DataTable
        Try
            Dim ConnectionString As String = SqlHelper.BuildSQLConnectionString(LORVAVEX.EVRERA.GLOBAL.CONFIG.Server, LORVAVEX.EVRERA.GLOBAL.CONFIG.Username, LORVAVEX.EVRERA.GLOBAL.CONFIG.Password, "master")

            Dim Result As DataTable = SQLDisconectedSchema.ExecuteDatatable("RESTORE FILELISTONLY FROM DISK ='" & Replace(archivoBAK, "'", "''") & "'", ConnectionString)

            Return Result

        Catch ex As Exception
            Dim Msg As String = String.Format("Clsql.Functions (C) InfoBackUpToRestore() error {0} ", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Requires at least two rows in dtInfoBackUp: row 0 names the data file and row 1 the log file
    ''' in the MOVE clauses, and fewer rows make the lookup throw. Targets are directRestauro
    ''' concatenated with nombreBase, so D:\Data\ and Sales give D:\Data\Sales.mdf and
    ''' D:\Data\Sales_log.ldf. REPLACE overwrites an existing database of that name.
    ''' </summary>
    Public Shared Function RestoreDatabase(ByVal nombreBase As String, ByVal archivoBAK As String, ByVal directRestauro As String, ByVal dtInfoBackUp As DataTable) As Boolean
        Try
            Dim ConnectionString As String = SqlHelper.BuildSQLConnectionString(LORVAVEX.EVRERA.GLOBAL.CONFIG.Server, LORVAVEX.EVRERA.GLOBAL.CONFIG.Username, LORVAVEX.EVRERA.GLOBAL.CONFIG.Password, "master")

            Dim nombreDataLog As String = dtInfoBackUp.Rows(0)("PhysicalName").ToString.Trim
            Dim nombreLogLog As String = dtInfoBackUp.Rows(1)("PhysicalName").ToString.Trim

            Dim query As String = "RESTORE DATABASE [" & Replace(nombreBase, "]", "]]") & "] FROM DISK ='" & Replace(archivoBAK, "'", "''") & "' WITH FILE = 1, MOVE N'" & Replace(nombreDataLog, "'", "''") & "' TO N'" & Replace(directRestauro & nombreBase, "'", "''") & ".mdf', MOVE N'" & Replace(nombreLogLog, "'", "''") & "' TO N'" & Replace(directRestauro & nombreBase, "'", "''") & "_log.ldf', NOUNLOAD, REPLACE, STATS = 10"
            SQLDisconectedSchema.ExecuteNonQuery(query, ConnectionString, 0)

            Return True

        Catch ex As Exception
            Dim Msg As String = String.Format("Clsql.Functions (C) RestoreDatabase() error {0} ", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    Public Shared Function GetSQLServerName(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As String


        Dim ServerName As String = Nothing

        Try

            Dim ConnectionString As String = SqlHelper.BuildSQLConnectionString(Server, User, Password, Database)
            Dim Result As Object = SQLDisconectedSchema.ExecuteScalar("SELECT @@SERVERNAME", ConnectionString)

            If Result IsNot Nothing Then

                ServerName = Result.ToString().Trim()

            End If

        Catch ex As Exception

            Dim Msg As String = String.Format("Clsql.Functions (C) GetSQLServerName() error {0} ", ex.Message)

            Console.WriteLine(Msg)

            Throw New Exception(Msg)

        End Try

        Return ServerName
    End Function


    ''' <summary>
    ''' Returns the SYSCOLUMNS rows for TableName, one per column, with the DataTable named after
    ''' the table. An unknown name makes OBJECT_ID give NULL, so the table comes back with no rows.
    ''' </summary>
    Public Shared Function GetSchemaColumnTable(ByVal TableName As String, ByVal ConnectionString As String) As DataTable

        Dim SQL As String = String.Format("SELECT * FROM SYSCOLUMNS WHERE ID = OBJECT_ID('{0}')", Replace(TableName, "'", "''"))
        Dim tbl As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
        tbl.TableName = TableName
        Return tbl

    End Function

    ''' <summary>
    ''' Runs the same query through the given transaction object instead of opening a connection
    ''' from a connection string.
    ''' </summary>
    Public Shared Function GetSchemaColumnTable(ByVal TableName As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As DataTable

        Dim SQL As String = String.Format("SELECT * FROM SYSCOLUMNS WHERE ID = OBJECT_ID('{0}')", Replace(TableName, "'", "''"))
        Dim tbl As DataTable = Transaction.ExecuteDatable(SQL)
        tbl.TableName = TableName
        Return tbl

    End Function

End Class
End Namespace
