' Login dialog that passes the typed login and password to UserExists and, on success, loads the
' full record with GetUsuaurioByLogin_ and copies each field into the CLS_USUARIO that callers
' read through Usuario after the form closes. A schedule check then decides the outcome: if it
' passes, the form closes with Existe True. A failed credential check leaves Existe False and
' Nivel 99, and when Obligatorio is False the form closes anyway, so callers must test Existe
' rather than rely on the dialog closing. Cancel sets bSalir before closing.
Imports LORVAVEX.EVRERA.Classes

Namespace Forms
Public Class Login
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Creates its own empty CLS_USUARIO for the dialog to fill, with Obligatorio defaulting to
    ''' True.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
        'Agregar cualquier constructor de inicialización después de llamar a InitializeComponent
        mUsuario = New CLS_USUARIO
        bObligatorio = True
    End Sub

    ''' <summary>
    ''' The supplied object is filled in place and is the same object Usuario returns, so the
    ''' caller's reference sees the result without reading the property.
    ''' </summary>
    Public Sub New(ByVal usr As CLS_USUARIO)
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier constructor de inicialización después de llamar a InitializeComponent
        mUsuario = usr
        bObligatorio = True
    End Sub

#End Region

    ''' <summary>
    ''' Set only by the Cancel button, which lets the caller tell a cancel apart from a close after
    ''' a login attempt.
    ''' </summary>
    Public bSalir As Boolean = False

    Private mUsuario As CLS_USUARIO
    ReadOnly Property Usuario() As CLS_USUARIO
        Get
            Return mUsuario
        End Get
    End Property

    ''' <summary>
    ''' When True, a failed login shows a warning and keeps the dialog open; when False, the dialog
    ''' closes with Existe False.
    ''' </summary>
    Dim bObligatorio As Boolean
    Property Obligatorio() As Boolean
        Get
            Return bObligatorio
        End Get
        Set(ByVal Value As Boolean)
            bObligatorio = Value
        End Set
    End Property

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        If UserExists(txtLogin.Text, txtPassword.Text) Then
            ' Fields are copied onto mUsuario instead of replacing the reference, so an object
            ' passed to the constructor receives the data.
            Dim mUsr As CLS_USUARIO = CLS_USUARIO.GetUsuaurioByLogin_(txtLogin.Text)
            mUsuario.ID = mUsr.ID
            mUsuario.Nombre = mUsr.Nombre
            mUsuario.Iniciales = mUsr.Iniciales
            mUsuario.Login = mUsr.Login
            mUsuario.Password = mUsr.Password
            mUsuario.Nivel = mUsr.Nivel
            mUsuario.Puesto = mUsr.Puesto
            mUsuario.Correo = mUsr.Correo
            mUsuario.DiaInicio = mUsr.DiaInicio
            mUsuario.DiaFin = mUsr.DiaFin
            mUsuario.HoraInicial = mUsr.HoraInicial
            mUsuario.HoraFinal = mUsr.HoraFinal
            mUsuario.MinutoInicial = mUsr.MinutoInicial
            mUsuario.MinutoFinal = mUsr.MinutoFinal
            mUsuario.Domingo = mUsr.Domingo
            mUsuario.Lunes = mUsr.Lunes
            mUsuario.Martes = mUsr.Martes
            mUsuario.Miercoles = mUsr.Miercoles
            mUsuario.Jueves = mUsr.Jueves
            mUsuario.Viernes = mUsr.Viernes
            mUsuario.Sabado = mUsr.Sabado
            mUsuario.Existe = True

            mUsuario.Permisos = mUsr.Permisos

            mUsuario.GroupId = mUsr.GroupId
            mUsuario.GroupCode = mUsr.GroupCode
            mUsuario.PositionCode = mUsr.PositionCode


            ' The dialog closes only when the schedule check passes. Otherwise it stays open, with
            ' mUsuario already filled and Existe False.
            If ( _validarHorario(mUsuario) ) Then
                Me.Close()
            Else
                mUsuario.Existe = False
            End If

        Else
            ' The typed values are kept even on failure, so the caller can see what was entered.
            mUsuario.Login = txtLogin.Text
            mUsuario.Password = txtPassword.Text
            mUsuario.Nivel = 99
            mUsuario.Existe = False
            If bObligatorio = True Then
                MessageBox.Show("Usuario y/o contraseña inválida", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Focus moves to the password box, whose GotFocus handler selects its text so it
                ' can be retyped at once.
                txtPassword.Focus()
            Else
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        bSalir = True
        Me.Close()
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        ' Enter acts like Tab and moves focus to the next control; it does not submit the form.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Me.ProcessTabKey(True)
        End If
    End Sub

    Private Sub txtLogin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLogin.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Me.ProcessTabKey(True)
        End If
    End Sub

    Private Sub txtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' The password box requests help with the text "USUARIOS", while the login box passes
            ' a CLS_USUARIO with Nivel 1.
            Funciones.ayudaF1_(Me.txtPassword, "USUARIOS")
        End If
    End Sub

    Private Sub txtLogin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLogin.KeyDown
        Dim oAyuda As New CLS_USUARIO
        oAyuda.Nivel = 1
        If e.KeyCode = Keys.F1 Then
            Funciones.ayudaF1_(Me.txtLogin, oAyuda)
        End If
    End Sub

    Private Sub txtLogin_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogin.GotFocus
        Me.txtLogin.SelectAll()
    End Sub

    Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
        Me.txtPassword.SelectAll()
    End Sub

    ''' <summary>
    ''' Checks run in order: day of month, weekday flag, then time window. The first failure shows
    ''' its own warning and returns False.
    ''' </summary>
    Private Function _validarHorario(usuario As CLS_USUARIO) As Boolean
        Try

            ' The function result is preset to True, and the Catch block does not change it, so a
            ' caught exception shows a message and returns True.
            _validarHorario = True

            '------------------ Validacion de Fecha ----------------------------------------------
            Dim FechaHoy As Date = Now
            ' Both bounds are inclusive. For example, with DiaInicio 5 and DiaFin 20, entry is
            ' allowed on days 5 through 20 and refused on day 21.
            If FechaHoy.Day < usuario.DiaInicio Or Now.Day > usuario.DiaFin Then
                MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            '------------------ Validacion de Dias ----------------------------------------------
            Select Case Now.DayOfWeek
                ' Each weekday is mapped to its own flag on the user, and any flag that is False
                ' refuses entry on that day.
                Case DayOfWeek.Sunday : If usuario.Domingo = False Then MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return False
                Case DayOfWeek.Monday : If usuario.Lunes = False Then MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return False
                Case DayOfWeek.Tuesday : If usuario.Martes = False Then MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return False
                Case DayOfWeek.Wednesday : If usuario.Miercoles = False Then MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return False
                Case DayOfWeek.Thursday : If usuario.Jueves = False Then MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return False
                Case DayOfWeek.Friday : If usuario.Viernes = False Then MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return False
                Case DayOfWeek.Saturday : If usuario.Sabado = False Then MessageBox.Show("No está autorizado para ingresar al sistema en esta fecha(dia)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return False
            End Select

            ' The times are compared as fixed-width, zero-padded "HH:mm" strings, so ordering them
            ' as text matches ordering them as times.
            Dim hh As String = Format(Now(), "HH:mm")
            Dim hha As String = Format(usuario.HoraInicial, "00") & ":" & Format(usuario.MinutoInicial, "00")
            Dim hhb As String = Format(usuario.HoraFinal, "00") & ":" & Format(usuario.MinutoFinal, "00")

            ' Both ends are inclusive. For example, HoraInicial 8, MinutoInicial 0, HoraFinal 17
            ' and MinutoFinal 30 give "08:00" to "17:30", so 17:31 is refused. If the start is
            ' later than the end, every time is refused.
            If hh < hha Or hh > hhb Then
                MessageBox.Show("No está autorizado para ingresar al sistema en esta hora", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show("Error al Validar : " & ex.Message)
        End Try
    End Function

    Private Sub txtLogin_TextChanged(sender As Object, e As EventArgs) Handles txtLogin.TextChanged

    End Sub
End Class
End Namespace
