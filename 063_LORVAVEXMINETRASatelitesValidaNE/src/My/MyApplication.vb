' Handles application startup: it sets the culture, loads configuration when none is present, and,
' when the command line carries a login, authenticates that user and may run a single command. The
' Startup event handler splits the command line into login, password, the Command field and the
' Arguments collection. It then calls the private overload, which maps the command to an
' AppActions call, a dialog, the external report tool or the pipe-based sync, and every path
' through that overload ends the process. For --SINCRONIZA, a named-pipe client is stored in
' m_pipeClient and connected before the check runs, so progress and errors can be written as ASCII
' text to whichever process listens on the pipe. QuoteArgument builds the argument string passed
' to the external report tool.
Imports LORVAVEX.EVRERA
Imports System.Threading
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites
Imports System.IO.Pipes
Imports System.Text
Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' Holds the third command-line token. The dispatcher trims and upper-cases it, so
        ''' "--sincroniza" and "--SINCRONIZA" select the same case.
        ''' </summary>
        Public Command As String = String.Empty
        Public IsStarted As Boolean = False
        ''' <summary>
        ''' Filled only when four or more tokens are present, with each token from the fourth onward
        ''' trimmed. It stays Nothing otherwise, which is why the dispatcher tests it before
        ''' indexing.
        ''' </summary>
        Public Arguments As System.Collections.Specialized.StringCollection
        ''' <summary>
        ''' Created and connected in SincronizaCFDI. EnviaMensaje writes to it, so that setup has to
        ''' happen first.
        ''' </summary>
        Private m_pipeClient As NamedPipeClientStream

        ''' <summary>
        ''' The steps run in a fixed order: culture, then configuration, then LoadDataFromApp, then
        ''' the login and the command. Tokens are login, optional password, command, then command
        ''' arguments. With one or two tokens the user is authenticated and startup carries on
        ''' normally; only three or more tokens lead into the dispatching overload.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try

                ' Sets the culture of the startup thread only; later CInt and CDbl conversions of
                ' command-line text on this thread follow its number rules.
                Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

                Dim PN, PV As String
                PN = Application.Info.ProductName
                SateliteProductName = PN
                PV = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location).FileVersion
                SateliteProductVersion = PV
                ' A new configuration is built only when none exists or its system connection
                ' string is blank; an existing one with a non-blank string is kept as is.
                If [GLOBAL].CONFIG Is Nothing OrElse [GLOBAL].CONFIG.SystemConnectionString.Trim() = String.Empty Then
                    [GLOBAL].CONFIG = New CLS_Config99("Configuracion")
                    With [GLOBAL].CONFIG
                        ' Read has to run before the assignments below, because each connection
                        ' string they copy comes from the values it loads.
                        .Read()
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                        .CLAVE_SISTEMA = "YOUR-SYSTEM-KEY"
                        Dim Pr = [GLOBAL].CONFIG.SystemConnectionString
                    End With
                End If
                AppActions.LoadDataFromApp()
                ' Command-line login is attempted only when no user with a non-blank login is
                ' already set and at least one token was passed.
                If (gUsuario Is Nothing OrElse gUsuario.Login.Trim() = String.Empty) AndAlso e.CommandLine.Count > 0 Then

                    ' A missing password token is checked as an empty string. On a failed check
                    ' the message is shown and End terminates the process at once, so no command
                    ' runs.
                    If CLS_USUARIO.ExistUsuario_(e.CommandLine(0), If(e.CommandLine.Count > 1, e.CommandLine(1), String.Empty)) Then
                        gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(e.CommandLine(0))
                    Else
                        MessageBox.Show("El Usuario y/o Contraseña Incorrecto, Favor de Verificar ", "Error de Acceso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End
                    End If
                    Dim PRC As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL()
                    ' Example: "jdoe secret --PREVIEWPDF ABC" gives Command "--PREVIEWPDF" and
                    ' Arguments {"ABC"}; with exactly three tokens Arguments stays Nothing.
                    If e.CommandLine.Count > 2 Then
                        Command = e.CommandLine(2)
                        If e.CommandLine.Count > 3 Then
                            Arguments = New System.Collections.Specialized.StringCollection
                            For i = 3 To e.CommandLine.Count - 1
                                Arguments.Add(e.CommandLine(i).ToString().Trim())
                            Next
                        End If
                        ' Every path through this overload ends the process, so startup does not
                        ' return to the framework once a command is given.
                        Me.MyApplication_Startup(e)
                    End If
                End If
            Catch ex As Exception
                ' Errors raised in this handler are only displayed, and startup then continues.
                MessageBox.Show(ex.TargetSite.Name & ":" & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Runs one command named by Command, reading its parameters from Arguments or from the raw
        ''' command line, and then terminates the process.
        ''' </summary>
        Private Sub MyApplication_Startup(e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
            Try
                Dim vpk = String.Empty
                Dim vc = String.Empty
                If Not IsNothing(Arguments) Then
                    ' The first argument is pre-parsed only when it has no "=" and has a "-" after
                    ' its first character. For example, "10-A,B;20-C" yields vpk "10,20" and vc
                    ' "''A'',''B'',''C''". A piece without "-", as in "10-A;20", makes
                    ' Split(...)(1) throw, and the catch then shows the error and ends the
                    ' process.
                    If (Arguments.Count > 0 AndAlso Arguments(0).IndexOf("=") < 0 AndAlso Arguments(0).IndexOf("-") > 0) Then
                        Dim cpmks = Arguments(0).Split(CChar(";"))
                        For Each p In cpmks

                            vpk = CStr(IIf(vpk = String.Empty, p.Split(CChar("-"))(0), vpk & "," & p.Split(CChar("-"))(0)))
                            For Each c In p.Split(CChar("-"))(1).Split(CChar(","))
                                vc = CStr(IIf(vc = String.Empty, "''" & c & "''", vc & "," & "''" & c & "''"))
                            Next
                        Next
                    End If
                End If
                If Not (Command Is Nothing) AndAlso Command.Trim() <> String.Empty Then
                    Dim Dir As String = Command.Trim().ToUpper()
                    ' VB cases never fall through. Most cases call End themselves, and those that
                    ' don't still reach the End after the Select, so the process terminates after
                    ' any command, recognised or not.
                    Select Case Dir

                        Case "--SINCRONIZACFDI"
                            AppActions.SincronizaCfdi(e)
                            End
                        Case "--SINCRONIZACFDIV2"
                            AppActions.SincronizaCfdiV2(Nothing, e)
                            End
                        Case "--EJECUTODECOMPROBANTES"
                            AppActions.EjecutoDeComprobantes(Nothing)
                            End
                        Case "--VALIDADESCARGAS"
                            AppActions.ValidaDescargas(Nothing)
                            End
                        Case "--CONSULTAESTADOCFDI"
                            AppActions.ConsultaEstadoCFDI(Nothing)
                            End
                        Case "--CONSULTAESTADOCANCELACION"
                            AppActions.ConsultaEstadoCancelacion(Nothing)
                            End
                        Case "--PROCESODESCARGASMANUALESANALIZA"
                            AppActions.ValidaDescargasManuales(Nothing)
                            End
                        Case "--REPORTERECEPTORES"
                            AppActions.ShowReporteReceptores()
                            End
                        Case "--OPENSBREC"
                            If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                                ' The first argument is converted with CInt to the direction enum;
                                ' non-numeric text throws into the catch, which ends the process.
                                AppActions.OpenSbDescargas(Nothing, CType(CInt(Arguments(0)), Facturak.CLS_ComprobanteInfo.eCFDDirection), False)
                            Else
                                AppActions.OpenSbDescargasRec(Nothing)
                            End If
                            End
                        Case "--OPENSBPAC"
                            ' Needs three arguments: a direction number, text that CBool accepts,
                            ' and an integer.
                            If Arguments IsNot Nothing AndAlso Arguments.Count > 2 Then
                                AppActions.OpenSbDescargas(Nothing, CType(CInt(Arguments(0)), Facturak.CLS_ComprobanteInfo.eCFDDirection), CBool(Arguments(1)), CInt(Arguments(2)))
                            Else
                                MessageBox.Show("Faltan Parámetros Para Procesar el Comando", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If
                            End
                        Case "--PREVIEWPDF"
                            If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                                AppActions.VistaPreviaCfdPorUUID(Nothing, Arguments(0))
                            Else
                                MessageBox.Show("Faltan Parámetros Para Procesar el Comando", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If
                            End
                        Case "--OPENADDENDASDEFINIATIVAS"
                            AppActions.VistaControlAddendas(Nothing, "DEFINITIVAS")
                            End
                        Case "--OPENADDENDASPARAMETRIZADAS"
                            AppActions.VistaControlAddendas(Nothing, "PARAMETRIZADAS")
                        ' This case has an empty body, so the command runs nothing before the
                        ' final End.
                        Case "--OPENADDENDAS"
                        Case "--OPENADDENDASESPECIALES"
                            AppActions.VistaControlAddendas(Nothing, "ESPECIALES")
                        Case "--OPENADDENDASCLIENTE"
                            AppActions.VistaControlAddendas(Nothing, "CLIENTE")
                        Case "--OPENSBMPACMASIVO"
                            AppActions.ShowMasiveCert(Nothing)
                            End
                        Case "--SINCRONIZAMANUAL"
                            AppActions.SincronizaCfdiManual(Nothing)
                            End
                        Case "--SHOWCFDXML"
                            ' Reads the raw fourth token instead of Arguments, so it is not
                            ' trimmed. If that token is absent, the index throws and the catch
                            ' ends the process.
                            AppActions.ShowCfdXml(e.CommandLine(3))
                            End
                        Case "--OPENREFC"
                            AppActions.VistaPreviaComprobante(e.CommandLine(3))
                            End
                        Case "--OPENSBPACREC"
                            AppActions.OpenSbDescargasRec(Nothing)
                            End
                        Case "--VALIDACFDIS", "--VALIDAMANUAL"
                            AppActions.ValidaDescargas(Nothing)
                            End
                        Case "--PROCCOMPPENDBYUUID", "--PROCESODESCARGASMANUALES"
                            AppActions.ValidaDescargasPorUUID(Nothing)
                            End
                        Case "--CONFIGURACION"
                            Dim frmConfig As New ConfigurationForm
                            frmConfig.ShowDialog()
                            End
                        Case "--OPCIONES"
                            Dim frmOptions As New OptionsDialog
                            frmOptions.ShowDialog()
                            End
                        Case "--LISTADO"
                            Dim frmList As New ListDialog
                            frmList.ShowDialog()
                            End
                        Case "--OPENXFEC"
                            Dim frmSource As New Facturak.eFacturasWinForms.xFEC820110 With {.SourceDataFrom = CType(0, Facturak.eFacturasWinForms.xFEC820110.TypeSource)}
                            frmSource.ShowDialog()
                            End
                        Case "--EJECTUTAR"
                            End
                        Case "--EJECTUTARERP"
                            End
                        Case "--EXPORTAR"
                            Dim frmExport As New ExportDialog
                            frmExport.SetMode(ExportDialog.ExportMode.Emitidos)
                            frmExport.ShowDialog()
                            End
                        Case "--DESCARGASMANUALES"
                            If Not IsNothing(Arguments) Then
                                If Arguments.Count > 1 Then
                                    ' The first argument means True only when it equals the number
                                    ' 1, and non-numeric text throws. The second argument is
                                    ' optional and defaults to an empty string.
                                    AppActions.ProcesaDescargasManuales(Nothing, CDbl(Arguments(0)) = 1, Arguments(1))
                                Else
                                    AppActions.ProcesaDescargasManuales(Nothing, CDbl(Arguments(0)) = 1, String.Empty)
                                End If
                            Else
                                AppActions.ProcesaDescargasManuales(Nothing, False, String.Empty)
                            End If
                            End
                        Case "--DESCARGASMANUALESEMPRESA"
                            Try
                                If Not IsNothing(Arguments) Then
                                    Try
                                        ' If the company id can't be converted or activated, the
                                        ' process ends here without any message.
                                        Dim EmpresaId As Integer = CInt(Arguments(0))
                                        AppActions.SetEmpresaActiva(CInt(Arguments(0)))
                                    Catch exEmpresa As Exception
                                        End
                                    End Try
                                    Facturak.MOD_General.gGeneralConfig = New Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                                    ' A second argument is required: with only the company id,
                                    ' Arguments(1) throws, and the outer catch shows the error
                                    ' before End.
                                    If Arguments.Count > 2 Then
                                        AppActions.ProcesaDescargasManuales(Nothing, CDbl(Arguments(1)) = 1, Arguments(2))
                                    Else
                                        AppActions.ProcesaDescargasManuales(Nothing, CDbl(Arguments(1)) = 1, String.Empty)
                                    End If
                                End If
                            Catch exDescargas As Exception
                                MessageBox.Show("Error: " & exDescargas.Message)
                            End Try
                            End
                        Case "--REPORTEPENDPORENTREGAREC"
                            AppActions.ShowReportePendientesPorEntregarRec()
                            End
                        Case "--REPORTECARTASPORTE"
                            AppActions.ShowReporteCartasPorte()
                            End
                        Case "--EXITPROCESS"
                            AppActions.ExitProcess(e)
                            End
                        Case "--REPORTECARTASPORTEREC"
                            AppActions.ShowReporteCartasPorteRec()
                            End
                        Case "--RELAYSYNC"
                            AppActions.RelaySync()
                            End
                        Case "--RELAYSINDESARROLLO"
                            AppActions.ProcesaComando(Command.Trim().ToUpper())
                            End
                        Case "--SHOWCFDIS"
                            Dim frmCfdi As New CfdiRibbonForm
                            frmCfdi.ShowDialog()
                            End
                        Case "--REPORTEADOR"
                            ' A relative file name is checked against the current working
                            ' directory, which need not be the executable's folder.
                            If System.IO.File.Exists("Reporteador.exe") Then
                                If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                                    ' Login, password and report name are each quoted with
                                    ' QuoteArgument, so spaces or quotes in them survive the child
                                    ' process's command-line parsing.
                                    Process.Start("Reporteador.exe", String.Format("{0} {1} {2}", QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), QuoteArgument(Arguments(0))))
                                Else
                                    MessageBox.Show("Falta el Parámetro del Reporte", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                End If
                            Else
                                MessageBox.Show("No se encontró el Reporteador")
                            End If
                            End
                        Case "--REPORTEADORREC"
                            If System.IO.File.Exists("Reporteador.exe") Then
                                If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                                    Process.Start("Reporteador.exe", String.Format("{0} {1} {2}", QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), QuoteArgument(Arguments(0))))
                                Else
                                    MessageBox.Show("Falta el Parámetro del Reporte", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                End If
                            Else
                                MessageBox.Show("No se encontró el Reporteador")
                            End If
                            End
                        Case "--SINCRONIZAMANUALPAC"
                            AppActions.SincronizaCfdiManualPac(Nothing)
                            End
                        Case "--OPENRELAY"
                            ' The "Relay" default applies only when Arguments exists but is empty.
                            ' As the Startup handler fills it, Arguments is never empty when set,
                            ' so the first argument is always used.
                            Dim Param As String = "Relay"
                            If Arguments IsNot Nothing Then
                                If Arguments.Count > 0 Then
                                    Param = Arguments(0)
                                End If
                                AppActions.ShowRelayXml(Param)
                            Else
                                MsgBox("Faltan Parámetros")
                            End If
                            End
                        Case "--RTYBSTOSQL"
                            Dim Param As String = String.Empty
                            If Arguments IsNot Nothing Then
                                If Arguments.Count > 0 Then
                                    Param = Arguments(0)
                                End If
                                AppActions.ReadyToSQL(Param)
                            Else
                                MsgBox("Faltan Parámetros")
                            End If
                            End
                        Case "--SHOWEVR"
                            Dim Param As String = String.Empty
                            If Arguments IsNot Nothing Then
                                If Arguments.Count > 0 Then
                                    Param = Arguments(0)
                                End If
                                AppActions.ShowEVR(Param)
                            Else
                                MsgBox("Faltan Parámetros")
                            End If
                            End
                        Case "--SETEVR"
                            Dim Param As String = String.Empty
                            If Arguments IsNot Nothing Then
                                If Arguments.Count > 0 Then
                                    Param = Arguments(0)
                                End If
                                AppActions.SetEVR(Param)
                            Else
                                MsgBox("Faltan Parámetros")
                            End If
                            End
                        Case "--ASIGWTOKENTOREL"
                            Dim Param As String = String.Empty
                            If Arguments IsNot Nothing Then
                                If Arguments.Count > 0 Then
                                    Param = Arguments(0)
                                End If
                                AppActions.AsignacionTokensRelayFTP(Param)
                            Else
                                MsgBox("Faltan Parámetros")
                            End If
                            End
                        Case "--CFDSTOTXT"
                            Dim Param As String = String.Empty
                            If Arguments IsNot Nothing Then
                                If Arguments.Count > 0 Then
                                    Param = Arguments(0)
                                End If
                                AppActions.ComprobantesCFDSTOTXT(Param)
                            Else
                                MsgBox("Faltan Parámetros")
                            End If
                            End
                        Case "--OPENMAN"
                            AppActions.ShowManager(Me.Arguments)
                            End
                        Case "--OPENDIOT"
                            AppActions.ProbarConexionRelay()
                            End
                        Case "--REPORTERECIBIDOS"
                            AppActions.ShowReporteRecibidos(Me.Arguments, CType(1, Facturak.DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos))
                            End
                        Case "--REPORTERECIBIDOSPAGOS"
                            AppActions.ShowReporteRecibidos(Me.Arguments, CType(2, Facturak.DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos))
                            End
                        Case "--SINCRONIZA"
                            ' SincronizaCFDI exits the process in its own Finally block, so the
                            ' End after it is not reached.
                            Call SincronizaCFDI()
                            End
                        Case Else
                            MessageBox.Show("Parámetro no Reconocido")
                            End
                    End Select
                End If
                End
            Catch ex As Exception
                ' Any failure in a command ends the process after showing the message and stack
                ' trace.
                MessageBox.Show("Error: " & ex.Message & vbCrLf & ex.StackTrace)
                End
            End Try
        End Sub

        ''' <summary>
        ''' Wraps the value in double quotes, escaped by the Windows command-line rule that
        ''' backslashes are special only before a quote. A run of n backslashes before a quote
        ''' becomes 2n+1 backslashes, before any other character it stays n, and at the end it
        ''' becomes 2n. Nothing becomes "". For example, a\"b becomes "a\\\"b", and C:\dir\ becomes
        ''' "C:\dir\\", so the closing quote is not escaped.
        ''' </summary>
        Private Shared Function QuoteArgument(ByVal value As String) As String
            If value Is Nothing Then value = String.Empty
            Dim sb As New StringBuilder("""")
            ' Counts pending backslashes; they are written only once the next character shows
            ' whether they must be doubled.
            Dim backslashes As Integer = 0
            For Each ch As Char In value
                If ch = "\"c Then
                    backslashes += 1
                ElseIf ch = """"c Then
                    ' Doubling the run keeps the backslashes literal, and the extra one escapes
                    ' the quote itself.
                    sb.Append("\"c, backslashes * 2 + 1)
                    sb.Append(ch)
                    backslashes = 0
                Else
                    sb.Append("\"c, backslashes)
                    sb.Append(ch)
                    backslashes = 0
                End If
            Next
            ' Trailing backslashes sit right before the closing quote, so they are doubled.
            sb.Append("\"c, backslashes * 2)
            sb.Append(""""c)
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Sends text to the pipe listener. ASCII encoding turns any non-ASCII character, such as
        ''' an accented letter in an exception message, into '?'. Messages are written back to back
        ''' with no separator or length prefix, so the listener receives one continuous byte stream.
        ''' </summary>
        Private Sub EnviaMensaje(ByVal Mensaje As String)

            'enviamos mensaje
            Dim wBuffer As Byte() = Encoding.ASCII.GetBytes(Mensaje)
            ' Depends on m_pipeClient having been created and connected by SincronizaCFDI; while
            ' it is Nothing this line throws NullReferenceException.
            m_pipeClient.Write(wBuffer, 0, wBuffer.Length)

        End Sub

        Private Sub SincronizaCFDI()
            Try
                ' No server name is given, so the client targets a pipe on the local machine.
                Me.m_pipeClient = New NamedPipeClientStream("consoftvalidanetpipe")
                Dim chk As New ValidaNET.BusinessLayer.AssemblyStructures.CLS_ChkValidaNet
                ' Connect without a timeout waits until a server with this pipe name is available,
                ' so the process blocks while no listener exists.
                m_pipeClient.Connect()
                ' The handler is attached only after the connection is up, so each progress event
                ' can be written at once.
                AddHandler chk.ProgressPercent, AddressOf CurrentBook_ProgressPercent
                chk.ExecuteAssemblyBookStructure()
            Catch ex As Exception
                ' If the failure happened before the pipe was connected, this write throws as
                ' well, and the Finally block still runs.
                Call EnviaMensaje(String.Format("Error:{0}", ex.Message))
            Finally
                ' The exit code is 0 on both success and failure, so the listener learns of errors
                ' only through "Error:" messages.
                Environment.Exit(0)
            End Try
        End Sub

        ''' <summary>
        ''' Reports each progress value over the pipe; a pct of 45, for example, sends
        ''' "Progreso:45".
        ''' </summary>
        Private Sub CurrentBook_ProgressPercent(ByVal pct As Short)
            Call EnviaMensaje("Progreso:" & pct.ToString)
        End Sub
    End Class
End Namespace
