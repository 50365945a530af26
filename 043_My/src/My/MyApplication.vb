' Runs the application's startup checks behind a splash form, updating its label and calling
' DoEvents so each step repaints before the next blocking call. The command line is handled first,
' because it may relaunch another executable or change the current directory. Then the XML
' configuration is loaded into the global CONFIG, the connection strings and license are checked,
' the account configuration and customization are applied, and an optional Active Directory
' auto-login runs. Failures stop startup in one of three ways: e.Cancel, the End statement after a
' network check, or Environment.Exit. Separate handlers report a lost network and show any
' unhandled exception with its stack trace.
Imports System.IO
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.EntityObjects


Namespace My
    Partial Friend Class MyApplication

        Private _Init_Background As BackgroundTask.CLS_BackgroundCallBack


        ''' <summary>
        ''' Only a loss of connectivity is reported; when the network returns, nothing is shown.
        ''' </summary>
        Private Sub Not_Net(sender As Object, Network As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            If Not Network.IsNetworkAvailable Then
                'Informa de la falta de conexión
                MessageBox.Show("Problema de  comunicación de red.")
            End If
        End Sub


        ''' <summary>
        ''' Runs before the main form exists; nothing after a cancel or End in this method is
        ''' reached.
        ''' </summary>
        Private Sub Iniciar_Aplicacion(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup

            Dim result As Integer
            Dim _Nocodigomsg As Integer

            Dim Banco As String = String.Empty
            Dim CuentaBancaria As String = String.Empty

            Dim VencimientoSoporte As Integer

            Try

                Dim frmSplash As New LORVAVEX.MINETRA.WinForms.SP100011
                frmSplash.Show()

                ' The splash needs DoEvents to paint, because the message loop has not started
                ' yet.
                My.Application.DoEvents()

                'Instrucciones para cancelar el inicio de la aplicación
                Dim cancel_Startup As Boolean
                ' True means another executable was already launched for the given file, so this
                ' instance cancels itself.
                cancel_Startup = ValidarParametrosStartUP(e)
                If cancel_Startup = True Then
                    e.Cancel = True
                    Exit Sub
                End If

                frmSplash.lblInfo.Text = "Verificando permisos de acceso..."

                My.Application.DoEvents()

                ' The configuration path is resolved against CurrentDirectory, which
                ' ValidarParametrosStartUP may have just changed; reversing these two steps would
                ' read the wrong file.
                CONFIG = New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99(ResourceStrings.GetString(589861768), System.Environment.CurrentDirectory)
                CONFIG.Read()
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString 'toma la BD de seguridad del xml
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
                ' Publishing CONFIG globally is required before the license and database helpers
                ' run, since static code such as TreeNodePermissionWriter reads GLOBAL.CONFIG
                ' directly.
                LORVAVEX.EVRERA.GLOBAL.CONFIG = CONFIG 'Dejamos el parámetro del XML accesible para todo el sistema


                ' The corporate configuration is read only when none is loaded or its database
                ' name is blank, so a valid instance already in place is kept.
                If LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP Is Nothing OrElse String.IsNullOrWhiteSpace(LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbConsoftDataBase) Then
                    ' Expende del xml  de corp.
                    LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP = New LORVAVEX.EVRERA.BusinessLayer.CLS_ConfigCorp(ResourceStrings.GetString(589861789))
                    LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.Read()
                End If

                frmSplash.lblInfo.Text = "Verificando licencia..."
                My.Application.DoEvents()

                Dim _CurrentFecha As Date = Now

                ' An empty project name is treated as an unconfigured install: the splash is
                ' disposed, the network check runs, and End stops the process at once without
                ' setting e.Cancel.
                If CONFIG.ProjectName = String.Empty Then
                    frmSplash.Dispose()        'Destruye la instancia de la forma SplasForm
                    Dim oChkNet = New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
                    oChkNet.ExecuteChkNet()
                    End
                End If

                ' This uses the same exit path as an unconfigured install when the connection
                ' strings fail validation.
                If DatabaseHelpers.ValidateConnectionStrings() = False Then
                    frmSplash.Dispose()        'Destruye la instancia de la forma SplasForm
                    Dim oChkNet = New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
                    oChkNet.ExecuteChkNet()
                    End
                Else

                    Dim _TimeEnd As Date = Now

                    frmSplash.lblInfo.Text = ResourceStrings.GetString(589861838)
                    My.Application.DoEvents()

                    Dim _LIC_LOCAL As New LORVAVEX.EVRERA.Classes.CLS_LIC_LOCAL
                    ' License data comes from the database behind CONN_STRING_BOOK, which was
                    ' copied from SystemConnectionString above.
                    _LIC_LOCAL.ConnectionString = CONFIG.CONN_STRING_BOOK

                    Dim _timeend3 As Date = Now

                    'Si la Lic no esta en libros
                    If _LIC_LOCAL.ReadLicInfo(LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseObjectId) = False Then
                        frmSplash.Dispose()


                        Dim msgNoLic As String = "La Licencia Ubicada en el antivirus esta deshabilitada, comuniquese con el administrador del Sistema."
                        MessageBox.Show(msgNoLic, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Dim oChkNet = New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
                        oChkNet.ExecuteChkNet()
                        End
                    End If

                    ' LibraryName is always copied, but the serial is copied only when the library
                    ' value differs from the resource constant.
                    If _LIC_LOCAL.isLibrary <> ResourceStrings.GetString(589868299) Then
                        AppSettings.LicenseSerial = CONFIG.LicenseSerial
                    End If

                    Dim _timeend4 As Date = Now

                    AppSettings.LibraryName = _LIC_LOCAL.isLibrary

                    frmSplash.lblInfo.Text = "Validando Licencia..."
                    My.Application.DoEvents()

                    ' A result below 1 skips the code check entirely. For 1 or more,
                    ' LicenciaValida's code 0 or 4 passes. Any other code with result 1 or 2 shows
                    ' a notice and continues; with result 3 or more it ends the process. Example:
                    ' result 2 and code 3 gives the notice and startup goes on; result 5 and code
                    ' 1 exits.
                    result = _LIC_LOCAL.ValidateLicInfo() 'Valida si existe en libros y si existe la información 
                    If result >= 1 Then

                        frmSplash.lblInfo.Text = "Comprobando código de Licencia..."
                        My.Application.DoEvents()


                        ' Banco, CuentaBancaria and VencimientoSoporte start empty or zero and are
                        ' not read again in this method.
                        _Nocodigomsg = LORVAVEX.EVRERA.Classes.CLS_LIC_LOCAL.LicenciaValida(LORVAVEX.EVRERA.GLOBAL.CONFIG, AppSettings.LicenseKey, CInt(CONFIG.LicenseCode), Banco, CuentaBancaria, VencimientoSoporte)

                        If Not (_Nocodigomsg = 0 Or _Nocodigomsg = 4) Then
                            frmSplash.Hide()
                            If result = 1 Or result = 2 Then 'Sí la información de la qlic se malogra en la BD
                                MessageBox.Show("Cliente educativo, tomar en cuenta que artículos o publicaciones asistidos por computadora, base de datos o programas, aparecidos en libros, revistas, o similares impresos; éste sistema fue creado para exponer; la metodología Contable usada en Instituto Ejemplo, en sus facultades de Administración, Contaduría y/o Cualquier rama Conocida como CONTABLE, denominándola así TENEDURÍA DE LIBROS. Ésta aplicación fue creada con una base de datos extraída y modificada en la Ley del IVA, así como en el Libro SAT de Contadores Hacendarios." _
                                              , "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' The splash was hidden for the modal notice and is shown again so
                                ' the later steps can keep updating it.
                                frmSplash.Show()
                                My.Application.DoEvents()
                            Else
                                MessageBox.Show("Cliente educativo, la cuenta de este cliente ha sido desactivada temporalmente," +
                                             "por lo cual se ha cerrado la aplicación. Para reactivar la cuenta comunicarse al 5550100200 " _
                                              , "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                Dim oChkNet = New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
                                oChkNet.ExecuteChkNet()
                                End
                            End If
                        End If

                    End If
                End If

                frmSplash.lblInfo.Text = "Validando Cuenta..."
                My.Application.DoEvents()

                Dim _timestart8 As Date = Now

                'validar accesos
                If DatabaseHelpers.CheckConfiguration() = False Then
                    frmSplash.Dispose()
                    End
                End If

                Dim _timestart9 As Date = Now

                ' The system key is stored on the global configuration only after all the license
                ' and access checks have passed.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = AppSettings.LicenseKey

                Dim configuration As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()
                ' When no account configuration is returned, the customization object is neither
                ' created nor changed.
                If configuration IsNot Nothing Then

                    If LORVAVEX.EVRERA.GLOBAL.Customization Is Nothing Then
                        LORVAVEX.EVRERA.GLOBAL.Customization = New LORVAVEX.CLS_Customization()
                    End If

                    ' Empty values are skipped, so any culture or theme already set on
                    ' Customization stays in place.
                    If ((Not String.IsNullOrEmpty(configuration.CultureFormat))) Then
                        LORVAVEX.EVRERA.GLOBAL.Customization.CultureFormat = configuration.CultureFormat
                    End If

                    If Not String.IsNullOrEmpty(configuration.Theme) Then
                        LORVAVEX.EVRERA.GLOBAL.Customization.Theme = configuration.Theme
                    End If

                End If

                If (e.CommandLine.Count > 0) Then
                    Try
                        ' Auto-login runs only when the arguments contain the auto-login switch;
                        ' other arguments were already handled in ValidarParametrosStartUP.
                        If (e.CommandLine.Contains(ResourceStrings.GetString(589884817))) Then
                            If (Not frmSplash Is Nothing) Then
                                frmSplash.lblInfo.Text = "Verificando el Token Login Auto..."
                            End If

                            If (Not File.Exists(ResourceStrings.GetString(589884921))) Then
                                ' AppendText creates the file when it is missing, and Close
                                ' releases it at once, leaving an empty file.
                                File.AppendText(ResourceStrings.GetString(589884921)).Close()
                            End If

                            Dim ADUser As CLS_ADUser_Info = LORVAVEX.EVRERA.BusinessLayer.CLS_ActiveDirectory.GetCurrentUser()

                            If (ADUser Is Nothing) Then
                                Throw New Exception("Error al verificar la seguridad del usuario.")
                            End If

                            ' gUsuario is set from the Active Directory GUID, so no password
                            ' prompt is needed on this path.
                            gUsuario = CLS_USUARIO.GetUsuarioByActiveDirectoryGUID_(ADUser.Guid)

                            If (gUsuario Is Nothing) Then
                                Throw New Exception(String.Format("El usuario de Active directoy: {0} no tiene licencia para el sistema", ADUser.Name))
                            End If

                            Dim _isValid = CLS_USUARIO.ExistUsuario_(gUsuario.Login, gUsuario.Password)
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Any auto-login failure shows its message and exits with code 0,
                        ' bypassing the outer handler and e.Cancel.
                        System.Environment.Exit(0)
                    End Try
                End If

                frmSplash.lblInfo.Text = "Cargando Sistema..."
                My.Application.DoEvents()

                ' On success the splash is disposed and startup continues to the main form.
                frmSplash.Dispose()        'Destruye la instancia de la forma SplasForm

            Catch ex As Exception
                ' Other exceptions cancel startup; the End statements above are not routed through
                ' this handler.
                MessageBox.Show(String.Format("No se puede iniciar el sistema. Contacte al proveedor. {0}", ex.Message))
                e.Cancel = True
            End Try

        End Sub

        ''' <summary>
        ''' Joins the arguments, strips two switch tokens, and treats the remainder as a file path.
        ''' If that file exists and its first line names a different executable, that program is
        ''' started in the file's folder and True is returned. Otherwise CurrentDirectory moves to
        ''' the file's folder. Example: a file whose first line is another program's path starts
        ''' that program; if the first line equals this executable's path, only the directory
        ''' changes.
        ''' </summary>
        Private Shared Function ValidarParametrosStartUP(e As ApplicationServices.StartupEventArgs) As Boolean

            Dim CancelStartup = False
            If e.CommandLine.Count = 0 Then
                CancelStartup = False
            Else
                Dim _cmdString = String.Join(ResourceStrings.GetString(589871517), e.CommandLine()).Replace(ResourceStrings.GetString(589885187), String.Empty).Replace(ResourceStrings.GetString(589884817), String.Empty)
                ' With only switches and no path, startup continues unchanged.
                If (String.IsNullOrEmpty(_cmdString)) Then Return CancelStartup
                Dim _file As New FileInfo(_cmdString)
                If _file.Exists Then
                    Dim _cmdLine = File.ReadLines(_file.FullName)(0)
                    ' The comparison is exact and case-sensitive, so the same path written with
                    ' different casing still triggers a relaunch.
                    If (Not String.IsNullOrEmpty(_cmdLine) AndAlso (Not Windows.Forms.Application.ExecutablePath.Equals(_cmdLine))) Then
                        ' The extra argument is appended only when the auto-login switch was
                        ' present, so the launched program receives that request too.
                        Dim _arg As String = String.Format(ResourceStrings.GetString(589885211), _cmdString) & IIf(e.CommandLine.Contains(ResourceStrings.GetString(589884817)), ResourceStrings.GetString(589885231), String.Empty)
                        Dim _start = New Process()
                        _start.StartInfo.FileName = _cmdLine
                        _start.StartInfo.Arguments = _arg
                        _start.StartInfo.WorkingDirectory = _file.DirectoryName
                        _start.Start()
                        CancelStartup = True
                        Return CancelStartup
                    End If
                End If
                ' This is reached when the file is missing or its first line is empty or names
                ' this executable; DirectoryName is taken from the path even when no file exists.
                If (Not (Environment.CurrentDirectory.Equals(_file.DirectoryName))) Then
                    Environment.CurrentDirectory = _file.DirectoryName
                End If
            End If

            Return CancelStartup
        End Function

        ''' <summary>
        ''' Only a message is shown; ExitApplication is left at its default.
        ''' </summary>
        Private Sub ErrorHandling(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            MessageBox.Show(String.Format("Error grave: Excepción = {0},{1},{2}", e.Exception.Message, vbCrLf, e.Exception.StackTrace))
        End Sub

    End Class
End Namespace
