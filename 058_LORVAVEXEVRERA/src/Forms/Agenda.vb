Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
    ''' <summary>
    ''' Today's agenda entries (TR_BANDERAS_AGENDA) of the signed-in user.
    ''' </summary>
    Public Class Agenda
        Inherits Form

        Private ReadOnly grdAgenda As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New()
            Text = "Agenda"
            Size = New Size(600, 360)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(grdAgenda)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If [GLOBAL].gUsuario Is Nothing Then Return
            grdAgenda.DataSource = SqlHelper.ExecuteDatatable("SELECT FOLIO_INTERNO, TODO_EL_DIA, HORA_INICIO, HORA_FINAL, DETALLES FROM TR_BANDERAS_AGENDA WHERE USUARIO = @USUARIO AND FECHA_INICIO = @FECHA",
                                                              New Hashtable From {{"@USUARIO", [GLOBAL].gUsuario.ID}, {"@FECHA", Format(Date.Now, "yyyyMMdd")}},
                                                              [GLOBAL].CONFIG.PassConnectionString, 30)
        End Sub
    End Class
End Namespace
