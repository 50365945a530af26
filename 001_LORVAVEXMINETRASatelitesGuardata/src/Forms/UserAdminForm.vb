Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
''' <summary>
''' User maintenance of option GJI: the users of the group IdGrupo (the signed-in administrator's
''' group) in the Pass database, and a new user added to that group.
''' </summary>
Public Class UserAdminForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Const UsersOfGroup As String = "SELECT U.ID, U.INICPW, U.NOMBREPW, U.LOGIN, U.EMAIL FROM dbTABPASS U" &
        " INNER JOIN DBREL_GROUP_USER R ON R.INICPW = U.INICPW INNER JOIN DBGROUPS G ON G.GROUP_NAME = R.GROUP_NAME WHERE G.ID = @IDGRUPO ORDER BY U.NOMBREPW"

    Public Property IdGrupo As Integer

    Friend WithEvents UsersGridControl As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill}
    Friend WithEvents InicialesTextEdit As New DevExpress.XtraEditors.TextEdit
    Friend WithEvents NombreTextEdit As New DevExpress.XtraEditors.TextEdit
    Friend WithEvents LoginTextEdit As New DevExpress.XtraEditors.TextEdit
    Friend WithEvents PasswordTextEdit As New DevExpress.XtraEditors.TextEdit
    Friend WithEvents AddSimpleButton As New DevExpress.XtraEditors.SimpleButton With {.Text = "Agregar usuario"}

    Public Sub New()
        Text = "Usuarios"
        Name = "UserAdminForm"
        Dim NewUserPanel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        For Each Field In {New With {.Caption = "Iniciales", .Editor = InicialesTextEdit}, New With {.Caption = "Nombre", .Editor = NombreTextEdit},
                           New With {.Caption = "Login", .Editor = LoginTextEdit}, New With {.Caption = "Contraseña", .Editor = PasswordTextEdit}}
            NewUserPanel.Controls.Add(New Label With {.Text = Field.Caption, .AutoSize = True})
            NewUserPanel.Controls.Add(Field.Editor)
        Next
        NewUserPanel.Controls.Add(AddSimpleButton)
        ClientPanel.Controls.Add(UsersGridControl)
        ClientPanel.Controls.Add(NewUserPanel)
    End Sub

    Private Sub UserAdminForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Name
        LoadUsers()
    End Sub

    Private Sub LoadUsers()
        UsersGridControl.DataSource = SqlHelper.ExecuteDatatable(UsersOfGroup, New Hashtable From {{"@IDGRUPO", IdGrupo}}, PROCNASA.GLOBAL.CONFIG.PassConnectionString, 30)
    End Sub

    ''' <summary>
    ''' Adds the user (its password encoded as the Pass database keeps it) and relates it to the
    ''' group; initials and login must be new.
    ''' </summary>
    Private Sub AddSimpleButton_Click(sender As Object, e As EventArgs) Handles AddSimpleButton.Click
        Try
            Dim Connection As String = PROCNASA.GLOBAL.CONFIG.PassConnectionString
            If String.IsNullOrWhiteSpace(InicialesTextEdit.Text) OrElse String.IsNullOrWhiteSpace(LoginTextEdit.Text) Then
                MessageBox.Show("Capture las iniciales y el login del usuario.", "Usuarios", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If PROCNASA.Classes.CLS_USUARIO.GetUsuarioByInicialConexion(InicialesTextEdit.Text.Trim, Connection) OrElse
               PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(LoginTextEdit.Text.Trim) IsNot Nothing Then
                MessageBox.Show("Ya existe un usuario con esas iniciales o ese login.", "Usuarios", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim User As New PROCNASA.Classes.CLS_USUARIO With {.Iniciales = InicialesTextEdit.Text.Trim, .Nombre = NombreTextEdit.Text.Trim,
                                                               .Login = LoginTextEdit.Text.Trim, .Password = PasswordTextEdit.Text}
            User.Insert2User(Connection)
            SqlHelper.ExecuteDatatable("INSERT INTO DBREL_GROUP_USER (INICPW, GROUP_NAME) SELECT @INICPW, GROUP_NAME FROM DBGROUPS WHERE ID = @IDGRUPO",
                                       New Hashtable From {{"@INICPW", User.Iniciales}, {"@IDGRUPO", IdGrupo}}, Connection, 30)
            LoadUsers()
        Catch ex As Exception
            MessageBox.Show(String.Format("AddSimpleButton_Click: {0}", ex.Message), "Usuarios", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class
End Namespace
