' Wraps ADO.NET SqlClient calls to run text queries, stored procedures and readers, inspect
' schema, and run administration statements such as create, drop, backup, restore and shrink. Most
' methods that take a connection string first check the shared _CHKConnections. When it is set,
' GetCHKConnections maps the string to one of three held connection and transaction pairs, and the
' work runs inside that transaction; when it is Nothing, each call opens a short-lived connection.
' Most overloads fill in default timeouts and pass the call on to one worker per operation. Most
' failures are printed to the console and rethrown as a new Exception that carries only a prefixed
' message, while the view helpers show a MessageBox and return False or Nothing instead.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports LORVAVEX.EVRERA.Clases
Imports LORVAVEX.EVRERA.Data
Namespace DataAccess
''' <summary>
''' Every member except ViewExists is Shared, so the class is used without an instance. The only
''' mutable state is _CHKConnections, which is seen by every caller and thread that uses the class.
''' </summary>
Public Class SqlHelper
    ''Constantes
    Public Const VWBaseName As String = "uvw_Query_"

    ''' <summary>
    ''' While this is non-Nothing, the string-based Execute*, GetTableFromStoredProcedure,
    ''' GetDataSetFromStoredProcedure and GetSchemaTable methods stop opening their own connections
    ''' and send the work to the connections and transactions it holds. GetCHKConnections reads its
    ''' members without a null check, so it must only be called after this is set; the methods here
    ''' test it before calling.
    ''' </summary>
    Public Shared _CHKConnections As CLS_CHKConnections

    ''' <summary>
    ''' The property and the field share the same storage and both are Public, so assigning either
    ''' one switches routing for every later call. Setting it back to Nothing restores the per-call
    ''' connection path.
    ''' </summary>
    Public Shared Property CHKConnections As CLS_CHKConnections
        Get
            Return _CHKConnections
        End Get
        Set(value As CLS_CHKConnections)
            _CHKConnections = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL string literal; for
    ''' example a'b becomes a''b. It does not add the surrounding quotes, which the caller's format
    ''' string supplies.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Doubles each closing bracket so the value can sit inside a [...] identifier: a]b becomes
    ''' a]]b, which SQL Server reads back as the name a]b. Opening brackets need no escaping inside
    ''' brackets, so they are left as they are.
    ''' </summary>
    Private Shared Function EscapeSqlName(ByVal Value As String) As String
        Return Replace(Value, "]", "]]")
    End Function

    ''' <summary>
    ''' Chooses which held connection and transaction pair a connection string belongs to. The
    ''' catalog name parsed by SqlConnectionStringBuilder is searched for as a plain substring in
    ''' the ConnectionString of the Ebook, Estuder and Password connections, in that order, and the
    ''' first hit wins; a catalog named Sales would also match a held string whose catalog is
    ''' SalesHistory. The Data Source branch below runs only when DBName is Nothing. A malformed
    ''' string makes the builder constructor throw ArgumentException.
    ''' </summary>
    Public Shared Function GetCHKConnections(ConnectionString As String) As Tuple(Of SqlConnection, SqlTransaction)

        '' Obtenemos el Initial Catalog 
        Dim sbConnectionString = New SqlConnectionStringBuilder(ConnectionString)
        Dim DBName As String = Nothing
        If sbConnectionString IsNot Nothing Then
            DBName = sbConnectionString.InitialCatalog
        End If


        If DBName IsNot Nothing Then

            ' Order matters here: if the same catalog text appears in more than one held
            ' connection string, Ebook is picked over Estuder and Estuder over Password.
            If _CHKConnections.ConnectionEbook.ConnectionString.Contains(DBName) Then

                Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionEbook, _CHKConnections.TransactionEbook)

            ElseIf _CHKConnections.ConnectionEstuder.ConnectionString.Contains(DBName) Then

                Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionEstuder, _CHKConnections.TransactionEstuder)


            ElseIf _CHKConnections.ConnectionPassword.ConnectionString.Contains(DBName) Then

                Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionPassword, _CHKConnections.TransactionPassword)

            End If

        ElseIf ConnectionString.Contains("Data Source=") Then

            Dim Index As Integer = ConnectionString.IndexOf("Data Source=") + 16

            ' Server is the text from Index up to the next semicolon. If no semicolon follows,
            ' IndexOf returns -1, the length becomes negative and Substring throws
            ' ArgumentOutOfRangeException, which propagates to the caller.
            Dim Server As String = ConnectionString.Substring(Index, ConnectionString.IndexOf(";", Index) - Index)

            If Server IsNot Nothing Then
                ' Uses the same Ebook, Estuder, Password precedence as the catalog test, now
                ' matching the server text as a substring.
                If _CHKConnections.ConnectionEbook.ConnectionString.Contains(Server) Then

                    Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionEbook, _CHKConnections.TransactionEbook)

                ElseIf _CHKConnections.ConnectionEstuder.ConnectionString.Contains(Server) Then

                    Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionEstuder, _CHKConnections.TransactionEstuder)


                ElseIf _CHKConnections.ConnectionPassword.ConnectionString.Contains(Server) Then

                    Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionPassword, _CHKConnections.TransactionPassword)

                End If
            End If
        End If

        ' Nothing means no held connection matched. The Execute* callers then skip both of their
        ' branches and end without running the query, so they return the type default: Nothing for
        ' the overloads that return objects and 0 for the ExecuteNonQuery overloads that return
        ' Integer.
        Return Nothing

    End Function

#Region "ExecuteDatatable"

    ''' <summary>
    ''' Returns a DataTable with the specified SQL statement using a string format.
    ''' </summary>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal ConnectionString As String) As DataTable
        ' Supplies a 90-second command timeout and forwards the call; the chain adds no
        ' parameters.
        Return ExecuteDatatable(SelectStatement, ConnectionString, 90)
    End Function

    ''' <summary>
    ''' Returns a DataTable with the specified SQL statement using a string format.
    ''' </summary>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal ConnectionString As String, ByVal CommandTimeout As Integer) As DataTable
        ' Passes Nothing for the parameter table, so the statement runs without parameters.
        Return ExecuteDatatable(SelectStatement, Nothing, ConnectionString, CommandTimeout)
    End Function

    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Parameters As Hashtable, ByVal ConnectionString As String, ByVal CommandTimeout As Integer) As DataTable

        ' The Try also covers the empty-argument check, so the Empty data found exception below
        ' reaches the caller as Error in SqlHelper.ExecuteDatable(): Empty data found.
        Try

            'Validamos si estamos utilizando la opcion de checar los datos a partir de la consilidada

            If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then

                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then
                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)

                    If Conn IsNot Nothing Then
                        ' On this path CommandTimeout is not passed on. The command uses the
                        ' connection's connect timeout instead.
                        Return ExecuteDatatable(SelectStatement, Conn.Item1, Conn.Item2, Parameters)
                    End If
                Else
                    Dim dt As New DataTable()
                    Dim objSqlConnection = New SqlConnection(ConnectionString)
                    ' The connection is opened explicitly, so Fill leaves it open, and the Close
                    ' below is what returns it to the pool.
                    objSqlConnection.Open()
                    Dim oCmd As SqlCommand = New SqlCommand(SelectStatement, objSqlConnection)
                    ' CommandTimeout is in seconds; 0 lets the command wait without limit.
                    oCmd.CommandTimeout = CommandTimeout

                    If Parameters IsNot Nothing Then
                        AddParametersToCommand(oCmd, Parameters)
                    End If

                    Dim dAdapter As SqlDataAdapter = New SqlDataAdapter(oCmd)
                    ' Fill creates the DataTable's columns from the result set and appends one row
                    ' per record. An empty result leaves a table that has columns and no rows.
                    dAdapter.Fill(dt)

                    objSqlConnection.Close()

                    If Not objSqlConnection Is Nothing Then
                        objSqlConnection.Dispose()
                    End If
                    If Not oCmd Is Nothing Then
                        oCmd.Dispose()
                    End If
                    If Not dAdapter Is Nothing Then
                        dAdapter.Dispose()
                    End If

                    Return dt

                End If

            Else
                Throw New Exception("Empty data found")
            End If


        Catch ex As Exception
            ' Only ex.Message survives: the new Exception has no InnerException, so callers cannot
            ' see the original exception type, such as SqlException with its error number, or its
            ' stack trace.
            Dim msgReturn As String = "Error in SqlHelper.ExecuteDatable(): " & ex.Message

            Console.WriteLine(msgReturn)
            Throw New Exception(msgReturn)

        End Try

    End Function


    'Los registros son leidos con la misma conexion que se utilizo para el Update o Insert 

    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Connection As SqlConnection, ByVal Transaction As SqlTransaction, Optional ByVal Parameters As Hashtable = Nothing) As DataTable

        ' Runs on a connection and transaction that the caller owns and leaves both open; nothing
        ' here commits, rolls back or closes. SqlDataAdapter.Fill opens a closed connection and
        ' closes it again itself, but when a transaction is supplied the connection is already
        ' open and stays open.
        Try

            ' A Nothing Connection makes this line throw NullReferenceException, which the Catch
            ' rewraps like any other error.
            If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Connection.ConnectionString) Then
                Dim dt As New DataTable()
                Dim oCmd As SqlCommand = New SqlCommand(SelectStatement, Connection, Transaction)
                AddParametersToCommand(oCmd, Parameters)
                ' The command timeout is taken from the connection's connect timeout in seconds. A
                ' string with Connect Timeout=30 gives each query 30 seconds, and the SqlClient
                ' default of 15 applies when the string sets no timeout.
                oCmd.CommandTimeout = Connection.ConnectionTimeout

                Dim dAdapter As SqlDataAdapter = New SqlDataAdapter(oCmd)
                dAdapter.Fill(dt)

                If Not oCmd Is Nothing Then
                    oCmd.Dispose()
                End If
                If Not dAdapter Is Nothing Then
                    dAdapter.Dispose()
                End If

                Return dt
            Else
                Throw New Exception("Empty data found")
            End If


        Catch ex As Exception
            Dim msgReturn As String = "Error in SqlHelper.ExecuteDatable(): " & ex.Message

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try

    End Function

    ''' <summary>
    ''' Works like the transactional overload but takes no transaction and no parameters. SqlClient
    ''' refuses to run a command without its Transaction while the connection has a pending local
    ''' transaction, so this overload suits only connections with no open transaction.
    ''' </summary>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Connection As SqlConnection) As DataTable

        Try

            If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Connection.ConnectionString) Then
                Dim dt As New DataTable()
                Dim oCmd As SqlCommand = New SqlCommand(SelectStatement, Connection)
                oCmd.CommandTimeout = Connection.ConnectionTimeout

                Dim dAdapter As SqlDataAdapter = New SqlDataAdapter(oCmd)
                dAdapter.Fill(dt)

                If Not oCmd Is Nothing Then
                    oCmd.Dispose()
                End If
                If Not dAdapter Is Nothing Then
                    dAdapter.Dispose()
                End If

                Return dt
            Else
                Throw New Exception("Empty data found")
            End If

        Catch ex As Exception
            Dim msgReturn As String = "Error in SqlHelper.ExecuteDatable(): " & ex.Message

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try

    End Function

    ''' <summary>
    ''' Takes an explicit TimeOut in seconds instead of borrowing ConnectionTimeout; 0 removes the
    ''' limit.
    ''' </summary>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Connection As SqlConnection, ByVal TimeOut As Integer) As DataTable

        Try

            If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Connection.ConnectionString) Then
                Dim dt As New DataTable()
                Dim oCmd As SqlCommand = New SqlCommand(SelectStatement, Connection)
                oCmd.CommandTimeout = TimeOut

                Dim dAdapter As SqlDataAdapter = New SqlDataAdapter(oCmd)
                dAdapter.Fill(dt)

                If Not oCmd Is Nothing Then
                    oCmd.Dispose()
                End If
                If Not dAdapter Is Nothing Then
                    dAdapter.Dispose()
                End If

                Return dt
            Else
                Throw New Exception("Empty data found")
            End If

        Catch ex As Exception
            Dim msgReturn As String = "Error in SqlHelper.ExecuteDatable(): " & ex.Message

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try

    End Function

    ''' <summary>
    ''' Takes both the connection and the transaction from the transaction object. After Commit or
    ''' Rollback, Transaction.Connection is Nothing, so calling this on a finished transaction fails
    ''' with NullReferenceException, which the Catch rewraps.
    ''' </summary>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Transaction As SqlTransaction) As DataTable

        Try

            If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Transaction.Connection.ConnectionString) Then
                Dim dt As New DataTable()
                Dim oCmd As SqlCommand = New SqlCommand(SelectStatement, Transaction.Connection, Transaction)
                oCmd.CommandTimeout = Transaction.Connection.ConnectionTimeout

                Dim dAdapter As SqlDataAdapter = New SqlDataAdapter(oCmd)
                dAdapter.Fill(dt)

                If Not oCmd Is Nothing Then
                    oCmd.Dispose()
                End If
                If Not dAdapter Is Nothing Then
                    dAdapter.Dispose()
                End If

                Return dt
            Else
                Throw New Exception("Empty data found")
            End If


        Catch ex As Exception
            Dim msgReturn As String = "Error in SqlHelper.ExecuteDatable(): " & ex.Message

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try

    End Function

    ''' <summary>
    ''' Copies each Hashtable entry into a parameter named by its key. Keys must be Strings, because
    ''' CType throws InvalidCastException for other types, and AddWithValue infers the SQL type from
    ''' the runtime value. A value of Nothing leaves the parameter without a value and it is not
    ''' sent, so an SQL NULL needs DBNull.Value. Hashtable order does not matter because SQL binds
    ''' parameters by name.
    ''' </summary>
    Private Shared Sub AddParametersToCommand(ByRef oCmd As SqlCommand, ByVal Parameters As Hashtable)

        If Parameters IsNot Nothing AndAlso Parameters.Keys.Count > 0 Then

            For Each Key As Object In Parameters.Keys

                oCmd.Parameters.AddWithValue(CType(Key, String), Parameters(Key))

            Next

        End If

    End Sub

