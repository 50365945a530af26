Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
    ''' <summary>
    ''' Shows the user's messages not yet delivered (TR_MENSAJE) and marks them delivered.
    ''' </summary>
    Public Class Mensajes
        Inherits Form

        Private ReadOnly m_Usuario As CLS_USUARIO
        Private ReadOnly grdMensajes As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New(ByVal Usuario As CLS_USUARIO)
            m_Usuario = Usuario
            Text = "Mensajes"
            Size = New Size(600, 360)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(grdMensajes)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Dim Parametros As New Hashtable From {{"@ID", m_Usuario.ID}}
            grdMensajes.DataSource = SqlHelper.ExecuteDatatable("SELECT * FROM TR_MENSAJE WHERE USR_MSJ_ID = @ID AND ENTREGADO = 0", Parametros, [GLOBAL].CONFIG.PassConnectionString, 30)
            Using Connection As New SqlConnection([GLOBAL].CONFIG.PassConnectionString)
                Connection.Open()
                Using Command As New SqlCommand("UPDATE TR_MENSAJE SET ENTREGADO = 1 WHERE USR_MSJ_ID = @ID AND ENTREGADO = 0", Connection)
                    Command.Parameters.AddWithValue("@ID", m_Usuario.ID)
                    SqlHelper.ExecuteNonQuery(Command, [GLOBAL].CONFIG.PassConnectionString)
                End Using
            End Using
        End Sub
    End Class
End Namespace
