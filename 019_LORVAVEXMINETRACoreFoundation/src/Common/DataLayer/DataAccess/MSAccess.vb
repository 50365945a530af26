' Works with password-protected Access .mdb files through the ACE 12.0 OLE DB provider. It tests a
' connection, lists user tables, loads a table or query result into a DataTable and runs scalar
' queries. As in the DBF class, the string-taking query overloads open a short-lived connection
' and delegate to the overload taking an open OleDbConnection. Here they expect a full connection
' string, while the other methods take the file and password directly. Progress goes out through
' ByRef counters written as rows are read, and failures are logged to the console and rethrown as
' plain Exceptions carrying the message text.
Imports System.Data.OleDb
Imports System.IO

Namespace Common.DataLayer.DataAccess
Public Class MSAccess

    ''' <summary>
    ''' Returns True or throws; it never reports False.
    ''' </summary>
    Public Shared Function TestConnection(ByVal MdbFile As String, ByVal Password As String) As Boolean
        Try
            Using con As New OleDbConnection(AccessConnectionString(MdbFile, Password))
                With con
                    .Open()
                    .Close()
                End With
                Return True
            End Using

        Catch ex As Exception
            Dim msg As String = "Couldn't connect to datasource. Reason: " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    Public Shared Function AccessConnectionString(ByVal MdbFile As String, ByVal Password As String) As String
        Try
            ' The password is inserted as given, e.g. ("data.mdb", "pw") ends with "Jet
            ' OLEDB:Database Password=pw".
            Return String.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Jet OLEDB:Database Password={1}", MdbFile, Password)
        Catch ex As Exception

            Dim msg As String = String.Format("Couldn't fetch connection string. Reason: ""{0}""", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Shared Function GetTableCatalog(MdbFile As String, Password As String) As List(Of String)
        Dim Result As List(Of String) = Nothing
        ' Restrictions for the "Tables" schema: Dim r(3) gives four slots (catalog, schema, table
        ' name, table type). Only the type is set, to "TABLE", which leaves out system tables and
        ' views.
        Dim r(3) As String
        Dim Cn As OleDbConnection = Nothing
        Try
            Dim ConnectionString As String = AccessConnectionString(MdbFile, Password)
            Using con As New OleDbConnection(ConnectionString)
                Cn = con
                Cn.Open()
                r(3) = "TABLE"
                Dim dt As DataTable = Cn.GetSchema("Tables", r)
                ' With no user tables the result stays Nothing rather than an empty list, so
                ' callers must check for Nothing.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim RS As New List(Of String)
                    Dim Rw As DataRow
                    For Each Rw In dt.Rows
                        RS.Add(Rw("table_name").ToString.Trim())
                    Next
                    Result = RS
                Else
                    Cn.Close()
                    Cn = Nothing
                End If
            End Using
        Catch ex As Exception
            Dim msg As String = "Couldn't retrieve Catalogs. Reason: " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Reads every row of the named table with no row limit; 100 serves only as the fixed
    ''' ProgressMaximum.
    ''' </summary>
    Public Shared Function GetTop100DataTable(MdbFile As String, Password As String, TableName As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable
        Dim DT As DataTable = Nothing
        Try
            Using con As New OleDbConnection(AccessConnectionString(MdbFile, Password))
                con.Open()
                ProgressMaximum = 100
                ProgressValue = 0
                ' The name is bracket-quoted with each "]" doubled, e.g. "Sales]Q1" becomes
                ' "[Sales]]Q1]".
                Dim strSQL As String = "SELECT * FROM " + "[" + TableName.Replace("]", "]]") + "]"
                Using sqlCmd As New OleDbCommand(strSQL, con)
                    ' With CloseConnection, closing the reader also closes the connection, which
                    ' the outer Using then disposes.
                    Dim sdr As OleDbDataReader = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
                    Dim schemaTable As DataTable = sdr.GetSchemaTable()
                    Dim DtRow As DataRow
                    If schemaTable IsNot Nothing AndAlso schemaTable.Rows.Count > 0 Then
                        DT = New DataTable()
                        For Each reader As DataRow In schemaTable.Rows
                            DT.Columns.Add(reader("ColumnName").ToString(), Type.GetType(reader("DataType").ToString()))
                        Next
                    Else
                        Throw New Exception("SchemaTable is Empty")
                    End If
                    If sdr.HasRows Then
                        While sdr.Read()
                            DtRow = DT.NewRow()
                            Dim Values((DT.Columns.Count) - 1) As Object
                            sdr.GetValues(Values)
                            DtRow.ItemArray = Values
                            DT.Rows.Add(DtRow)
                            ' With the fixed maximum, a 250-row table leaves ProgressValue at 100
                            ' once the first 100 rows are read.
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
            Dim msg As String = "Couldn't retrieve Top 100 Datatable. Reason: " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    ''' <summary>
    ''' Unlike the DBF counterpart, ConnectionString is used as-is, so it must be a full string such
    ''' as AccessConnectionString returns.
    ''' </summary>
    Public Shared Function ExecuteDataTable(ByVal ConnectionString As String, ByVal Query As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable
        Dim DT As DataTable = Nothing
        Try

            Using con As New OleDbConnection(ConnectionString)
                con.Open()
                DT = ExecuteDataTable(con, Query, ProgressMaximum, ProgressValue)
                con.Close()
            End Using

        Catch ex As Exception

            Dim msg As String = "Couldn't execute Query returning datatable. Reason: " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return DT
    End Function

    Public Shared Function ExecuteDataTable(ByVal Connection As OleDbConnection, ByVal Query As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable
        Dim DT As DataTable = Nothing
        Try

            Try

                ' Counts from the first "FROM" (any case) onward. A query without FROM fails here
                ' and is ignored by the catch below.
                Dim sql As String = String.Format("SELECT COUNT(*) {0}", Mid(Query, InStr(Query.ToUpper, "FROM")))
                ' E.g. "SELECT a FROM t WHERE x=1" is counted as "SELECT COUNT(*) FROM t WHERE
                ' x=1".
                Dim Length As Integer = ExecuteScalar(Connection, sql)
                ProgressMaximum = Length
                ProgressValue = 0

            Catch ex As Exception
                'We just let the method run silently, making no effort to alert the user, because getting the record count is a benificial step that is not mandatory
            End Try

            Using sqlCmd As New OleDbCommand(Query, Connection)
                Using sdr As OleDbDataReader = sqlCmd.ExecuteReader
                Dim schemaTable As DataTable = sdr.GetSchemaTable()
                Dim DtRow As DataRow
                ' Columns come from the reader's schema so names, order and types line up with the
                ' value arrays filled by GetValues.
                If schemaTable IsNot Nothing AndAlso schemaTable.Rows.Count > 0 Then
                    DT = New DataTable()
                    For Each reader As DataRow In schemaTable.Rows
                        DT.Columns.Add(reader("ColumnName").ToString(), Type.GetType(reader("DataType").ToString()))
                    Next
                Else
                    Throw New Exception("SchemaTable is Empty")
                End If
                ' No rows yields a DataTable with columns and zero rows rather than Nothing.
                If sdr.HasRows Then
                    While sdr.Read()
                        DtRow = DT.NewRow()
                        Dim Values((DT.Columns.Count) - 1) As Object
                        sdr.GetValues(Values)
                        DtRow.ItemArray = Values
                        DT.Rows.Add(DtRow)
                        ' If the count failed, both counters keep the values the caller passed in.
                        ' ProgressValue then climbs only while it is below that maximum.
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
    ''' Takes a full connection string; inner failures are wrapped again, so the message nests two
    ''' "Reason:" parts.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal ConnectionString As String, ByVal Query As String) As Integer
        Dim Value As Integer = 0
        Try
            Using con As New OleDbConnection(ConnectionString)
                con.Open()
                Value = ExecuteScalar(con, Query)
            End Using
        Catch ex As Exception

            Dim msg As String = "Couldn't execute Query for return scalar. Reason: " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Value
    End Function

    Public Shared Function ExecuteScalar(ByVal Connection As OleDbConnection, ByVal Query As String) As Integer
        Dim Value As Integer = 0
        Try
            Using sqlCmd As New OleDbCommand(Query, Connection)
                ' The Object result is converted implicitly to Integer: no result (Nothing) gives
                ' 0, while DBNull or a non-numeric value throws and is wrapped below.
                Value = sqlCmd.ExecuteScalar()
            End Using
        Catch ex As Exception

            Dim msg As String = "Couldn't execute Query for return scalar. Reason: " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Value
    End Function

    Public Shared Function IsValidMSAccessFile(FileFullName As String) As Boolean
        Try
            ' Only ".mdb" matches, in any case; other extensions such as ".accdb" fall through to
            ' the implicit False return.
            If UCase(Path.GetExtension(FileFullName)) = ".MDB" Then
                Return True
            End If
        Catch ex As Exception

            Dim msg As String = "Failed to extract file extension. Reason: " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

End Class
End Namespace