#End Region

#Region "ExecuteNonQuery"

    ''' <summary>
    ''' Executes the specified query.
    ''' </summary>
    ''' <param name="Query">The query to execute</param>
    ''' <param name="Connectionstring">The connectionstring to use</param>
    ''' <returns>The number of affected rows</returns>
    ''' <remarks>Uses standard timeout</remarks>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String) As Integer
        ' Takes no timeout. The direct path keeps the SqlCommand default of 30 seconds, and the
        ' routed path passes 0, which the connection overload also treats as keeping the default.
        Try
            ' These ArgumentExceptions are caught by the surrounding Catch and rethrown as a plain
            ' Exception whose message includes the query text.
            If String.IsNullOrEmpty(Query) Then
                Throw New ArgumentException("No query given")
            End If
            If String.IsNullOrEmpty(Connectionstring) Then
                Throw New ArgumentException("No connectionstring given")
            End If

            ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
            If _CHKConnections IsNot Nothing Then

                Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)

                If Conn IsNot Nothing Then
                    Return ExecuteNonQuery(Query, Conn.Item1, Conn.Item2)
                End If
            Else

                ' Using disposes the command and the connection even when ExecuteNonQuery throws,
                ' which returns the connection to the pool.
                Using Conn As New SqlConnection(Connectionstring)
                    Conn.Open()

                    Using cmd As New SqlCommand(Query)
                        cmd.Connection = Conn
                        ' For statements other than INSERT, UPDATE and DELETE, such as CREATE
                        ' TABLE, ExecuteNonQuery returns -1 rather than a row count.
                        Return cmd.ExecuteNonQuery()
                    End Using
                End Using
            End If

        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteNonQuery(): {0} Query: {1}", ex.Message, Query)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)
        End Try

    End Function

    ''' <summary>
    ''' Executes the specified query.
    ''' </summary>
    ''' <param name="Query">The query to execute.</param>
    ''' <param name="Connection">An open connection to use for this query.</param>
    ''' <param name="Transaction">The transaction to use for this query.</param>
    ''' <returns>The number of affected rows.</returns>
    ''' <remarks>Uses standard timeout.</remarks>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connection As SqlConnection, Optional ByVal Transaction As SqlTransaction = Nothing, Optional ByVal TimeOut As Integer = 0) As Integer
        ' Runs on a connection the caller has already opened; ExecuteNonQuery throws
        ' InvalidOperationException on a closed connection. Transaction may be Nothing. Here
        ' TimeOut 0 means keep the default, so the command gets SqlClient's 30 seconds; any other
        ' value, such as 999, replaces it.
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Connection IsNot Nothing) Then
                Dim Cmd As New SqlCommand(Query, Connection, Transaction)
                If TimeOut <> 0 Then
                    Cmd.CommandTimeout = TimeOut
                End If

                Return Cmd.ExecuteNonQuery()
            Else
                Throw New ArgumentException("Empty data found")
            End If
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteNonQuery(): {0} Query: {1}", ex.Message, Query)

            Console.WriteLine(msgReturn)
            Throw New Exception(msgReturn)

        End Try
    End Function

    ''' <summary>
    ''' Executes the specified query.
    ''' </summary>
    ''' <param name="Query">The query to execute</param>
    ''' <param name="Connectionstring">The connectionstring to use</param>
    ''' <param name="Timeout">The commandtimeout for the query</param>
    ''' <returns>The number of affected rows</returns>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String, ByVal Timeout As Integer) As Integer
        ' Routed counterpart of the two-argument overload that also carries Timeout. On the routed
        ' path Timeout goes to the connection overload, where 0 keeps the 30-second default; on
        ' the direct path it is assigned unchanged, and 0 means no limit. BackupDatabase, for
        ' example, passes 0, so it waits without limit only when _CHKConnections is Nothing.
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Not String.IsNullOrEmpty(Connectionstring)) Then
                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then

                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)

                    If Conn IsNot Nothing Then
                        Return ExecuteNonQuery(Query, Conn.Item1, Conn.Item2, Timeout)
                    End If
                Else

                    Using Conn As New SqlConnection(Connectionstring)
                        Conn.Open()

                        Using cmd As New SqlCommand(Query)
                            cmd.Connection = Conn
                            cmd.CommandTimeout = Timeout
                            Return cmd.ExecuteNonQuery()
                        End Using
                    End Using
                End If

            Else
                Throw New ArgumentException("Empty data found")
            End If

        Catch ex As Exception
            ' Unlike the two-argument overload, this message leaves out the query text.
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteNonQuery(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)


        End Try
    End Function

    ''' <summary>
    ''' Executes a command the caller has prepared. When routed, the command's Connection and
    ''' Transaction are overwritten with the matched pair. Otherwise it runs on whatever connection
    ''' cmd already carries, which must be open.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal cmd As SqlCommand, ByVal Connectionstring As String) As Integer
        Try
            If cmd IsNot Nothing Then

                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then

                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)

                    If Conn IsNot Nothing Then
                        ' Transaction must be assigned together with Connection, because SqlClient
                        ' rejects a command whose connection has a pending transaction unless the
                        ' command names that transaction.
                        cmd.Connection = Conn.Item1
                        cmd.Transaction = Conn.Item2
                        Return cmd.ExecuteNonQuery()
                    End If
                Else
                    Return cmd.ExecuteNonQuery()
                End If

            Else
                Throw New ArgumentException("Empty data found")
            End If

        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteScalar(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)


        End Try
    End Function
#End Region

