' Prepares shared configuration for the Guardata module at startup, then either lets normal
' startup continue or runs one menu option and exits. It fills a module configuration object and
' publishes the product name and file version globally. Connection settings are loaded from file
' only when no global config with a system connection string exists, and the database is then
' checked. Command-line arguments supply the login, an optional second value, a menu option name
' and its parameters; each failure path shows a message and ends the process.
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.TypeDefs
Imports LORVAVEX.EVRERA.Enums

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                'Creo mi objeto global
                Dim cfgDEF As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo

                cfgDEF.ModuleName = "Guardata"
                ' StartupPath is given a trailing backslash here, and TempDirectory is built from
                ' it, so this line must come first; e.g. C:\App becomes C:\App\GuardataTMP\.
                cfgDEF.ApplicationDirectory = String.Format("{0}\", System.Windows.Forms.Application.StartupPath)
                cfgDEF.TempDirectory = String.Concat(cfgDEF.ApplicationDirectory, "GuardataTMP\")
                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.MOD_General.gSystemConfig = cfgDEF

                LORVAVEX.EVRERA.GLOBAL.SateliteProductName = "Guardata"
                LORVAVEX.EVRERA.GLOBAL.SateliteProductVersion = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion

                ' An existing config is reused only when its system connection string is
                ' non-blank; otherwise a new one is read and its three connection fields are
                ' copied from the values Read loaded.
                If LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing OrElse LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.Trim = "" Then
                    LORVAVEX.EVRERA.GLOBAL.CONFIG = New CLS_Config99("Lorvavex")
                    With LORVAVEX.EVRERA.GLOBAL.CONFIG
                        .Read()
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                        .CLAVE_SISTEMA = My.Resources.SystemName
                    End With
                End If

                If LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ' When a user is already set globally, command-line login and the menu option
                    ' path are both skipped.
                    If LORVAVEX.EVRERA.GLOBAL.gUsuario Is Nothing OrElse LORVAVEX.EVRERA.GLOBAL.gUsuario.Login.Trim = "" Then
                        If e.CommandLine.Count > 0 Then
                            ' The first argument is the login and the second (empty when absent) is
                            ' passed with it to ExistUsuario_; an unknown user ends the app.
                            If CLS_USUARIO.ExistUsuario_(e.CommandLine(0), If(e.CommandLine.Count > 1, e.CommandLine(1), String.Empty)) Then
                                ' Este login se obtiene linia de comandos
                                LORVAVEX.EVRERA.GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(e.CommandLine(0))
                            Else
                                Call MessageBox.Show("No existe el usuario", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End
                            End If

                            ' The third argument names the menu option and every later argument is
                            ' added to its parameter list in order; the process ends after
                            ' PerformOption, so the main form never opens.
                            If e.CommandLine.Count > 2 Then
                                Dim MenuOptionName As String = e.CommandLine(2)
                                Dim option_ As New LORVAVEX.MINETRA.Satelites.Guardata.Classes.CLS_MenuOption(MenuOptionName)
                                If e.CommandLine.Count > 3 Then
                                    For i As Integer = 3 To e.CommandLine.Count - 1
                                        option_.ParameterList.Add(e.CommandLine(i))
                                    Next
                                End If
                                option_.PerformOption()
                                End
                            End If
                        End If
                    End If
                Else
                    Call MessageBox.Show("No hay conexión a la base de datos, o verificar lorvavex.sys", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End
                End If
            Catch ex As Exception
                ' Any exception in this handler is shown with the failing method's name, and the
                ' app then ends.
                MessageBox.Show(String.Format("{0} ::: {1}", ex.TargetSite.Name, ex.Message))
                End
            End Try
        End Sub

    End Class
End Namespace
