' Runs the automatic import of XML files for one company or for every configured company,
' reporting each stage through _backgroundCallback as events such as INIT_PROCESS, INIT_ITEM,
' END_ITEM and END_PROCESS. RunCompanyImport decides which folders and companies to handle, asks
' _fileMover to prepare the files, and switches the active project before each company's batch.
' ProcessFileBatch then imports each file through ImportXmlFile and ProcessRecord, counts
' successes and errors, and saves one multi-company log record per batch. The shared fields
' _fileList, _filesByGroup, _resultTable and the global project configuration carry state between
' these steps, so the calls must run in this order.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa

Partial Public Class AutoImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Takes one of three routes. A positive projectId imports only the given rfc under that
    ''' project. Otherwise, with company configurations loaded, it handles up to three folders, each
    ''' in turn, for every company that has a project. With no configurations it falls back to
    ''' ImportDirectory. Whatever happens, the Finally block restores the project that was active on
    ''' entry.
    ''' </summary>
    Public Sub RunCompanyImport(primaryPath As String, secondaryPath As String, tertiaryPath As String, processedFolder As String, targetFolder As String, projectId As Integer, rfc As String, fromDate As DateTime, toDate As DateTime, importAll As Boolean)
        Try
            ' INIT_PROCESS is paired with the END_PROCESS fired in the Finally block, so listeners
            ' get both even when an exception escapes.
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_PROCESS"})
            If Me._companyConfigs IsNot Nothing AndAlso Me._companyConfigs.Count > 0 Then
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_ITEM"})
                ' In the single-company route only primaryPath is searched; secondaryPath and
                ' tertiaryPath are ignored.
                If projectId > 0 Then
                    ' The project is switched before any file work so the lookups and the log save
                    ' that follow run against that company's project configuration.
                    ActivateProject(projectId)
                    _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_SUBITEM", .MssgGral = String.Format("Buscando en el s'stema de archivos a '{0}' en '{1}'...", rfc, PROCNASA.[GLOBAL].CONFIG.ProjectName)})
                    _fileMover.ProcessDateRangeFolders(_backgroundCallback, primaryPath, fromDate, toDate)
                    Threading.Thread.Sleep(2000)
                    ' The RFC list holds only this company, and the batch below is taken from the
                    ' _filesByGroup entry keyed by that same RFC.
                    _fileMover.RunFileProcessing(_backgroundCallback, {rfc}, Me._fileList, targetFolder)
                    ' If no group exists for the RFC, nothing is imported and no log record is
                    ' created for this run.
                    If Not _filesByGroup Is Nothing Then
                        If _filesByGroup.ContainsKey(rfc) Then
                            Dim oBitacoraInfo = New CLS_BitacoraMultiempresa_Info
                            oBitacoraInfo.FechaEjecucion = DateTime.Now
                            ' DateTime Nothing is DateTime.MinValue, the year 1. An unset start
                            ' date therefore becomes 1 January of year 2001 (1 + 2000) in the log,
                            ' while the folder scan above still received the unmodified fromDate.
                            oBitacoraInfo.FechaInicio = IIf(fromDate = Nothing, fromDate.AddYears(2000), fromDate)
                            oBitacoraInfo.FechaFin = toDate
                            oBitacoraInfo.RFC = rfc
                            ProcessFileBatch(_filesByGroup.Item(rfc), rfc, targetFolder, processedFolder, False, oBitacoraInfo)
                        End If
                    End If
                Else
                    ' Every configured RFC is collected so one file-processing pass per folder can
                    ' cover all companies at once.
                    Dim rfcList() As String = (From ip In Me._companyConfigs Select rfcValue = ip.RFC).ToArray
                    If Not String.IsNullOrEmpty(primaryPath) Then
                            If IO.Directory.Exists(primaryPath) Then
                                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_ITEM"})
                                _fileMover.ProcessDateRangeFolders(_backgroundCallback, primaryPath, fromDate, toDate)
                                Threading.Thread.Sleep(2000)
                                ' When CompanyListProvider is set, this grouping step is skipped,
                                ' and each company below is handed the whole _fileList instead of
                                ' its own group.
                                If Not CompanyListProvider Then _fileMover.RunFileProcessing(_backgroundCallback, rfcList, Me._fileList, targetFolder)
                                For Each ip In Me._companyConfigs
                                    ' Companies without a positive IdProject are skipped silently,
                                    ' with no log record.
                                    If ip.IdProject > 0 Then
                                        ActivateProject(ip.IdProject)
                                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_SUBITEM", .MssgGral = String.Format("Buscando en el s'stema de archivos a '{0}' en '{1}'...", ip.RFC, PROCNASA.[GLOBAL].CONFIG.ProjectName)})
                                        ' Each company gets a fresh log object, so counts and
                                        ' details never mix between companies or between folders.
                                        Dim oBitacoraInfo = New CLS_BitacoraMultiempresa_Info With {.FechaEjecucion = DateTime.Now, .FechaInicio = IIf(fromDate = Nothing, fromDate.AddYears(2000), fromDate), .FechaFin = toDate, .RFC = ip.RFC}
                                        If Not CompanyListProvider Then
                                            If Me._filesByGroup.ContainsKey(ip.RFC) Then
                                                ProcessFileBatch(Me._filesByGroup.Item(ip.RFC), ip.RFC, targetFolder, processedFolder, False, oBitacoraInfo)
                                            End If
                                        Else
                                            ' In this mode the same _fileList is processed once
                                            ' for each company, so a file can be imported several
                                            ' times under different RFCs.
                                            ProcessFileBatch(Me._fileList, ip.RFC, targetFolder, processedFolder, False, oBitacoraInfo)
                                        End If
                                    End If
                                Next
                            Else
                                ' A missing folder only logs a warning and reports END_ITEM, and
                                ' the method then carries on with the next folder rather than
                                ' stopping.
                                AppendLogEntry(String.Format("La ruta '{0}' no existe", primaryPath), "ADVERTENCIA")
                                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "END_ITEM", .MssgGral = "Proceso Finalizado", .MssgDet = "Verifica la ruta primaria y vuelve a intentarlo"})
                            End If
                    End If
                    If Not String.IsNullOrEmpty(secondaryPath) Then
                        ' The secondary folder is skipped when it is the same string as the
                        ' primary one, so a folder is never scanned twice. The comparison is
                        ' exact, so paths that differ only in case or in a trailing separator are
                        ' both processed.
                        If secondaryPath <> primaryPath Then
                            If IO.Directory.Exists(secondaryPath) Then
                                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_ITEM"})
                                _fileMover.ProcessDateRangeFolders(_backgroundCallback, secondaryPath, fromDate, toDate)
                                Threading.Thread.Sleep(2000)
                                If Not CompanyListProvider Then _fileMover.RunFileProcessing(_backgroundCallback, rfcList, Me._fileList, targetFolder)
                                For Each ip In Me._companyConfigs
                                    If ip.IdProject > 0 Then
                                        ActivateProject(ip.IdProject)
                                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_SUBITEM", .MssgGral = String.Format("Buscando en el s'stema de archivos a '{0}' en '{1}'...", ip.RFC, PROCNASA.[GLOBAL].CONFIG.ProjectName)})
                                        Dim oBitacoraInfo = New CLS_BitacoraMultiempresa_Info With {.FechaEjecucion = DateTime.Now, .FechaInicio = IIf(fromDate = Nothing, fromDate.AddYears(2000), fromDate), .FechaFin = toDate, .RFC = ip.RFC}
                                        If Not CompanyListProvider Then
                                            If Me._filesByGroup.ContainsKey(ip.RFC) Then
                                                ProcessFileBatch(Me._filesByGroup.Item(ip.RFC), ip.RFC, targetFolder, processedFolder, False, oBitacoraInfo)
                                            End If
                                        Else
                                            ProcessFileBatch(Me._fileList, ip.RFC, targetFolder, processedFolder, False, oBitacoraInfo)
                                        End If
                                    End If
                                Next
                            Else
                                AppendLogEntry(String.Format("La ruta '{0}' no existe", secondaryPath), "ADVERTENCIA")
                                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "END_ITEM", .MssgGral = "Proceso Finalizado", .MssgDet = "Verifica la ruta primaria y vuelve a intentarlo"})
                            End If
                        End If
                    End If
                    If Not String.IsNullOrEmpty(tertiaryPath) Then
                        ' The tertiary folder must differ from both earlier folders. As with the
                        ' secondary check, it is compared by exact string.
                        If tertiaryPath <> primaryPath AndAlso tertiaryPath <> secondaryPath Then
                            If IO.Directory.Exists(tertiaryPath) Then
                                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_ITEM"})
                                _fileMover.ProcessDateRangeFolders(_backgroundCallback, tertiaryPath, fromDate, toDate)
                                Threading.Thread.Sleep(2000)
                                If Not CompanyListProvider Then _fileMover.RunFileProcessing(_backgroundCallback, rfcList, Me._fileList, targetFolder)
                                For Each ipp In Me._companyConfigs
                                    If ipp.IdProject > 0 Then
                                        ActivateProject(ipp.IdProject)
                                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_SUBITEM", .MssgGral = String.Format("Buscando en el s'stema de archivos a '{0}' en '{1}'...", ipp.RFC, PROCNASA.[GLOBAL].CONFIG.ProjectName)})
                                        Dim oBitacoraInfo = New CLS_BitacoraMultiempresa_Info With {.FechaEjecucion = DateTime.Now, .FechaInicio = IIf(fromDate = Nothing, fromDate.AddYears(2000), fromDate), .FechaFin = toDate, .RFC = ipp.RFC}
                                        If Not CompanyListProvider Then
                                            If Me._filesByGroup.ContainsKey(ipp.RFC) Then
                                                ProcessFileBatch(Me._filesByGroup.Item(ipp.RFC), ipp.RFC, targetFolder, processedFolder, False, oBitacoraInfo)
                                            End If
                                        Else
                                            ProcessFileBatch(Me._fileList, ipp.RFC, targetFolder, processedFolder, False, oBitacoraInfo)
                                        End If
                                    End If
                                Next
                            Else
                                AppendLogEntry(String.Format("La ruta '{0}' no existe", tertiaryPath), "ADVERTENCIA")
                                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "END_ITEM", .MssgGral = "Proceso Finalizado", .MssgDet = "Verifica la ruta primaria y vuelve a intentarlo"})
                            End If
                        End If
                    End If
                End If
            Else
                ' With no company configurations, importAll and an empty string are forwarded, and
                ' the two other folders, the dates and the target folders are not used.
                ImportDirectory(primaryPath, importAll, String.Empty)
            End If
        Catch ex As Exception
            ' The original exception is wrapped, and only its message is kept in the new one.
            Throw New Exception(String.Format("Error al intentar actualizar el estatus en el sistema de archivos.{0}", ex.Message))
        Finally
            ' The project is restored only if the active code changed, which avoids a needless
            ' reactivation after the fallback route or a failure before any switch.
            If PROCNASA.[GLOBAL].CONFIG.ProjectCode <> _originalProjectCode Then ActivateProject(_originalProjectCode)
            ' The empty INIT_SUBITEM message clears the last "searching" text before END_PROCESS
            ' is reported.
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "INIT_SUBITEM", .MssgGral = String.Empty})
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "END_PROCESS"})
        End Try
    End Sub

    ''' <summary>
    ''' Imports each file, records one detail entry per file, and saves the totals in logInfo when
    ''' the loop ends. One bad file is handled inside the loop so the rest of the batch still runs.
    ''' Only an error outside the per-file handling aborts the batch, and that error is rethrown
    ''' with its stack trace.
    ''' </summary>
    Private Sub ProcessFileBatch(files As List(Of IO.FileInfo), rfc As String, targetFolder As String, processedFolder As String, useProcessedFolder As Boolean, logInfo As CLS_BitacoraMultiempresa_Info)
        Dim importedCount As Integer = 0, errorCount As Integer = 0
        Try
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "UPDATE_BANDEJA_ENTRADA"})
            SetProgramMessage("Inicio el proceso")
            ' An empty batch leaves here before anything is saved. The Finally block still runs,
            ' so listeners still get END_SUBITEM and the log shows "0 folios".
            If files.Count <= 0 Then Exit Sub
            AppendLogEntry(String.Format("Se encontraron {0} archivos a procesar en la empresa '{1}'", files.Count, rfc), "ADVERTENCIA")
            ' Every caller in this file passes False, so processedFolder reaches ProcessRecord as
            ' an empty string.
            processedFolder = IIf(useProcessedFolder, processedFolder, String.Empty)
            SetProgramMessage("Identificando folios a cancelar")
            Dim oGeneralConfigInfo = Me._generalConfigBal.GetGeneralConfig
            ' i starts at the current row count of _resultTable, so the progress index continues
            ' after rows left by earlier batches; for example, with 40 rows and 3 files, the
            ' progress events report 40, 41 and 42. k is handed on to ProcessRecord, and j counts
            ' files since the last pause.
            Dim k As Integer = 0, i As Integer = Me._resultTable.Rows.Count, CurrentRow As Integer = 0, j As Integer = 0
            SetProgramMessage("Inicio la actualización del estatus")
            logInfo.NumBuscados = files.Count
            Dim strUuid As String = String.Empty
            Dim rowFile As DataRow
            Dim lstDetails As New List(Of CLS_BitacoraMultiempresa_Info.detailsInfo)
            For Each itm In files
                Dim oDetailInfo = New CLS_BitacoraMultiempresa_Info.detailsInfo
                strUuid = String.Empty
                Try
                    ' After more than 10000 files (at the 10001st), the loop pauses five seconds
                    ' and restarts the count, throttling very large batches without stopping them.
                    If j > 10000 Then
                        AppendLogEntry(String.Format("Se han generado mas de 10000 registros en el programa, Está sección se volverá a ejecutar cuando concluya por completo el proceso."), "ADVERTENCIA")
                        Threading.Thread.Sleep(5000)
                        j = 0
                    End If
                    ' Outside incremental mode the progress text shows i, which is offset by the
                    ' existing rows. In incremental mode it shows CurrentRow, the zero-based
                    ' position inside this batch.
                    If Not IsIncrementalMode() Then
                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "END_ITEM", .MssgGral = String.Format("Actualizando el estatus del folio del PAC en la empresa '{0}'", rfc), .MssgDet = String.Format("Iniciando proceso {0} de {1}", i, files.Count)})
                    Else
                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "END_ITEM", .MssgGral = String.Format("Actualizando el estatus del folio del PAC en la empresa '{0}'", rfc), .MssgDet = String.Format("Iniciando proceso {0} de {1}", CurrentRow, files.Count)})
                    End If
                    Dim lstBitacora As CLS_BitacoraInfo = Nothing
                    ' lstBitacora is filled by ImportXmlFile through its ByRef parameter and then
                    ' passed to ProcessRecord.
                    rowFile = ImportXmlFile(oGeneralConfigInfo, itm.FullName, targetFolder, lstBitacora)
                    strUuid = rowFile.Item("UUID").ToString
                    _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "UPDATE_CONTROLS_ROW_UPDATED", .Obj = rowFile})
                    ProcessRecord(rowFile, k, lstBitacora, processedFolder, targetFolder)
                    ' MENSAJE may be DBNull, so an empty message is used in that case, which also
                    ' keeps the ToUpper call below from failing.
                    Dim msg As String = IIf(rowFile.Item("MENSAJE") IsNot DBNull.Value, rowFile.Item("MENSAJE").ToString, String.Empty)
                    If oDetailInfo IsNot Nothing Then
                        oDetailInfo.FechaCreacion = DateTime.Parse(itm.CreationTime)
                        oDetailInfo.RealizadoPor = PROCNASA.[GLOBAL].gUsuario.Nombre
                        oDetailInfo.UUID = rowFile.Item("UUID")
                        oDetailInfo.Archivo = itm.FullName
                        oDetailInfo.RFCEmpresa = rfc
                        oDetailInfo.Mensaje = msg
                        ' Status depends only on COD_STATUS being 1, while the imported count
                        ' below depends on the message text. The two can therefore disagree for
                        ' the same file.
                        oDetailInfo.Status = IIf(rowFile.Item("COD_STATUS") IsNot DBNull.Value AndAlso rowFile.Item("COD_STATUS").ToString = 1, "EXITO", "ERROR")
                    End If
                    lstDetails.Add(oDetailInfo)
                    ' A file counts as imported when its message contains "VÁLIDO" in any letter
                    ' case; every other message, including an empty one, counts as an error.
                    If msg.ToUpper.Contains("VÁLIDO") Then
                        importedCount += 1
                        AppendLogEntry(String.Format("El registro con el archivo={0} empresa={1}, uuid={2} mensaje={3}", itm.Name, rfc, rowFile.Item("UUID"), rowFile.Item("MENSAJE")), "ADVERTENCIA")
                    Else
                        AppendLogEntry(String.Format("El registro con el archivo={0} empresa={1}, uuid={2} mensaje={3}", itm.Name, rfc, rowFile.Item("UUID"), rowFile.Item("MENSAJE")), "ERROR")
                        errorCount += 1
                    End If
                    _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "UPDATE_CONTROLS_MONTO", .IntValue = i, .MssgGral = rowFile.Item("MENSAJE"), .StrValue = rowFile.Item("COD_STATUS")})
                Catch itemEx As Exception
                    ' A failed file is copied into a subfolder of targetFolder named after the
                    ' file's own parent folder; for example, C:\in\2023\a.xml goes to
                    ' targetFolder\2023\a.xml.
                    Dim oDir As String = IO.Path.Combine(targetFolder, New IO.DirectoryInfo(IO.Path.GetDirectoryName(itm.FullName)).Name)
                    _fileMover.CopyFile(itm.FullName, oDir, IO.Path.GetFileName(itm.FullName), True)
                    AppendLogEntry(String.Format("El registro '{0}' por el error '{1}' se redirigio a la carpeta de errores", itm.FullName, itemEx.Message), "ERROR")
                    If oDetailInfo IsNot Nothing Then
                        oDetailInfo.RealizadoPor = PROCNASA.[GLOBAL].gUsuario.Nombre
                        oDetailInfo.UUID = strUuid
                        oDetailInfo.Archivo = itm.FullName
                        oDetailInfo.RFCEmpresa = rfc
                        oDetailInfo.Mensaje = itemEx.Message
                        oDetailInfo.Status = "ERROR"
                        oDetailInfo.FechaCreacion = DateTime.Parse(itm.CreationTime)
                    End If
                    ' If the failure came after the detail was already added, the same object is
                    ' in the list. It is then neither added nor counted a second time, although
                    ' its fields now hold the error.
                    If Not lstDetails.Contains(oDetailInfo) Then
                        lstDetails.Add(oDetailInfo)
                        errorCount += 1
                    End If
                Finally
                    ' These counters advance in Finally so that both the progress index and the
                    ' throttle count include failed files.
                    j += 1
                    _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "UPDATE_CONTROLS_PERC", .IntValue = i})
                    i += 1
                End Try
                ' The totals are copied into logInfo after every file, so they are current even if
                ' a later step throws before the save.
                logInfo.NumImportados = importedCount
                logInfo.NumError = errorCount
                logInfo.details = lstDetails
                CurrentRow += 1
            Next
            ' The log record is saved only after the whole loop, once per batch, with the end time
            ' set just before.
            If logInfo IsNot Nothing Then
                logInfo.FechaTerminacion = DateTime.Now
                Me._companyLogBal.Save(logInfo)
            Else
                AppendLogEntry("El parámetro de la bitácora llego en nulo, el registro no será almacenado", "WARNING")
            End If
        Catch ex As Exception
            ' The rethrown message keeps the stack trace as text, because the original exception
            ' is not attached as an inner exception.
            Throw New Exception(String.Format("Error al actualizar el estatus del folio del pac. {0}{1}{2}", ex.Message, "Línea: ", ex.StackTrace))
        Finally
            ' The program message is cleared and END_SUBITEM is reported on every exit path,
            ' including the early exit for an empty batch.
            SetProgramMessage(String.Empty)
            AppendLogEntry(String.Format("Se actualizaron {0} folios", importedCount), "ADVERTENCIA")
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "END_SUBITEM"})
        End Try
    End Sub


    ''' <summary>
    ''' Reads one XML file into a row of the result table through CLS_IoXMLBAL, using the date type
    ''' from the general configuration. It returns the row, and the log info comes back through the
    ''' ByRef parameter.
    ''' </summary>
    Public Function ImportXmlFile(config As CLS_GeneralConfigInfo, filePath As String, targetFolder As String, ByRef logInfo As CLS_BitacoraInfo) As DataRow
        Dim io As New CLS_GeneralConfigBAL
        io.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        Dim oBookIO As New CLS_IoXMLBAL
        oBookIO.ConnectionString = PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK
        ' The table from GetResultTable is passed in, so the returned row belongs to the grid data
        ' that ProcessFileBatch and the UI events work with.
        Dim r As DataRow = oBookIO.GetXmlFileInfo(config.TipoFecha, filePath, targetFolder, Me.GetResultTable(), logInfo, False)
        ' _foreignTradeList is replaced on every call, so it only holds the foreign-trade
        ' complement data of the most recently read file.
        Me._foreignTradeList = oBookIO.ComplementoComercioExteriorInfoFile
        ' Pending UI messages are pumped after each file so the form stays responsive during long
        ' batches.
        Application.DoEvents()
        Return r
    End Function

End Class
