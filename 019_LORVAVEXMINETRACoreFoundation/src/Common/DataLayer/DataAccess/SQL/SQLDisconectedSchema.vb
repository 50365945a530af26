' Wraps SqlClient calls as shared functions that each open their own connection from a connection
' string, run one statement or stored procedure, and hand back a detached result. The
' table-returning functions share one pattern: read the reader's schema table, add one DataTable
' column per result column from its ColumnName and DataType, then copy every row with GetValues,
' so the caller gets a DataTable no longer tied to the connection. The scalar and non-query
' functions return the command's single value or its affected-row count. Failures are echoed to
' the console and rethrown as a new Exception whose text is a fixed prefix followed by the inner
' message.
Imports System.Data
Imports System.Data.SqlClient

Namespace Common.DataLayer.DataAccess.SQL
Public Class SQLDisconectedSchema

#Region "Multitable Functions"


    ''' <summary>
    ''' Returns every row of the query's first result set as a new DataTable. A query that matches
    ''' no rows still returns a table with its columns and zero rows. Blank arguments, and a
    ''' statement whose reader reports no schema, end in an exception.
    ''' </summary>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal ConnectionString As String) As DataTable


        Try
            ' Trim makes whitespace-only text count as empty, so "   " is rejected just like
            ' Nothing.
            If (SelectStatement IsNot Nothing AndAlso SelectStatement.Trim() <> String.Empty) AndAlso (ConnectionString IsNot Nothing AndAlso ConnectionString.Trim() <> String.Empty) Then

                ' The Using blocks close the reader and the connection on both the return path and
                ' the throw path.
                Using connection As New SqlClient.SqlConnection(ConnectionString)
                connection.Open()

                Dim command As New SqlCommand(SelectStatement, connection)
                Using reader As SqlDataReader = command.ExecuteReader()

                ' Each row of the schema table describes one result column, and its ColumnName and
                ' DataType fields drive the table layout below.
                Dim DTSchema As DataTable = reader.GetSchemaTable()

                If DTSchema IsNot Nothing Then
                    If DTSchema.Rows.Count > 0 Then

                        Dim ResultDataTable As New DataTable

                        For Each SchemaRow As DataRow In DTSchema.Rows
                            ' DataType holds a .NET type whose ToString is its full name, such as
                            ' System.Int32, which Type.GetType turns back into the type. Two
                            ' result columns with the same name make Columns.Add throw, which
                            ' lands in the Catch below. An unnamed expression column has an empty
                            ' name, which the DataTable replaces with a default such as Column1.
                            ResultDataTable.Columns.Add _
                            (SchemaRow("ColumnName").ToString(), _
                             type.GetType(SchemaRow("DataType").ToString()))
                        Next

                        Dim DataRowI As DataRow


                        While reader.Read()

                            DataRowI = ResultDataTable.NewRow()

                            ' The array is sized to the column count so GetValues fills one slot
                            ' per column, e.g. 3 columns give indexes 0 to 2.
                            Dim DataArray(ResultDataTable.Columns.Count - 1) As Object

                            reader.GetValues(DataArray)
                            DataRowI.ItemArray = DataArray

                            ResultDataTable.Rows.Add(DataRowI)

                        End While

                        reader.Close()

                        connection.Close()
                        connection.Dispose()

                        Return ResultDataTable

                    Else

                        ' Reached when the schema table has no rows, which leaves no columns to
                        ' build.
                        Throw New Exception("There was an error with the connection to the Midas Database, the database don't response a valid Schema")

                    End If
                Else

                    ' Reached when GetSchemaTable gives Nothing.
                    Throw New Exception("There was an error with the connection to the Midas Database, the database don't response a valid Schema")

                End If
                End Using
                End Using
            Else

                Throw New Exception("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception

            ' The new exception carries only text: the prefix followed directly by the inner
            ' message, with no separator between them.
            Dim Msg As String = "An error has occured trying to execute the datatable function with an Schema Table" & ex.Message

            Console.WriteLine(Msg)

            Throw New Exception(Msg)

        End Try

    End Function

    ''' <summary>
    ''' Gives the same result as the two-argument overload, but first runs the statement once just
    ''' to count its rows so a caller can follow progress. ProgressMaximum receives that count and
    ''' ProgressValue rises by one per copied row. The statement therefore executes twice, and both
    ''' numbers are written through ByRef into the caller's variables.
    ''' </summary>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal ConnectionString As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable

        Try

            If (SelectStatement IsNot Nothing AndAlso SelectStatement.Trim() <> String.Empty) AndAlso (ConnectionString IsNot Nothing AndAlso ConnectionString.Trim() <> String.Empty) Then

                Using connection As New SqlClient.SqlConnection(ConnectionString)
                connection.Open()

                Dim command_Max As New SqlCommand(SelectStatement, connection)

                ProgressMaximum = 0
                ' The counting reader must be disposed before the second ExecuteReader, because a
                ' connection without multiple active result sets allows only one open reader at a
                ' time.
                Using reader_Max As SqlDataReader = command_Max.ExecuteReader()
                    While reader_Max.Read()
                        ProgressMaximum += 1
                    End While
                End Using
                ' Reset here so a caller that reuses the same variables starts from zero.
                ProgressValue = 0

                Dim command As New SqlCommand(SelectStatement, connection)
                Using reader As SqlDataReader = command.ExecuteReader()
                Dim DTSchema As DataTable = reader.GetSchemaTable()

                If DTSchema IsNot Nothing Then
                    If DTSchema.Rows.Count > 0 Then

                        Dim ResultDataTable As New DataTable

                        For Each SchemaRow As DataRow In DTSchema.Rows
                            ResultDataTable.Columns.Add _
                            (SchemaRow("ColumnName").ToString(), _
                             type.GetType(SchemaRow("DataType").ToString()))
                        Next

                        Dim DataRowI As DataRow

                        While reader.Read()

                            DataRowI = ResultDataTable.NewRow()

                            Dim DataArray(ResultDataTable.Columns.Count - 1) As Object

                            reader.GetValues(DataArray)
                            DataRowI.ItemArray = DataArray

                            ResultDataTable.Rows.Add(DataRowI)

                            ' Caps ProgressValue at the count from the first pass: if that pass
                            ' saw 3 rows and this one returns 4, ProgressValue stops at 3.
                            If ProgressValue < ProgressMaximum Then
                                ProgressValue += 1
                            End If

                        End While

                        reader.Close()

                        connection.Close()
                        connection.Dispose()

                        Return ResultDataTable

                    Else

                        Throw New Exception("There was an error with the connection to the Midas Database, the database don't response a valid Schema")

                    End If
                Else

                    Throw New Exception("There was an error with the connection to the Midas Database, the database don't response a valid Schema")

                End If
                End Using
                End Using
            Else

                Throw New Exception("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception

            Dim Msg As String = "An error has occured trying to execute the datatable function with an Schema Table" & ex.Message

            Console.WriteLine(Msg)

            Throw New Exception(Msg)

        End Try

    End Function

    ''' <summary>
    ''' Uses a 30-second timeout, the same figure SqlCommand applies by default.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String) As Object

        Return ExecuteScalar(Query, Connectionstring, 30)

    End Function

    ''' <summary>
    ''' Returns the first column of the first row. It gives Nothing when the query returns no rows
    ''' and DBNull.Value when that cell is NULL. The check uses IsNullOrEmpty without Trim, so
    ''' whitespace-only text passes it, unlike the table functions.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String, ByVal CommandTimeout As Integer) As Object

        ' Declared outside Try so the Finally block can reach it.
        Dim connection As SqlClient.SqlConnection = Nothing

        Try

            If Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring) Then

                connection = New SqlClient.SqlConnection(Connectionstring)
                connection.Open()

                Using command As New SqlClient.SqlCommand(Query)
                    command.Connection = connection
                    command.CommandTimeout = CommandTimeout
                    ' Returning from inside Using and Try still disposes the command and runs
                    ' Finally before the caller receives the value.
                    Return command.ExecuteScalar()
                End Using

            Else

                Throw New ArgumentException("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception
            ' The message includes the query text in angle brackets, followed by the inner
            ' message.
            Dim ErrorDetails As String = String.Format("An error has occured trying to execute the datatable function with query =? <{0}> :", Query) & ex.Message
            Console.WriteLine(ErrorDetails)
            Throw New Exception(ErrorDetails)
        Finally
            ' Only an opened connection is closed and disposed here. If construction or Open
            ' failed, connection is Nothing or not Open, and this step is skipped.
            If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                connection.Close()
                connection.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns the count that ExecuteNonQuery reports: the affected-row total for INSERT, UPDATE
    ''' and DELETE, and -1 for other statements. The command keeps SqlCommand's default timeout.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String) As Integer

        Dim connection As SqlClient.SqlConnection = Nothing

        Try

            If Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring) Then

                connection = New SqlClient.SqlConnection(Connectionstring)
                connection.Open()

                Using command As New SqlClient.SqlCommand(Query)
                    command.Connection = connection
                    Return command.ExecuteNonQuery()
                End Using

            Else

                Throw New ArgumentException("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception
            Dim ErrorDetails As String = String.Format("An error has occured trying to execute the Non Query function with Query =? {0} ", ex.Message)
            Console.WriteLine(ErrorDetails)
            Throw New Exception(ErrorDetails)
        Finally
            If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                connection.Close()
                connection.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Same as the two-argument overload but with an explicit CommandTimeout in seconds. A value of
    ''' 0 lets the command wait without limit, and the backup and restore functions in SQLFunctions
    ''' pass 0.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String, ByVal Timeout As Integer) As Integer

        Dim connection As SqlClient.SqlConnection = Nothing

        Try

            If Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring) Then

                connection = New SqlClient.SqlConnection(Connectionstring)
                connection.Open()

                Using command As New SqlClient.SqlCommand(Query)
                    command.Connection = connection
                    command.CommandTimeout = Timeout
                    Return command.ExecuteNonQuery()
                End Using

            Else

                Throw New ArgumentException("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception
            Dim ErrorDetails As String = String.Format("An error has occured trying to execute the Non Query function with Query =? {0} ", ex.Message)
            Console.WriteLine(ErrorDetails)
            Throw New Exception(ErrorDetails)
        Finally
            If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                connection.Close()
                connection.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Calls the three-argument overload with Nothing for the parameters, so the procedure runs
    ''' with none.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ConnectionString As String) As DataTable

        Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString)

    End Function

    ''' <summary>
    ''' Runs a stored procedure with a 120-second timeout and copies its first result set into a new
    ''' DataTable, using the same schema-to-columns pattern as ExecuteDatatable.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As DataTable

        Try

            If Not String.IsNullOrEmpty(SPName) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then

                Using SqlConection As New SqlConnection(ConnectionString)
                SqlConection.Open()

                Dim SqlCommand As New SqlCommand(SPName, SqlConection)
                SqlCommand.CommandType = CommandType.StoredProcedure
                SqlCommand.CommandTimeout = 120

                If ParameterValues IsNot Nothing Then

                    If ParameterValues.Count > 0 Then

                        ' The ToString of each key becomes the parameter name, e.g. "@CustomerId",
                        ' and AddWithValue picks the SQL type from the value's .NET type.
                        ' Stored-procedure parameters bind by name, so the Hashtable's unordered
                        ' enumeration does not affect the call.
                        For Each Parameter As Object In ParameterValues.Keys
                            SqlCommand.Parameters.AddWithValue(Parameter.ToString(), ParameterValues(Parameter))

                        Next

                    End If

                End If

                ' A procedure that returns no result set gives no schema and ends in one of the
                ' exceptions below.
                Using reader As SqlDataReader = SqlCommand.ExecuteReader()

                Dim DTSchema As DataTable = reader.GetSchemaTable()

                If DTSchema IsNot Nothing Then
                    If DTSchema.Rows.Count > 0 Then


                        Dim ResultDataTable As New DataTable

                        For Each SchemaRow As DataRow In DTSchema.Rows
                            ResultDataTable.Columns.Add _
                            (SchemaRow("ColumnName").ToString(), _
                             type.GetType(SchemaRow("DataType").ToString()))
                        Next

                        Dim DataRowI As DataRow
                        While reader.Read()

                            DataRowI = ResultDataTable.NewRow()

                            Dim DataArray(ResultDataTable.Columns.Count - 1) As Object

                            reader.GetValues(DataArray)
                            DataRowI.ItemArray = DataArray

                            ResultDataTable.Rows.Add(DataRowI)

                        End While


                        reader.Close()

                        SqlConection.Close()
                        SqlConection.Dispose()

                        Return ResultDataTable

                    Else

                        Throw New Exception("There was an error with the connection to the Midas Database, the database don't response a valid Schema")

                    End If
                Else

                    Throw New Exception("There was an error with the connection to the Midas Database, the database don't response a valid Schema")

                End If
                End Using
                End Using
            Else

                Throw New Exception("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception

            Dim Msg As String = "An error has occured trying to execute the datatable function with an Schema Table" & ex.Message

            Console.WriteLine(Msg)

            Throw New Exception(Msg)


        End Try

    End Function

#End Region

#Region "Monotable Functions"

    ''' <summary>
    ''' Runs a stored procedure with a 90-second timeout and returns ExecuteScalar's result: the
    ''' first column of the first row of its first result set, or Nothing when no rows come back.
    ''' </summary>
    Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As Object

        Try

            If Not String.IsNullOrEmpty(SPName) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then

                Using SqlConection As New SqlConnection(ConnectionString)
                SqlConection.Open()

                ' Declared outside the command's Using so the value outlives the command and can
                ' be returned after the connection is closed.
                Dim SQLResult As Object

                Using SqlCommand As New SqlCommand(SPName, SqlConection)

                    SqlCommand.CommandType = CommandType.StoredProcedure
                    SqlCommand.CommandTimeout = 90

                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then

                        For Each Parameter As Object In ParameterValues.Keys
                            SqlCommand.Parameters.AddWithValue(Parameter.ToString(), ParameterValues(Parameter))
                        Next
                    End If

                    SQLResult = SqlCommand.ExecuteScalar()

                End Using

                SqlConection.Close()
                SqlConection.Dispose()

                Return SQLResult
                End Using

            Else

                Throw New Exception("No ConnectionString or Select statement was given, please verify if your face errors on the code")

            End If

        Catch ex As Exception

            Dim Msg As String = String.Format("An error has occured with SP {0} in function ExecuteStoredProcedure : ", ex.Message)

            Console.WriteLine(Msg)

            Throw New Exception(Msg)

        End Try

    End Function

#End Region

#Region "Tabla Functions"

    ''' <summary>
    ''' Counts the sysobjects rows whose name equals Tablename and reports whether any exist. The
    ''' match is by name only, with no filter on object type. Single quotes are doubled to keep the
    ''' name inside the SQL literal, e.g. O'Hara becomes 'O''Hara'.
    ''' </summary>
    Public Shared Function TableExists(ByVal Tablename As String, ByVal ConnectionString As String) As Boolean

        Try
            Dim sql As New Text.StringBuilder()
            sql.AppendFormat("SELECT COUNT(ID) FROM sysobjects WHERE name ='{0}'", Replace(Tablename, "'", "''"))

            ' COUNT always yields exactly one row, so CInt receives a number rather than Nothing.
            Dim result As Integer = CInt(ExecuteScalar(sql.ToString(), ConnectionString))

            If result > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Dim Msg As String = "An error has occured trying to execute the TableExists Function " & ex.Message

            Console.WriteLine(Msg)

            Throw New Exception(Msg)
        End Try

    End Function

#End Region


End Class
End Namespace
