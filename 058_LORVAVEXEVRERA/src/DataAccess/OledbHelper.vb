' Shared helpers run OLE DB queries and report failures in a Windows Forms message box instead of
' throwing. Each operation has two overloads. The connection-string overload opens a new
' connection, delegates to the connection overload and disposes the connection in Finally. The
' connection overload uses the connection it is given and leaves that connection's lifetime to the
' caller. On error the datatable and scalar functions return Nothing and the non-query functions
' return -1.
Imports System.Data.OleDb
Imports System.Windows.Forms


Namespace DataAccess

Public Class OledbHelper
    Public Shared Function ExecutaDatatable_(ByVal strconn As String, ByVal sql As String) As DataTable
        ExecutaDatatable_ = Nothing
        Dim obj_cnn As New OleDbConnection(strconn)

        Try
            obj_cnn.Open()
            ExecutaDatatable_ = ExecutaDatatable_(obj_cnn, sql)
        Catch exc As Exception
            ' This is reached only when Open fails, because the inner overload catches and reports
            ' its own errors and returns Nothing.
            MessageBox.Show(Chr(34) & "Erro ao obter datatable: " & Chr(34) & exc.Message)
        Finally
            obj_cnn.Dispose()
        End Try

    End Function

    Public Shared Function ExecutaDatatable_(ByVal cn As OleDbConnection, ByVal sql As String) As DataTable
        ExecutaDatatable_ = Nothing

        Dim dtaDataTable As New DataTable

        Try
            Dim daDataAdapter As New OleDbDataAdapter(sql, cn)
            ' Fill opens and closes a closed connection by itself. If Fill throws, the result
            ' stays Nothing rather than a partly filled table, because the assignment comes after
            ' it.
            daDataAdapter.Fill(dtaDataTable)
            ExecutaDatatable_ = dtaDataTable

        Catch exc As Exception
            System.Windows.Forms.MessageBox.Show(String.Format("Erro ao obter Datatable: {0}", exc.Message))
        End Try

    End Function

    ''' <summary>
    ''' Returns -1 when the statement fails and also when Open fails.
    ''' </summary>
    Public Shared Function ExecutaNoQuery_(ByVal strconn As String, ByVal sql As String) As Integer

        Dim obj_cnn As New OleDbConnection(strconn)

        Try
            obj_cnn.Open()
            ' A failing statement is reported inside the inner overload, so each failure shows a
            ' single message box.
            ExecutaNoQuery_ = ExecutaNoQuery_(obj_cnn, sql)
        Catch exc As Exception
            MessageBox.Show("Erro ao executar query: " & exc.Message)
            ExecutaNoQuery_ = -1
        Finally
            obj_cnn.Dispose()
        End Try

    End Function

    Public Shared Function ExecutaNoQuery_(ByVal cn As OleDbConnection, ByVal sql As String) As Integer

        Dim obj_cmd As New OleDbCommand

        Try
            obj_cmd.Connection = cn
            obj_cmd.CommandText = sql
            ' ExecuteNonQuery needs an open connection, unlike Fill. Providers may also return -1
            ' for statements that affect no counted rows, so -1 by itself does not mean an error
            ' occurred.
            ExecutaNoQuery_ = obj_cmd.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show("Erro ao executar query: " & exc.Message)
            ExecutaNoQuery_ = -1
        End Try

    End Function

    Public Shared Function ExecutaScalar_(ByVal strconn As String, ByVal sql As String) As Object
        ExecutaScalar_ = Nothing
        Dim obj_cnn As New OleDbConnection(strconn)

        Try
            obj_cnn.Open()
            ExecutaScalar_ = ExecutaScalar_(obj_cnn, sql)
        Catch exc As Exception
            MessageBox.Show("Erro ao executar scalar: " & exc.Message)
        Finally
            obj_cnn.Dispose()
        End Try

    End Function

    Public Shared Function ExecutaScalar_(ByVal cn As OleDbConnection, ByVal sql As String) As Object
        ExecutaScalar_ = Nothing
        Try
            ' ExecuteScalar returns the first column of the first row. An empty result gives
            ' Nothing, the same value this function returns on error.
            ExecutaScalar_ = (New OleDbCommand(sql, cn)).ExecuteScalar()
        Catch exc As Exception
            MessageBox.Show("Erro ao executar scalar: " & exc.Message)
        End Try
    End Function

End Class

End Namespace