#Region "ExecuteScalar"
    ''' <summary>
    ''' Executes a query and returns the result.
    ''' </summary>
    ''' <param name="Query">The query to execute.</param>
    ''' <param name="Connectionstring">The Connectionstring to use.</param>
    ''' <returns>The result of the query as object.</returns>
    ''' <remarks>Uses standard timeout.</remarks>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String) As Object
        ' Forwards with a 30-second command timeout.
        Return ExecuteScalar(Query, Connectionstring, 30)
    End Function

    ''' <summary>
    ''' Executes a query and returns the result.
    ''' </summary>
    ''' <param name="Query">The query to execute.</param>
    ''' <param name="Connectionstring">The Connectionstring to use.</param>
    ''' <param name="CommandTimeout">Timeout for the command (in seconds).</param>
    ''' <returns>The result of the query as object.</returns>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String, ByVal CommandTimeout As Integer) As Object
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Not String.IsNullOrEmpty(Connectionstring)) Then
                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then

                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)

                    If Conn IsNot Nothing Then
                        ' CommandTimeout is not passed on along this path, so the connection
                        ' overload uses the SqlCommand default.
                        Return ExecuteScalar(Query, Conn.Item1, Conn.Item2)
                    End If
                Else

                    Using Conn As New SqlConnection(Connectionstring)
                        Conn.Open()

                        Using Cmd As New SqlCommand(Query)
                            Cmd.Connection = Conn
                            Cmd.CommandTimeout = CommandTimeout

                            ' ExecuteScalar yields the first column of the first row. It returns
                            ' Nothing when there are no rows and DBNull.Value when that value is
                            ' SQL NULL, and several callers below depend on that difference.
                            Return Cmd.ExecuteScalar()
                        End Using
                    End Using
                End If
            Else
                Throw New ArgumentException("Empty data found")
            End If

        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteScalar(): {0} - query {1}", Query, ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)


        End Try
    End Function

    ''' <summary>
    ''' Command-based scalar call used by ExecuteStoredProcedure. The direct path attaches a fresh
    ''' connection opened from Connectionstring and disposes it when done, so afterwards
    ''' cmd.Connection refers to a closed connection. The output parameter values have already been
    ''' filled by then.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal cmd As SqlCommand, ByVal Connectionstring As String) As Object
        Try
            If cmd IsNot Nothing Then

                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then

                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)

                    If Conn IsNot Nothing Then
                        cmd.Connection = Conn.Item1
                        cmd.Transaction = Conn.Item2
                        Return cmd.ExecuteScalar()
                    End If
                Else
                    Using Conn As New SqlConnection(Connectionstring)
                        Conn.Open()
                        cmd.Connection = Conn
                        Return cmd.ExecuteScalar()
                    End Using

                End If

            Else
                Throw New ArgumentException("Empty data found")
            End If

        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteScalar(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function

    ''' <summary>
    ''' Executes a query and returns the result.
    ''' </summary>
    ''' <param name="Query">The query to execute.</param>
    ''' <param name="Connection">An open connection to use for this query.</param>
    ''' <param name="Transaction">The transaction to use for this query.</param>
    ''' <returns>The result of the query as object.</returns>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connection As SqlConnection, ByVal Transaction As SqlTransaction) As Object
        ' Runs on a caller connection that is already open, with the default timeout; Using
        ' disposes the command once the scalar has been read.
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Connection IsNot Nothing) Then
                Using Cmd As New SqlCommand(Query, Connection, Transaction)
                    Return Cmd.ExecuteScalar()
                End Using
            Else
                Throw New ArgumentException("Empty data found")
            End If
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteScalar(): {0} - query {1}", Query, ex.Message)

            Console.WriteLine(msgReturn)
            Throw New Exception(msgReturn)

        End Try
    End Function
#End Region

#Region "ExecuteReader"

    ''' <summary>
    ''' Forwards with a 30-second command timeout.
    ''' </summary>
    Public Shared Function ExecuteReader(ByVal Query As String, ByVal Connectionstring As String) As SqlDataReader
        Return ExecuteReader(Query, Connectionstring, 30)
    End Function

    ''' <summary>
    ''' Executes a query and returns a datareader.
    ''' </summary>
    ''' <param name="Query">The query to execute.</param>
    ''' <param name="Connectionstring">The Connectionstring to use.</param>
    ''' <param name="CommandTimeout">Timeout for the command (in seconds).</param>
    ''' <returns>A datareader with the resultset of the query.</returns>
    Public Shared Function ExecuteReader(ByVal Query As String, ByVal Connectionstring As String, ByVal CommandTimeout As Integer) As SqlDataReader
        ' Returns an open reader that the caller must close. Only the direct path owns its
        ' connection.
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Not String.IsNullOrEmpty(Connectionstring)) Then

                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then

                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)

                    If Conn IsNot Nothing Then
                        ' On the routed path the reader holds the shared connection. Until the
                        ' reader is closed, that connection cannot run other commands unless its
                        ' connection string enables multiple active result sets. CommandTimeout is
                        ' not passed on here.
                        Return ExecuteReader(Query, Conn.Item1, Conn.Item2)
                    End If
                Else

                    ' Not in a Using block because the connection must stay open after this method
                    ' returns. CommandBehavior.CloseConnection ties the connection to the reader,
                    ' so closing or disposing the returned reader also closes it; a reader that is
                    ' never closed keeps the connection out of the pool.
                    Dim Conn As New SqlConnection(Connectionstring)
                    Conn.Open()
                    Using cmd As New SqlCommand(Query)
                        cmd.Connection = Conn
                        cmd.CommandTimeout = CommandTimeout
                        ' Disposing the command at End Using leaves the returned reader usable.
                        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
                    End Using
                End If

            Else
                Throw New ArgumentException("Empty data found")
            End If
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteReader(): {0} - query {1}", Query, ex.Message)
            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function
    ''' <summary>
    ''' Executes a query and returns a datareader.
    ''' </summary>
    ''' <param name="Query">The query to execute.</param>
    ''' <param name="Connection">An open connection to use.</param>
    ''' <param name="Transaction">The transaction to use.</param>
    ''' <returns>A datareader with the resultset of the query.</returns>
    Public Shared Function ExecuteReader(ByVal Query As String, ByVal Connection As SqlConnection, ByVal Transaction As SqlTransaction) As SqlDataReader
        ' Opens a reader on the caller's connection and transaction; the connection stays open
        ' after the reader closes. The reader must be closed before the same connection runs
        ' anything else, unless multiple active result sets are enabled.
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Connection IsNot Nothing) Then
                Using cmd As New SqlCommand(Query, Connection, Transaction)
                    Return cmd.ExecuteReader()
                End Using
            Else
                Throw New ArgumentException("Empty data found")
            End If
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteReader(): {0} - query {1}", Query, ex.Message)
            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function
#End Region

#Region "GetTableFromStoredProcedure"

    ''' <summary>
    ''' Takes no parameters; the chain reaches the string worker through the 90-second overload.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ConnectionString As String) As DataTable
        Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString)
    End Function

    ''' <summary>
    ''' Takes no parameters and an explicit timeout in seconds.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataTable
        Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString, TimeOut)
    End Function

    ''' <summary>
    ''' Supplies the 90-second default timeout.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As DataTable
        Return GetTableFromStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
    End Function

    ''' <summary>
    ''' The argument named ConnectionString is a SqlConnection here. The call goes to the
    ''' SqlConnection worker with 90 seconds and bypasses the _CHKConnections routing.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As SqlConnection) As DataTable
        Return GetTableFromStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
    End Function

    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataTable

        Try

            If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then
                Dim dt As New DataTable
                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then

                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)
                    Dim dapter As SqlDataAdapter = New SqlDataAdapter(New SqlCommand(SPName, Conn.Item1, Conn.Item2))
                    dapter.SelectCommand.CommandType = CommandType.StoredProcedure
                    ' TimeOut is assigned on both paths, and 0 removes the limit.
                    dapter.SelectCommand.CommandTimeout = TimeOut

                    'Fill the SqlCommand Parameter values
                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                        For Each key In ParameterValues.Keys
                            dapter.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues.Item(key))
                        Next
                    End If

                    ' On the shared connection, Fill neither opens nor closes the connection,
                    ' because it is already open for the transaction.
                    dapter.Fill(dt)
                    dapter.Dispose()
                    Return dt
                Else
                    Dim dapter As SqlDataAdapter = New SqlDataAdapter(SPName, ConnectionString)
                    dapter.SelectCommand.CommandType = CommandType.StoredProcedure
                    dapter.SelectCommand.CommandTimeout = TimeOut

                    'Fill the SqlCommand Parameter values
                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                        For Each key In ParameterValues.Keys
                            dapter.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues.Item(key))
                        Next
                    End If

                    dapter.Fill(dt)
                    dapter.Dispose()
                    Return dt
                End If

            Else
                Throw New Exception("Empty data found")
            End If

        Catch ex As Exception
            ' This message also carries the exception type and the stack trace, which the rethrown
            ' Exception would not otherwise hold.
            Dim ErrorMessage As String = "Error in SqlHelper.GetTransposeTable(): " & ex.GetType.ToString() & " Error:" & ex.Message & " Error:" & ex.StackTrace

            Console.WriteLine(ErrorMessage)

            Throw New Exception(ErrorMessage)
        End Try

    End Function

    ''' <summary>
    ''' Uses the same routing and parameter handling as the string worker above, but Fill(DataSet)
    ''' loads every result set: a procedure with two SELECTs yields tables named Table and Table1,
    ''' in that order.
    ''' </summary>
    Public Shared Function GetDataSetFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataSet

        Try

            If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then
                Dim ds As New DataSet
                ' Obtener los Conexiones MAster  si estan definidos   , obtener la conexion a esta  si se encuentra proces Normal
                If _CHKConnections IsNot Nothing Then

                    Dim Conn As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)
                    Dim dapter As SqlDataAdapter = New SqlDataAdapter(New SqlCommand(SPName, Conn.Item1, Conn.Item2))
                    dapter.SelectCommand.CommandType = CommandType.StoredProcedure
                    dapter.SelectCommand.CommandTimeout = TimeOut

                    'Fill the SqlCommand Parameter values
                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                        For Each key In ParameterValues.Keys
                            dapter.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues.Item(key))
                        Next
                    End If

                    dapter.Fill(ds)
                    dapter.Dispose()
                    Return ds
                Else
                    Dim dapter As SqlDataAdapter = New SqlDataAdapter(SPName, ConnectionString)
                    dapter.SelectCommand.CommandType = CommandType.StoredProcedure
                    dapter.SelectCommand.CommandTimeout = TimeOut

                    'Fill the SqlCommand Parameter values
                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                        For Each key In ParameterValues.Keys
                            dapter.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues.Item(key))
                        Next
                    End If

                    dapter.Fill(ds)
                    dapter.Dispose()
                    Return ds
                End If
            Else
                Throw New Exception("Empty data found")
            End If

        Catch ex As Exception
            Dim ErrorMessage As String = "Error in SqlHelper.GetTransposeTable(): " & ex.GetType.ToString() & " Error:" & ex.Message & " StackTrace:" & ex.StackTrace

            Console.WriteLine(ErrorMessage)

            Throw New Exception(ErrorMessage)

        End Try
    End Function
#End Region

#Region "ExecuteStoredProcedure"
    ''' <summary>
    ''' Supplies a 90-second timeout.
    ''' </summary>
    Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As Object
        Return ExecuteStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
    End Function

    Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String, ByVal Timeout As Integer) As Object
        ' Requests no output parameters.
        Return ExecuteStoredProcedure(SPName, ParameterValues, Nothing, ConnectionString, Timeout)
    End Function

    ''' <summary>
    ''' Builds a stored-procedure command without a connection and hands it to the command-based
    ''' ExecuteScalar, which supplies either a routed connection and transaction or a freshly opened
    ''' connection. The return value is the first column of the first row of the first result set.
    ''' OutputParameters works both ways: its keys name the output parameters, and its values are
    ''' replaced with what the procedure returned.
    ''' </summary>
    Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal OutputParameters As Hashtable, ByVal ConnectionString As String, ByVal Timeout As Integer) As Object
        Try
            If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then
                Dim RetObject As Object = Nothing
                Using Cmd As New SqlCommand(SPName)

                    Cmd.CommandType = CommandType.StoredProcedure

                    Cmd.CommandTimeout = Timeout

                    'Fill the SqlCommand Parameter values
                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                        For Each key In ParameterValues.Keys
                            Cmd.Parameters.AddWithValue(key.ToString, ParameterValues.Item(key))
                        Next
                    End If



                    ' Fill the SqlCommand OutPut Parameter values
                    If OutputParameters IsNot Nothing AndAlso OutputParameters.Count > 0 Then

                        ' A key that is also in ParameterValues adds a second parameter with the
                        ' same name, and SQL Server rejects a call that supplies a parameter more
                        ' than once.
                        For Each key In OutputParameters.Keys
                            ' The BigInt passed to the constructor is overwritten below, so every
                            ' output parameter is declared as NVarChar of size 4000 with Output
                            ' direction, whatever type the procedure declares.
                            Dim newParam As New SqlParameter(key.ToString, SqlDbType.BigInt)
                            newParam.Direction = ParameterDirection.Output
                            'This are the default Values for OutputParameter
                            newParam.SqlDbType = SqlDbType.NVarChar
                            newParam.Size = 4000


                            Cmd.Parameters.Add(newParam)
                        Next
                    End If

                    ' ExecuteScalar must run before the outputs are read, because SqlClient fills
                    ' output parameter values only after the results have been consumed, and
                    ' ExecuteScalar consumes them before it returns.
                    RetObject = ExecuteScalar(Cmd, ConnectionString)

                    'To get the OutPut Parameter values
                    If OutputParameters IsNot Nothing AndAlso OutputParameters.Count > 0 Then
                        ' Writes each value back under ParameterName, which is the key's ToString,
                        ' so with String keys each value replaces the entry the caller passed in.
                        ' The Direction test skips the input parameters.
                        For Each p As SqlParameter In Cmd.Parameters
                            If p.Direction = ParameterDirection.Output Then
                                OutputParameters(p.ParameterName) = p.Value
                            End If
                        Next
                    End If
                    Return RetObject
                End Using
            Else
                Throw New Exception("Empty data found")
            End If

        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ExecuteStoredProcedure(): {0}", ex.Message)
            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)


        End Try
    End Function

#End Region

    ''' <summary>
    ''' SqlConnection worker, with no routing, no transaction and no check for an empty name.
    ''' SqlDataAdapter uses the given connection, and Fill opens and closes it only if it was
    ''' closed. If the connection is open with a pending transaction, SqlClient rejects this
    ''' command, which has no transaction.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As SqlConnection, ByVal TimeOut As Integer) As DataTable

        Try

            Dim dt As New DataTable

            Dim dapter As SqlDataAdapter = New SqlDataAdapter(SPName, ConnectionString)
            dapter.SelectCommand.CommandType = CommandType.StoredProcedure
            dapter.SelectCommand.CommandTimeout = TimeOut

            'Fill the SqlCommand Parameter values
            If ParameterValues IsNot Nothing Then
                If ParameterValues.Count > 0 Then
                    For Each key In ParameterValues.Keys
                        dapter.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues.Item(key))
                    Next
                End If
            End If

            dapter.Fill(dt)
            dapter.Dispose()
            Return dt

        Catch ex As Exception
            Dim msgReturn As String = "Error in SqlHelper.GetTransposeTable(): " & ex.GetType.ToString() & " Error:" & ex.Message & " Error:" & ex.StackTrace

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)
        End Try

    End Function
