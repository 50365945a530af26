Imports System.Reflection
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

''' <summary>
''' The main window (MainMenuForm) of the signed-in user, behind the start's licence checks: it opens
''' on the stand-in's project, shows the active alerts, and its hotkeys (xESM100010_KeyDown) reach
''' their commands, the configuration keys for administrators (level 1) only.
''' </summary>
Public Class MainWindowTests

    Private Shared Sub PressKey(ByVal Window As MainMenuForm, ByVal Key As Keys)
        Dim KeyDown As MethodInfo = GetType(MainMenuForm).GetMethod("xESM100010_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        KeyDown.Invoke(Window, {Window, New KeyEventArgs(Key)})
    End Sub

    ''' <summary>The configuration the start leaves in GLOBAL, on the stand-in, and the user signed in.</summary>
    Private Shared Sub SignIn(ByVal StandIn As SqlServerStandIn, ByVal Login As String)
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Config.ProjectCode = "1" : Config.ProjectName = "Demo"
        Config.CONN_STRING_SIST = Config.EstuderConnectionString
        Config.CONN_STRING_PASS = Config.PassConnectionString
        Config.CONN_STRING_BOOK = Config.SystemConnectionString
        LORVAVEX.EVRERA.GLOBAL.CONFIG = Config
        LORVAVEX.EVRERA.GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Login)
    End Sub

    <Fact>
    Public Sub Space_greets_the_user()
        LORVAVEX.EVRERA.GLOBAL.gUsuario = New CLS_USUARIO() With {.Login = "ana", .Nivel = 2}
        Using Window As New MainMenuForm(), Closer As New DialogCloser()
            PressKey(Window, Keys.Space)
            Assert.Contains("Bienvenido a Estuder", Closer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub The_main_window_shows_the_active_alerts_until_the_user_closes_them()
        Using StandIn As New SqlServerStandIn()
            SignIn(StandIn, "admin")
            Call New CLS_AlertasConfigDAL().InsertRecord(New CLS_AlertasConfigInfo With {.Titulo = "P_01", .Valor = "03/2024", .Activo = 1})
            Using Window As New MainMenuForm(), Closer As New DialogCloser()
                Window.Show()
                Application.DoEvents()
                Dim Notice = CType(GetType(LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm).GetProperty("AlertBarStaticItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window), DevExpress.XtraBars.BarStaticItem)
                Assert.Equal(DevExpress.XtraBars.BarItemVisibility.Always, Notice.Visibility)

                ' The notice opens the panel with the alert.
                Notice.PerformClick()
                Assert.True(Window.AlertsControl.Visible)
                Assert.Equal("P_01", Window.AlertsControl.Alertas.Single().Titulo)
                Assert.Equal(DevExpress.XtraBars.BarItemVisibility.Never, Notice.Visibility)

                ' Closing the panel brings the notice back.
                Window.AlertsControl.Controls.OfType(Of Button)().Single().PerformClick()
                Assert.False(Window.AlertsControl.Visible)
                Assert.Equal(DevExpress.XtraBars.BarItemVisibility.Always, Notice.Visibility)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub The_menu_configuration_key_opens_the_menu_list_for_administrators_only()
        Using StandIn As New SqlServerStandIn()
            SignIn(StandIn, "admin")
            Using Window As New MainMenuForm(), Closer As New DialogCloser()
                LORVAVEX.EVRERA.GLOBAL.gUsuario.Nivel = 2
                PressKey(Window, Keys.F12)
                Assert.Empty(Closer.Texts)

                LORVAVEX.EVRERA.GLOBAL.gUsuario.Nivel = 1
                PressKey(Window, Keys.F12)
                Assert.Contains("Configuración del menú", Closer.Texts)
                ' The list of the MENUS options was read (MenuItem2 reports its errors as "Error: ...").
                Assert.DoesNotContain(Closer.Texts, Function(t) t.StartsWith("Error: "))
            End Using
        End Using
    End Sub

End Class
