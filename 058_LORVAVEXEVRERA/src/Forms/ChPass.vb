Imports LORVAVEX.EVRERA.Classes

Namespace Forms
    ''' <summary>
    ''' Changes the user's password: the current one must be right and the new one typed twice.
    ''' </summary>
    Public Class ChPass
        Inherits Form

        Private ReadOnly m_Usuario As CLS_USUARIO
        Private ReadOnly txtActual As New TextBox With {.UseSystemPasswordChar = True, .Width = 200}
        Private ReadOnly txtNueva As New TextBox With {.UseSystemPasswordChar = True, .Width = 200}
        Private ReadOnly txtConfirma As New TextBox With {.UseSystemPasswordChar = True, .Width = 200}
        Private WithEvents btnAceptar As New Button With {.Text = "Aceptar"}

        Public Sub New(ByRef Usuario As CLS_USUARIO)
            m_Usuario = Usuario
            Text = "Cambiar contraseña"
            Size = New Size(260, 240)
            StartPosition = FormStartPosition.CenterScreen
            Dim Panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
            Panel.Controls.AddRange(New Control() {New Label With {.Text = "Contraseña actual"}, txtActual, New Label With {.Text = "Nueva contraseña"}, txtNueva,
                                                   New Label With {.Text = "Confirmar"}, txtConfirma, btnAceptar})
            Controls.Add(Panel)
            AcceptButton = btnAceptar
        End Sub

        ''' <summary>
        ''' FormPermisivos is the window that asked for the change; the dialog is shown over it.
        ''' </summary>
        Public Sub New(ByRef Usuario As CLS_USUARIO, ByVal FormPermisivos As Object)
            Me.New(Usuario)
            Owner = TryCast(FormPermisivos, Form)
        End Sub

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            If txtNueva.Text = String.Empty OrElse txtNueva.Text <> txtConfirma.Text Then
                MessageBox.Show("La nueva contraseña no coincide.", MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf Not CLS_USUARIO.ExistUsuario_(m_Usuario.Login, txtActual.Text) Then
                MessageBox.Show("Usuario y/o contraseña inválida", MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                CLS_USUARIO.ResetUserPassword(m_Usuario.Correo, m_Usuario.Login, txtNueva.Text)
                m_Usuario.Password = txtNueva.Text
                DialogResult = DialogResult.OK
            End If
        End Sub
    End Class
End Namespace
