' Runs a password-change dialog for the account named by UserLogin, which the caller must set
' before the form loads. While the user types, the new password's strength is recalculated and
' shown as a coloured panel with a caption. On accept, FormIsValid runs its checks in a fixed
' order, then the stored credentials are checked and the password is reset. The trimmed new
' password is exposed through NewPassword and the dialog result is set to OK. The bEnabledEvents
' flag blocks a second accept while one is still being handled.
Imports DevExpress.XtraEditors

Public Class xChangePassword

    ''' <summary>
    ''' Cleared while an accept is being handled and set again in the Finally block, so an exception
    ''' cannot leave the button dead.
    ''' </summary>
    Private bEnabledEvents As Boolean = True
    Private m_NewPassword As String

    ''' <summary>
    ''' Callers should read this only after the dialog returns OK. The value is the trimmed text
    ''' that was sent to ResetUserPassword.
    ''' </summary>
    Public ReadOnly Property NewPassword() As String
        Get
            Return (m_NewPassword)
        End Get
    End Property

    ''' <summary>
    ''' Used three times: once for the caption on Load, then for the credential check and for the
    ''' reset.
    ''' </summary>
    Public Property UserLogin() As String

    Private Sub xChangePassword_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The text is appended, so the designer caption acts as a prefix in front of the login.
        UserSimpleLabelItem.Text += UserLogin
    End Sub

    ''' <summary>
    ''' Runs on every text change. A level outside the five listed cases leaves the panel colour and
    ''' the caption as they were.
    ''' </summary>
    Private Sub NewPass1ButtonEdit_TextChanged(sender As Object, e As EventArgs) Handles NewPass1TextEdit.TextChanged

        With PassLevelLayoutControlItem
            ' Trimmed the same way as in FormIsValid, so the indicator and the validation rate the
            ' same string.
            Select Case LORVAVEX.EVRERA.Funciones.GetPasswordSecurityLevel(NewPass1TextEdit.Text.Trim)
                Case CLS_ENUMERATORS.eSecurityLevel.Insecure
                    SecurityPanel.BackColor() = Color.Red
                    .Text = LORVAVEX.EVRERA.Funciones.GetEnumDescription(CLS_ENUMERATORS.eSecurityLevel.Insecure)
                Case CLS_ENUMERATORS.eSecurityLevel.Low
                    SecurityPanel.BackColor() = Color.Orange
                    .Text = LORVAVEX.EVRERA.Funciones.GetEnumDescription(CLS_ENUMERATORS.eSecurityLevel.Low)
                Case CLS_ENUMERATORS.eSecurityLevel.Medium
                    SecurityPanel.BackColor() = Color.Yellow
                    .Text = LORVAVEX.EVRERA.Funciones.GetEnumDescription(CLS_ENUMERATORS.eSecurityLevel.Medium)
                Case CLS_ENUMERATORS.eSecurityLevel.High
                    SecurityPanel.BackColor() = Color.LimeGreen
                    .Text = LORVAVEX.EVRERA.Funciones.GetEnumDescription(CLS_ENUMERATORS.eSecurityLevel.High)
                Case CLS_ENUMERATORS.eSecurityLevel.VeryHigh
                    SecurityPanel.BackColor() = Color.Green
                    .Text = LORVAVEX.EVRERA.Funciones.GetEnumDescription(CLS_ENUMERATORS.eSecurityLevel.VeryHigh)
            End Select
        End With

    End Sub

    Private Sub ViewPassCheckButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewPassCheckButton.CheckedChanged

        If ViewPassCheckButton.Checked() Then
            ViewPassCheckButton.ImageOptions.ImageIndex = 0
        Else
            ViewPassCheckButton.ImageOptions.ImageIndex = 1
        End If

        ' Checked means plain text is shown, so masking is the inverse. This applies to all three
        ' fields, including the current password.
        NewPass1TextEdit.Properties.UseSystemPasswordChar = Not ViewPassCheckButton.Checked
        NewPass2TextEdit.Properties.UseSystemPasswordChar = Not ViewPassCheckButton.Checked
        ActualPassTextEdit.Properties.UseSystemPasswordChar = Not ViewPassCheckButton.Checked

    End Sub

    Private Sub AceptarSimpleButton_Click(sender As Object, e As EventArgs) Handles AceptarSimpleButton.Click
        ' Skips clicks that arrive while the previous one is still being handled.
        If Not bEnabledEvents Then Exit Sub

        bEnabledEvents = False
        Cursor = Cursors.WaitCursor

        Try

            If FormIsValid() Then
                ' The trimmed text is kept only after the save succeeds; otherwise NewPassword
                ' stays Nothing. Trim can only strip tabs or line breaks here, since FormIsValid
                ' rejects any space.

                If LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(UserLogin, ActualPassTextEdit.Text) Then
                    ' The session user's email, the target login and the trimmed new password are
                    ' passed to the reset.
                    LORVAVEX.EVRERA.Classes.CLS_USUARIO.ResetUserPassword(LORVAVEX.EVRERA.GLOBAL.gUsuario.Correo, UserLogin, NewPass1TextEdit.Text.Trim())
                    m_NewPassword = NewPass1TextEdit.Text.Trim()
                    ' The confirmation below is still shown over this form before the modal dialog
                    ' ends.
                    DialogResult = Windows.Forms.DialogResult.OK
                    MessageBox.Show("Contraseña actualizada correctamente.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No es posible actualizar en este momento. Intente más tarde.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As Exception
            ' Any exception from validation, the credential check or the reset ends up here.
            ' DialogResult stays unset, so the dialog remains open.
            MessageBox.Show(String.Format("AceptarSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Finally
            bEnabledEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub CancelarSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelarSimpleButton.Click
        ' NewPassword stays Nothing on this path.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Stops at the first failed check, showing one message and focusing that field. For example,
    ''' an empty current password produces only the first message.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        Try

            If String.IsNullOrEmpty(ActualPassTextEdit.Text) Then
                MessageBox.Show("Especifique la contraseña anterior.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ActualPassTextEdit.Focus()
                Return (False)
            End If

            ' Checked against the password held in the session user object, not against
            ' UserLogin's stored record.
            If ActualPassTextEdit.Text <> LORVAVEX.EVRERA.GLOBAL.gUsuario.Password Then
                MessageBox.Show("La contraseña anterior no es correcta.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ActualPassTextEdit.Focus()
                Return (False)
            End If

            ' Only the space character is rejected. Tabs and line breaks pass this check and are
            ' stripped later by Trim.
            If NewPass1TextEdit.Text.Contains(" ") Then
                MessageBox.Show("La contraseña no puede contener espacios en blanco.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                NewPass1TextEdit.Focus()
                Return (False)
            End If

            Dim CurrentLevelSecurity = LORVAVEX.EVRERA.Funciones.GetPasswordSecurityLevel(NewPass1TextEdit.Text.Trim)
            ' Compares the enum's underlying values, so any level ordered below Medium is
            ' rejected.
            If CurrentLevelSecurity < CLS_ENUMERATORS.eSecurityLevel.Medium Then
                MessageBox.Show("Debe establecer una contraseña con un nivel de seguridad más alto (de nivel medio o superior).", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                NewPass1TextEdit.Focus()
                Return (False)
            End If

            ' The untrimmed texts are compared, so a trailing tab on only one field fails here.
            If NewPass1TextEdit.Text <> NewPass2TextEdit.Text Then
                MessageBox.Show("La confirmación de la contraseña no es correcta.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                NewPass2TextEdit.Focus()
                Return (False)
            End If

            Return (True)

        Catch ex As Exception
            ' A failure inside validation counts as invalid, so the accept handler does nothing
            ' further.
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return (False)
        End Try

    End Function

End Class