#Region "GetSchema"


    ''' <summary>
    ''' Returns column metadata for SelectStatement. The statement is actually executed to obtain
    ''' the reader, though no rows are read. There is no Try here, so SqlClient exceptions reach the
    ''' caller unwrapped, and a routed call with no matching pair returns Nothing.
    ''' </summary>
    Public Shared Function GetSchemaTable(ByVal SelectStatement As String, ByVal ConnectionString As String) As DataTable

        If CHKConnections IsNot Nothing Then
            Dim Connection As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)
            If Connection IsNot Nothing Then
                Using cmd As New SqlCommand(SelectStatement, Connection.Item1, Connection.Item2)
                    Dim reader As SqlDataReader = cmd.ExecuteReader()
                    ' GetSchemaTable returns one row per result column, with fields such as
                    ' ColumnName, DataType, ColumnSize and AllowDBNull, not the query's data.
                    Dim schemaTable As DataTable = reader.GetSchemaTable()
                    ' The reader is closed before returning because it occupies the shared
                    ' connection; if it stayed open, it would block the next command on that pair.
                    reader.Close()
                    Return schemaTable
                End Using
            End If
        Else
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                ' Calls the SqlConnection overload while this method owns the connection; the
                ' Using block disposes the connection even if that call throws.
                Dim schemaTable As DataTable = GetSchemaTable(SelectStatement, Connection)
                Connection.Close()
                Return schemaTable
            End Using
        End If
    End Function

    ''' <summary>
    ''' The connection must already be open and must have no pending transaction, because this
    ''' command is created without one.
    ''' </summary>
    Public Shared Function GetSchemaTable(ByVal SQLStatement As String, ByVal Connection As SqlConnection) As DataTable
        Using cmd As New SqlCommand(SQLStatement, Connection)
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            Dim schemaTable As DataTable = reader.GetSchemaTable()
            reader.Close()

            Return schemaTable
        End Using
    End Function
#End Region

#Region "TableExists"
    ''' <summary>
    ''' Returns True if a table with the given name exists in the database.
    ''' </summary>
    ''' <param name="Tablename">The name of the database table to check for.</param>
    ''' <returns>(Boolean) True of the table exists, otherwise False.</returns>
    Public Shared Function TableExists(ByVal Tablename As String, ByVal ConnectionString As String) As Boolean
        ' Counts sysobjects rows of type V or U with exactly that name, so a view also counts as a
        ' table here. For Tablename Orders the query ends with name = 'Orders', and a count of 1
        ' returns True. Owner or schema is not considered.
        Try
            Dim sbQuery As New System.Text.StringBuilder

            sbQuery.AppendFormat("SELECT COUNT(*) FROM sysobjects WHERE xtype IN ('V','U') AND name = '{0}'", EscapeSqlText(Tablename))

            ' CInt converts the boxed COUNT(*) result. On a routed call with no matching pair,
            ' ExecuteScalar returns Nothing and CInt(Nothing) is 0, which gives False.
            If CInt(ExecuteScalar(sbQuery.ToString, ConnectionString)) > 0 Then
                Return True
            End If

            Return False
        Catch ex As Exception
            Dim msgReturn As String = "Error in SqlHelper.TableExists(): " & ex.Message

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function
#End Region

