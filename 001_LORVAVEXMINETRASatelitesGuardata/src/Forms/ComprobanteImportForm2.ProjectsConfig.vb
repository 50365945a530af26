' Handles the company and multi-project side of the XML invoice import form: it checks that
' company data exists, fills the company selector, switches the global database connection between
' configured projects, keeps a daily text log and drives the import of each source folder per
' project. LoadCompanyConfig_ must set CompanyInfo before LoadProjectsConfig builds
' EmpresasProjectsConfig, the list that GetDirectoryAllFiles later walks. During an import,
' ChangeConfig99Connection rewrites PROCNASA.GLOBAL.CONFIG for each project in turn, and
' GetDirectoryAllFiles switches back to OriginalProjectId when it ends. Progress goes out through
' CallBack events, from LOAD and START through CAPTIONFORM to FINISHED.
Imports System.IO
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Presentation.CFDI.Helper
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Util
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports System.Threading
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace Forms
    Partial Public Class ComprobanteImportForm2
        Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

        ''' <summary>
        ''' Verificar si existe información  de la empresa, de lo contrario pedir que lo configuren
        ''' </summary>
        Private Sub LoadCompanyConfig_()
            Try
                Dim objBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                ' CompanyInfo is form state that LoadProjectsConfig reads later when no
                ' multi-company configuration exists, so a Nothing here must stop the form.
                CompanyInfo = objBAL.GetCompaniaInfo()

                If CompanyInfo Is Nothing Then
                    ' Either answer ends with the form being closed and disposed; Yes only opens
                    ' the company configuration book first, and the import form must then be
                    ' opened again.
                    Dim value As DialogResult = MessageBox.Show($"Configure los datos de la compañia antes de continuar.{vbCrLf}¿Abrir configuración?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If value = DialogResult.Yes Then
                        Dim affectedRow As Integer = 0
                        Dim info As New CLS_BookInfo
                        Dim BookService As New eBook.BusinessLayer.CLS_Book
                        info = BookService.GetBook("eFact_CompanyInfo")
                        Using frm As New WinForms.eBook.xEBC110014
                            With frm
                                .BookId = info.Id
                                .ShowDialog()
                            End With
                        End Using
                    End If
                    Me.Close()
                    Me.Dispose()
                Else

                    ' A caption already placed in the label is kept, so the RFC and business name
                    ' only fill an empty label.
                    If String.IsNullOrEmpty(EmpresaLabelControl.Text) Then
                        EmpresaLabelControl.Text = $"{CompanyInfo.Rfc} - {CompanyInfo.RazonSocial}"
                    End If

                End If
            Catch ex As Exception
                ' In automatic runs the error is swallowed without any message, and CompanyInfo
                ' may still be Nothing afterwards.
                If Not Me.IsAutomatic Then
                    MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Cambia la conexion a la otra empresa
        ''' </summary>
        ''' <param name="ProjectId"></param>
        ''' <returns></returns>
        Public Function ChangeConfig99Connection(ProjectId As Integer) As Boolean
            Try
                ' A ProjectId of zero or below skips every step and falls through to the final
                ' check, which then also returns False.
                If ProjectId > 0 Then
                    Dim wsLicence As New CLS_LicenseServiceProxy()
                    ' The license service is prepared before any lookup, even when the project
                    ' turns out to be found locally.
                    wsLicence.LicenseServiceActive()
                    Dim ProjectInfo As CLS_ProjectInfo
                    Dim ProjectBL As New CLS_Project()
                    'Traer informacion del proyecto desde el sistema
                    ProjectInfo = ProjectBL.GetProjectFromSys(ProjectId)

                    ' The local system record is preferred, and the license web service is asked
                    ' only when that lookup yields Nothing.
                    If ProjectInfo Is Nothing Then
                        'Si no se encuntra en el sistema se tendra que traerlo del web service
                        ProjectInfo = wsLicence.GetProject(ProjectId)
                    End If

                    Dim str As String = String.Empty

                    If Not ProjectInfo Is Nothing AndAlso ProjectInfo.Id > 0 Then
                        ' Every consumer of the global configuration is affected from here on,
                        ' because the project name, license data and all three connection strings
                        ' are replaced together for the new project.
                        With PROCNASA.GLOBAL.CONFIG
                            .ProjectName = ProjectInfo.ConfigurationName
                            .LicenseSerial = ProjectInfo.LicenseSerial
                            .LicenseObjectId = ProjectInfo.LicenseObjectId
                            .ProjectCode = CStr(ProjectInfo.Id)
                            .SystemConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                            .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.EstuderServer, ProjectInfo.EstuderUser, ProjectInfo.EstuderPassword, ProjectInfo.EstuderDatabase)
                            .PassConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.PasswordServer, ProjectInfo.PasswordUser, ProjectInfo.PasswordPassword, ProjectInfo.PasswordDatabase)
                            ' The legacy CONN_STRING names are aliases: SIST takes the Estuder
                            ' connection, PASS the password one, and BOOK the eBook system
                            ' connection.
                            .CONN_STRING_SIST = .EstuderConnectionString
                            .CONN_STRING_PASS = .PassConnectionString
                            .CONN_STRING_BOOK = .SystemConnectionString
                        End With

                        ' The form's own SelectedConnectionString follows the eBook system
                        ' connection, so later queries from this form use the switched project.
                        SelectedConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                        Return True
                    End If
                End If
            Catch ex As Exception
                ' The log file name takes the project code that is still active, so this error
                ' goes to the file of the project that was connected before the switch.
                saveLog($"ChangeConfig99Connection({ProjectId}): {ex.Message}", "ERROR")
            End Try

            ' A failed change still counts when the connection already points at that project.
            Return ProjectId > 0 AndAlso PROCNASA.GLOBAL.CONFIG.ProjectCode = CStr(ProjectId)
        End Function

        ''' <summary>
        ''' Carga las proyectos (Multiempresas)
        ''' </summary>
        Public Sub LoadProjectsConfig()
            Try
                EmpresasProjectsConfig = MultiCompanyConfigForm.CargarConfiguracionMultiempresa()
                If Not EmpresasProjectsConfig Is Nothing AndAlso EmpresasProjectsConfig.Count > 0 Then
                    EmpresasProjectsConfig.Add(New CLS_gConfigMultiempresa_Info() With {.Id = 0, .IdProject = 0, .RFC = "Todos"})
                    Me.IsNormal = False
                    SucursalLookUpEdit.Properties.DataSource = EmpresasProjectsConfig.OrderBy(Function(x) x.IdProject).ToList()
                Else
                    EmpresasLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                    EmpresasProjectsConfig = New List(Of CLS_gConfigMultiempresa_Info)
                    ' Without multi-company data the list still gets one row built from
                    ' CompanyInfo and OriginalProjectId, so after this method the list is never
                    ' empty; a Nothing CompanyInfo makes this line throw.
                    EmpresasProjectsConfig.Add(New CLS_gConfigMultiempresa_Info() With {.RFC = CompanyInfo.Rfc, .IdProject = OriginalProjectId, .RazonSocial = CompanyInfo.RazonSocial})
                    SucursalLookUpEdit.Properties.DataSource = EmpresasProjectsConfig.OrderBy(Function(x) x.IdProject).ToList()
                End If

                SucursalLookUpEdit.Properties.DisplayMember = "RFC"
                SucursalLookUpEdit.Properties.ValueMember = "IdProject"
            Catch ex As Exception
                ' Only the message text is carried into the new exception, prefixed with the
                ' method name.
                Throw New Exception($"LoadProjectsConfig: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Guardar Log
        ''' </summary>
        ''' <param name="Message"></param>
        ''' <param name="type"></param>
        Public Sub saveLog(Message As String, type As String)
            Try
                ' The relative path resolves against the process's current directory, giving one
                ' file per user initials, active project code and day in yyyyMMdd form, for
                ' example ImportacionXML-ABC-7-<day>.txt.
                Dim filePath As String = $"Temp/ImportacionXML-{PROCNASA.GLOBAL.gUsuario.Iniciales}-{PROCNASA.GLOBAL.CONFIG.ProjectCode}-{DateTime.Now.ToString("yyyyMMdd")}.txt"

                If Not System.IO.Directory.Exists("Temp") Then System.IO.Directory.CreateDirectory("Temp")
                If Not System.IO.File.Exists(filePath) Then System.IO.File.Create(filePath).Dispose()

                ' Each entry is one line holding the local timestamp, the type in brackets and the
                ' message; any failure while logging is ignored so that logging never interrupts
                ' an import.
                Using writer As StreamWriter = System.IO.File.AppendText(filePath)
                    writer.Write($"{DateTime.Now} [{type}]:{Message}")
                    writer.WriteLine()
                    writer.Flush()
                End Using
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Procesar facturas 
        ''' </summary>
        ''' <param name="Emitidas">Ruta de facturas emitidas</param>
        ''' <param name="Recibidas">Ruta de facturas recibidas</param>
        ''' <param name="Recibos">Ruta de recibos</param>
        ''' <param name="ProcessedPath">Ruta de facturas procesadas</param>
        ''' <param name="ErrorPath">Ruta de facturas fallidas</param>
        ''' <param name="ProjectId">Id del proyecto/Empresa actual que se importara las facturas</param>
        ''' <param name="strRFC">RFC del proyecto/Empresa actual que se importara las facturas</param>
        ''' <param name="fechaInicio">Fecha Inicio</param>
        ''' <param name="fechaFin">Fecha Fin</param>
        ''' <param name="MoveXML">Mover los archivos a la carpeta de <paramref name="ProcessedPath"/> dentro de el modulo</param>
        Public Sub GetDirectoryAllFiles(Emitidas As String, Recibidas As String, Recibos As String, ProcessedPath As String, ErrorPath As String, ProjectId As Integer, strRFC As String, fechaInicio As Date, fechaFin As Date, MoveXML As Boolean)
            Try
                ' LOAD is sent before any checks, and the Finally block always sends FINISHED, so
                ' listeners see a matching end even when an exception escapes.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})

                ' After LoadProjectsConfig has run this list always holds at least one row, so the
                ' GetDirectoryFiles_ fallback is reached only when that method never ran.
                If Not EmpresasProjectsConfig Is Nothing AndAlso EmpresasProjectsConfig.Count > 0 Then
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "START"})

                    ' A positive id means one chosen project: only the Emitidas folder is read,
                    ' and Recibidas and Recibos are ignored in this path.
                    If (ProjectId > 0) Then
                        ' Unlike the all-projects loops, a failed switch here aborts the whole
                        ' run, and the Finally block then restores the original project.
                        If Not ChangeConfig99Connection(ProjectId) Then Throw New Exception($"No se pudo cambiar la conexión al proyecto {ProjectId}")
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CAPTIONFORM", .MssgGral = $"{strRFC} - {PROCNASA.GLOBAL.CONFIG.ProjectName}"})

                        OrganizeFiles.GetFiles(CallBack, Emitidas, fechaInicio, fechaFin)
                        ' The fixed two-second pause runs after every folder scan, before
                        ' grouping.
                        System.Threading.Thread.Sleep(2000)
                        ' Grouping is asked for the single chosen RFC, so only that company's
                        ' entry in DictionaryFiles is expected afterwards.
                        OrganizeFiles.GroupFilesByRFC(CallBack, New String() {strRFC}, ListFiles, ErrorPath)

                        If (Not DictionaryFiles Is Nothing AndAlso DictionaryFiles.ContainsKey(strRFC)) Then
                            Dim info As New CLS_BitacoraMultiempresa_Info() With {
                                .FechaEjecucion = DateTime.Now(),
                                .FechaInicio = CDate(IIf(fechaInicio = Nothing, fechaInicio.AddYears(2000), fechaInicio)),
                                .FechaFin = fechaFin,
                                .RFC = strRFC
                            }
                            ImportListFiles(DictionaryFiles(strRFC), strRFC, ErrorPath, ProcessedPath, False, info)
                        End If
                    Else
                        Dim rfcs() As String = EmpresasProjectsConfig.Select(Function(x) x.RFC).ToArray()

                        If (Not String.IsNullOrEmpty(Emitidas)) Then
                            If Directory.Exists(Emitidas) Then
                                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "START"})
                                OrganizeFiles.GetFiles(CallBack, Emitidas, fechaInicio, fechaFin)
                                System.Threading.Thread.Sleep(2000)
                                ' In single-company mode (IsNormal True) the scanned files stay in
                                ' ListFiles ungrouped.
                                If Not Me.IsNormal Then
                                    OrganizeFiles.GroupFilesByRFC(CallBack, rfcs, ListFiles, ErrorPath)
                                End If

                                For Each eFact As CLS_gConfigMultiempresa_Info In EmpresasProjectsConfig
                                    If (eFact.IdProject > 0) Then
                                        ' In the loops a project whose connection cannot be
                                        ' switched is skipped, and the remaining projects still
                                        ' run.
                                        If Not ChangeConfig99Connection(eFact.IdProject) Then Continue For
                                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CAPTIONFORM", .MssgGral = $"{eFact.RFC} - {PROCNASA.GLOBAL.CONFIG.ProjectName}"})

                                        Dim info As New CLS_BitacoraMultiempresa_Info() With {
                                            .FechaEjecucion = DateTime.Now(),
                                            .FechaInicio = CDate(IIf(fechaInicio = Nothing, fechaInicio.AddYears(2000), fechaInicio)),
                                            .FechaFin = fechaFin,
                                            .RFC = eFact.RFC
                                        }

                                        If Not IsNormal Then
                                            ' Only companies that received a group are imported,
                                            ' so an RFC with no matching files adds nothing to the
                                            ' log of imported batches.
                                            If DictionaryFiles.ContainsKey(eFact.RFC) Then
                                                ImportListFiles(DictionaryFiles(eFact.RFC), eFact.RFC, ErrorPath, ProcessedPath, False, info)
                                            End If
                                        Else
                                            ' In normal mode the list holds one row, so the whole
                                            ' ListFiles batch is imported once under that
                                            ' company's RFC.
                                            ImportListFiles(ListFiles, eFact.RFC, ErrorPath, ProcessedPath, False, info)
                                        End If

                                    End If
                                Next
                            Else
                                ' A missing folder is logged and reported on the splash screen,
                                ' and processing continues with the next folder.
                                saveLog($"Directorio: {Emitidas} - No exite el directorio", "INFO")
                                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGESPLASH", .MssgGral = $"Directorio: Emitidos", .MssgDet = $"No existe el directorio"})
                            End If
                        End If


                        ' Recibidas is skipped when it names the same path as Emitidas, so the
                        ' same folder is never scanned and imported twice.
                        If (Not String.IsNullOrEmpty(Recibidas) AndAlso Recibidas <> Emitidas) Then
                            If Directory.Exists(Recibidas) Then
                                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "START"})
                                OrganizeFiles.GetFiles(CallBack, Recibidas, fechaInicio, fechaFin)
                                System.Threading.Thread.Sleep(2000)
                                If Not Me.IsNormal Then
                                    OrganizeFiles.GroupFilesByRFC(CallBack, rfcs, ListFiles, ErrorPath)
                                End If

                                For Each eFact As CLS_gConfigMultiempresa_Info In EmpresasProjectsConfig
                                    If (eFact.IdProject > 0) Then
                                        If Not ChangeConfig99Connection(eFact.IdProject) Then Continue For
                                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CAPTIONFORM", .MssgGral = $"{eFact.RFC} - {PROCNASA.GLOBAL.CONFIG.ProjectName}"})

                                        Dim info As New CLS_BitacoraMultiempresa_Info() With {
                                            .FechaEjecucion = DateTime.Now(),
                                            .FechaInicio = CDate(IIf(fechaInicio = Nothing, fechaInicio.AddYears(2000), fechaInicio)),
                                            .FechaFin = fechaFin,
                                            .RFC = eFact.RFC
                                        }

                                        If Not IsNormal Then
                                            If DictionaryFiles.ContainsKey(eFact.RFC) Then
                                                ImportListFiles(DictionaryFiles(eFact.RFC), eFact.RFC, ErrorPath, ProcessedPath, False, info)
                                            End If
                                        Else
                                            ImportListFiles(ListFiles, eFact.RFC, ErrorPath, ProcessedPath, False, info)
                                        End If

                                    End If
                                Next
                            Else
                                saveLog($"Directorio: {Recibidas} - No exite el directorio", "INFO")
                                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGESPLASH", .MssgGral = $"Directorio: Recibidos", .MssgDet = $"No existe el directorio"})
                            End If
                        End If

                        ' Recibos must differ from both earlier folders; the comparison is plain
                        ' string equality, so differently written paths to one folder still count
                        ' as distinct.
                        If (Not String.IsNullOrEmpty(Recibos) AndAlso Recibos <> Emitidas AndAlso Recibos <> Recibidas) Then
                            If Directory.Exists(Recibos) Then
                                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "START"})
                                OrganizeFiles.GetFiles(CallBack, Recibos, fechaInicio, fechaFin)
                                System.Threading.Thread.Sleep(2000)
                                If Not Me.IsNormal Then
                                    OrganizeFiles.GroupFilesByRFC(CallBack, rfcs, ListFiles, ErrorPath)
                                End If

                                For Each eFact As CLS_gConfigMultiempresa_Info In EmpresasProjectsConfig
                                    If (eFact.IdProject > 0) Then
                                        If Not ChangeConfig99Connection(eFact.IdProject) Then Continue For
                                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CAPTIONFORM", .MssgGral = $"{eFact.RFC} - {PROCNASA.GLOBAL.CONFIG.ProjectName}"})

                                        Dim info As New CLS_BitacoraMultiempresa_Info() With {
                                            .FechaEjecucion = DateTime.Now(),
                                            .FechaInicio = CDate(IIf(fechaInicio = Nothing, fechaInicio.AddYears(2000), fechaInicio)),
                                            .FechaFin = fechaFin,
                                            .RFC = eFact.RFC
                                        }

                                        If Not IsNormal Then
                                            If DictionaryFiles.ContainsKey(eFact.RFC) Then
                                                ImportListFiles(DictionaryFiles(eFact.RFC), eFact.RFC, ErrorPath, ProcessedPath, False, info)
                                            End If
                                        Else
                                            ImportListFiles(ListFiles, eFact.RFC, ErrorPath, ProcessedPath, False, info)
                                        End If

                                    End If
                                Next
                            Else
                                saveLog($"Directorio: {Recibos} - No exite el directorio", "INFO")
                                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGESPLASH", .MssgGral = $"Directorio: Recibos", .MssgDet = $"No existe el directorio"})
                            End If
                        End If
                    End If
                Else
                    ' MoveXML is used only in this fallback, and the processed and error paths,
                    ' project id and dates are not passed on.
                    GetDirectoryFiles_(Emitidas, MoveXML, String.Empty)
                End If
            Catch ex As Exception
                ' Like LoadProjectsConfig, only the message is kept, now prefixed with this
                ' method's name.
                Throw New Exception($"GetDirectoryAllFiles: {ex.Message}")
            Finally
                ' The global connection is put back to the project the form started with whenever
                ' any switch above left a different project code active.
                If PROCNASA.GLOBAL.CONFIG.ProjectCode <> OriginalProjectId Then
                    ChangeConfig99Connection(OriginalProjectId)
                End If

                ' The form caption is cleared before FINISHED so that no project name is left
                ' showing after the run.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CAPTIONFORM", .MssgGral = ""})
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
            End Try
        End Sub

    End Class
End Namespace
