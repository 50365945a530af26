' Shows the comment history of one quotation and lets the user add a new comment to it. On load it
' reads the quotationsLog rows whose qID equals qFolio, in logID order, and writes them as a
' numbered text block into txtHisto. Saving inserts one row with the server's current time,
' userInitials and the trimmed text, then closes the form. The caller must set qFolio and
' userInitials before the form loads or saves.
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient

Namespace Forms
Public Class Comment
        Public qFolio As Integer
        Public userInitials As String
        Dim myHis As String

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dispose()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveInfo()
    End Sub

    Private Sub SaveInfo()
        ' Single quotes are doubled so the initials and comment stay inside their SQL string
        ' literals; the trailing select @@ROWCOUNT makes ExecuteScalar return the inserted row
        ' count.
        Dim sqlInsert = "insert into quotationsLog(qID,logDate,logUser,logComment) values(" & qFolio & ", getdate(), '" & Replace(userInitials, "'", "''") & "', '" & Replace(txtAdd.Text.Trim, "'", "''") & "'); select @@ROWCOUNT"

        Try
            Cursor = Cursors.WaitCursor
            If CInt(SqlHelper.ExecuteScalar(sqlInsert, [GLOBAL].CONFIG.CONN_STRING_PASS)) > 0 Then
                MessageBox.Show("Successfully inserted")
            End If
            ' The form closes after any run without an exception, even when the count is zero; on
            ' an error it stays open and keeps the typed text.
            Dispose()
        Catch ex As Exception
            MessageBox.Show("There has been an error adding the record" & ex.Message, "Oops!")
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub Comment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myHis = GetHistoLog()
        txtHisto.Text = myHis
    End Sub

    Private Function GetHistoLog() As String
        Dim dt As New DataTable
        Dim i As Integer
        Dim add As String = String.Empty
        Dim ahis As String = String.Empty
        Dim sql = "select logDate,logComment, logUser from quotationsLog where qID=" & qFolio & " order by logID"

        Try
            Dim comm As New SqlDataAdapter(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
            comm.Fill(dt)

            ' The counter starts at 1 so displayed numbers begin at 1, hence the i - 1 row index;
            ' with no rows the history stays empty.
            For i = 1 To dt.Rows.Count
                add = add & " Comment: " & i & vbCrLf
                add = add & " " & dt.Rows(i - 1)("logComment").ToString.Trim & " - " & Format(dt.Rows(i - 1)("logDate"), "MMM dd, yyyy") & vbCrLf
                add = add & " Entered by: " & dt.Rows(i - 1)("logUser").ToString.Trim & vbCrLf & vbCrLf
            Next i
            ' ahis is only assigned after the whole loop succeeds, so on an error an empty history
            ' is returned.
            ahis = add
        Catch ex As Exception
            MessageBox.Show("Error loading Comments " & ex.Message)
        End Try
        Return ahis
    End Function

    Private Sub Comment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.Dispose()
        End If
    End Sub
End Class
End Namespace