#Region "VerifyPropertyExist "
    ''' <summary>
    ''' OBJECT_ID returns NULL for an unknown table, which matches no syscolumns id, so the query
    ''' then yields no row. With no row, ExecuteScalar returns Nothing, IsNullOrEmpty is True and
    ''' the result is False. A column that is found yields 1, whose string is not empty.
    ''' </summary>
    Public Shared Function TableContainsColumn(ByVal TableName As String, ByVal Column As String, ByVal ConnectionString As String) As Boolean
        Dim Query As String = "SELECT 1 FROM syscolumns WHERE id=OBJECT_ID('{0}') AND name='{1}'"
        Dim result = ExecuteScalar(String.Format(Query, EscapeSqlText(TableName), EscapeSqlText(Column)), ConnectionString)
        Return Not String.IsNullOrEmpty(CStr(result))
    End Function
#End Region
#Region "ViewExists"
    ''' <summary>
    ''' The name is escaped in two layers because it sits inside [..], which sits inside a '...'
    ''' literal: a'b]c first becomes a'b]]c for the brackets and then a''b]]c for the quotes. The
    ''' batch returns 1 when a view of that name exists in dbo and 0 otherwise.
    ''' </summary>
    Public Function ViewExists(ByVal ViewName As String, ByVal ConnectionString As String) As Boolean
        If String.IsNullOrEmpty(ViewName) Then
            Throw New ArgumentNullException("ViewName")
        End If

        If String.IsNullOrEmpty(ConnectionString) Then
            Throw New ArgumentNullException("ConnectionString")
        End If

        Dim result = ExecuteScalar(String.Format("If OBJECT_ID ('[dbo].[{0}]', 'V') IS NOT NULL SELECT 1 ELSE SELECT 0", EscapeSqlText(EscapeSqlName(ViewName))), ConnectionString)

        ' The comparison is late-bound on the boxed integer, so 1 gives True and 0 or Nothing
        ' gives False.
        Return CBool(result IsNot Nothing AndAlso result = 1)
    End Function
#End Region

#Region "VerifyConnection"
    ''' <summary>
    ''' Verify is connection is valid using SQL Authentication
    ''' </summary>
    Public Shared Function VerifyDatabaseConnection(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
        ' SQL authentication is used only when all four arguments are non-blank after Trim. A
        ' blank User or Password, with Server and Database present, falls back to Windows
        ' authentication. The values are concatenated into the connection string, and Connect
        ' Timeout=10 limits the login to 10 seconds. The method returns True on success and
        ' otherwise throws; it never returns False.
        Try
            If (Not Server Is Nothing) AndAlso (Server.Trim() <> String.Empty) AndAlso (Not User Is Nothing) AndAlso (User.Trim <> String.Empty) AndAlso (Not Password Is Nothing) AndAlso (Password.Trim() <> String.Empty) AndAlso (Not Database Is Nothing) AndAlso (Database.Trim() <> String.Empty) Then
                Using objSqlConnection As New SqlConnection
                    With objSqlConnection
                        .ConnectionString = "Connect Timeout=10;Data Source=" & Server & ";User ID=" & User & ";Password=" & Password & ";Initial Catalog=" & Database

                        .Open()
                        .Close()
                    End With
                End Using
                Return True
            Else
                If Not String.IsNullOrEmpty(Server) AndAlso Not String.IsNullOrEmpty(Database) Then
                    Return VerifyDatabaseConnectionWithWindowsAuth(Server, Database)
                Else
                    Throw New Exception("One of the arguments is null or empty.")
                End If
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Verify is connection is valid using Windows Integrated Security
    ''' </summary>
    Public Shared Function VerifyDatabaseConnectionWithWindowsAuth(ByVal Server As String, ByVal Database As String) As Boolean
        ' Checks with Windows authentication and a 10-second connect timeout. Like the
        ' SQL-authentication overload, it returns True or throws.
        Try
            If (Not Server Is Nothing) AndAlso (Server.Trim() <> String.Empty) AndAlso (Not Database Is Nothing) AndAlso (Database.Trim <> String.Empty) Then
                Using objSqlConnection As New SqlConnection
                    objSqlConnection.ConnectionString = String.Format("Connection Timeout=10;Integrated Security=SSPI;Initial Catalog={0};Data Source={1};", Database, Server)

                    With objSqlConnection
                        .Open()
                        .Close()
                    End With
                End Using
                Return True
            Else
                Throw New Exception("One of the arguments is null or empty.")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    '''  Verify if the given connectionstring is valid.
    ''' </summary>
    Public Shared Function VerifyDatabaseConnection(ByVal ConnectionString As String) As Boolean
        ' Unlike the two overloads above, this one returns False when the connection cannot be
        ' opened; only a Nothing or blank string throws. An invalid keyword in ConnectionString
        ' makes the property assignment throw ArgumentException before the inner Try, so that case
        ' also throws rather than returning False.
        Try
            If (Not ConnectionString Is Nothing) AndAlso (ConnectionString.Trim <> String.Empty) Then
                Using objSqlConnection As New SqlConnection
                    With objSqlConnection
                        .ConnectionString = ConnectionString

                        Try
                            .Open()
                            .Close()
                            Return True
                        Catch
                            Return False
                        End Try
                    End With
                End Using
            Else
                Throw New Exception("One of the arguments is null or empty.")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Appends Connection Timeout to the caller's string. When the string already sets a timeout,
    ''' the later keyword wins, so passing 5 for a string with Connect Timeout=30 gives 5 seconds.
    ''' The SqlConnection constructor parses the string outside the inner Try, so a malformed string
    ''' throws instead of returning False.
    ''' </summary>
    Public Shared Function VerifyDatabaseConnection(ByVal ConnectionString As String, ByVal Timeout As Integer) As Boolean
        Try
            If (Not ConnectionString Is Nothing) AndAlso (ConnectionString.Trim <> String.Empty) Then
                Using objSqlConnection As New SqlConnection(String.Format(ConnectionString & ";Connection Timeout={0};", Timeout))
                    With objSqlConnection
                        Try
                            ' Prints the timeout that the SqlConnection parsed, without a trailing
                            ' newline.
                            Dim str As String = "Connection timeout " & CStr(objSqlConnection.ConnectionTimeout)
                            Console.Write(str)

                            .Open()
                            .Close()
                            Return True
                        Catch
                            Return False
                        End Try
                    End With
                End Using
            Else
                Throw New Exception("One of the arguments is null or empty.")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function
#End Region

#Region "Create Table"

    ''' <summary>
    ''' Builds one CREATE TABLE batch from the schema rows and runs it with ExecuteNonQuery. Rows
    ''' that have a FieldName become column definitions; rows with an empty FieldName add only their
    ''' InitializeQuery text, which is appended after the statement. The method returns True or
    ''' throws, and it prints nothing to the console.
    ''' </summary>
    Public Shared Function CreateTable(ByVal dtSchema As GeneralTables.DatabaseSchemaDataTable, ByVal CurrentConnectionString As String) As Boolean
        Try

            Dim drSchema As GeneralTables.DatabaseSchemaRow
            Dim Query As String = String.Empty
            Dim Fields As String = String.Empty
            Dim Relations As String = String.Empty

            For Each drSchema In dtSchema.Rows
                If Not String.IsNullOrEmpty(drSchema.FieldName.ToString) Then

                    ' For a row with Name, nvarchar(50), no identity and AllowNull True, this
                    ' yields [Name] nvarchar(50) NULL. IIf evaluates both branches before choosing
                    ' one, which has no effect here because both are plain strings.
                    Dim SplitField As String = "[" & drSchema.FieldName & "] " & drSchema.SQLTypeName & " " &
                                                IIf(drSchema.IsIdentity, "IDENTITY(1,1)", String.Empty) &
                                                IIf(Not drSchema.AllowNull, "NOT NULL", "NULL")


                    ' Joins the column definitions with commas: the first is added on its own and
                    ' each later one with a leading comma.
                    Fields &= IIf(Fields.Trim <> String.Empty, ", " & SplitField, SplitField)

                    If drSchema.IsIdentity Then

                        ' Query is overwritten on each identity row, so when several rows are
                        ' identity only the last row's constraint text is kept.
                        Query = " CONSTRAINT PK_" & dtSchema.TableName & " PRIMARY KEY (" & dtSchema.TableName & "." & drSchema.FieldName.ToString.Trim() & ")"

                    End If

                Else
                    ' The InitializeQuery texts are joined directly, with no separator between
                    ' them.
                    Relations += drSchema.InitializeQuery.ToString.Trim()
                End If
            Next

            ' The final batch is CREATE TABLE, then the constraint text if there is any, then the
            ' joined InitializeQuery texts. All of it goes in one ExecuteNonQuery call, so it is a
            ' single round trip.
            Fields = "CREATE TABLE [" & dtSchema.TableName & "]( " & Fields & " ); " & IIf(Query.Trim <> String.Empty, Query, String.Empty) & Relations

            ExecuteNonQuery(Fields, CurrentConnectionString)

            Return True

        Catch ex As Exception

            ' Keeps only the message and prints nothing, unlike most methods here.
            Throw New Exception("Error in creating table: " & ex.Message)
        End Try

    End Function
#End Region

