''' <summary>
''' Stores and reads per-user report permissions in the Report table of the database given by
''' GLOBAL.CONFIG.EstuderConnectionString. SaveUserTree starts from the tree's first root node,
''' whose own state is never written, and walks its descendants depth-first, opening a new
''' connection at each level. For every node it deletes and reinserts the row for the user's
''' Iniciales and the node Tag wrapped in parentheses, with HasPermission set to 1 when checked and
''' 0 otherwise; for example, Tag R01 becomes (R01). Errors are shown and swallowed.
''' LoadPermissionTable returns every row for the trimmed login, or Nothing after an error.
''' </summary>
Public Class TreeNodePermissionWriter

    Public Shared Sub SaveUserTree(oUsuario As LORVAVEX.EVRERA.Classes.CLS_USUARIO, oTree As Windows.Forms.TreeView)
        Try
            LoadPermisosDB_Tree(oUsuario.Iniciales, oTree.Nodes(0))
        Catch ex As Exception
            MessageBox.Show("Error al cargar el TreeView" + ex.Message)
        End Try
    End Sub
    Private Shared Sub LoadPermisosDB_Tree(login As String, nodo As Windows.Forms.TreeNode)
        Dim oNode As Windows.Forms.TreeNode


        Dim cmd As System.Data.SqlClient.SqlCommand = Nothing
        Dim sconn As System.Data.SqlClient.SqlConnection = Nothing
        Try
            sconn = New SqlClient.SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)
            sconn.Open()

            cmd = New SqlClient.SqlCommand
            cmd.Connection = sconn
            cmd.CommandType = Data.CommandType.Text

            For Each oNode In nodo.Nodes
                Dim sql As String = "Delete From Report WHERE Login = '" + login.Trim.Replace("'", "''") + "' AND ReportCode = '(" & oNode.Tag.ToString.Replace("'", "''") & ")' " _
                & vbCrLf & " Insert Into Report (Login,ReportCode,HasPermission) Values ('" + login.Trim.Replace("'", "''") + "','(" & oNode.Tag.ToString.Replace("'", "''") & ")'," & IIf(oNode.Checked, 1, 0) & ")" _
                & ResourceStrings.GetString(589866805) & ResourceStrings.GetString(589866826) & ResourceStrings.GetString(589866846) & ResourceStrings.GetString(589866833) & IIf(oNode.Checked, 1, 0) _
                & ResourceStrings.GetString(589866883) & login.Trim.Replace("'", "''") & "' AND ReportCode = '(" & oNode.Tag.ToString.Replace("'", "''") & ")" & ResourceStrings.GetString(589866924)

                cmd.CommandText = sql
                cmd.ExecuteNonQuery()

                LoadPermisosDB_Tree(login, oNode)

            Next
        Catch ex As Exception
            MessageBox.Show("Error al actualizar permiso de acceso" + ex.Message)
        Finally
            If sconn IsNot Nothing Then sconn.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
            If sconn IsNot Nothing Then sconn.Dispose()
        End Try
    End Sub

    Public Shared Function LoadPermissionTable(usuario As String) As DataTable
        Dim cmd As System.Data.SqlClient.SqlCommand = Nothing
        Dim adap As System.Data.SqlClient.SqlDataAdapter = Nothing
        Dim tb As New DataTable
        Dim sconn As System.Data.SqlClient.SqlConnection = Nothing
        Dim dt As DataTable = Nothing
        Try
            Dim sql As String = "Select * From Report WHERE Login = @Login"

            sconn = New SqlClient.SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)
            sconn.Open()

            cmd = New SqlClient.SqlCommand
            cmd.Connection = sconn
            cmd.CommandType = Data.CommandType.Text
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@Login", usuario.Trim)
            adap = New SqlClient.SqlDataAdapter(cmd)
            adap.Fill(tb)
            dt = tb
        Catch ex As Exception
            MessageBox.Show("Error al leer listado de REPORTES " + ex.Message)
        Finally
            If adap IsNot Nothing Then adap.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
            If sconn IsNot Nothing Then sconn.Dispose()
        End Try
        Return dt
    End Function

End Class
