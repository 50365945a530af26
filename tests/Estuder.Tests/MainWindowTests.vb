Imports System.Reflection
Imports LORVAVEX.EVRERA.Classes

''' <summary>
''' The main window opens under the test display and its hotkeys (xESM100010_KeyDown) reach their
''' commands; the configuration keys are for administrators (level 1) only.
''' </summary>
Public Class MainWindowTests

    Private Shared Sub PressKey(ByVal Window As MainMenuForm, ByVal Key As Keys)
        Dim KeyDown As MethodInfo = GetType(MainMenuForm).GetMethod("xESM100010_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        KeyDown.Invoke(Window, {Window, New KeyEventArgs(Key)})
    End Sub

    <Fact>
    Public Sub The_main_window_opens_and_its_hotkeys_reach_their_commands()
        LORVAVEX.EVRERA.GLOBAL.gUsuario = New CLS_USUARIO() With {.Login = "ana", .Nivel = 2}
        Using Window As New MainMenuForm(), Closer As New DialogCloser()
            PressKey(Window, Keys.Space)
            Assert.Contains("Bienvenido a Estuder", Closer.Texts)

            ' Alt+A opens the schedule, which is not part of this program: the key says so.
            PressKey(Window, Keys.Alt Or Keys.A)
            Assert.Contains(Closer.Texts, Function(t) t.Contains("La agenda"))
        End Using
    End Sub

    <Fact>
    Public Sub Configuration_keys_do_nothing_for_users_below_administrator()
        LORVAVEX.EVRERA.GLOBAL.gUsuario = New CLS_USUARIO() With {.Login = "ana", .Nivel = 2}
        Using Window As New MainMenuForm(), Closer As New DialogCloser()
            ' F6 (eBook configuration) would report that it is not part of this program.
            PressKey(Window, Keys.F6)
            Assert.Empty(Closer.Texts)

            LORVAVEX.EVRERA.GLOBAL.gUsuario.Nivel = 1
            PressKey(Window, Keys.F6)
            Assert.Contains(Closer.Texts, Function(t) t.Contains("eBook"))
        End Using
    End Sub

End Class