#Region "VerifyTable"
    ''' <summary>
    ''' Adds each column that is in dtSchema but not in the live table; existing columns are never
    ''' altered or dropped. All missing columns go into one ALTER TABLE ... ADD. The InitializeQuery
    ''' texts of just those columns run afterwards, in a separate batch and only if something was
    ''' added, so they can refer to the new columns. For a missing row Qty, int, AllowNull False and
    ''' DefaultValue 0, the added part is [Qty] int NOT NULL DEFAULT 0.
    ''' </summary>
    Public Shared Function VerifyTableDefinition(ByVal dtSchema As GeneralTables.DatabaseSchemaDataTable, ByVal ConnectionString As String) As Boolean
        Try
            If dtSchema IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then

                ' Reads the live columns through its own connection, outside the _CHKConnections
                ' routing, while the ALTER below goes through ExecuteNonQuery and is routed when
                ' _CHKConnections is set.
                Dim currentTable = GetTableWithNoData(dtSchema.TableName, ConnectionString)

                Dim sqlAlterTable As New System.Text.StringBuilder
                Dim sqlIniQuery As New System.Text.StringBuilder
                For Each schemaColumn As GeneralTables.DatabaseSchemaRow In dtSchema.Rows
                    ' A row is skipped when its FieldName or SQLTypeName is empty, or when the
                    ' table already has that column.
                    If Not currentTable.Columns.Contains(schemaColumn.FieldName) AndAlso Not String.IsNullOrEmpty(schemaColumn.FieldName) AndAlso Not String.IsNullOrEmpty(schemaColumn.SQLTypeName) Then
                        If Not String.IsNullOrEmpty(sqlAlterTable.ToString().Trim()) Then
                            sqlAlterTable.Append(", ")
                        End If

                        ' A NOT NULL column without a default fails on a table that already has
                        ' rows, because SQL Server has no value to put in the existing rows.
                        sqlAlterTable.Append(String.Format("[{0}] {1} {2} {3}", schemaColumn.FieldName, schemaColumn.SQLTypeName, IIf(schemaColumn.AllowNull, "NULL", "NOT NULL"), IIf(Not String.IsNullOrEmpty(schemaColumn.DefaultValue.ToString().Trim()), String.Format("DEFAULT {0}", schemaColumn.DefaultValue.ToString().Trim()), String.Empty)))

                        If Not String.IsNullOrEmpty(schemaColumn.InitializeQuery.Trim()) Then
                            sqlIniQuery.AppendLine(schemaColumn.InitializeQuery.Trim())
                        End If
                    End If
                Next

                If Not String.IsNullOrEmpty(sqlAlterTable.ToString().Trim()) Then
                    ExecuteNonQuery(String.Format("ALTER TABLE [{0}] ADD {1}", dtSchema.TableName, sqlAlterTable.ToString()), ConnectionString)
                    If Not String.IsNullOrEmpty(sqlIniQuery.ToString().Trim()) Then
                        ExecuteNonQuery(sqlIniQuery.ToString(), ConnectionString)
                    End If
                End If
            End If

            ' True is also returned when dtSchema is Nothing or ConnectionString is empty; in that
            ' case nothing is checked or changed.
            Return True

        Catch exc As Exception
            Dim msgReturn = String.Format("Error in SqlHelper.VerifyTableDefinition: {0}", exc.Message)
            Console.WriteLine(msgReturn)
            Throw New Exception(msgReturn)
        End Try
    End Function

    ''' <summary>
    ''' SELECT TOP 0 returns no rows but full result metadata, and FillSchema turns that metadata
    ''' into columns, types, constraints and keys on an empty DataTable named TempSchema. The method
    ''' opens its own connection, and a missing table surfaces as a wrapped exception.
    ''' </summary>
    Public Shared Function GetTableWithNoData(ByVal TableName As String, ByVal ConnectionString As String) As DataTable
        Dim dt As DataTable = Nothing
        Try
            dt = New DataTable("TempSchema")

            Using sqlConnection As New System.Data.SqlClient.SqlConnection(ConnectionString)
                sqlConnection.Open()

                Using cmd As New System.Data.SqlClient.SqlCommand(String.Format("SELECT TOP 0 * FROM [{0}]", EscapeSqlName(TableName)), sqlConnection)
                    Using da As New System.Data.SqlClient.SqlDataAdapter(cmd)
                        da.FillSchema(dt, System.Data.SchemaType.Mapped)
                    End Using
                End Using

                sqlConnection.Close()

            End Using

        Catch exc As Exception
            Dim msgReturn = String.Format("Error in SqlHelper.GetTableWithNoData: {0}", exc.Message)
            Console.WriteLine(msgReturn)
            Throw New Exception(msgReturn)
        End Try

        Return dt
    End Function


#End Region

