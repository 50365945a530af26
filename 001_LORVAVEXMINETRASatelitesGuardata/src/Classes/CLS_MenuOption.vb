' Turns a menu option key into an action for the Guardata satellite: PerformOption trims and
' uppercases OptionKeys, picks a branch and reads any extra values from ParameterList, which the
' base class supplies. Most branches open a modal form through PerformForm, run a named report or
' OLAP cube, or start AuditaNET.exe through a hidden cmd.exe and wait for it, passing the current
' user's quoted login and password. Some branches first call VerifySelectedProject or assign
' connection strings on the shared CONFIG object, so later calls in the same process that read
' CONFIG use the chosen database. Exceptions that a helper does not handle itself reach the single
' handler in PerformOption and are shown in a message box, while CHKAUTO ends the process with an
' exit code after reporting over a named pipe.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Properties
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.eBOOK.Forms
Imports System.IO
Imports System.IO.Pipes
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms.FenreVik
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Utilities
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms.Utilerias
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.data.enumerations
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms.FenreVik.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Xml
Imports System.Runtime.InteropServices
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL

Namespace Classes
Public Class CLS_MenuOption
    Inherits BaseMenuOptions
    Public ExistParam As Boolean = False
    Public Sub New(ByVal MenuOptionKeys As String)
        MyBase.New(MenuOptionKeys)
    End Sub


    ''' <summary>
    ''' Dispatches on the trimmed, uppercased key, so " gab" and "GAB" reach the same branch. Each
    ''' branch reads its parameters by fixed position, and an unknown key shows the "no existe"
    ''' message instead of throwing. Any exception from a branch, including those rethrown by
    ''' helpers, is caught at the end and shown with its stack trace, so the caller never receives
    ''' it.
    ''' </summary>
    Public Overrides Sub PerformOption()
        'Ejecutar la lógica
        Try
            Dim Opcion As String = ""
            Opcion = OptionKeys.Trim.ToUpper
            Select Case Opcion
                Case "GAA"
                    ExecuteGuardataCHK()
                Case "GAB"
                    ' No parameters import with no branch filter and one parameter gives the
                    ' branch value. Two parameters also switch to the project whose numeric id is
                    ' the second value before importing with the first, and three or more
                    ' parameters do nothing.
                    If ParameterList.Count = 0 Then
                        GeneralImport()
                    ElseIf ParameterList.Count = 1 Then
                        GeneralImport(ParameterList(0))
                    ElseIf ParameterList.Count = 2 Then
                        ' Project selection runs before the import form opens because
                        ' VerifySelectedProject replaces the shared CONFIG connection settings
                        ' that later calls read; CInt throws into the handler below when the
                        ' second value is not numeric.
                        VerifySelectedProject(CInt(ParameterList(1)))
                        GeneralImport(ParameterList(0))
                    End If

                Case "GIM" 'Vista Procesar multiempresa
                    ' GeneralImportMultiEmpresa reads its own optional parameters, an automatic
                    ' flag and a day count, from ParameterList.
                    GeneralImportMultiEmpresa()
                Case "GAC" 'Vista Emisor
                    PerformCompanyConfig()
                Case "GAD" 'Vista Comprobantes importados
                    PerformComprobantesImportados()
                Case "GAE" 'Vista Catalogo de clasificaciones
                    PerformCatalagodeClasificaciones()
                Case "GAG" 'Vista Formatos de impresión
                    PerformFormatosDeImpresion()
                Case "GAI" 'Vista Configuración General
                    PerformGeneralConfig()
                Case "GAJ" 'Bitácora de proceso
                    PerformBitacoraSubset()
                Case "GAK"
                    PerformChartForm()
                Case "GAL"
                    PerformeClientSubset()
                Case "GAM"
                    PerformeSupplierSubset()
                Case "GAN"
                    PerformeProductSubset()
                Case "GAO"
                    PerformeProductSupplierSubset()
                Case "GAP"
                    PerformeTrabajadorSubset()
                Case "GAQ"
                    PerformeTrabajadorProductSubset()
                Case "GAR"
                    FillMissingInformation()
                Case "HELP"
                    PerformHELP()
                Case "GAS"
                    FillgMaestraWithRecibo()
                Case "GAT"
                    PerformGroupComprobantes()
                Case "GAU"
                    PerformNoContabilizadas()
                Case "XANC220010"
                    PerformMenuRestricciones()
                Case "GAV"
                    PerformLayoutImportTXT()
                Case "GAV2"
                    If ParameterList.Count = 0 Then
                        LayoutImportTXT2()
                    Else
                        LayoutImportTXT2(ParameterList(0))
                    End If
                    'Se adicionan las siguientes opciones de menú
                Case "IMPORTTH"
                    ImportFromViewTH()
                Case "CONFIGIMPORTTH"
                    ConfigImportFromViewTH()
                Case "GAW"
                    ' Runs AuditaNET.exe with option ANFD through a hidden cmd.exe, which finds
                    ' the executable in the working directory or on PATH. WaitForExit blocks this
                    ' thread until that cmd.exe process ends, so the menu does not respond in the
                    ' meantime.
                    Dim objProcess As New Process()
                    objProcess.StartInfo.FileName = "cmd.exe"
                    objProcess.StartInfo.Arguments = String.Format("/C AuditaNET.exe {0} {1} ANFD 0",
                        QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password))

                    objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    objProcess.Start()
                    objProcess.WaitForExit()
                Case "GAX"
                    ' Report access needs permission flag 4, the flag whose denial message names
                    ' Nóminas; when the permission object is Nothing, neither the report nor a
                    ' message appears.
                    Dim objPermBAL As New CLS_PermissionBAL()
                    Dim objPerm As CLS_PERMISOS = objPermBAL.GetUserPermissionsOverGuardata()
                    If objPerm IsNot Nothing Then
                        If objPerm(4) = True Then
                            PerformReport("Guardata_RecibosDuplicados")
                        Else
                            MessageBox.Show("No posee permisos para Nóminas", Caption:="Reportes", buttons:=MessageBoxButtons.OK)
                        End If
                    End If
                Case "GAY"
                    ' Same check as GAX on flag 4, this time for the payroll Excel report.
                    Dim objPermBAL As New CLS_PermissionBAL()
                    Dim objPerm As CLS_PERMISOS = objPermBAL.GetUserPermissionsOverGuardata()
                    If objPerm IsNot Nothing Then
                        If objPerm(4) = True Then
                            PerformReport("Guardata_NomiExcel")
                        Else
                            MessageBox.Show("No posee permisos para Nóminas", Caption:="Reportes", buttons:=MessageBoxButtons.OK)
                        End If
                    End If
                ' Passes the untrimmed OptionKeys rather than Opcion, so a key given as " gaz" is
                ' looked up in the parameters file with its spaces and case kept.
                Case "GAZ"
                    PerformParamGuardata(OptionKeys)
                Case "GBA"
                    ' Payments to suppliers need permission flag 3; a Nothing permission object
                    ' again ends the branch silently.
                    Dim objPermBAL As New CLS_PermissionBAL()
                    Dim objPerm As CLS_PERMISOS = objPermBAL.GetUserPermissionsOverGuardata()
                    If objPerm IsNot Nothing Then
                        If objPerm(3) = True Then
                            PerformePagosProveedoresSubset()
                        Else
                            MessageBox.Show("No posee permisos para Proveedores", Caption:="Reportes", buttons:=MessageBoxButtons.OK)
                        End If
                    End If
                Case "GBB"
                    ' Payments from clients need permission flag 2, the same flag the dashboard
                    ' maps to Clientes.
                    Dim objPermBAL As New CLS_PermissionBAL()
                    Dim objPerm As CLS_PERMISOS = objPermBAL.GetUserPermissionsOverGuardata()
                    If objPerm IsNot Nothing Then
                        If objPerm(2) = True Then
                            PerformePagosClientesSubset()
                        Else
                            MessageBox.Show("No posee permisos para Clientes", Caption:="Reportes", buttons:=MessageBoxButtons.OK)
                        End If
                    End If

                Case "SINF_GUARDATA"
                    ' Needs exactly two parameters, an integer session id and a connection string,
                    ' which go straight to the import form. Unlike the other SINF branches, this
                    ' one leaves CONFIG untouched, and CInt on a non-numeric id throws into the
                    ' handler below.
                    If ParameterList.Count = 2 Then
                        Dim SessionId As Integer = CInt(ParameterList(0))
                        Dim stringConexionSINF As String = ParameterList(1)
                        PerformFormGuardataSINF(SessionId, stringConexionSINF)
                    Else
                        MessageBox.Show("GUARDATA.EXE: Opción [SINF_GUARDATA], no recibí parámetros completos.")
                    End If

                Case "SINF_VISOR"
                    If ParameterList.Count = 2 Then
                        Dim IdGuardataFiles As String = ParameterList(0)
                        Dim stringConexionSINF As String = ParameterList(1)
                        ' Both global connection strings are set before the viewer runs, so later
                        ' calls that read CONFIG use the database the caller chose; the first
                        ' parameter holds record ids separated by "|".
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = stringConexionSINF
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = stringConexionSINF
                        PerformFormGuardataSINFVisor(IdGuardataFiles)
                    Else
                        MessageBox.Show("GUARDATA.EXE: Opción [SINF_VISOR], no recibí parámetros completos.")
                    End If

                Case "SINF_VISORRPT"
                    If ParameterList.Count = 2 Then
                        Dim IdGuardataFiles As String = ParameterList(0)
                        Dim stringConexionSINF As String = ParameterList(1)
                        ' PerformFormGuardataSINFVisorRPT hands CONFIG.SystemConnectionString to
                        ' the report, so it must be assigned before the call.
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = stringConexionSINF
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = stringConexionSINF
                        PerformFormGuardataSINFVisorRPT(IdGuardataFiles)
                    Else
                        MessageBox.Show("GUARDATA.EXE: Opción [SINF_VISORRPT], no recibí parámetros completos.")
                    End If

                Case "SINF_GRUPOS"
                    ' The single parameter here is the connection string; the form then opens with
                    ' no session id of its own.
                    If ParameterList.Count = 1 Then
                        Dim stringConexionSINF As String = ParameterList(0)
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = stringConexionSINF
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = stringConexionSINF
                        PerformFormGuardataSINFgrupos()
                    Else
                        MessageBox.Show("GUARDATA.EXE: Opción [SINF_GRUPOS], no recibí parámetros completos.")
                    End If

                Case "VERPAGO"
                    ' Parameters after the first are ignored, and the first may hold several UUIDs
                    ' joined by commas.
                    If ParameterList.Count > 0 Then
                        PerformVerPDFPago(ParameterList(0))
                    End If

                Case "VERXMLPAGOS"
                    ' The first parameter is a record id, and the helper refuses a value that
                    ' contains a comma.
                    If ParameterList.Count > 0 Then
                        PerformVerXMLPago(ParameterList(0))
                    End If
                Case "EXPORTARXMLPAGOS"
                    If ParameterList.Count > 0 Then
                        PeformDescargarXML(ParameterList(0))
                    End If
                Case "EXPORTARPDFPAGOS"
                    If ParameterList.Count > 0 Then
                        PeformDescargarPDF(ParameterList(0))
                    End If
                Case "VERFACTURA"
                    ' Needs two parameters, the UUID text and a satellite number that CInt
                    ' converts before AuditaNET.exe receives it.
                    If ParameterList.Count > 1 Then
                        PerformVerPDFfactura(ParameterList(0), CInt(ParameterList(1)))
                    End If
                Case "EXPORTARXML"
                    If ParameterList.Count > 0 Then
                        performExportarXML(ParameterList(0))
                    End If
                Case "EXPORTARPDF"
                    If ParameterList.Count > 0 Then
                        performExportarPDF(ParameterList(0))
                    End If
                Case "GBC"
                    PerformeGenerarTXTNomina()
                Case "GBD"
                    ' With no parameter the bulk import opens unfiltered, and otherwise the first
                    ' parameter is the branch value.
                    If ParameterList.Count = 0 Then
                        GeneralImportBULK()
                    Else
                        GeneralImportBULK(ParameterList(0))
                    End If
                Case "GBE"
                    ' A missing parameter becomes an empty string, which
                    ' PerformReporteComprobantes answers with its missing-parameter message.
                    PerformReporteComprobantes(If(ParameterList.Count > 0, ParameterList(0), String.Empty))
                Case "GBG"
                    ' The report branches from here on pass fixed report names to PerformReport,
                    ' and none of them forwards ParameterList.
                    PerformReport("GetVentasAnual_Guardata")
                Case "GBH"
                    PerformReport("GetComprasAnual_Guardata")
                Case "GIWS"
                    Dim f As New ComprobanteImportForm
                    If ParameterList.Count > 0 Then
                        ' The optional first parameter is handed to the form as ImportXML before
                        ' the dialog opens.
                        f.ImportXML = ParameterList(0)
                    End If
                    f.ShowDialog()
                Case "GBI"
                    PerformServerConfig()
                Case "GBJ" 'NO UPDATE
                    PerformBDtoBDImport()
                Case "GBK" 'NO UPDATE
                    PerformServerConfigXml()
                Case "GBL" 'NO UPDATE
                    PerformImportFromBdXml()
                Case "GBM"
                    PerformImportFail()
                Case "GCM"
                    PerformConfigMultiEmpresa()
                Case "GIWT"
                    PerformImportVirtual()
                Case "GIWU"
                    PerformCatalogoImportVirtual()
                Case "GIWV"
                    ' With a parameter, the value converts implicitly to the Integer argument of
                    ' PerforImport_FenreVik, so a non-numeric value throws into the handler;
                    ' without one, the same form opens with no multi-company value set.
                    If ParameterList.Count > 0 Then
                        PerforImport_FenreVik(ParameterList(0))
                    Else
                        PerformListaConexionesFenreVik()
                    End If
                Case "GJ"
                    PerformReport("GetVentasCliente80-20_Guardata")
                Case "GJA"
                    PerformReport("GetComprasProveedor80-20_Guardata")
                Case "GJB"
                    PerformListaConexionesFenreVik()
                Case "GJC"
                    PerformReport("GetComprasProducto80-20_Guardata")
                Case "GJD"
                    PerformReport("IngresoVsEgresoAnual_Guardata")
                Case "GJE" 'NO UPDATE
                    PerformReport("GetVentasProducto80-20_Guardata")
                Case "GJF"
                    PerformReport("GetProductosAnual2_Guardata")
                Case "GJG" 'NO UPDATE
                    ' Runs the OLAP cube found by this name rather than a report.
                    performCube("ResumenAnualClientSupplier_Guardata")
                Case "EXPORTLINEAL"
                    Dim DocumentoInicio As String = ""
                    Dim DocumentoFin As String = ""
                    If Me.ParameterList IsNot Nothing AndAlso Me.ParameterList.Count > 0 Then
                        DocumentoInicio = Me.ParameterList(0)
                        ' Last is the final parameter, so with a single parameter the same value
                        ' is passed as both arguments. An empty list shows the message below.
                        DocumentoFin = Me.ParameterList.Last
                        ' ExportLineal parses the first value as a date and passes the last one
                        ' through unchanged.
                        Me.ExportLineal(DocumentoInicio, DocumentoFin)
                    Else
                        MsgBox("No ha seleccionado ningún documento")
                    End If
                Case "GJH"
                    performDashBoardEmpresaVsSATAnual()
                Case "GJI"
                    Dim usuario As CLS_USUARIO = gUsuario
                    Dim mantenimiento As New UserAdminForm
                    mantenimiento.IdGrupo = usuario.GroupId
                    ' Both ranges are inclusive, GroupId 2 to 5 and Puesto 3 to 5. A user in group
                    ' 3 with Puesto 4 gets the dialog, while group 3 with Puesto 2 gets the
                    ' message. IdGrupo is set on the form before the check.
                    If usuario.GroupId >= 2 And usuario.GroupId <= 5 And (usuario.Puesto >= 3 And usuario.Puesto <= 5) Then

                        mantenimiento.ShowDialog()
                    Else
                        MessageBox.Show("El Usuario no posee permisos para agregar usuarios", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Case "GJK"
                    PerformImportScript()
                Case "GJL"
                    Dim mantenimiento As New xSYSALIX460010
                    mantenimiento.ShowDialog()
                Case "GJM"
                    Dim mantenimiento As New xSYSALIX450010
                    ' VerifySelectedProject scans the whole list for a "[ProjectId=n]" entry, so
                    ' that entry can sit at any position. Separately, a first parameter of exactly
                    ' "1" makes the form automatic, so {"1", "[ProjectId=7]"} selects project 7
                    ' and runs automatically.
                    If ParameterList IsNot Nothing AndAlso Me.m_ParameterList.Count > 0 Then
                        VerifySelectedProject(ParameterList)
                        If (ParameterList(0)) = "1" Then
                            mantenimiento.IsAutomatic = True
                        End If
                    End If
                    mantenimiento.ShowDialog()
                Case "GJP"
                    Dim mantenimiento As New DIOT.xSYSALIX480010
                    mantenimiento.ShowDialog()
                Case "GJS"
                    Dim mantenimiento As New xGDU100010
                    mantenimiento.ShowDialog()
                Case "GJR" 'DIOT
                    Dim mantenimiento As New DIOT.DiotReportForm
                    mantenimiento.ShowDialog()
                Case "GJR2" 'DIOT
                    Dim mantenimiento As New DIOT.DiotReportForm2
                    mantenimiento.ShowDialog()
                Case "GJT" 'DIOT
                    Dim frm As New DIOT.xGDP110010
                    frm.ShowDialog()
                Case "GJV" 'Multiempresa
                    Dim frm As New DIOT.xSYSALIX470010
                    frm.ShowDialog()
                Case "CHKAUTO"
                    ChkAuto()
                Case "COMP_IMP_MISATIX"
                    PerformComprobantesImportados_Misatix()
                Case "GJW"
                    If ParameterList.Count > 0 Then
                        LayoutImportTXTCancelacionUUID(ParameterList(0))
                    Else
                        LayoutImportTXTCancelacionUUID()
                    End If
                Case "GJZ"
                    Dim mantenimiento As New xSYSALIX450011

                    If ParameterList IsNot Nothing AndAlso Me.m_ParameterList.Count > 0 Then
                        VerifySelectedProject(ParameterList)
                        If (ParameterList(0)) = "1" Then
                            mantenimiento.IsAutomatic = True
                        End If
                    End If
                    ' Same handling of the first parameter as GJM. A second parameter of exactly
                    ' "1" also sets Multiempresa, so {"1", "1", "[ProjectId=7]"} gives an
                    ' automatic multi-company run against project 7.
                    If ParameterList IsNot Nothing AndAlso Me.m_ParameterList.Count > 1 Then
                        VerifySelectedProject(ParameterList)
                        If (ParameterList(1)) = "1" Then
                            mantenimiento.Multiempresa = True
                        End If
                    End If
                    mantenimiento.ShowDialog()
                Case "GKA"
                    Dim frm As New xSYSALIX460011
                    frm.ShowDialog()
                Case "GKB"
                    Dim frm As New xSYSALIX470010
                    frm.ShowDialog()
                Case Else
                    ' Any key not listed above ends here with a message, and no exception is
                    ' raised.
                    MessageBox.Show("Guardata.EXE Opción seleccionada no existe.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            ' Every exception from the branches ends here with its message and stack trace, so the
            ' method always returns normally.
            MessageBox.Show("CheckAndPerformAppParams :" & ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Kept in a field so that ProgressPerce, which runs as an event handler, and SendMessage can
    ''' write to the pipe that ChkAuto opens.
    ''' </summary>
    Private namedPipeClientStream As NamedPipeClientStream
    ''' <summary>
    ''' The client looks for a pipe with this name on the local machine.
    ''' </summary>
    Private Const Server As String = "ConnectionServer"
    ''' <summary>
    ''' Runs the table structure check unattended and reports to a parent process over a named pipe
    ''' instead of showing any window, then always terminates the process.
    ''' </summary>
    Private Sub ChkAuto()
        Dim exitCode As Integer = 0
        Try
            namedPipeClientStream = New NamedPipeClientStream(Server)
            Dim objDB As New CLS_Guardata()
            ' Connect has no timeout here, so the process waits until a server with this pipe name
            ' is listening.
            namedPipeClientStream.Connect()
            ' The handler is attached after Connect and before the check starts, so every
            ' ProgressPercent event has an open pipe to write to.
            AddHandler objDB.ProgressPercent, AddressOf ProgressPerce
            objDB.ExecuteAssemblyBookStructure()
        Catch ex As Exception
            ' The error goes to the pipe only when Connect succeeded; the exit code tells it too.
            exitCode = 1
            If namedPipeClientStream IsNot Nothing AndAlso namedPipeClientStream.IsConnected Then
                SendMessage($"[ERROR]:{ex.Message}")
            End If
        Finally
            ' Exit runs in Finally, so the process ends with exit code 0 when the structure check
            ' succeeds and 1 when it fails, whether or not the pipe connected.
            Environment.Exit(exitCode)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards each progress value as text, so 42 becomes "[PROGRESS]42". No separator or length
    ''' is written between messages, which leaves only the bracketed prefixes for telling them
    ''' apart.
    ''' </summary>
    Private Sub ProgressPerce(ByVal porcentaje As Integer)
        SendMessage("[PROGRESS]" & porcentaje.ToString())
    End Sub

    Private Sub SendMessage(ByVal Message As String)
        ' Encoding.ASCII turns any character outside ASCII, such as an accented letter in an error
        ' message, into "?".
        Dim pipeMessag As Byte() = System.Text.Encoding.ASCII.GetBytes(Message)
        namedPipeClientStream.Write(pipeMessag, 0, pipeMessag.Length)
    End Sub
    ''' <summary>
    ''' Parses the first argument as a date and passes it, with the second argument unchanged, to
    ''' ExportToExcelLinealGuardata. A null or empty first argument does nothing. When the text
    ''' holds commas, only the part before the first comma is used, so "A,B" is parsed from "A".
    ''' </summary>
    Public Sub ExportLineal(ByVal FechaAlta As String, ByVal RFCEMISOR As String)
        If Not String.IsNullOrEmpty(FechaAlta) Then
            Dim TimeH As Date
            Dim FormatoFecha As String = CLS_DateTime.GetCurrentDateFormatsCustom
            Dim _RFCEMISOR As String
            If FechaAlta.Contains(",") Then
                Dim fails As String() = FechaAlta.Split(","c)
                ' When the custom format differs from dd/MM/yyyy, the value is parsed with CDate
                ' under the current culture, written out in the custom format and parsed again,
                ' and TimeH keeps that round-tripped value. With dd/MM/yyyy it is parsed only
                ' once.
                If FormatoFecha <> "dd/MM/yyyy" Then
                    TimeH = CDate(CDate(fails(0)).ToString(FormatoFecha))
                Else
                    TimeH = CDate(fails(0))
                End If

            Else
                If FormatoFecha <> "dd/MM/yyyy" Then
                    TimeH = CDate(CDate(FechaAlta).ToString(FormatoFecha))
                Else
                    TimeH = CDate(FechaAlta)
                End If
            End If
            _RFCEMISOR = RFCEMISOR
            Dim interrup As New CLS_InvoicesPagos()

            interrup.ExportToExcelLinealGuardata(TimeH, _RFCEMISOR)

        End If
    End Sub
    Private Sub PerformMenuRestricciones()
        ' Unlike the Process-based launches, this one builds the full path under
        ' Application.StartupPath and passes option xANC220010 with the quoted credentials.
        Dim cmd As String = Application.StartupPath + "\AuditaNET.exe " + QuoteArgument(gUsuario.Login) + " " + QuoteArgument(gUsuario.Password) + " " + "xANC220010" + " "

        ' Shell with Wait set to True blocks until cmd.exe returns, and AppWinStyle.Hide keeps the
        ' console hidden.
        Shell("cmd.exe /C" + cmd, AppWinStyle.Hide, True)
    End Sub
    Private Sub PerformGeneralConfig()
        PerformForm(New GeneralSettingsForm)
    End Sub

    ''' <summary>
    ''' Asks for confirmation first, then runs the structure check while an xFrmProgress window
    ''' built from objBAL.ProgressTable is shown. The completion message appears only when
    ''' ExecuteAssemblyBookStructure returns a positive count. The window is disposed in Finally on
    ''' success and on failure, and frm stays Nothing when the user declines.
    ''' </summary>
    Private Function ExecuteGuardataCHK() As Boolean
        Dim bExito As Boolean = False
        Dim frm As xFrmProgress = Nothing
        Try
            If System.Windows.Forms.MessageBox.Show("Con este proceso verificará la estructura de las tablas que usa el Módulo de Guardata. El proceso puede tardar un par de minutos. ¿Confirma que desea ejecutar el proceso de verificación de tablas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Dim objBAL As New CLS_Guardata
                frm = New xFrmProgress(objBAL.ProgressTable)
                frm.Show()
                Dim Exitos As Integer = objBAL.ExecuteAssemblyBookStructure
                If Exitos > 0 Then
                    MessageBox.Show("Proceso terminado.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
        Catch ex As Exception
            ' Rethrows as a new Exception that carries only the message, so the handler in
            ' PerformOption shows this frame's stack trace rather than the original one.
            Throw New Exception(ex.Message)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
        End Try
        Return bExito
    End Function

    ''' <summary>
    ''' An empty branch leaves SucursalParam at the form's default, while any other text, even
    ''' spaces, is assigned.
    ''' </summary>
    Private Sub GeneralImport(Optional ByVal Sucursal As String = "")
        Dim frm As New GuardataImportForm2
        If Sucursal <> "" Then
            frm.SucursalParam = Sucursal
        End If
        PerformForm(frm)
    End Sub
    Private Sub GeneralImportMultiEmpresa()
        Dim frm As New ComprobanteImportForm2
        ' The first parameter goes through CBool and the second through CInt, so a value that
        ' cannot convert throws before the form opens and ends in PerformOption's handler.
        If Me.ParameterList.Count > 0 Then
            frm.IsAutomatic = CBool(Me.ParameterList(0))
        End If
        If Me.ParameterList.Count > 1 Then
            frm.PastDays = CInt(Me.ParameterList(1))
        End If
        PerformForm(frm)
    End Sub
    ''' <summary>
    ''' Chooses the import form from the stored LayoutToUse setting and forwards the optional branch
    ''' parameter to whichever form is chosen.
    ''' </summary>
    Private Sub PerformLayoutImportTXT()
        Dim objBAL As New CLS_GeneralConfigBAL
        Dim objGeneralConfig As CLS_GeneralConfigInfo = objBAL.GetGeneralConfig
        Dim TypeLayout As Integer = 0
        If objGeneralConfig IsNot Nothing Then TypeLayout = objGeneralConfig.LayoutToUse

        ' LayoutToUse 1 opens InvoiceImportForm and 2 opens xSYSALIX110015. Any other value opens
        ' ImportInvoicesForm, including 0 when no configuration exists.
        Select Case TypeLayout
            Case 1
                If ParameterList.Count = 0 Then
                    LayoutImportTXT2()
                Else
                    LayoutImportTXT2(ParameterList(0))
                End If

            Case 2
                If ParameterList.Count = 0 Then
                    LayoutImportTXTBrinoTix()
                Else
                    LayoutImportTXTBrinoTix(ParameterList(0))
                End If
            Case Else
                If ParameterList.Count = 0 Then
                    LayoutImportTXT()
                Else
                    LayoutImportTXT(ParameterList(0))
                End If
        End Select

    End Sub
    Private Sub LayoutImportTXT(Optional ByVal Sucursal As String = "")
        Dim frm As New ImportInvoicesForm
        If Sucursal <> "" Then
            frm.SucursalParam = Sucursal
        End If
        PerformForm(frm)
    End Sub

    Private Sub LayoutImportTXTCancelacionUUID(Optional ByVal Sucursal As String = "")
        Dim frm As New xSYSALIX110016
        If Sucursal <> "" Then
            frm.SucursalParam = Sucursal
        End If
        PerformForm(frm)
    End Sub
    Private Sub LayoutImportTXTBrinoTix(Optional ByVal Sucursal As String = "")
        Dim frm As New xSYSALIX110015
        If Sucursal <> "" Then
            frm.SucursalParam = Sucursal
        End If
        PerformForm(frm)
    End Sub

    ''' <summary>
    ''' Uses IsNullOrWhiteSpace, unlike the other helpers that take a branch, so a branch made only
    ''' of spaces is ignored here but assigned by GeneralImport, LayoutImportTXT and the rest.
    ''' </summary>
    Private Sub LayoutImportTXT2(Optional ByVal Sucursal As String = "")
        Dim frm As New InvoiceImportForm
        If Not String.IsNullOrWhiteSpace(Sucursal) Then
            frm.SucursalParam = Sucursal
        End If
        PerformForm(frm)
    End Sub
    'Se adiciona Configuración de importación desde la vista
    Private Sub ConfigImportFromViewTH()
        Dim frm As New xSYSALIX400010
        PerformForm(frm)
    End Sub
    Private Sub ImportFromViewTH()
        Dim frm As New xSYSALIX410010
        PerformForm(frm)
    End Sub

    ''' <summary>
    ''' Shows the form modally and disposes it when the dialog closes. Callers must pass a new form
    ''' and must not touch it afterwards, because this method takes ownership of it.
    ''' </summary>
    Private Sub PerformForm(ByVal frm As Form)
        Using frm
            frm.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Looks up the book named eFact_CompanyInfo and opens its editor on the document one below
    ''' ActualFolio, so an ActualFolio of 8 opens document 7.
    ''' </summary>
    Private Sub PerformCompanyConfig()
        Dim companyId As Integer = 0
        Dim bookInfo As New CLS_BookInfo
        Dim bookBal As New CLS_Book
        bookInfo = bookBal.GetBook("eFact_CompanyInfo")

        Using frm As New xEBC110014
            With frm
                .BookId = bookInfo.Id
                .DocumentNumber = bookInfo.ActualFolio - 1
                .ShowDialog()
            End With
        End Using

    End Sub
    ''' <summary>
    ''' Gets or creates the log subset for argument 0, loads its process list only when none is
    ''' attached yet, and opens the subset editor with layout editing allowed. The client, supplier,
    ''' product, product-supplier, worker, worker-product and payment helpers below repeat these
    ''' steps, and only the source of the subset differs.
    ''' </summary>
    Private Sub PerformBitacoraSubset()

        Dim objBitacora As New CLS_BitacoraBAL
        Dim objBitacoraInfo As CLS_SubsetInfo = objBitacora.GetOrCreateBitacoraSubset(0)

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        ' Reusing an attached process list avoids a second query when the subset already carries
        ' one.
        If objBitacoraInfo.Processes Is Nothing Then
            objBitacoraInfo.Processes = objBALSubset.GetSubsetProcessList(objBitacoraInfo.Id)
        End If

        Dim frm As New xEBC560013(objBitacoraInfo)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub

    Private Sub PerformeClientSubset()

        Dim objAdditionalBak As New eClient
        ' The subset comes from the default client subset, which eClient creates when none exists.
        Dim objSubset As CLS_SubsetInfo = objAdditionalBak.GetOrCreateDefaultSubset

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub

    Private Sub PerformeSupplierSubset()

        Dim objAdditionalBak As New eSupplier
        ' Same steps, with the default subset of eSupplier.
        Dim objSubset As CLS_SubsetInfo = objAdditionalBak.GetOrCreateDefaultSubset

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub

    Private Sub PerformeProductSubset()

        Dim objAdditionalBak As New eProduct
        ' Same steps, with the default subset of eProduct.
        Dim objSubset As CLS_SubsetInfo = objAdditionalBak.GetOrCreateDefaultSubset

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub
    Private Sub PerformeProductSupplierSubset()

        Dim objAdditionalBak As New eProductSupplier
        ' Same steps, with the default subset of eProductSupplier.
        Dim objSubset As CLS_SubsetInfo = objAdditionalBak.GetOrCreateDefaultSubset

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub

    Private Sub PerformeTrabajadorSubset()

        Dim objAdditionalBak As New eTrabajador
        ' Same steps, with the default subset of eTrabajador.
        Dim objSubset As CLS_SubsetInfo = objAdditionalBak.GetOrCreateDefaultSubset

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub

    Private Sub PerformeTrabajadorProductSubset()

        Dim objAdditionalBak As New eProductTrabajador
        ' Same steps, with the default subset of eProductTrabajador.
        Dim objSubset As CLS_SubsetInfo = objAdditionalBak.GetOrCreateDefaultSubset

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub

    Private Sub PerformFormatosDeImpresion()
        Using frm As New PrintFormatAssignForm
            frm.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Hands the imported-vouchers view to AuditaNET.exe under option ANAB and blocks until cmd.exe
    ''' exits, with the credentials passed through QuoteArgument.
    ''' </summary>
    Private Sub PerformComprobantesImportados()
        Dim objProcess As New Process()
        objProcess.StartInfo.FileName = "cmd.exe"
        objProcess.StartInfo.Arguments = String.Format("/C AuditaNET.exe {0} {1} ANAB 0",
            QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password))

        objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objProcess.Start()
        objProcess.WaitForExit()
    End Sub
    ''' <summary>
    ''' Same launch as PerformComprobantesImportados, with option COMP_IMP_MISATIX.
    ''' </summary>
    Private Sub PerformComprobantesImportados_Misatix()
        Dim objProcess As New Process()
        objProcess.StartInfo.FileName = "cmd.exe"
        objProcess.StartInfo.Arguments = String.Format("/C AuditaNET.exe {0} {1} COMP_IMP_MISATIX 0",
            QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password))

        objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objProcess.Start()
        objProcess.WaitForExit()
    End Sub
    Private Sub PerformCatalagodeClasificaciones()
        PerformForm(New ClassificationSettingsForm)
    End Sub

    ''' <summary>
    ''' Opens the import form without an ImportXML value, unlike the GIWS branch.
    ''' </summary>
    Private Sub PerformImportXML()
        Dim frm As New ComprobanteImportForm
        frm.ShowDialog()
    End Sub

    Private Sub PerformConf_FenreVik()
        Dim frm As New xSYSALIX370010
        frm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Sets the form's m_MultiEmpresa before showing it, whereas PerformListaConexionesFenreVik
    ''' opens the same form type without setting it.
    ''' </summary>
    Private Sub PerforImport_FenreVik(ByVal MultiEmpresa As Integer)
        Dim frm As New xSYSALIX390010
        frm.m_MultiEmpresa = MultiEmpresa
        frm.ShowDialog()
    End Sub
    Private Sub PerformListaConexionesFenreVik()
        Dim frm As New xSYSALIX390010
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The session id and connection string go onto the form before it opens, and any failure is
    ''' rethrown to PerformOption's handler.
    ''' </summary>
    Private Sub PerformFormGuardataSINF(ByVal SessionId As Integer, ByVal stringConexionSINF As String)
        Try
            Dim frmImportGuardata As New GuardataImportForm
            frmImportGuardata.SessionId = SessionId
            frmImportGuardata.stringConexionSINF = stringConexionSINF

            frmImportGuardata.ShowDialog()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Splits the ids on "|", skips blank pieces and loads one record per id, so "12||15|" loads
    ''' ids 12 and 15 in that order. The report form receives the list even when it is empty. Each
    ''' piece converts implicitly to Integer, so a non-numeric piece throws out of the loop.
    ''' </summary>
    Private Sub PerformFormGuardataSINFVisor(ByVal IdGuardataFiles As String)
        Dim objList As New List(Of CLS_gMaestraInfo)
        Dim objgMaestraInfo As CLS_gMaestraInfo
        Dim objgMaestraBAL As New CLS_gMaestraBAL
        Dim count As Integer = 0
        Try
            Dim arrFails As Array = IdGuardataFiles.Split("|"c)
            count = 0
            Do While count <= arrFails.Length - 1
                If arrFails(count).ToString.Trim <> "" Then

                    Dim idfile As Integer = arrFails(count)
                    objgMaestraInfo = objgMaestraBAL.GetEntityObjects(idfile)
                    objList.Add(objgMaestraInfo)
                End If
                count += 1
            Loop

            Dim frmReport As New xGDR100010(objList)
            frmReport.ShowDialog()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    'Esta opción es llamada unicamente desde Sinfin
    Private Sub PerformFormGuardataSINFVisorRPT(ByVal IdGuardataFiles As String)
        Try
            Dim arrfails As Array = IdGuardataFiles.Split("|"c)
            If arrfails IsNot Nothing AndAlso arrfails.Length > 0 Then

                ' The first piece must be a numeric id; a blank or non-numeric first piece throws
                ' here and is rethrown below.
                Dim fail As Integer = arrfails(0)
                Dim gMaestraBAL As New CLS_gMaestraBAL
                Dim gMaestraInfo As CLS_gMaestraInfo = gMaestraBAL.GetEntityObjects(fail)
                Dim objbalFile As New CLS_FileAttach
                Dim FileAttachInfo As CLS_FileAttachInfo = objbalFile.GetFileAttach("GuardataRPT", gMaestraInfo.AgrupacionId)
                Dim objReportBAL As New CLS_ReportBAL
                Dim ReportInfo As CLS_ReportInfo
                If String.Compare(gMaestraInfo.Origen, "Recibos de Nómina") = 0 Then
                    ReportInfo = objReportBAL.GetReport("GetRecibos")
                Else
                    ReportInfo = objReportBAL.GetReport("GetComprobantes")
                End If

                Dim parameterList As New Collections.ArrayList

                Dim guardataFilesAgrupados As String = String.Empty
                Dim guardataFail As Integer
                For index As Integer = 0 To arrfails.Length - 1
                    If arrfails(index).ToString.Trim <> "" Then
                        guardataFail = arrfails(index)
                        Dim gMaestraInfox As CLS_gMaestraInfo = gMaestraBAL.GetEntityObjects(guardataFail)
                        If String.IsNullOrEmpty(guardataFilesAgrupados) Then
                            guardataFilesAgrupados = gMaestraInfox.ID.ToString
                        Else
                            guardataFilesAgrupados = String.Format("{0},{1}", guardataFilesAgrupados, gMaestraInfox.ID.ToString)
                        End If
                    End If
                Next
                parameterList.Add(guardataFilesAgrupados)

                ' The report runs against CONFIG.SystemConnectionString, which the SINF_VISORRPT
                ' branch has just set from the caller's parameter.
                Dim rpt_Report As New CLS_Report With {
                    .connectionString = CONFIG.SystemConnectionString
                }

                ' A positive attachment Id selects the overload that takes the attached report
                ' file, and otherwise the overload without it is used.
                If FileAttachInfo IsNot Nothing AndAlso FileAttachInfo.Id > 0 Then
                    rpt_Report.PerformReport(ReportInfo.Id, parameterList, 0, FileAttachInfo.Id)
                Else
                    rpt_Report.PerformReport(ReportInfo.Id, parameterList, 0)
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Opens the import form with no session id or connection string set, relying on the
    ''' SINF_GRUPOS branch having already pointed CONFIG at the caller's database.
    ''' </summary>
    Private Sub PerformFormGuardataSINFgrupos()
        Try
            Dim frmImportGuardata As New GuardataImportForm
            frmImportGuardata.ShowDialog()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub PerformChartForm()
        Me.PerformForm(New AnnualSummaryForm)
    End Sub

    Private Sub FillMissingInformation()

        ' The fill runs only on Yes, and No leaves every book unchanged.
        If MessageBox.Show("Este proceso llena los books de clientes, proveedores, productos, recibos con la informacion de la tabla gMaestra. Esto puede tardar uno par de minutos de acuerdo al tamaño de la base de datos.  ",
                           "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            Dim objBAL As New CLS_AdditionalComponentsBAL
            objBAL.FillMissingInformation()
        End If

    End Sub

    Private Sub PerformHELP()
        Using frm As New xSYSALIX220010
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Loads every record whose origin is "Recibos de Nómina", refills each one from its payroll
    ''' XML and saves it. DataSet.ReadXml with a string argument reads from the file or URL that
    ''' string names, and the fill methods receive the same value. The first failure stops the loop
    ''' and is rethrown with only its message.
    ''' </summary>
    Private Sub FillgMaestraWithRecibo()
        Try
            Dim gMaestraBAL As New CLS_gMaestraBAL
            Dim gMaestraEntityList As List(Of CLS_gMaestraInfo) = gMaestraBAL.GetEntityObjects("Recibos de Nómina")

            If gMaestraEntityList IsNot Nothing AndAlso gMaestraEntityList.Count > 0 Then
                For Each gMaestraEntity As CLS_gMaestraInfo In gMaestraEntityList
                    Dim ReciboBAL As New CLS_ReciboBAL
                    Dim strXml As String = gMaestraBAL.DownloadXml(gMaestraEntity.XML)
                    Dim dsXML As New DataSet
                    dsXML.ReadXml(strXml)

                    'Si la version del recibo es la 1.2 es otro metodo
                    If dsXML IsNot Nothing AndAlso dsXML.Tables.Contains("Nomina") AndAlso dsXML.Tables("Nomina").Rows.Count > 0 Then
                        If dsXML.Tables("Nomina").Columns.Contains("Version") Then
                            ' Version exactly "1.2" in the first Nomina row uses
                            ' FillgMaestraObjectWithRecibo12, and any other version uses
                            ' FillgMaestraObjectWithRecibo.
                            If dsXML.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                                ReciboBAL.FillgMaestraObjectWithRecibo12(gMaestraEntity, strXml)
                            Else
                                ReciboBAL.FillgMaestraObjectWithRecibo(gMaestraEntity, strXml)
                            End If
                        End If
                    End If
                    ' Save runs for every record, including those without a Nomina table or
                    ' Version column, which are saved unchanged.
                    gMaestraBAL.Save(gMaestraEntity)
                Next
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Private Sub PerformGroupComprobantes()
        Me.PerformForm(New VoucherGroupsForm)
    End Sub

    Private Sub PerformNoContabilizadas()
        Me.PerformForm(New UnpostedVouchersForm)
    End Sub

    ''' <summary>
    ''' Satellite 0 checks Guardata permission flag 4 and satellite 1 checks AuditaNet permission
    ''' flag 2, while any other value leaves CanAccess False. The refusal is thrown and then
    ''' rewrapped like every other failure, so it reaches the user as "PerformRecibosNomina: No
    ''' tiene permisos...".
    ''' </summary>
    Private Sub PerformRecibosNomina(ByVal Satellite As Integer)
        Try
            Dim objPermBAL As New CLS_PermissionBAL
            Dim objPerm As CLS_PERMISOS = Nothing
            Dim CanAccess As Boolean = False
            Select Case Satellite
                Case 0
                    objPerm = objPermBAL.GetUserPermissionsOverGuardata
                    CanAccess = (objPerm IsNot Nothing AndAlso objPerm(4))
                Case 1
                    objPerm = objPermBAL.GetUserPermissionsOverAuditaNet
                    CanAccess = (objPerm IsNot Nothing AndAlso objPerm(2))
            End Select

            If CanAccess Then
                Using frm As New xSYSALIX260010
                    frm.Satellite = Satellite
                    frm.ShowDialog()
                End Using
            Else
                Throw New Exception("No tiene permisos para poder ver esta opción. Permiso Recibos de nómina del usuario.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("PerformRecibosNomina: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Looks up a report by name and runs it with no parameter list; any failure is rethrown with
    ''' the "PerformReport:" prefix, which PerformOption then shows.
    ''' </summary>
    Public Sub PerformReport(ReportName As String)
        Try
            Dim objReportBAL As New CLS_ReportBAL

            Dim objReportInfo As New CLS_ReportInfo

            objReportInfo = objReportBAL.GetReport(ReportName)

            Dim objCommon As New CLS_Report
            objCommon.PerformReport(objReportInfo.Id, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("PerformReport: {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Fills the parameters form with the table from GetParametrosGuardata for the given key;
    ''' errors appear as a warning here instead of propagating to PerformOption.
    ''' </summary>
    Public Sub PerformParamGuardata(ByVal Param As String)
        Try
            Using frmGuardata As New GuardataParametersForm
                Dim exist As Boolean = False
                frmGuardata.SetDataSource(CLS_MenuOption.GetParametrosGuardata(Param, exist))
                frmGuardata.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformParamGuardata: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites ParametrosGuardata.xml in the startup folder from the embedded resource on every
    ''' call, deleting any existing copy first, so edits made to that file on disk never survive.
    ''' The file is then read and its first table returned. Any exception, including the one thrown
    ''' when the file has no tables, is caught and discarded, so the caller gets an empty DataTable
    ''' instead of an error.
    ''' </summary>
    Public Shared Function GetParametrosGuardata(ByVal Param As String, ByRef Exist As Boolean) As DataTable
        Dim dtExport As New DataTable
        Exist = False
        'Crear el archivo ParametrosGuardata.xml a partir de los recursos.
        Dim Path As String = String.Empty
        Try
            Path = $"{Application.StartupPath}\ParametrosGuardata.xml"
            If Not File.Exists(Path) Then
                Dim readStream As New StreamWriter(Path)
                readStream.Write(My.Resources.ParametrosGuardata)
                readStream.Close()
            Else
                File.Delete(Path)
                Dim writing As New StreamWriter(Path)
                writing.Write(My.Resources.ParametrosGuardata)
                writing.Close()
            End If

            Dim dsGuardata As New Data.DataSet
            dsGuardata.ReadXml(Path)

            If dsGuardata IsNot Nothing AndAlso dsGuardata.Tables.Count > 0 Then
                dtExport = dsGuardata.Tables(0)
                For Each dr As DataRow In dtExport.Rows
                    ' Exist becomes True when some row's trimmed Parameter equals Param exactly,
                    ' which is case-sensitive and leaves Param untrimmed, and that row's
                    ' Description is not blank.
                    If Param.Equals(dr("Parameter").ToString.Trim) Then
                        If Not String.IsNullOrEmpty(dr("Description").ToString.Trim) Then
                            Exist = True
                            Exit For
                        End If
                    End If
                Next
                ' Both paths return the same table, and a table with no rows is returned by the
                ' final Return.
                If dtExport.Rows.Count > 0 Then
                    Return dtExport
                End If
            Else
                Throw New Exception("El archivo ParametrosGuardata.xml no tiene registros.")
            End If
        Catch ex As Exception

        End Try
        Return dtExport
    End Function
    ''' <summary>
    ''' Accepts a single record id, and a comma means several were selected, so only a message is
    ''' shown. The id is turned into a UUID, the XML is fetched by that UUID, and a new
    ''' CLS_gMaestraInfo carrying only that XML goes to the viewer.
    ''' </summary>
    Private Sub PerformVerXMLPago(ByVal ID As String)
        If Not ID.Contains(",") Then
            Using frm As New XmlViewForm
                Dim objEntity As New CLS_gMaestraInfo
                Dim objBAL As New CLS_gMaestraBAL
                Dim uuid As String = objBAL.GetUUIDLByID(ID)
                objEntity.XML = objBAL.GetGenericXML(uuid)
                frm.gMaestraInfo = objEntity
                frm.ShowDialog()
            End Using
        Else
            MessageBox.Show("Solo debe seleccionar un xml para poder visualizarlo.", "VerXML", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' The parameter is one UUID or several joined by commas, such as "A,B". Only the first UUID's
    ''' record chooses the report, GetRecibos for origin "Recibos de Nómina" and GetComprobantes
    ''' otherwise, and it also picks the GuardataRPT attachment through its AgrupacionId. Every
    ''' UUID's record ID is then joined with commas into the single report parameter, so "A,B" with
    ''' IDs 3 and 9 gives "3,9".
    ''' </summary>
    Private Sub PerformVerPDFPago(ByVal UUID As String)
        Try
            Dim pdfFiles As String()
            If UUID.Contains(",") Then
                Dim arrOutputs As String() = UUID.Split(","c)
                ReDim pdfFiles(arrOutputs.Length - 1)
                For count As Integer = 0 To arrOutputs.Length - 1
                    pdfFiles(count) = arrOutputs(count)
                Next
            Else
                ReDim pdfFiles(0)
                pdfFiles(0) = UUID
            End If

            Dim objBitacoraBAL As New CLS_gMaestraBAL
            Dim objgMaestraInfo As CLS_gMaestraInfo = objBitacoraBAL.GetEntityObjectsByUUID(pdfFiles(0))
            Dim objbalFile As New CLS_FileAttach
            ' If the first UUID matches no record, reading AgrupacionId throws and the message box
            ' at the end shows the error.
            Dim FileAttachInfo As CLS_FileAttachInfo = objbalFile.GetFileAttach("GuardataRPT", objgMaestraInfo.AgrupacionId)
            Dim objReportBAL As New CLS_ReportBAL
            Dim ReportInfo As CLS_ReportInfo
            If String.Compare(objgMaestraInfo.Origen, "Recibos de Nómina") = 0 Then
                ReportInfo = objReportBAL.GetReport("GetRecibos")
            Else
                ReportInfo = objReportBAL.GetReport("GetComprobantes")
            End If

            Dim parameterList As New Collections.ArrayList

            Dim guardataFilesAgrupados As String = String.Empty
            For index As Integer = 0 To pdfFiles.Length - 1
                ' Every UUID must resolve to a record here, since one that does not makes reading
                ' gMaestraInfo.ID throw and the run ends in the message box.
                Dim gMaestraInfo As CLS_gMaestraInfo = objBitacoraBAL.GetEntityObjectsByUUID(pdfFiles(index))

                If String.IsNullOrEmpty(guardataFilesAgrupados) Then
                    guardataFilesAgrupados = gMaestraInfo.ID.ToString
                Else
                    guardataFilesAgrupados = String.Format("{0},{1}", guardataFilesAgrupados, gMaestraInfo.ID.ToString)
                End If
            Next
            parameterList.Add(guardataFilesAgrupados)

            Dim rpt_Report As New CLS_Report
            If FileAttachInfo IsNot Nothing AndAlso FileAttachInfo.Id > 0 Then
                rpt_Report.PerformReport(ReportInfo.Id, parameterList, 0, FileAttachInfo.Id)
            Else
                rpt_Report.PerformReport(ReportInfo.Id, parameterList, 0)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' After Yes, the save dialog serves only to pick a folder: it suggests the name "Save Here"
    ''' and only the directory of the chosen path is kept. Each comma-separated UUID whose record
    ''' exists is fetched, parsed as an XmlDocument and saved under a name built from
    ''' ExportNameFormat, with one Bitácora entry per file, while unknown UUIDs are skipped. A
    ''' malformed XML throws, which stops the remaining files and skips the success message.
    ''' </summary>
    Public Sub PeformDescargarXML(ByVal UUID As String)
        Try
            If MessageBox.Show("¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim objgMaestraInfo As CLS_gMaestraInfo
                Dim objGeneralConfigInfo As CLS_GeneralConfigInfo
                Dim objGeneralConfigBAL As New CLS_GeneralConfigBAL
                Dim file As String = String.Empty
                objGeneralConfigInfo = objGeneralConfigBAL.GetGeneralConfig
                ' If GetGeneralConfig returns Nothing, reading ExportNameFormat throws before the
                ' dialog opens, and the handler below shows the error.
                file = objGeneralConfigInfo.ExportNameFormat

                Dim xmlFiles As String()
                Dim Contador As Integer = 0
                Dim FilePath As String = String.Empty
                Dim Dialog As New SaveFileDialog()
                Dialog.FileName = "Save Here"
                If Dialog.ShowDialog() = DialogResult.OK Then
                    FilePath = Path.GetDirectoryName(Dialog.FileName)


                    If UUID.Contains(",") Then
                        Dim arrOutputs As String() = UUID.Split(","c)
                        ReDim xmlFiles(arrOutputs.Length - 1)
                        For count As Integer = 0 To arrOutputs.Length - 1
                            xmlFiles(count) = arrOutputs(count)
                        Next
                    Else
                        ReDim xmlFiles(0)
                        xmlFiles(0) = UUID
                    End If

                    Dim objgMaestraBAL As CLS_gMaestraBAL

                    Dim objFatturaReportBAL As New CLS_ReportBAL
                    Dim objRecepcionPagoBAL As New CLS_RecepcionPagosBAL

                    For index As Integer = 0 To xmlFiles.Length - 1
                        objgMaestraBAL = New CLS_gMaestraBAL
                        objgMaestraInfo = objgMaestraBAL.GetEntityObjectsByUUID(xmlFiles(index))
                        If objgMaestraInfo IsNot Nothing Then

                            objgMaestraInfo.XML = objgMaestraBAL.GetGenericXML(objgMaestraInfo.uuid)
                            Dim xmldoc As New XmlDocument()
                            ' Trim matters because whitespace before an XML declaration makes
                            ' LoadXml fail, and LoadXml rejects malformed content before anything
                            ' is written, so a bad record creates no file.
                            xmldoc.LoadXml(objgMaestraInfo.XML.Trim())
                            xmldoc.Save(Path.Combine(FilePath, $"{objgMaestraBAL.GetMaestraOutputFileName(objgMaestraInfo, file)}.xml"))
                            ' The log entry names the file by Serie and Folio, which can differ
                            ' from the name that GetMaestraOutputFileName produced for the saved
                            ' file.
                            CLS_BitacoraBAL.PushBitacora("Descargas de XML", $"{objgMaestraInfo.Serie}{objgMaestraInfo.Folio}.xml", "", 0, "Descarga OK", objgMaestraInfo.Origen)
                        End If
                    Next
                    MessageBox.Show($"Archivo(s) xml guardado(s) correctamente en: {FilePath}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Descarga de XML cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show($"{ex.Message}{vbCrLf}{ex.StackTrace}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
        End Try
    End Sub
    Private Sub PeformDescargarPDF(ByVal UUID As String)
        Try

            If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim FilePath As String = String.Empty
                Dim Dialog As New SaveFileDialog()

                Dim pdfFiles As String()

                Dim name As String = String.Empty
                Dim objGeneralConfigInfo As CLS_GeneralConfigInfo
                Dim objGeneralConfigBAL As New CLS_GeneralConfigBAL

                objGeneralConfigInfo = objGeneralConfigBAL.GetGeneralConfig
                name = objGeneralConfigInfo.ExportNameFormat


                Dialog.FileName = "Save Here"
                If Dialog.ShowDialog() = DialogResult.OK Then
                    FilePath = Path.GetDirectoryName(Dialog.FileName)

                    If UUID.Contains(",") Then
                        Dim arrOutputs As String() = UUID.Split(","c)
                        ReDim pdfFiles(arrOutputs.Length - 1)
                        For count As Integer = 0 To arrOutputs.Length - 1
                            pdfFiles(count) = arrOutputs(count)
                        Next
                    Else
                        ReDim pdfFiles(0)
                        pdfFiles(0) = UUID
                    End If


                    For index As Integer = 0 To pdfFiles.Length - 1

                        Dim objBitacoraBAL As New CLS_gMaestraBAL
                        Dim objgMaestraInfo As CLS_gMaestraInfo = objBitacoraBAL.GetEntityObjectsByUUID(pdfFiles(index))
                        If objgMaestraInfo Is Nothing Then Continue For
                        Dim objFatturaReportBAL As New CLS_ReportBAL
                        Dim ReportInfo As CLS_ReportInfo
                        ' Origin "Recibos de Nómina" selects GetRecibos and every other origin
                        ' selects GetComprobantes, decided per record rather than by the first one
                        ' as in PerformVerPDFPago.
                        If String.Compare(objgMaestraInfo.Origen, "Recibos de Nómina") = 0 Then
                            ReportInfo = objFatturaReportBAL.GetReport("GetRecibos")
                        Else
                            ReportInfo = objFatturaReportBAL.GetReport("GetComprobantes")
                        End If

                        Dim FilePDF As String = $"{objBitacoraBAL.GetMaestraOutputFileName(objgMaestraInfo, name)}.PDF"
                        Dim FileLocation As String = Path.Combine(FilePath, FilePDF)

                        If ReportInfo IsNot Nothing AndAlso ReportInfo.Id > 0 Then

                            ' The .rpt file for this report Id is resolved under the RPT folder
                            ' beside the executable.
                            Dim rptSourcePath As String = objFatturaReportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), ReportInfo.Id)

                            Dim param As New Hashtable()
                            param.Add("@gMaestraIds", objgMaestraInfo.ID.ToString)

                            Dim rptDoc As ReportDocument = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(rptSourcePath, param, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                            ' Close and Dispose run in Finally so the report document is released
                            ' even when ExportToDisk fails; the exception still propagates to the
                            ' outer handler and stops the loop.
                            Try
                                With rptDoc
                                    .ExportToDisk(ExportFormatType.PortableDocFormat, FileLocation)
                                End With
                            Finally
                                rptDoc.Close()
                                rptDoc.Dispose()
                            End Try

                        End If


                    Next


                    MessageBox.Show($"Archivo(s) PDF guardado(s) correctamente en: {FilePath}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Descargar PDF Cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show($"{ex.Message}{vbCrLf}{ex.StackTrace}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
        End Try
    End Sub

    Private Sub PerformePagosProveedoresSubset()
        Dim objRecepcionPagosBAL As New CLS_RecepcionPagosBAL
        ' Same steps as the other subset helpers, with the generic payments subset for
        ' "Proveedores". The GBA branch checks permission flag 3 before calling.
        Dim objSubset As CLS_SubsetInfo = objRecepcionPagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "Proveedores")

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub
    Private Sub PerformePagosClientesSubset()
        Dim objRecepcionPagosBAL As New CLS_RecepcionPagosBAL
        ' Same as the supplier payments helper, with the "Clientes" subset. The GBB branch checks
        ' permission flag 2 first.
        Dim objSubset As CLS_SubsetInfo = objRecepcionPagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "Clientes")

        Dim objBALSubset As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        If objSubset.Processes Is Nothing Then
            objSubset.Processes = objBALSubset.GetSubsetProcessList(objSubset.Id)
        End If

        Dim frm As New xEBC560013(objSubset)
        frm.AllowEditLayout = True
        PerformForm(frm)
    End Sub

    Private Sub PerformeGenerarTXTNomina()
        Dim frm As New GenerarTxtNominaForm
        Me.PerformForm(frm)
    End Sub
    Private Sub GeneralImportBULK(Optional ByVal Sucursal As String = "")
        Dim frm As New BulkXmlImportForm
        If Sucursal <> "" Then
            frm.SucursalParam = Sucursal
        End If
        PerformForm(frm)
    End Sub
    ''' <summary>
    ''' "0" selects the Guardata satellite and "1" selects AuditaNET. Any other non-empty value
    ''' opens the form with its default CurrentSatellite.
    ''' </summary>
    Private Sub PerformReporteComprobantes(ByVal Satellite As String)
        If Not String.IsNullOrEmpty(Satellite) Then
            Dim frm As New ReportFilterForm

            If Satellite = "0" Then
                frm.CurrentSatellite = ReportFilterForm.SatelliteType.Guardata
            End If
            If Satellite = "1" Then
                frm.CurrentSatellite = ReportFilterForm.SatelliteType.AuditaNET
            End If
            PerformForm(frm)
        Else
            MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub
    ''' <summary>
    ''' Switches the process to a project listed in Projects.sys. Zero or negative ids do nothing,
    ''' and an unknown id shows a message and leaves CONFIG unchanged. Otherwise CONFIG is replaced
    ''' by the project's connection settings, the SIST, PASS and BOOK strings are copied from it and
    ''' CLAVE_SISTEMA is set. The connection check runs last, so when it fails the message appears
    ''' but CONFIG already holds the new project.
    ''' </summary>
    Private Sub VerifySelectedProject(ByVal IdProject As Integer)
        If IdProject > 0 Then
            If Not String.IsNullOrEmpty(IdProject) Then
                Dim objBal As New CLS_Project
                Dim objLocal As MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = objBal.GetProjectFromSys(IdProject)
                If objLocal Is Nothing Then
                    MessageBox.Show(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", IdProject))
                    Exit Sub
                End If

                CONFIG = objBal.GetConnectionStringsObject(objLocal)
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
                CONFIG.CLAVE_SISTEMA = My.Resources.SystemName
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then
                    MessageBox.Show(String.Format("No fue posible contectarse al proyecto especificado: {0}", IdProject))
                    Exit Sub
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks for the first parameter that contains "[ProjectId=" and takes its first run of digits,
    ''' so "[ProjectId=27]" gives 27. A missing entry, no digits or a value of 0 returns without
    ''' changes. The remaining steps match the Integer overload, and CONFIG likewise stays replaced
    ''' after a failed connection check.
    ''' </summary>
    Private Sub VerifySelectedProject(ByVal paramList As List(Of String))
        If paramList IsNot Nothing AndAlso paramList.Count > 0 Then
            Dim parametro As String = paramList.Find(Function(x) x.Contains("[ProjectId="))
            Dim ProjectId As String = String.Empty
            If Not String.IsNullOrEmpty(parametro) Then
                ' The regex takes the first digits anywhere in the matched entry, so any digits
                ' that appear before "=" in that entry would be taken instead.
                ProjectId = Regex.Match(parametro, "\d+").Value
            End If

            If Not String.IsNullOrEmpty(ProjectId) AndAlso IsNumeric(ProjectId) Then
                If Convert.ToInt32(ProjectId) > 0 Then
                    Dim objBal As New CLS_Project
                    Dim objLocal As MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = objBal.GetProjectFromSys(CInt(ProjectId))
                    If objLocal Is Nothing Then
                        MessageBox.Show(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId))
                        Exit Sub
                    End If

                    CONFIG = objBal.GetConnectionStringsObject(objLocal)
                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
                    CONFIG.CLAVE_SISTEMA = My.Resources.SystemName
                    If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then
                        MessageBox.Show(String.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId))
                        Exit Sub
                    End If


                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
    End Sub

    'Se agrega esta opción de menú
    Private Sub PerformServerConfig()
        Try
            Dim mantenimiento As New DatabaseImportConfigForm
            mantenimiento.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformServerConfig: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    'Se agrega esta opción de menú
    Private Sub PerformBDtoBDImport()
        Try

            ' Needs at least one parameter. A value of exactly 1 makes the import automatic, any
            ' other integer runs it normally, and a non-integer throws and is shown as a warning.
            If ParameterList Is Nothing OrElse Not ParameterList.Count > 0 Then
                MessageBox.Show("No se recibió el parámetro correcto: 0-Normal, 1-Automático", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim IsAutomatic As Boolean = False
            If ParameterList IsNot Nothing Then IsAutomatic = (CInt(ParameterList(0)) = 1)

            Dim importacion As New xSYSALIX110112 With {
                .IsAutomatic = IsAutomatic
            }

            importacion.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformBDtoBDImport: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    'Se agrega esta opción de menú
    Private Sub PerformServerConfigXml()
        Try
            Dim mantenimiento As New DbImportConfigForm
            mantenimiento.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformServerConfigXml: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub PerformImportFromBdXml()
        Try

            ' Needs two parameters, a mode and a server configuration id, and the form is told to
            ' read its XML from the database for that ServerConfigId.
            If ParameterList Is Nothing OrElse Not ParameterList.Count > 1 Then
                MessageBox.Show("No se recibieron los parámetro correcto: <0-Normal, 1-Automático> <ServerConfigId>", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim importacion As New GuardataImportForm2 With {
         .GetXmlFromBD = True,
         .IsAutomatic = (CInt(ParameterList(0)) = 0) = False,
         .ServerConfigId = CInt(ParameterList(1))
       }

            importacion.ShowDialog()

        Catch ex As Exception
            ' Errors from this import are shown under the "PerformBDtoBDImport:" label.
            MessageBox.Show(String.Format("PerformBDtoBDImport: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub PerformImportFail()
        Try
            Dim mantenimiento As New ImportErrorsForm
            mantenimiento.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformImportFail: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub PerformImportVirtual()
        Dim Conf As New ConfigEditForm
        ' The configuration editor opens with IdConf set to 0.
        Conf.IdConf = 0
        Conf.ShowDialog()
    End Sub

    Private Sub PerformCatalogoImportVirtual()
        Dim Catalog As New ImportConfigForm
        Catalog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Finds cubes by name and runs the first result with a positive Id, and an empty or Nothing
    ''' result does nothing. If results exist but none has a positive Id, Cube is still the search
    ''' object and its Id is passed on.
    ''' </summary>
    Public Sub performCube(ByVal CuboName As String)
        Dim objOLAPCubeWinForm As New LORVAVEX.MINETRA.WinForms.eBook.CLS_OLAPCube
        Dim Cube As New CLS_OLAPCubeInfo
        Cube.Name = CuboName
        Dim objOlapcube As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube
        Dim ListCube As New List(Of CLS_OLAPCubeInfo)
        ListCube = objOlapcube.FindBy(Cube)
        If ListCube IsNot Nothing AndAlso ListCube.Count > 0 Then
            For Each objDoc As CLS_OLAPCubeInfo In ListCube
                If objDoc.Id > 0 Then

                    Cube = objDoc
                    Exit For
                End If

            Next
            objOLAPCubeWinForm.OlapCubeId = Cube.Id
            objOLAPCubeWinForm.PerformOlapCube()

        End If
    End Sub

    ''' <summary>
    ''' Builds the list of voucher types the user may see from permission flags 2, 3 and 4 in that
    ''' order, so flags 2 and 4 give "Clientes,Recibos de Nómina", and with no flags only a message
    ''' appears. The year picker returns Nothing on cancel, which skips the dashboard. Otherwise
    ''' eDash_EmpresaVsSATAnual receives the year, the type list and the user's initials as
    ''' positional parameters.
    ''' </summary>
    Public Sub performDashBoardEmpresaVsSATAnual()
        Dim strTipos As String = String.Empty
        Dim objPermBAL As New CLS_PermissionBAL
        Dim objPerm As CLS_PERMISOS
        objPerm = objPermBAL.GetUserPermissionsOverGuardata

        If objPerm IsNot Nothing Then
            If objPerm(2) Then strTipos = If(Not String.IsNullOrEmpty(strTipos), $"{strTipos},Clientes", "Clientes")
            If objPerm(3) Then strTipos = If(Not String.IsNullOrEmpty(strTipos), $"{strTipos},Proveedores", "Proveedores")
            If objPerm(4) Then strTipos = If(Not String.IsNullOrEmpty(strTipos), $"{strTipos},Recibos de Nómina", "Recibos de Nómina")
        End If

        If String.IsNullOrEmpty(strTipos) Then
            MessageBox.Show("No tiene permisos para ver algún tipo de comprobante.", "Inforamción", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim Prompt_input As New DevExpress.XtraEditors.XtraInputBoxArgs
            Prompt_input.Caption = "Parámetros"
            Prompt_input.Prompt = "Seleccione el año a mostrar"
            Dim Date_E As New DevExpress.XtraEditors.DateEdit
            ' The mask and century view make the editor choose a year, and only the Year of the
            ' returned value is used.
            Date_E.Properties.Mask.EditMask = "yyyy"
            Date_E.Properties.VistaCalendarViewStyle = DevExpress.XtraEditors.VistaCalendarViewStyle.CenturyView
            Prompt_input.Editor = Date_E
            Dim resultPrompt As Object = DevExpress.XtraEditors.XtraInputBox.Show(Prompt_input)

            Dim objParam As New Hashtable
            Dim lstparam As New ArrayList

            If resultPrompt IsNot Nothing Then

                Dim Date_selected As Integer = Convert.ToDateTime(resultPrompt).Year
                lstparam.Add(Date_selected.ToString)
                lstparam.Add(strTipos)
                lstparam.Add(gUsuario.Iniciales)
                Dim objDashBAL As New CLS_DashboardBAL
                Dim objDashReal As New CLS_DashboardReal
                objDashReal.PerformDashboard(objDashBAL.GetId("eDash_EmpresaVsSATAnual"), lstparam)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Delegates to AuditaNET.exe under VERFACTURA, passing the UUID text quoted and the satellite
    ''' number unquoted, then waits for cmd.exe to exit.
    ''' </summary>
    Private Sub PerformVerPDFfactura(ByVal UUID As String, ByVal satellite As Integer)
        Dim objProcess As New Process()
        objProcess.StartInfo.FileName = "cmd.exe"
        objProcess.StartInfo.Arguments = String.Format("/C AuditaNET.exe {0} {1} VERFACTURA {2} {3}",
            QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), QuoteArgument(UUID), satellite)

        objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objProcess.Start()
        objProcess.WaitForExit()
    End Sub

    Private Sub PerformImportScript()
        Try
            Using frm As New GuardataImportForm3
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            ' Errors while opening the script import form are shown as a warning and not passed on
            ' to PerformOption.
            MessageBox.Show(String.Format("PerformImportScript: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub PerformConfigMultiEmpresa()
        Try
            Dim mantenimiento As New MultiCompanyConfigForm
            mantenimiento.ShowDialog()
        Catch ex As Exception
            ' Errors from the multi-company configuration form appear under the
            ' "PerformServerConfigXml:" label.
            MessageBox.Show(String.Format("PerformServerConfigXml: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub performExportarXML(ByVal UUID As String)
        Dim objProcess As New Process()
        objProcess.StartInfo.FileName = "cmd.exe"
        ' Passes the UUIDs to AuditaNET.exe under EXPORTARXMLPAGOS; this process only waits, and
        ' the export runs in that other program.
        objProcess.StartInfo.Arguments = String.Format("/C AuditaNET.exe {0} {1} EXPORTARXMLPAGOS {2}",
            QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), QuoteArgument(UUID))

        objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objProcess.Start()
        objProcess.WaitForExit()
    End Sub

    Private Sub performExportarPDF(ByVal UUID As String)
        Dim objProcess As New Process()
        objProcess.StartInfo.FileName = "cmd.exe"
        ' Same as performExportarXML, with option EXPORTARPDFPAGOS.
        objProcess.StartInfo.Arguments = String.Format("/C AuditaNET.exe {0} {1} EXPORTARPDFPAGOS {2}",
            QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), QuoteArgument(UUID))

        objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objProcess.Start()
        objProcess.WaitForExit()
    End Sub

    'Encierra un valor entre comillas para la línea de comandos
    Private Shared Function QuoteArgument(ByVal value As String) As String
        ' Removes every double quote from the value and wraps what remains in quotes, so ab"c
        ' becomes "abc" and Nothing becomes "". A value that contains spaces therefore stays a
        ' single argument for cmd.exe and AuditaNET.exe.
        Return """" & If(value, String.Empty).Replace("""", String.Empty) & """"
    End Function
End Class
End Namespace
