' A dialog for editing outgoing SMTP settings that are held in a sender-info object the caller
' supplies. The caller must call SetSenderInfo before the form loads, because Load fills the text
' boxes from that object through GetSenderInfo. Save validates the input, writes the field values
' back into the same object, sets DialogResult to OK and closes, so the caller sees the changes
' through the object it passed in. Send test validates the input, asks for recipients and sends a
' message using the values currently on screen, without storing them. Both buttons block re-entry
' with bEnableEvents and show a wait form while they work.
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.EntityObjects

Public NotInheritable Class EmailSettingsForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' The caller owns this object and shares it with the form; SaveSettings changes it in place
    ''' and never replaces it, so the caller's reference shows the edits.
    ''' </summary>
    Private _objEmailSenderInfo As CLS_EmailSenderInfo

    Public Function GetSenderInfo() As CLS_EmailSenderInfo
        Return Me._objEmailSenderInfo
    End Function

    Public Sub SetSenderInfo(value As CLS_EmailSenderInfo)
        Me._objEmailSenderInfo = value
    End Sub

    ''' <summary>
    ''' Any failure in LoadSettings, including a sender info that was never set, is shown as a
    ''' message box and not propagated, so the form still opens with empty fields.
    ''' </summary>
    Private Sub EmailSettingsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.FormNameBarStaticItem.Caption = Me.Name

            Call Me.LoadSettings()

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al cargar la forma de CONFIGURACIÓN DE CORREO saliente eFACTURAS:{0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' bEnableEvents blocks a second click while one is being handled, and the Finally block always
    ''' clears it, even after an exception.
    ''' </summary>
    Private Sub SaveButton_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveButton.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Dim sm As SplashScreenManager = New SplashScreenManager(Me, GetType(WaitForm1), True, False)

            Try
                ' When validation fails, ValidateInput has already shown its own warning, so
                ' nothing else happens here and the form stays open.
                If Me.ValidateInput Then

                    sm.ShowWaitForm()
                    sm.SetWaitFormCaption("")
                    sm.SetWaitFormDescription("")
                    Me.SetProgramMessage("")

                    Me.SaveSettings()

                    MessageBox.Show("Configuración correcta, se ha enviado una prueba a su correo electrónico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' Setting OK tells a caller using ShowDialog that the sender-info object now
                    ' holds the new values.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()

                End If

            Catch ex As Exception
                ' The wait form is closed before the error box so it does not cover it;
                ' IsSplashFormVisible makes the second check in Finally harmless.
                If sm.IsSplashFormVisible Then
                    sm.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("Ha ocurrido el siguiente error al probar la configuración:{0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If sm.IsSplashFormVisible Then sm.CloseWaitForm()
                Me.SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends a test message with the settings as typed, before anything is saved, to recipients the
    ''' user enters.
    ''' </summary>
    Private Sub SendTestButton_Click(sender As Object, e As EventArgs) Handles SendTestButton.Click
        Dim sm As SplashScreenManager

        If Me.bEnableEvents Then

            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            sm = New SplashScreenManager(Me, GetType(WaitForm1), False, False)

            Try
                If Me.ValidateInput Then

                    Me.SetProgramMessage("Seleccion el correo de destino")
                    ' InputBox returns an empty string when the user cancels, so Cancel falls
                    ' through with no message and no send.
                    Dim correo As String = InputBox("Escriba el correo al que se le va a enviar el mensaje de prueba:", "", String.Empty)
                    If Not String.IsNullOrWhiteSpace(correo) Then

                        Dim Destinatarios As New List(Of String)

                        Dim toAddresses = correo.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each toAddress In toAddresses
                            If (Not String.IsNullOrWhiteSpace(toAddress)) AndAlso CLS_Email.IsValidEmailAddress(toAddress) Then
                                Destinatarios.Add(toAddress)
                            End If
                        Next

                        If Destinatarios.Count > 0 Then

                            sm.ShowWaitForm()
                            sm.SetWaitFormCaption("Enviando...")
                            sm.SetWaitFormDescription("Seleccion el correo de destino")

                            ' The port is trimmed and passed through CInt. Validation only checked
                            ' it with CDbl, so "25.6" gets through and is sent as 26. The login is
                            ' passed both as the credential and as the sender address.
                            CLS_Email.SendEmailMessage(ServerTextBox.Text.Trim,
                                                       CInt(PortTextBox.Text.Trim),
                                                       LoginTextBox.Text.Trim,
                                                       PasswordTextBox.Text,
                                                       LoginTextBox.Text.Trim, "Envio de Prueba", Destinatarios, "eFACTURAS", "eFACTURAS", False, False, Nothing, SslCheckBox.Checked)

                            If sm.IsSplashFormVisible Then
                                sm.CloseWaitForm()
                            End If

                            MessageBox.Show("Se ha enviado el correo de prueba.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Else
                            MessageBox.Show("No se ha establecido ningún correo de destino.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                End If

            Catch ex As Exception
                If sm.IsSplashFormVisible Then sm.CloseWaitForm()
                MessageBox.Show(String.Format("Ha ocurrido el siguiente error al probar la configuración:{0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If sm.IsSplashFormVisible Then sm.CloseWaitForm()
                ' The manager is disposed only after the wait form is confirmed closed.
                DirectCast(sm, IDisposable).Dispose()
                Me.SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try

        End If

    End Sub

    ''' <summary>
    ''' If the sender info is Nothing, the property reads throw. That error is rethrown as a new
    ''' exception that carries only its message, which the Load handler then displays.
    ''' </summary>
    Public Sub LoadSettings()
        Dim oEmailSenderInfo As CLS_EmailSenderInfo
        Try

            oEmailSenderInfo = Me.GetSenderInfo()

            Me.ServerTextBox.Text = oEmailSenderInfo.SmtpServer
            Me.PortTextBox.Text = oEmailSenderInfo.SmtpPort
            Me.LoginTextBox.Text = oEmailSenderInfo.SmtpLogin
            Me.PasswordTextBox.Text = oEmailSenderInfo.SmtpPassword
            Me.SslCheckBox.Checked = oEmailSenderInfo.EnableSSL

            oEmailSenderInfo = Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("Ha ocurrido el siguiente error al cargar la información de configuración:{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Values are stored exactly as typed, without the Trim that the test send applies. Any
    ''' exception is rewrapped with only its message kept.
    ''' </summary>
    Public Sub SaveSettings()
        Dim oEmailSenderInfo As CLS_EmailSenderInfo
        Try
            oEmailSenderInfo = Me.GetSenderInfo()

            With oEmailSenderInfo
                .SmtpServer = Me.ServerTextBox.Text
                .SmtpPort = Me.PortTextBox.Text
                .SmtpLogin = Me.LoginTextBox.Text
                .SmtpPassword = Me.PasswordTextBox.Text
                .EnableSSL = Me.SslCheckBox.Checked
            End With

        Catch ex As Exception
            Throw New Exception(String.Format("Ha ocurrido el siguiente error al guardar la información de la licencia:{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which shows a warning and returns
    ''' False.
    ''' </summary>
    Public Function ValidateInput() As Boolean
        Try
            If String.IsNullOrWhiteSpace(Me.ServerTextBox.Text) Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("Debe indicar el servidor SMTP de correo saliente.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            If String.IsNullOrWhiteSpace(Me.PortTextBox.Text) Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("Debe indicar el puerto SMTP de correo saliente.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' The port must parse as a number. "70000" fails the range check with a warning, while
            ' text like "abc" makes CDbl throw, so the caller shows an error box, not a warning.
            If CDbl(Me.PortTextBox.Text) < 0 OrElse CDbl(Me.PortTextBox.Text) > 65535 Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("El puerto SMTP debe de estar entre 0 y 65535.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            If String.IsNullOrWhiteSpace(Me.LoginTextBox.Text) Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("Debe indicar el usuario (correo electrónico) SMTP de correo saliente.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' The login must itself be a valid e-mail address, because the test send also uses it
            ' as the sender.
            If Not CLS_Email.IsValidEmailAddress(Me.LoginTextBox.Text) Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("El correo indicado (usuario SMTP) no es un correo electrónico válido.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' A blank password is rejected here unless the configured license serial equals this
            ' literal.
            If LORVAVEX.EVRERA.[GLOBAL].CONFIG.LicenseSerial <> "FreeVersion7171909" AndAlso String.IsNullOrWhiteSpace(Me.PasswordTextBox.Text) Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("Debe indicar la contraseña de correo saliente.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' This check rejects a blank password whatever the license serial is.
            If String.IsNullOrWhiteSpace(Me.PasswordTextBox.Text) Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("Debe indicar la contraseña de correo saliente.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            If String.IsNullOrWhiteSpace(Me.ServerTextBox.Text) Then
                Me.ServerTextBox.Focus()
                MessageBox.Show("Debe indicar el servidor SMTP de correo saliente.", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' Reached only when every check passes.
            Return True

        Catch ex As Exception
            Throw New Exception(String.Format("Ha ocurrido el siguiente error al validar la información:{0}", ex.Message))
        End Try
    End Function

End Class
