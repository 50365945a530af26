Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Collections.Specialized
Imports System.IO
Imports System.IO.Pipes
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Threading
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.ValidaNET.BusinessLayer.AssemblyStructures
Imports LORVAVEX.EVRERA.GLOBAL
Namespace My
	' Los siguientes eventos están disponibles para MyApplication:
	' Startup: Generado al iniciar la aplicación, antes de crear el formulario de inicio.
	' Shutdown: Generado tras cerrarse todos los formularios de la aplicación. Este evento no se genera si la aplicación
	' termina de forma anómala.
	' UnhandledException: Generado si la aplicación detecta una excepción no controlada.
	' StartupNextInstance: Generado al iniciar una aplicación de instancia única y si ésta ya está activa. 
	' NetworkAvailabilityChanged: Generado cuando se conecta o se desconecta la conexión de red.
	Partial Friend Class MyApplication

        ''' <summary>
        ''' Option code taken from the third command-line argument.
        ''' </summary>
        Public AppParams As String = ""
        Public ExistParam As Boolean = False

        Public OptionParameters As StringCollection

        Private ClientStream As NamedPipeClientStream

        ''' <summary>
        ''' Pipe name shared with the host process that receives progress messages.
        ''' </summary>
        Public Const Server As String = "ConnectionServer"

		<Global.System.Diagnostics.DebuggerStepThroughAttribute()>
		Public Sub New()
			MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
			' Several copies may run at the same time, for example one per option launched by a
			' host.
			Me.IsSingleInstance = False
			Me.EnableVisualStyles = True
			Me.SaveMySettingsOnExit = True
			' The application closes when the main form closes, even if other forms are still
			' open.
			Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
		End Sub

		Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
			Try
				' Set on the startup thread so that dates and numbers are formatted and parsed
				' with Mexican Spanish rules.
				Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
				LORVAVEX.EVRERA.GLOBAL.SateliteProductName = "ValidaNET"
				' Version comes from the file version resource of this executable, not from its
				' assembly version.
				LORVAVEX.EVRERA.GLOBAL.SateliteProductVersion = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileVersion

				' Configuration is read only when none exists or it has no system connection
				' string. An existing configuration is kept as is.
				If CONFIG Is Nothing OrElse CONFIG.SystemConnectionString.Trim() = "" Then
					CONFIG = New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex")
					With CONFIG
						.Read()
						.CONN_STRING_SIST = .EstuderConnectionString
						.CONN_STRING_PASS = .PassConnectionString
						.CONN_STRING_BOOK = .SystemConnectionString
						.CLAVE_SISTEMA = "eFact"
						Dim connStr As String = CONFIG.SystemConnectionString
						connStr = connStr
					End With
				End If

				MOD_General.SetInitialParamters()

                If (gUsuario Is Nothing OrElse gUsuario.Login.Trim() = "") Then
					' Arguments are: 0 login, 1 password, 2 option code, 3 and later option
					' parameters. The command line is read only when no user is signed in yet.
					If e.CommandLine.Count > 0 Then
						If LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(e.CommandLine(0), If(e.CommandLine.Count > 1, e.CommandLine(1), String.Empty)) Then
							gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(e.CommandLine(0))
						Else
							' End stops the process at once, so an unknown user never reaches the
							' main form.
							MessageBox.Show("No existe el usuario", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
							End
						End If

                        ''Revisamos si tenemos parámetros para iniciar alguna opción del sistema
                        Dim _SateliteBAL = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL

						If e.CommandLine.Count > 2 Then
                            AppParams = e.CommandLine(2)

                            If e.CommandLine.Count > 3 Then
                                ' OptionParameters stays Nothing unless a fourth argument exists.
                                ' That is why the branches below test for Nothing before indexing.
                                OptionParameters = New StringCollection

								For LC = 3 To e.CommandLine.Count - 1
                                    OptionParameters.Add(e.CommandLine(LC).ToString.Trim)
                                Next
                            End If

                            ' Every branch of CheckAndPerformAppParams ends with End or reaches
                            ' the End after the Select, so any third argument runs one option and
                            ' closes the process without opening the main form.
                            CheckAndPerformAppParams(e)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' The error is only shown. e.Cancel is not set, so startup continues and the main
                ' form still opens.
                MessageBox.Show(ex.TargetSite.Name & " : " + ex.Message)
            End Try
        End Sub

        Private Sub CheckAndPerformAppParams(e As ApplicationServices.StartupEventArgs)
			Try

				Dim listEmpty As String = ""
				Dim paramsEmpty As String = ""

				If Not IsNothing(OptionParameters) AndAlso OptionParameters.Count > 0 Then
					' Only runs when the first option parameter has a dash after its first
					' character and does not contain URLDOC.
					If OptionParameters(0).IndexOf("URLDOC") < 0 AndAlso OptionParameters(0).IndexOf("-") > 0 Then
						Dim arrLists As String() = OptionParameters(0).Split(";"c)
						For Each item As String In arrLists
							' Builds two comma lists from "LIST-p1,p2;LIST2-p3". For example
							' "A-1,2;B-3" gives listEmpty "A,B" and paramsEmpty "'1','2','3'".
							listEmpty = IIf(listEmpty = "", item.Split("-"c)(0), listEmpty + "," + item.Split("-"c)(0))
							For Each param As String In item.Split("-"c)(1).Split(","c)
								paramsEmpty = IIf(paramsEmpty = "", "'" + param + "'", paramsEmpty + ",'" + param + "'")

							Next
						Next
					End If
				End If

				If AppParams IsNot Nothing AndAlso AppParams.Trim() <> "" Then
					' The code is trimmed and upper-cased, so "cda" and " CDA " both select CDA.
					Select Case AppParams.Trim().ToUpper()
						Case "AA"
							PerformMenuCompaniaClick(e)
							End

						Case "AF" ' Llamar al administrador de plantillas de correo
							PerformMenuCorreoTemplateClick(Nothing, e)
							End

						Case "AG" ' Llamar al configurador de formatos de impresión
							PerformMenuFormatoImpresionClick(Nothing)
							End

						Case "AAJ" ' Llamar directamente las reglas de impresión
							PerformReglasDeImpresionClick(Nothing)
							End

						Case "AAJ2" ' Llamar directamente las reglas de impresión
							PerformReordenarReglasDeImpresionClick(Nothing)
							End

						Case "AAK1" ' Llamar directamente a la configuración de la aplicación
							PerformMenuGeneralvALIDANETConfigClick(Nothing)
							End

						Case "ACI" ' Llamar a Asistente
							performAsistenteValidanet(Nothing)
							End

						Case "BBA" ' Llamar al Catálogo de Proveedores
							PerformMenuProveedoresClick()
							End

						Case "CDA" ' Llamar al proceso de importación de facturas (Versión eFacturaNET)
							If OptionParameters IsNot Nothing AndAlso OptionParameters.Count > 0 Then
								PerformImportCfd(Nothing, OptionParameters(0), False)
							Else
								PerformImportCfd(Nothing)
							End If
							End

						Case "CDA2" ' Llamar al proceso de importación de facturas (Versión eFacturaNET)
							If OptionParameters IsNot Nothing AndAlso OptionParameters.Count > 2 Then
								PerformImportCfd2(Nothing, OptionParameters(0), OptionParameters(1), OptionParameters(2))
							Else
								MessageBox.Show("Falta parámetro", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
							End If
							End

						Case "CDAII" ' Llamar al proceso de importación de facturas (Versión eFacturaNET)
							If OptionParameters IsNot Nothing AndAlso OptionParameters.Count > 0 Then
								PerformImportCfdII(Nothing, OptionParameters(0))
							Else
								MessageBox.Show("Falta parámetro", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
							End If
							End

						' CEA passes "14", the same value shown for the CEA13, CEA15 and CEA16
						' variants that pass their own numbers.
						Case "CEA" '' . Facturas CFD v2 recibidas de proveedores.
							PerformReceivedInvoices(Nothing, "14")
							End

						Case "CEA13" '' . Facturas CFD v2 recibidas de proveedores.
							PerformReceivedInvoices(Nothing, "13")
							' Exit Select still reaches the End after the Select, so the process
							' ends as in the other branches.
							Exit Select

						Case "CEA14" '' . Facturas CFD v2 recibidas de proveedores.
							Exit Select

						Case "CEA15" '' . Facturas CFD v2 recibidas de proveedores.
							PerformReceivedInvoices(Nothing, "15")
							Exit Select

						Case "CEA16" '' . Facturas CFD v2 recibidas de proveedores.
							PerformReceivedInvoices(Nothing, "16")
							Exit Select

						Case "CEA2" '' . Facturas CFD v2 recibidas de proveedores.
							PerformReceivedInvoices2(Nothing)
							End

						Case "DA" ' Llamar al proceso de envío de facturas
							PerformSendCFD2Customer(Nothing)
							End

						Case "MFR" ' Manda a visualizar el reporte de FACT RECIBIDAS
							' Reads the raw fourth argument, untrimmed, rather than
							' OptionParameters.
							PerformPreviewDataFactRecibidas(e.CommandLine(3))
							End

						Case "VFR" ' Manda a visualizar el archivo XML
							VerXMLFact(e.CommandLine(3))
							End

						Case "61" '' Llamar al proceso de importación de facturas (Versión eFacturaNET)
							PerformImportCfd(Nothing)
							End

						Case "RI", "70" '' Reglas de Impresión 
							PerformReglasDeImpresionClick(Nothing)
							End

						Case "FI", "71" ''Formatos de impresión
							PerformFormatosDeImpresion(Nothing)
							End

						Case "63" ''Mostrar pantalla de administración 
							Dim vFEC63 As New xFEC630010
							vFEC63.ShowDialog()
							End

						Case "63.12" ''Mostrar pantalla de administración 
							Dim vFEC63 As New xFEC630012
							vFEC63.ShowDialog()
							End

						Case "82" ''Mostrar pantalla de administración 
							Dim vFEC82 As New xFEC820010
							vFEC82.ShowDialog()
							End

						Case "82.01"
							Dim vFEC82 As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC820110() With {.SourceDataFrom = LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC820110.TypeSource.ValidaNET}
							vFEC82.ShowDialog()
							End

						Case "82.02"

							End

						Case "82.03"

							End

						Case "82.04"
							Dim vFEC82 As New xFEC820210() With {.SourceDataFrom = xFEC820210.TypeSource.ValidaNET}
							vFEC82.ShowDialog()
							End

						Case "RECEIVECFD"
							If Not IsNothing(OptionParameters) Then
								If OptionParameters.Count > 1 Then
									' The first option parameter is compared as a number, so "1"
									' gives True and other numbers give False. A non-numeric value
									' throws and lands in the Catch below.
									PerformReceiveCFDsClick(Nothing, (OptionParameters(0) = 1), OptionParameters(1))
								Else
									PerformReceiveCFDsClick(Nothing, (OptionParameters(0) = 1), "")
								End If
							Else
								PerformReceiveCFDsClick(Nothing, False, "")
							End If
							PerformReceiveCFDsClick(Nothing, False, "")
							End

                        Case "RECEIVECFD2"
                            Try
                                If Not IsNothing(OptionParameters) Then
                                    Try
                                        ' Option parameters here are: connection id, flag (1 =
                                        ' True), optional third value. A non-numeric id ends the
                                        ' process with no message.
                                        Dim connid As Integer = CInt(OptionParameters(0))
                                        ChangeConfig99Connection(CInt(OptionParameters(0)))
                                    Catch
                                        End
                                    End Try
                                    ' Loaded after the connection switch, so the configuration
                                    ' comes from the selected connection.
                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                                    If OptionParameters.Count > 2 Then
                                        PerformReceiveCFDsClick(Nothing, (OptionParameters(1) = 1), OptionParameters(2))
                                    Else
                                        PerformReceiveCFDsClick(Nothing, (OptionParameters(1) = 1), "")
                                    End If
                                End If
                            Catch
                            End Try
							End

                        Case "DH"
                            PerformDownloadCertificates()
							End

						Case "DIJ"
							perfromMailTemplateRulers()
							End

						Case "RECIBIDASVALIDASAT"
							PerformValidaContraSATClick(e)
							End

						Case "DCV"
							ExecuteValidaNETChk()
							End

						Case "BCFD"
							PerformBitacoraCFDI()
							End

						Case "DJ"
							' The option code itself is passed on, already trimmed and
							' upper-cased.
							PerformParamValidaNET(AppParams.Trim().ToUpper)
							End

						Case "63.14" ''Mostrar pantalla de administración 
							Dim vFEC63 As New xFEC630014
							vFEC63.ShowDialog()
							End

						Case "PCAN" ''PERMITE CANCELAR FACTURAS MEDIANTE EL SOFTWARE CANCELANET
							' File.Exists and Process.Start resolve this relative name against the
							' current working directory, not the executable's folder.
							If File.Exists("CancelaNet.exe") Then
								'El usuario debe ser validado para poder ejecutar la aplicación
								'por parámetro se envian usuario y clave
								If OptionParameters IsNot Nothing AndAlso OptionParameters.Count > 0 Then
									' The signed-in login and password are passed as plain
									' command-line arguments, followed by the option code and the
									' first option parameter.
									Process.Start("CancelaNet.exe", $"{gUsuario.Login} {gUsuario.Password} PCAN {OptionParameters(0)}")
								Else
									MessageBox.Show("Falta parámetro: 0 - Facturak, 1 - ValidaNet", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
								End If
							Else
								MessageBox.Show("Se requiere CancelaNet.exe para poder ejecutar esta opción.")
							End If
							End

						Case "PCANM" ''PERMITE CANCELACIÓN MASIVA MEDIANTE EL SOFTWARE CANCELANET
							If File.Exists("CancelaNet.exe") Then
								'El usuario debe ser validado para poder ejecutar la aplicación
								'por parámetro se envian usuario y clave
								If OptionParameters IsNot Nothing AndAlso OptionParameters.Count > 0 Then
									Process.Start("CancelaNet.exe", $"{gUsuario.Login} {gUsuario.Password} PCAN {OptionParameters(0)}")
								Else
									MessageBox.Show("Falta parámetro: 0 - Facturak, 1 - ValidaNet", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
								End If
							Else
								MessageBox.Show("Se requiere CancelaNet.exe para poder ejecutar esta opción.")
							End If
							End

						Case "CFR"
							PerformConfigReceivedInvoices(Nothing)
							End

						Case "VXMLRECPAG" ''comprobante de pago recibido visualizar
							Dim vClaveMaster As String = "*"
							' OptionParameters is created only when a fourth argument is present,
							' so Nothing here means no document key was given.
							If OptionParameters IsNot Nothing Then
								If OptionParameters.Count > 0 Then
									vClaveMaster = OptionParameters(0)
								End If

								VisualizarXMLPagosREC(vClaveMaster)
							Else
								MsgBox("No ha seleccionado ningún documento")
							End If
							End

						Case "EXPXMLRECPAG" ''comprobante de pago recibido exportar XML
							Dim vClaveMaster As String = ""
							If OptionParameters IsNot Nothing Then
								If OptionParameters.Count > 0 Then
									vClaveMaster = OptionParameters(0)
								End If

								ExportarXMLRECPAG(vClaveMaster)
							Else
								MsgBox("No ha seleccionado ningún documento")
							End If
							End

						Case "VRECPAG" ''comprobante de pago recibido visualizar
							Dim vClaveMaster As String = ""
							If OptionParameters IsNot Nothing Then
								If OptionParameters.Count > 0 Then
									vClaveMaster = OptionParameters(0)
								End If

								VisualizarRECPAG(vClaveMaster)
							Else
								MsgBox("No ha seleccionado ningún documento")
							End If
							End

						Case "EXPPDFRECPAG" ''comprobante de pago recibido exportar PDF
							Dim vClaveMaster As String = ""
							If OptionParameters IsNot Nothing Then
								If OptionParameters.Count > 0 Then
									vClaveMaster = OptionParameters(0)
								End If

								ExportarPDFRECPAG(vClaveMaster)
							Else
								MsgBox("No ha seleccionado ningún documento")
							End If
							End

						Case "IMP2GDTRECPAG" ''comprobante de pago recibido IMP2GDT
							Dim vClaveMaster As String = ""
							If OptionParameters IsNot Nothing Then
								If OptionParameters.Count > 0 Then
									vClaveMaster = OptionParameters(0)
								End If

								Import2GuartadaRECPAG(vClaveMaster)
							Else
								MsgBox("No ha seleccionado ningún documento")
							End If
							End

						Case "EXPORTLINEALRECPAG" ''comprobante de pago recibido EXPORTLINEALRECPAG
							Dim vClaveMaster As String = ""
							If OptionParameters IsNot Nothing Then
								If OptionParameters.Count > 0 Then
									vClaveMaster = OptionParameters(0)
								End If

								ExportLinealRECPAG(vClaveMaster)
							Else
								MsgBox("No ha seleccionado ningún documento")
							End If
							End

						Case "SPI" ' Importar proveedores
							PerformSuppliersImport(OptionParameters)
							End

						Case "SPJ" ' Avisar sobre pendientes no resueltos
							PerformNotifyPendingCFD()
							End

						Case "SPM" ' Enviar correos de reporte de facturas recibidas
							PerformSendReceivedReports(OptionParameters, LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Pagadas)
							End
						Case "SPN" ' Enviar correos de reporte de facturas recibidas
							PerformSendReceivedReports(OptionParameters, LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Vencidas)
							End
						Case "CHKAUTO"
							ExecuteCHKAUTO()
							End
						Case Else
							MessageBox.Show("El parámetro indicado no es válido.")
							End
					End Select
				End If
				End
			Catch ex As Exception
				MessageBox.Show("CheckAndPerformAppParams :" & ex.Message & vbCrLf & ex.StackTrace)
				End
			End Try
		End Sub

		Private Sub ExecuteCHKAUTO()
			Try
				' Takes a single argument, so this is a pipe name on the local machine. It must
				' match the name the host listens on.
				ClientStream = New NamedPipeClientStream(Server)

				Dim vConsult As New CLS_ChkValidaNet

				' Connect has no timeout and blocks until the host pipe server accepts.
				ClientStream.Connect()

				' Attached before the run starts so that every progress step is forwarded to the
				' host.
				AddHandler vConsult.ProgressPercent, AddressOf ProgressPercent

				vConsult.ExecuteAssemblyBookStructure()

			Catch ex As Exception
				SendMessage($"[ERROR]:{ex.Message}")
			Finally
				' Always exits with code 0, even on failure. The host learns of errors only
				' through the "[ERROR]:" message.
				Environment.Exit(0)
			End Try
		End Sub

		''' <summary>
		''' Obtiene el evento cuando cambia el progreso de la tarea
		''' </summary>
		Private Sub ProgressPercent(percent As Short)
			' Messages have no terminator, for example "[PROGRESS]42". The host reads a byte
			' stream and must split it on the bracketed prefixes.
			SendMessage("[PROGRESS]" & percent.ToString())
		End Sub

		''' <summary>
		''' Envia un mensaje al proceso host
		''' </summary>
		''' <param name="Message">Mensaje</param>
		Private Sub SendMessage(Message As String)
			' ASCII encoding turns non-ASCII characters such as accented letters into '?' before
			' they reach the host.
			Dim MessageByte As Byte() = Text.Encoding.ASCII.GetBytes(Message)

			ClientStream.Write(MessageByte, 0, MessageByte.Length)
		End Sub

		<Global.System.Diagnostics.DebuggerStepThroughAttribute()>
		Protected Overrides Sub OnCreateMainForm()
            ' Reached only when startup did not end the process, that is when no option code was
            ' given.
            MainForm = My.Forms.xVEM100011
        End Sub
	End Class
End Namespace
