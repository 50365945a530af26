' Reads dBASE III tables through the Jet 4.0 OLE DB provider and copies query results into
' DataTables, reporting progress through ByRef counters. The query methods come in pairs. One
' opens a short-lived connection and delegates to the other, which works on an already open
' OleDbConnection. Each catch logs to the console and throws a new Exception that carries only the
' message text, so a failure two calls deep shows nested "Reason:" parts.
Imports System.Data.OleDb

Namespace Common.DataLayer.DataAccess
Public Class DBF
    ''' <summary>
    ''' Either returns True or throws; any failure to open is rethrown, so it never reports False.
    ''' </summary>
    Public Shared Function TestConnection(ByVal MdbFile As String) As Boolean
        Try
            Using con As New OleDbConnection(DBFConnectionString(MdbFile))
                With con
                    .Open()
                    .Close()
                End With
                Return True
            End Using

        Catch ex As Exception
            Dim msg As String = String.Format("Couldn't connect to datasource. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Shared Function DBFConnectionString(ByVal DBFFullFileName As String) As String
        Try

            ' The argument becomes Data Source as given, e.g. "x" yields a string ending in "Data
            ' Source=x".
            Dim cn As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Extended Properties=dBASE III;Data Source={0}", DBFFullFileName)
            Return cn
        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't fetch connection string. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Here ConnectionString is a data source path, because it is passed through
    ''' DBFConnectionString. The two-argument overload and ExecuteScalar instead expect a full
    ''' connection string.
    ''' </summary>
    Public Shared Function ExecuteDataTable(ByVal ConnectionString As String, ByVal Query As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable
        Dim DT As DataTable = Nothing
        Try

            Using con As New OleDbConnection(DBFConnectionString(ConnectionString))
                con.Open()
                DT = ExecuteDataTable(con, Query, ProgressMaximum, ProgressValue)
                con.Close()
            End Using

        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't execute Query returning datatable. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return DT
    End Function

    ''' <summary>
    ''' The form whose first argument is already a full connection string (what DBFConnectionString
    ''' returns), without progress counters.
    ''' </summary>
    Public Shared Function ExecuteDataTable(ByVal ConnectionString As String, ByVal Query As String) As DataTable
        ' Literal zeros fill the ByRef counters, so progress is discarded. Query failures arrive
        ' already wrapped by the connection overload.
        Using con As New OleDbConnection(ConnectionString)
            con.Open()
            Return ExecuteDataTable(con, Query, 0, 0)
        End Using
    End Function

    ''' <summary>
    ''' Runs the query twice on the caller's open connection: once as a count that sets
    ''' ProgressMaximum, then to read the rows. The connection is left open for the caller to close.
    ''' </summary>
    Public Shared Function ExecuteDataTable(ByVal Connection As OleDbConnection, ByVal Query As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable
        Dim DT As DataTable = Nothing
        Try
            ' Counts the rows of the whole query used as a derived table. For example, "SELECT a
            ' FROM t WHERE x=1" becomes "SELECT COUNT(*) FROM (SELECT a FROM t WHERE x=1)".
            Dim sql As String = "SELECT COUNT(*) FROM (" + Query + ")"
            ' Unlike the MSAccess version, a failing count aborts the whole call through the outer
            ' catch.
            Dim Length As Integer = ExecuteScalar(Connection, sql)
            ProgressMaximum = Length
            ProgressValue = 0
            Using sqlCmd As New OleDbCommand(Query, Connection)
                Using sdr As OleDbDataReader = sqlCmd.ExecuteReader
                Dim schemaTable As DataTable = sdr.GetSchemaTable()
                Dim DtRow As DataRow
                If schemaTable IsNot Nothing AndAlso schemaTable.Rows.Count > 0 Then
                    DT = New DataTable()
                    For Each reader As DataRow In schemaTable.Rows
                        ' Each schema row describes one result column; its DataType text, such as
                        ' "System.Int32", is resolved by Type.GetType so the columns match the
                        ' reader's types and order.
                        DT.Columns.Add(reader("ColumnName").ToString(), Type.GetType(reader("DataType").ToString()))
                    Next
                Else
                    Throw New Exception("SchemaTable is Empty")
                End If
                ' A query with no rows returns a table with columns and zero rows, not Nothing.
                If sdr.HasRows Then
                    While sdr.Read()
                        DtRow = DT.NewRow()
                        ' Sized to the column count so GetValues fills one value per column in the
                        ' order ItemArray expects.
                        Dim Values((DT.Columns.Count) - 1) As Object
                        sdr.GetValues(Values)
                        DtRow.ItemArray = Values
                        DT.Rows.Add(DtRow)
                        ' Caps progress at the counted total: a count of 3 with 5 rows read stops
                        ' ProgressValue at 3.
                        If ProgressValue < ProgressMaximum Then
                            ProgressValue = ProgressValue + 1
                        End If
                    End While
                End If
                sdr.Close()
                End Using
            End Using
            Return DT
        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't execute Query returning datatable. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Expects a full connection string, not a path. Inner errors are wrapped a second time,
    ''' nesting two "Reason:" parts.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal ConnectionString As String, ByVal Query As String) As Integer
        Dim Value As Integer = 0
        Try
            Using con As New OleDbConnection(ConnectionString)
                con.Open()
                Value = ExecuteScalar(con, Query)
            End Using
        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't execute Query for return scalar. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Value
    End Function

    Public Shared Function ExecuteScalar(ByVal Connection As OleDbConnection, ByVal Query As String) As Integer
        Dim Value As Integer = 0
        Try
            Using sqlCmd As New OleDbCommand(Query, Connection)
                ' CInt turns a missing result (Nothing) into 0; DBNull or a non-numeric value
                ' throws and is wrapped below.
                Value = CInt(sqlCmd.ExecuteScalar())
            End Using
        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't execute Query for return scalar. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Value
    End Function

    Public Shared Function IsValidDBFFile(ByVal FileFullName As String) As Boolean
        Try
            ' Case-insensitive and only the last extension counts: "a.DBF" gives True, "a.dbf.bak"
            ' gives ".BAK". On a mismatch the function ends without Return, yielding the Boolean
            ' default False.
            If UCase(System.IO.Path.GetExtension(FileFullName)) = ".DBF" Then
                Return True
            End If
        Catch ex As Exception

            Dim msg As String = String.Format("Failed to extract file extension. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Opens a reader on the caller's connection only for its column metadata: one row per result
    ''' column. The reader is disposed before returning.
    ''' </summary>
    Public Shared Function GetSchemaTable(Connection As OleDbConnection, Query As String) As DataTable
        Dim DT As DataTable = Nothing
        Try
            Using sqlCmd As New OleDbCommand(Query, Connection)
                Using sdr As OleDbDataReader = sqlCmd.ExecuteReader
                    DT = sdr.GetSchemaTable()
                End Using
            End Using
        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't retrieve schema table. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return DT
    End Function

    Public Shared Function GetSchemaTable(DBFPath As String, Query As String) As DataTable
        Dim DT As DataTable = Nothing
        Try
            Using con As New OleDbConnection(DBFConnectionString(DBFPath))
                con.Open()
                DT = GetSchemaTable(con, Query)
                con.Close()
            End Using

        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't retrieve schema table. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return DT
    End Function


End Class
End Namespace