#Region "CreateView"
    ''' <summary>
    ''' Creates or alters a view on the system connection. The result of OBJECT_ID is converted with
    ''' CStr and compared with the literal in the code: only an exact match selects ALTER VIEW, and
    ''' any other converted value selects CREATE VIEW. Errors go to a MessageBox and the method
    ''' returns False instead of throwing.
    ''' </summary>
    Public Shared Function CreateView(ByVal ViewName As String, ByVal ViewQuery As String) As Boolean
        Dim currentView As String
        Dim queryView As String
        Try

            currentView = CStr(ExecuteScalar("SELECT OBJECT_ID('" & EscapeSqlText(ViewName) & "', N'V')", [GLOBAL].CONFIG.SystemConnectionString))

            If currentView IsNot Nothing AndAlso currentView = "-214" Then
                queryView = "ALTER VIEW [" & EscapeSqlName(ViewName) & "]"
            Else
                queryView = "CREATE VIEW [" & EscapeSqlName(ViewName) & "]"
            End If

            ' The name and the body are joined by AS with no space after the bracket, which T-SQL
            ' accepts: view name v1 and body SELECT 1 AS X give CREATE VIEW [v1]AS SELECT 1 AS X.
            ' ViewQuery is inserted unchanged.
            ExecuteNonQuery(String.Format("{0}AS {1}", queryView, ViewQuery), [GLOBAL].CONFIG.SystemConnectionString)

            Return True

        Catch ex As Exception
            ' Shows the failing method's name and the message, then falls through to Return False.
            MessageBox.Show("SqlDbHelper.CreateView() " & ex.TargetSite.Name & " => " & ex.Message, "Error configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function
#End Region

#Region "DropView"
    ''' <summary>
    ''' Drops the view only when the same OBJECT_ID test as in CreateView matches; otherwise nothing
    ''' runs and False is returned. True means a DROP VIEW ran without error.
    ''' </summary>
    Public Shared Function DropView(ByVal ViewName As String) As Boolean
        Dim currentView As String
        Dim queryDropView As String = String.Empty
        Try
            currentView = CStr(ExecuteScalar("SELECT OBJECT_ID('" & EscapeSqlText(ViewName) & "', N'V')", [GLOBAL].CONFIG.SystemConnectionString))

            Dim doDrop As Boolean = False

            If currentView IsNot Nothing AndAlso currentView = "-214" Then
                queryDropView = "DROP VIEW [" & EscapeSqlName(ViewName) & "]"
                doDrop = True
            Else
                doDrop = False
            End If

            If doDrop Then
                ExecuteNonQuery(queryDropView, [GLOBAL].CONFIG.SystemConnectionString)
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show("SqlDbHelper.DropView() " & ex.TargetSite.Name & " => " & ex.Message, "Error configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function
#End Region

#Region "DropProcedure"
    ''' <summary>
    ''' DropProcedure
    ''' </summary>
    Public Shared Function DropProcedure(ByVal ProcedureName As String) As Boolean
        ' There is no existence check: dropping a procedure that does not exist makes
        ' ExecuteNonQuery throw, and that exception propagates, so True means the drop succeeded.
        ExecuteNonQuery(String.Format("DROP PROCEDURE [{0}]", EscapeSqlName(ProcedureName)), [GLOBAL].CONFIG.SystemConnectionString)
        Return True
    End Function
#End Region

#Region "DropFunction"
    ''' <summary>
    ''' DropFunction
    ''' </summary>
    Public Shared Function DropFunction(ByVal FunctionName As String) As Boolean
        ' Follows the same contract as DropProcedure, for functions.
        ExecuteNonQuery(String.Format("DROP FUNCTION [{0}]", EscapeSqlName(FunctionName)), [GLOBAL].CONFIG.SystemConnectionString)
        Return True
    End Function
#End Region

#Region "DropTable"

    ''' <summary>
    ''' Both statements go in one batch, and each is guarded by OBJECT_ID, so a constraint or table
    ''' that does not exist is skipped instead of raising an error. The bracket form and the literal
    ''' form of the name are escaped separately: a table named a'b] appears as [a'b]]] in DROP TABLE
    ''' and as a''b]] inside the OBJECT_ID literal. The method returns True unless ExecuteNonQuery
    ''' throws.
    ''' </summary>
    Public Shared Function DropTable(ByVal TableName As String, ByVal ConnectionString As String) As Boolean
        Dim tableSqlName As String = EscapeSqlName(TableName)
        Dim tableSqlText As String = EscapeSqlText(tableSqlName)
        Dim sqlQuery As New System.Text.StringBuilder
        sqlQuery.AppendLine(String.Format("IF OBJECT_ID('[dbo].[pk_{1}]', 'C') IS NOT NULL ALTER TABLE [{0}] DROP CONSTRAINT [pk_{0}]", tableSqlName, tableSqlText))
        sqlQuery.AppendLine(String.Format("IF OBJECT_ID('[dbo].[{1}]', 'U') IS NOT NULL DROP TABLE [{0}]", tableSqlName, tableSqlText))

        ExecuteNonQuery(sqlQuery.ToString(), ConnectionString)

        Return True
    End Function

#End Region

#Region "SelectView"

    ''' <summary>
    ''' Returns every row of a view through ExecuteDatatable with its 90-second default. It returns
    ''' Nothing when the OBJECT_ID test does not match or when an error has been shown in a
    ''' MessageBox.
    ''' </summary>
    Public Shared Function SelectView(ByVal ViewName As String) As DataTable

        Dim currentView As String
        Dim querySelectView As String = String.Empty
        Dim dtView As DataTable = Nothing

        Try
            currentView = CStr(ExecuteScalar("SELECT OBJECT_ID('" & EscapeSqlText(ViewName) & "', N'V')", [GLOBAL].CONFIG.SystemConnectionString))

            Dim executeQuery As Boolean
            If currentView IsNot Nothing AndAlso currentView = "-214" Then
                querySelectView = "SELECT * FROM [" & EscapeSqlName(ViewName) & "]"
                executeQuery = True
            Else
                executeQuery = False
            End If

            If executeQuery Then
                dtView = ExecuteDatatable(querySelectView, [GLOBAL].CONFIG.SystemConnectionString)
            End If

            Return dtView
        Catch ex As Exception
            MessageBox.Show("SqlDbHelper.SelectView() " & ex.TargetSite.Name & " => " & ex.Message, "Error configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return dtView
    End Function
#End Region

#Region "GetLogName"
    ''' <summary>
    ''' Get LogName from the given database
    ''' sp_helpfile [name of database]
    ''' </summary>
    Public Shared Function GetLogName(ByVal ConnectionString As String) As String
        Try
            ' ExecuteScalar returns the name from the first sysfiles row whose status has the
            ' tested bit set. With no such row it returns Nothing, and ToString throws
            ' NullReferenceException, which is rewrapped.
            Return ExecuteScalar("select name from dbo.sysfiles where status & 0x40 = 0x40", ConnectionString).ToString()
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.GetLogName(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function
#End Region

#Region "ShrinkLogFile"
    ''' <summary>
    ''' shrink the log file
    ''' </summary>
    Public Shared Function ShrinkLogFile(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
        ' Runs three batches in order on a connection built by BuildSQLConnectionString: set
        ' SIMPLE recovery and shrink a file, set FULL recovery, then turn on AUTO_SHRINK and
        ' shrink the database. GetLogName only decides whether the work runs; its result is not
        ' used in the statements. Each batch is a separate ExecuteNonQuery call, so if a later
        ' batch fails, the settings from earlier batches stay in place.
        Try
            Dim tempConnectionString As String = BuildSQLConnectionString(Server, User, Password, Database)

            If Not String.IsNullOrEmpty(tempConnectionString) Then
                If Not String.IsNullOrEmpty(GetLogName(tempConnectionString)) Then
                    Dim sqlStat As New System.Text.StringBuilder
                    sqlStat.AppendLine(String.Format("ALTER DATABASE [{0}] SET RECOVERY SIMPLE", EscapeSqlName(Database)))
                    sqlStat.AppendLine("DBCC SHRINKFILE (2, 100)")

                    ExecuteNonQuery(sqlStat.ToString, tempConnectionString)

                    Dim sqlStat2 As New System.Text.StringBuilder
                    sqlStat2.AppendLine(String.Format("ALTER DATABASE [{0}] SET RECOVERY FULL", EscapeSqlName(Database)))

                    ' On the direct path the recovery-model change gets 999 seconds, while the
                    ' first and third batches keep the SqlCommand default of 30 seconds.
                    ExecuteNonQuery(sqlStat2.ToString, tempConnectionString, 999)


                    Dim sqlStat3 As New System.Text.StringBuilder
                    sqlStat3.AppendLine(String.Format("ALTER DATABASE [{0}] SET AUTO_SHRINK ON", EscapeSqlName(Database)))
                    sqlStat3.AppendLine("DBCC SHRINKDATABASE (2, 100)")

                    ExecuteNonQuery(sqlStat3.ToString, tempConnectionString)

                    Return True
                Else
                    Throw New Exception("Can not get log file name.")

                End If
            Else
                Throw New Exception("Can not create connection string to connect to database.")
            End If
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ShrinkLogFile(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function

    ''' <summary>
    ''' Uses SQL authentication only when Server, User and Password all differ from String.Empty. In
    ''' VB a Nothing string compares equal to String.Empty, so Nothing also selects integrated
    ''' security. For Server srv, Database db and an empty User, the result is Data
    ''' Source=srv;Initial Catalog=db;Integrated Security=SSPI;. Values are inserted without
    ''' quoting.
    ''' </summary>
    Public Shared Function BuildSQLConnectionString(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As String
        Try
            Dim sbConnectionString As New System.Text.StringBuilder
            If Server <> String.Empty AndAlso (User <> String.Empty) AndAlso (Password <> String.Empty) Then
                sbConnectionString.AppendFormat("Data Source={0};", Server)
                sbConnectionString.AppendFormat("User ID={0};", User)
                sbConnectionString.AppendFormat("Password={0};", Password)
                sbConnectionString.AppendFormat("Initial Catalog={0}", Database)
            Else
                sbConnectionString.AppendFormat("Data Source={0};", Server)
                sbConnectionString.AppendFormat("Initial Catalog={0};", Database)
                ' The empty argument array satisfies AppendFormat; the text has no placeholders
                ' and is appended unchanged.
                sbConnectionString.AppendFormat("Integrated Security=SSPI;", New Object() {})
            End If

            Return sbConnectionString.ToString()
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error in SqlHelper.ShrinkLogFile(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)
        End Try
    End Function
#End Region

#Region "Database Create/Delete DB"

    ''' <summary>
    ''' Connects to the master catalog, because the new database cannot yet be the connection's
    ''' catalog, and issues CREATE DATABASE with the bracket-escaped name and the server's default
    ''' file settings. When _CHKConnections is set, ExecuteNonQuery routes by this connection string
    ''' instead.
    ''' </summary>
    Public Shared Function CreateDatabase(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try
            Dim ConnectionStringToCreateDatabase As String = BuildSQLConnectionString(Server, UserName, Password, "master")
            Dim sbSql As String = "create database [{0}]"

            Dim ConnectionString As String
            ConnectionString = ConnectionStringToCreateDatabase

            ExecuteNonQuery(String.Format(sbSql, EscapeSqlName(Database)), ConnectionString)

            Return True
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error en SQLHelper.CreateDatabase(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function

    ''' <summary>
    ''' The connection string names no Initial Catalog, so the login's default database is used. SQL
    ''' Server refuses to drop the database a connection is using, so that default must be a
    ''' different database. The method returns True or throws.
    ''' </summary>
    Public Shared Function DropDatabase(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try
            Dim ConnectionStringToDropDatabase As String = String.Format("Data Source={0};User ID={1};Password={2}", Server, UserName, Password)
            Dim sbSql As String = String.Format("drop database [{0}]", EscapeSqlName(Database))

            Dim ConnectionString As String
            Dim Sql As String

            ConnectionString = ConnectionStringToDropDatabase
            Sql = sbSql
            ' String.Format ignores the extra Database argument because the format contains only
            ' {0}, so Sql is unchanged.
            Sql = String.Format("{0}", Sql, Database)

            ExecuteNonQuery(Sql, ConnectionString)

            Return True
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error en SQLHelper.DropDatabase(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try

    End Function
#End Region

    Public Shared Function StoreProcedureExists(ByVal SPName As String) As Boolean
        Try

            ' Returns True only when a procedure row with that name exists; with no row,
            ' ExecuteScalar returns Nothing and CInt(Nothing) is 0. Only the name is compared,
            ' across all schemas.
            Return CInt(ExecuteScalar(String.Format("select 1 from sysobjects where xtype = 'P' and name = '{0}'", EscapeSqlText(SPName)), [GLOBAL].CONFIG.SystemConnectionString)) = 1
        Catch ex As Exception
            Dim msgReturn As String = String.Format("Error en SQLHelper.StoreProcedureExists(): {0}", ex.Message)

            Console.WriteLine(msgReturn)

            Throw New Exception(msgReturn)

        End Try
    End Function

#Region "CheckProperties"

    ''' <summary>
    ''' Check for unique column.
    ''' </summary>
    Public Shared Function ChechForUniqueColumn(ByVal TableName As String, ByVal ColumnName As String, ByVal ConnectionString As String) As Boolean
        ' Returns True when no qualifying unique index exists and False otherwise. The query
        ' counts indexes on TableName that are unique, are not auto-created statistics, and have
        ' ColumnName as the key column with the lowest column id among that index's keys; the last
        ' subquery repeats that lowest-id test. A unique index on Code alone, with ColumnName
        ' Code, gives a count of 1 and so False. Blank arguments throw straight to the caller.
        Dim RetVal As Boolean = False
        If Not String.IsNullOrEmpty(TableName) AndAlso Not String.IsNullOrEmpty(ColumnName) AndAlso (Not ConnectionString Is Nothing) AndAlso (ConnectionString.Trim <> String.Empty) Then

            Dim sqlCmd As String = "SELECT count(a.name) FROM sysindexes a inner join sysobjects b on a.id = b.id inner join sysindexkeys c on a.indid = c.indid inner join syscolumns d on d.colid = c.colid and c.id = d.id"
            sqlCmd += " where indexproperty(b.id,a.name,'IsUnique') = 1 and b.name = '" & EscapeSqlText(TableName) & "' and d.name='" & EscapeSqlText(ColumnName) & "'"
            sqlCmd += " and c.colid = (select min(colid) from sysindexkeys where indid = c.indid and id = c.id)"
            sqlCmd += " and indexproperty(b.id,a.name,'IsAutoStatistics') = 0 and (select count(*) from sysindexkeys"
            sqlCmd += " where id = c.id and indid = c.indid and colid <= c.colid and c.colid <> colid) = 0"

            If CInt(ExecuteScalar(sqlCmd, ConnectionString)) = 0 Then
                RetVal = True
            End If
        Else
            Throw New Exception("One of the arguments is null or empty.")
        End If

        Return RetVal
    End Function

#End Region

#Region "CheckBackUp"

    ''' <summary>
    ''' Get the BakFile information
    ''' </summary>
    Public Shared Function InfoBackUpToRestore(ByVal BakFile As String, ByVal ConnectionString As String) As DataTable
        ' RESTORE HEADERONLY lists the backup sets in the file, one row each, without restoring
        ' anything. The path is read on the database server's file system, not the caller's.
        Dim Query As String = "RESTORE HeaderOnly FROM DISK='" & EscapeSqlText(BakFile) & "'"

        ' Return the DATA

        Return ExecuteDatatable(Query, ConnectionString)
    End Function

    ''' <summary>
    ''' Reads LogicalName from the first two rows of dtBackUpInfo, treating row 0 as the data file
    ''' and row 1 as the log file; fewer rows or no LogicalName column make it throw before any SQL
    ''' runs. Each file is moved to RestorePath plus the new name with .mdf or .ldf: if
    ''' Funciones.mod_path_ returns C:\Data\ and the name is Shop, the files become C:\Data\Shop.mdf
    ''' and C:\Data\Shop.ldf. WITH REPLACE overwrites an existing database of that name.
    ''' </summary>
    Public Shared Function RestoreDatabase(ByVal NewDataBaseName As String, ByVal BakFile As String, ByVal RestorePath As String, ByVal dtBackUpInfo As DataTable, ByVal ConnectionString As String) As Boolean


        Dim BakDataFileName As String = dtBackUpInfo.Rows(0)("LogicalName").ToString().Trim()
        Dim BakDataFileLogName As String = dtBackUpInfo.Rows(1)("LogicalName").ToString().Trim()

        RestorePath = Funciones.mod_path_(RestorePath)

        Dim Query As String = "RESTORE DATABASE [" & EscapeSqlName(NewDataBaseName) & "] FROM  disk = '" & EscapeSqlText(BakFile) & "' WITH REPLACE,  MOVE '" & EscapeSqlText(BakDataFileName) & "' TO " &
                              "'" & EscapeSqlText(RestorePath & NewDataBaseName) & ".mdf'" & "," & " MOVE '" & EscapeSqlText(BakDataFileLogName) & "' TO " & "'" & EscapeSqlText(RestorePath & NewDataBaseName) & ".ldf'"

        ' The 999-second timeout applies on the direct path.
        ExecuteNonQuery(Query, ConnectionString, 999)

        Return True
    End Function
#End Region

#Region "BackupDatabase"


    Public Shared Function BackupDatabase(ByVal Database As String, ByVal BackupFileFullName As String, ByVal ConnectionString As String) As Boolean
        ' WITH INIT overwrites any backup sets already in the file. The timeout argument 0 means
        ' no limit on the direct path and the 30-second default when routed.
        ExecuteNonQuery(String.Format("Backup database [{0}] To disk = '{1}' With INIT, NAME = 'Full Database Backup', NOSKIP, NOFORMAT", EscapeSqlName(Database), EscapeSqlText(BackupFileFullName)), ConnectionString, 0)
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Takes the path of master's primary file from sysdatabases and returns its folder:
    ''' C:\SQL\DATA\master.mdf gives C:\SQL\DATA. FileInfo only parses the string, so this is a path
    ''' on the database server and need not exist on this machine. An empty string is returned when
    ''' no row comes back.
    ''' </summary>
    Public Shared Function GetSQLDataDirectory(ByVal MasterConnectionString As String) As String
        Dim vResult As String = String.Empty
        Dim vDt As DataTable = ExecuteDatatable("select filename from sysdatabases where name='master'", MasterConnectionString)
        If vDt IsNot Nothing Then
            If vDt.Rows.Count > 0 Then
                Dim MasterFilename As String = vDt.Rows(0)("filename").ToString.Trim
                Dim fi As New System.IO.FileInfo(MasterFilename)
                vResult = fi.DirectoryName
            End If
        End If
        Return vResult
    End Function

    ''' <summary>
    ''' Builds a SELECT from its parts. A Fields list that is Nothing or empty gives *, blank
    ''' entries are skipped, and if every entry is blank the result is Nothing; an empty TableName
    ''' also gives Nothing. Fields Id, blank and Name, table Clients and filter Id &gt; 5 give
    ''' SELECT Id, Name FROM Clients  WHERE Id &gt; 5, with two spaces before WHERE. Names and the
    ''' filter are inserted without escaping.
    ''' </summary>
    Public Shared Function GetSelectStatement(ByVal Fields As List(Of String), ByVal TableName As String, ByVal FilterString As String) As String
        Dim RetVal As String = Nothing
        If Not String.IsNullOrEmpty(TableName) Then
            Dim Campos As String = String.Empty
            If Fields IsNot Nothing Then
                If Fields.Count > 0 Then
                    For Each s As String In Fields
                        If (s IsNot Nothing) AndAlso (s.Trim <> String.Empty) Then
                            Campos &= IIf(Campos.Trim <> String.Empty, ", " & s, s)
                        End If
                    Next
                Else
                    Campos = "*"
                End If
            Else
                Campos = "*"
            End If

            If Not String.IsNullOrEmpty(Campos) Then
                RetVal = String.Format("SELECT {0} FROM {1} {2}", Campos, TableName, IIf(FilterString IsNot Nothing AndAlso FilterString.Trim() <> String.Empty, " WHERE " & FilterString, String.Empty))
            End If
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Lists the database names that match the LIKE prefix on the system connection. When none
    ''' match it returns Nothing, not an empty list, and errors are rethrown with only their
    ''' message.
    ''' </summary>
    Public Shared Function GetAllDataBsesFrominstance() As List(Of String)
        Try
            Dim dt As DataTable = ExecuteDatatable("select name from sysdatabases where name like 'StepInto%'", [GLOBAL].CONFIG.SystemConnectionString)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim DBs As New List(Of String)
                    For Each dr As DataRow In dt.Rows
                        DBs.Add(dr(0).ToString)
                    Next
                    Return DBs
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads syscolumns.prec for the column, limited by the join to columns of type nvarchar. For
    ''' other types, or a column that does not exist, no row comes back and the result is 0, the
    ''' Double default.
    ''' </summary>
    Public Shared Function GetDBFieldLength(ByVal Tablename As String, ByVal FieldName As String, ByVal ConnectionString As String) As Double
        Dim RetVal As Double
        Dim tmpString = ExecuteScalar(String.Format("select sys.syscolumns.prec from sys.syscolumns inner join sys.systypes on sys.syscolumns.xtype = sys.systypes.xtype where sys.syscolumns.id=object_id(N'{0}') and sys.syscolumns.name='{1}' and sys.systypes.name='nvarchar'", EscapeSqlText(Tablename), EscapeSqlText(FieldName)), ConnectionString)
        If tmpString IsNot Nothing AndAlso IsNumeric(tmpString) Then
            RetVal = CDbl(tmpString)
        End If
        Return RetVal
    End Function

    Public Shared Function ResizeCharacterDBField(ByVal Tablename As String, ByVal FieldName As String, ByVal CharacterLength As Integer, ByVal ConnectionString As String) As Boolean
        ' The format arguments are used out of order: {1} is the table, {2} the column and {0} the
        ' length, so Clients, Name and 100 give alter table [Clients] alter column [Name]
        ' nvarchar(100).
        ExecuteNonQuery(String.Format("alter table [{1}] alter column [{2}] nvarchar({0})", CharacterLength, EscapeSqlName(Tablename), EscapeSqlName(FieldName)), ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Returns True or False and never throws. When VerifyFormatOfAddress accepts Server, the part
    ''' before any backslash is pinged, so srv\INST pings srv, and Timeout seconds are converted to
    ''' milliseconds (5 becomes 5000); a non-success status or a ping exception gives False. When
    ''' the format check fails, the result comes from VerifyDatabaseConnection on
    ''' PassConnectionString, and the exception it throws for a blank string is also turned into
    ''' False.
    ''' </summary>
    Public Shared Function IsHostAvailable(Server As String, Optional ByVal Timeout As Integer = 5) As Boolean
        Try
            If VerifyFormatOfAddress(Server) Then
                Dim hp() As String = Server.Split("\"c)

                Using p As New System.Net.NetworkInformation.Ping
                    Dim Timeoutms As Integer = Timeout * 1000
                    ' Timeout specified in seconds, converted to milliseconds

                    Dim PingReplay As System.Net.NetworkInformation.PingReply = p.Send(hp(0), Timeoutms)

                    If Not PingReplay Is Nothing Then
                        If PingReplay.Status <> System.Net.NetworkInformation.IPStatus.Success Then
                            Throw New Exception("Error configuration")
                        End If
                    Else
                        Throw New Exception("No reply from server")
                    End If
                End Using

            Else
                Return VerifyDatabaseConnection([GLOBAL].CONFIG.PassConnectionString)
            End If

            Return True
        Catch
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Accepts the three local names in the first test, any text that parses as an IP address, or a
    ''' name that DNS resolves to at least one address. DNS failures and a Nothing argument end in
    ''' the Catch and give False.
    ''' </summary>
    Private Shared Function VerifyFormatOfAddress(ByVal ipaddress As String) As Boolean
        Try
            Dim hp() As String = ipaddress.Split("\"c)

            If hp(0) = "127.0.0.1" OrElse hp(0) = "(local)" Or hp(0) = "HOME" Then
                ipaddress = "HOME"
                Return True
            End If

            Dim hostnames() As Net.IPAddress
            Dim ip As Net.IPAddress
            If Net.IPAddress.TryParse(hp(0), ip) Then
                Return True
            Else

                hostnames = Net.Dns.GetHostAddresses(hp(0))
                If (hostnames IsNot Nothing) AndAlso (hostnames.Length > 0) Then
                    Dim tmpIp As String = hostnames(0).ToString()
                    ipaddress = tmpIp
                    Return True
                Else
                    Return False
                End If
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the latest backup_finish_date recorded in msdb for dbName, limited by the
    ''' device_type filter. When no row matches, MAX returns NULL, which arrives as DBNull.Value,
    ''' and the result is Date.MinValue. Any exception also gives Date.MinValue, the same result as
    ''' when no backup exists.
    ''' </summary>
    Public Shared Function VerifyLastBackup(ByVal dbName As String) As DateTime
        Try
            Dim lastBackupDate As Object = ExecuteScalar(String.Format("select max(backup_finish_date) from msdb.dbo.backupset where database_name = '{0}' AND backup_set_id IN (Select backup_set_id from msdb.dbo.backupmediafamily where device_type = '2')", EscapeSqlText(dbName)), [GLOBAL].CONFIG.SystemConnectionString)
            If lastBackupDate Is DBNull.Value Then
                Return Date.MinValue
            Else
                Return Convert.ToDateTime(lastBackupDate)
            End If
        Catch
            Return Date.MinValue
        End Try
    End Function
End Class
End Namespace
