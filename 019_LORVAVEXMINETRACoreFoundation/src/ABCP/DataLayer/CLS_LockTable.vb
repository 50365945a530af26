' Keeps a login retry counter per MAC in a SQL table named LockTable, using whichever connection
' string the global configuration selects on each call. Callers can check that the table exists,
' read a MAC's count, add one to it, or set it to zero. Increase and reset first look for a row
' for that MAC and insert one when none is found, starting at 1 or 0. Every database method
' rewraps any failure in a new Exception whose message is a Spanish context text followed by the
' inner message. No state is kept between calls.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace ABCP.DataLayer
    Public Class CLS_LockTable


        ''' <summary>
        ''' Returns True only when INFORMATION_SCHEMA lists a table named exactly LockTable. Only
        ''' TABLE_NAME is filtered, so a table with that name in any schema counts.
        ''' </summary>
        Public Shared Function ExitsTable() As Boolean
            Try
                Dim ConnectionString As String = GetDbConnect()
                If (Not String.IsNullOrEmpty(ConnectionString)) Then
                    Dim SQL As New StringBuilder("")
                    SQL.AppendLine()
                    SQL.AppendLine("SELECT CASE WHEN EXISTS(")
                    SQL.AppendLine("   SELECT * FROM INFORMATION_SCHEMA.TABLES AS t ")
                    SQL.AppendLine("   WHERE t.TABLE_NAME  = 'LockTable'")
                    SQL.AppendLine(") THEN cast(1 as BIT) ELSE cast(0 as BIT) END")

                    ' The BIT scalar comes back as an Object and is converted to Boolean on
                    ' return.
                    Return SqlHelper.ExecuteScalar(SQL.ToString(), ConnectionString)
                Else
                    ' This Throw sits inside the Try, so the Catch below rewraps it. The caller
                    ' then sees "Error al realizar consulta" joined to this text with no space
                    ' between them.
                    Throw New Exception("No se ha podido inicializar la conexion de consulta")
                End If
            Catch ex As Exception
                Throw New Exception("Error al realizar consulta" & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns Retries from the first row matching the MAC, or 0 when no row matches. A MAC
        ''' never recorded therefore reads the same as one that was reset.
        ''' </summary>
        Public Shared Function GetLoginRetries(ByVal MAC As String) As Integer
            Try
                Dim ConnectionString As String = GetDbConnect()
                If (Not String.IsNullOrEmpty(ConnectionString)) Then
                    Dim dtRetries As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT Retries FROM LockTable where MAC = '{0}'", EscapeSqlText(MAC)), ConnectionString)
                    If dtRetries IsNot Nothing AndAlso dtRetries.Rows.Count > 0 Then
                        ' A DBNull in Retries would fail this conversion and surface as the
                        ' wrapped exception below.
                        Dim Retries As Integer = dtRetries.Rows(0).Item("Retries")
                        Return Retries
                    Else
                        Return 0
                    End If
                Else
                    Throw New Exception("No se ha podido inicializar la conexion de consulta")
                End If
            Catch ex As Exception
                Throw New Exception("Error al realizar consulta" & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Used by the increase and reset methods to choose between an UPDATE and an INSERT for the
        ''' MAC.
        ''' </summary>
        Private Shared Function ExistsRegister(ByVal MAC As String) As Boolean
            Try
                Dim ConnectionString As String = GetDbConnect()
                If (Not String.IsNullOrEmpty(ConnectionString)) Then
                    Dim dtMAC As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT MAC FROM LockTable where MAC = '{0}'", EscapeSqlText(MAC)), ConnectionString)
                    If dtMAC IsNot Nothing AndAlso dtMAC.Rows.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Throw New Exception("No se ha podido inicializar la conexion de consulta")
                End If
            Catch ex As Exception
                Throw New Exception("Error al realizar consulta" & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Retries is written as a bare integer, and MAC and Info_Equipo are written as quoted
        ''' literals. Returns True when at least one row was inserted.
        ''' </summary>
        Private Shared Function InsertRegisterLockTable(ByVal MAC As String, ByVal Info_Equipo As String, ByVal Retries As Integer) As Boolean
            Try
                Dim ConnectionString As String = GetDbConnect()
                If (Not String.IsNullOrEmpty(ConnectionString)) Then
                    Dim RowsAffected As Integer = SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO LockTable (RETRIES,MAC,INFO_EQUIPO) VALUES ({0},'{1}','{2}')", Retries, EscapeSqlText(MAC), EscapeSqlText(Info_Equipo)), ConnectionString)
                    If RowsAffected > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Throw New Exception("No se ha podido inicializar la conexion de consulta")
                End If
            Catch ex As Exception
                Throw New Exception("Error al insertar el registro en la tabla de bloqueo " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' A MAC with Retries 2 ends at 3. An unknown MAC gets a new row with Retries 1.
        ''' Info_Equipo is written only on the insert path, so existing rows keep their stored
        ''' value.
        ''' </summary>
        Public Shared Function IncreaseLoginRetries(ByVal MAC As String, ByVal Info_Equipo As String) As Boolean
            Try
                Dim ConnectionString As String = GetDbConnect()
                If (Not String.IsNullOrEmpty(ConnectionString)) Then
                    Dim ExistsReg As Boolean = ExistsRegister(MAC)
                    If ExistsReg Then
                        ' Every row with this MAC is incremented, so RowsAffected > 0 means at
                        ' least one row matched.
                        Dim RowsAffected As Integer = SqlHelper.ExecuteNonQuery(String.Format("UPDATE LockTable SET Retries = Retries + 1 WHERE Mac = '{0}'", EscapeSqlText(MAC)), ConnectionString)
                        If RowsAffected > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        ' Here RowsAffected holds the insert helper's Boolean result, not a row
                        ' count.
                        Dim RowsAffected As Boolean = InsertRegisterLockTable(MAC, Info_Equipo, 1)
                        If RowsAffected Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    Throw New Exception("No se ha podido inicializar la conexion de consulta")
                End If
            Catch ex As Exception
                Throw New Exception("Error al actualizar el registro en la tabla de bloqueo " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Sets every matching row to 0, or inserts a row with 0 for an unknown MAC, so a
        ''' successful call always leaves the MAC with a row. As with increase, Info_Equipo is used
        ''' only when inserting.
        ''' </summary>
        Public Shared Function ResetLoginRetries(ByVal MAC As String, ByVal Info_Equipo As String) As Boolean
            Try
                Dim ConnectionString As String = GetDbConnect()
                If (Not String.IsNullOrEmpty(ConnectionString)) Then
                    Dim ExistsReg As Boolean = ExistsRegister(MAC)
                    If ExistsReg Then
                        Dim RowsAffected As Integer = SqlHelper.ExecuteNonQuery(String.Format("UPDATE LockTable SET Retries = 0 WHERE Mac = '{0}'", EscapeSqlText(MAC)), ConnectionString)
                        If RowsAffected > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Dim RowsAffected As Boolean = InsertRegisterLockTable(MAC, Info_Equipo, 0)
                        If RowsAffected Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    Throw New Exception("No se ha podido inicializar la conexion de consulta")
                End If
            Catch ex As Exception
                Throw New Exception("Error al actualizar el registro en la tabla de bloqueo " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The flag is read on every call, so changing it affects the next query. A null or empty
        ''' result makes each caller throw its connection message.
        ''' </summary>
        Private Shared Function GetDbConnect() As String
            If [GLOBAL].LoadFromDbMinetra Then
                Return [GLOBAL].CONFIG_CORP.DbMinetraConnectionString
            Else
                Return [GLOBAL].CONFIG.CONN_STRING_PASS
            End If
        End Function

        ''' <summary>
        ''' Doubles single quotes so a value fits inside a quoted SQL literal, for example O'Neil
        ''' becomes O''Neil. Nothing is returned as Nothing, which String.Format renders as empty,
        ''' so a Nothing MAC compares against ''.
        ''' </summary>
        Private Shared Function EscapeSqlText(ByVal Value As String) As String
            If Value Is Nothing Then
                Return Nothing
            End If
            Return Value.Replace("'", "''")
        End Function


    End Class
End Namespace
