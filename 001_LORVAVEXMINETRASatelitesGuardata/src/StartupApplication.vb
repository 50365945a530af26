' Starts the desktop module before its main form appears. The constructor sets the framework
' options, and Main passes the arguments to ApplicationContext.Application2.Run. The Startup
' handler then builds the module configuration and loads connection settings when they are
' missing. It also checks the database and can log a user in from the command line. When a third
' argument is given, the handler runs that menu option and ends the process, so no main form
' opens. Otherwise OnCreateMainForm supplies the form from ApplicationContext.Forms.
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Friend NotInheritable Class StartupApplication
    Inherits WindowsFormsApplicationBase

    Public Sub New()
        MyBase.New(AuthenticationMode.Windows)
        Me.IsSingleInstance = False
        Me.EnableVisualStyles = True
        Me.SaveMySettingsOnExit = True
        ' The process exits when the main form closes, even if other forms are still open.
        Me.ShutdownStyle = ShutdownMode.AfterMainFormCloses
    End Sub

    <STAThread>
    Friend Shared Sub Main(args As String())
        ' This must run before any form is created.
        System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(WindowsFormsApplicationBase.UseCompatibleTextRendering)
        ApplicationContext.Application2.Run(args)
    End Sub

    Private Sub StartupApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        Try


            Dim configInfo As New CLS_ConfiguracionInfo With {.ModuleName = "Guardata", .ApplicationDirectory = String.Format("{0}", System.Windows.Forms.Application.StartupPath)}
            ' For example, a startup path of C:\App gives a temp directory of C:\App\Temp\.
            configInfo.TempDirectory = String.Concat(configInfo.ApplicationDirectory, "\Temp\")
            gSystemConfig = configInfo

            Dim appProductName = "Guardata"
            Dim appProductVersion = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).FileVersion
            LORVAVEX.EVRERA.GLOBAL.SateliteProductName = appProductName
            LORVAVEX.EVRERA.GLOBAL.SateliteProductVersion = appProductVersion

            ' Settings are loaded only when no configuration exists or its system connection
            ' string is blank, so an existing configuration is kept. OrElse skips the Trim call
            ' when CONFIG is Nothing.
            If [GLOBAL].CONFIG Is Nothing OrElse ([GLOBAL].CONFIG.SystemConnectionString.Trim() = String.Empty) Then
                Dim n00 As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99(System.Windows.Forms.Application.StartupPath)
                [GLOBAL].CONFIG = n00
                With [GLOBAL].CONFIG
                    .Read()
                    ' These copies are taken only after Read has filled the source properties.
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                    .CLAVE_SISTEMA = LocalizedResources.GetText06()
                End With
            End If

            If SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) Then
                ' Argument 0 is the login and argument 1 the password, which is empty if absent. A
                ' user who is already set is never replaced.
                If ([GLOBAL].gUsuario Is Nothing OrElse [GLOBAL].gUsuario.Login.Trim = String.Empty) AndAlso e.CommandLine.Count > 0 Then
                    If LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(e.CommandLine(0), If(e.CommandLine.Count > 1, e.CommandLine(1), String.Empty)) Then
                        [GLOBAL].gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(e.CommandLine(0))
                    Else
                        MessageBox.Show("Usuario o Password Invalidos.", "GUARDATA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End
                    End If

                    ' For example, the arguments "u p X a b" run option X with parameters a and b,
                    ' and then End skips the main form.
                    If e.CommandLine.Count > 2 Then
                        Dim opt = e.CommandLine(2)
                        Dim ao As New PrincipalMenuOptions(opt)
                        If e.CommandLine.Count > 3 Then
                            For i = 3 To e.CommandLine.Count() - 1
                                ao.ParameterList.Add(e.CommandLine(i))
                            Next

                        End If

                        ao.PerformOption()

                        End
                    End If
                End If

            Else
                MessageBox.Show("Base de Datos de nivel superior invalida", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("Error [{0}]:{1}", ex.TargetSite.Name, ex.Message))
            End

        End Try

    End Sub

    Protected Overrides Sub OnCreateMainForm()
        ' This runs only when the Startup handler did not end the process.
        Me.MainForm = CType(ApplicationContext.Forms.GetMainForm(), Form)
    End Sub


End Class
