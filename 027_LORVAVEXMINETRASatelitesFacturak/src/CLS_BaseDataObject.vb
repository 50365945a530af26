' Runs SQL Server commands for derived data-access classes and returns an affected-row count, a
' single value or a filled DataTable. The connection string is read from the global configuration
' when the object is built. Each execute method first asks SqlHelper for a connection and
' transaction pair to join. If none is available, it opens its own connection and closes it in
' Finally. Named parameters are bound through CreateParameters before the command runs.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer

Public Class CLS_BaseDataObject
    ''' <summary>
    ''' ConnectionString stays Nothing when the global config is missing or holds an empty string,
    ''' so callers must set the property before executing anything.
    ''' </summary>
    Public Sub New()
        If (LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.ToString
        End If
    End Sub

    Public Property ConnectionString As String

    ''' <summary>
    ''' Returns the row count reported by SqlCommand.ExecuteNonQuery, with a 120-second timeout;
    ''' pass Nothing for ParamNames to run without parameters.
    ''' </summary>
    Function ExecuteNonQuery(ByVal CommandText As String, ByVal ParamNames As String(), ByVal ParamValues As Object()) As Integer
        ExecuteNonQuery = 0

        Dim con As SqlClient.SqlConnection
        Dim cmd As SqlClient.SqlCommand
        Dim ownsCon As Boolean = False

        ' When SqlHelper returns a pair for this connection string, Item1 is the connection and
        ' Item2 the transaction the command joins; ownsCon stays False so Finally leaves that
        ' connection open for its owner.
        If Not SqlHelper.CHKConnections Is Nothing Then
            Dim cons = SqlHelper.GetCHKConnections(Me.ConnectionString)
            If Not cons Is Nothing Then
                con = cons.Item1
                cmd = New SqlClient.SqlCommand(CommandText, cons.Item1, cons.Item2)
            Else
                con = New SqlClient.SqlConnection(Me.ConnectionString)
                ownsCon = True
                con.Open()
                cmd = New SqlClient.SqlCommand(CommandText, con)
            End If
        Else
            con = New SqlClient.SqlConnection(Me.ConnectionString)
            ownsCon = True
            con.Open()
            cmd = New SqlClient.SqlCommand(CommandText, con)
        End If

        Try
            cmd.CommandTimeout = 120
            If Not ParamNames Is Nothing Then
                CreateParameters(cmd, ParamNames, ParamValues)
            End If

            ExecuteNonQuery = cmd.ExecuteNonQuery()
        Finally
            ' Only a connection opened by this method is closed and disposed; the command is
            ' always disposed.
            If ownsCon Then
                con.Close()
                If (Not con Is Nothing) Then
                    con.Dispose()
                End If
            End If

            If (Not cmd Is Nothing) Then
                cmd.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Uses the same connection choice as ExecuteNonQuery; returns the first column of the first
    ''' row, or Nothing when the query yields no rows.
    ''' </summary>
    Function ExecuteScalar(ByVal CommandText As String, Optional ByVal ParamNames As String() = Nothing, Optional ByVal ParamValues As Object() = Nothing) As Object
        ExecuteScalar = Nothing

        Dim con As SqlClient.SqlConnection
        Dim cmd As SqlClient.SqlCommand
        Dim ownsCon As Boolean = False

        If Not SqlHelper.CHKConnections Is Nothing Then
            Dim cons = SqlHelper.GetCHKConnections(Me.ConnectionString)
            If Not cons Is Nothing Then
                con = cons.Item1
                cmd = New SqlClient.SqlCommand(CommandText, cons.Item1, cons.Item2)
            Else
                con = New SqlClient.SqlConnection(Me.ConnectionString)
                ownsCon = True
                con.Open()
                cmd = New SqlClient.SqlCommand(CommandText, con)
            End If
        Else
            con = New SqlClient.SqlConnection(Me.ConnectionString)
            ownsCon = True
            con.Open()
            cmd = New SqlClient.SqlCommand(CommandText, con)
        End If

        Try
            cmd.CommandTimeout = 120
            If Not ParamNames Is Nothing Then
                CreateParameters(cmd, ParamNames, ParamValues)
            End If

            ExecuteScalar = cmd.ExecuteScalar()
        Finally
            If ownsCon Then
                con.Close()
                If (Not con Is Nothing) Then
                    con.Dispose()
                End If
            End If

            If (Not cmd Is Nothing) Then
                cmd.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Uses a longer 480-second timeout; the adapter fills Result, so a query with no rows returns
    ''' an empty table with its columns rather than Nothing.
    ''' </summary>
    Function ExecuteDatatable(ByVal CommandText As String, Optional ByVal ParamNames As String() = Nothing, Optional ByVal ParamValues As Object() = Nothing) As DataTable
        Dim Result = New DataTable

        Dim con As SqlClient.SqlConnection
        Dim cmd As SqlClient.SqlCommand
        Dim ownsCon As Boolean = False
        Dim da As SqlClient.SqlDataAdapter = Nothing

        If Not SqlHelper.CHKConnections Is Nothing Then
            Dim cons = SqlHelper.GetCHKConnections(Me.ConnectionString)
            If Not cons Is Nothing Then
                con = cons.Item1
                cmd = New SqlClient.SqlCommand(CommandText, cons.Item1, cons.Item2)
            Else
                con = New SqlClient.SqlConnection(Me.ConnectionString)
                ownsCon = True
                con.Open()
                cmd = New SqlClient.SqlCommand(CommandText, con)
            End If
        Else
            con = New SqlClient.SqlConnection(Me.ConnectionString)
            ownsCon = True
            con.Open()
            cmd = New SqlClient.SqlCommand(CommandText, con)
        End If

        Try
            cmd.CommandTimeout = 480
            If Not ParamNames Is Nothing Then
                CreateParameters(cmd, ParamNames, ParamValues)
            End If

            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(Result)
        Finally
            If ownsCon Then
                con.Close()
                If (Not con Is Nothing) Then
                    con.Dispose()
                End If
            End If

            If (Not cmd Is Nothing) Then
                cmd.Dispose()
            End If

            If (Not da Is Nothing) Then
                da.Dispose()
            End If
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Binds values by position through AddWithValue, so each parameter type is inferred from its
    ''' value. If the two arrays differ in length, for example 2 names and 3 values, nothing is
    ''' added and the command runs unparameterized. ParamValues must not be Nothing when ParamNames
    ''' is given, because its Length is read.
    ''' </summary>
    Private Sub CreateParameters(cmd As SqlClient.SqlCommand, ParamNames As String(), ParamValues As Object())
        If ParamNames.Length = ParamValues.Length Then
            For index = 0 To ParamNames.Length - 1
                cmd.Parameters().AddWithValue(ParamNames(index), ParamValues(index))
            Next
        End If
    End Sub
End Class
