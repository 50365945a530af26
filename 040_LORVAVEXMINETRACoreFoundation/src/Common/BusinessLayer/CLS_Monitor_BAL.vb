' Runs a background monitor that checks the license and raises risk notifications for each
' project. OnStart needs Initializer to be set; it starts the loop only after the project file has
' been synchronized. About once a second the loop starts a license check if none is pending. Once
' a check has found the license valid, it also starts a CheckRisks pass if none is pending.
' CheckRisks asks CLS_Execution_BAL which of four risk levels are due and starts CheckRisksByLevel
' for each of them. That method reads the serialized projects, filters risks by satellite module
' and licence, and lets VerifyAlertRule save at most one notification per risk key. The flags
' bCheckingLicense, bCheckingRisks and LicenseIsValid are shared between the loop and the tasks it
' starts.
Imports System.Threading
Imports LORVAVEX.CLS_ENUMERATORS
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.EntityObjects




Namespace Common.BusinessLayer
Public Class CLS_Monitor_BAL

    Private MonitoringTokenSource As CancellationTokenSource
    ''' <summary>
    ''' Set by the loop before it starts CheckRisks and cleared in CheckRisks' Finally, so only one
    ''' pass is launched at a time.
    ''' </summary>
    Private bCheckingRisks As Boolean
    ''' <summary>
    ''' Stays False until the first license check completes, so no risk pass starts before then.
    ''' After that it keeps the result of the latest completed check.
    ''' </summary>
    Private LicenseIsValid As Boolean
    Private bCheckingLicense As Boolean
    Private ExecutionBal As CLS_Execution_BAL


    Public Property Initializer As CLS_Initializer_BAL


    ''' <summary>
    ''' Any earlier token source is disposed and replaced, so a repeated OnStart gives the new loop
    ''' a fresh token. If SincronizeAndCreateProjectFile returns False, no loop is started.
    ''' </summary>
    Public Sub OnStart()
        If MonitoringTokenSource IsNot Nothing Then
            MonitoringTokenSource.Dispose()
        End If

        MonitoringTokenSource = New CancellationTokenSource()

        If Initializer.SincronizeAndCreateProjectFile() Then
            Task.Factory.StartNew(Sub()
                                      Monitoring()
                                  End Sub, MonitoringTokenSource.Token, TaskCreationOptions.LongRunning, TaskScheduler.Default)
        End If

    End Sub

    ''' <summary>
    ''' Cancelling stops the loop at its next condition check and keeps tasks that have not yet
    ''' started from running.
    ''' </summary>
    Public Sub OnStop()
        If MonitoringTokenSource IsNot Nothing Then
            MonitoringTokenSource.Cancel()
            MonitoringTokenSource.Dispose()
            MonitoringTokenSource = Nothing
        End If
    End Sub

    Private Sub Monitoring()
        ' Each pass is timed from dStart. The Finally pads the pass out to about one second even
        ' when an exception is thrown.
        While Not MonitoringTokenSource.IsCancellationRequested
            Dim dStart As Date = DateTime.Now

            Try

                ' The flag is set before the task starts and cleared in CheckingLicense's Finally,
                ' so at most one license check is pending. A failed check leaves LicenseIsValid
                ' unchanged.
                If Not bCheckingLicense Then
                    bCheckingLicense = True
                    Task.Factory.StartNew(Sub()
                                              CheckingLicense()
                                          End Sub, MonitoringTokenSource.Token)
                End If

                If LicenseIsValid AndAlso Not bCheckingRisks Then
                    bCheckingRisks = True
                    Task.Factory.StartNew(Sub()
                                              CheckRisks()
                                          End Sub, MonitoringTokenSource.Token)
                End If

            Catch ex As Exception
                Functions.Log($"Monitoring: {ex.Message}", EventLogEntryType.Error, 0)
            Finally
                TryToWaitASecond(dStart)
            End Try

        End While
    End Sub

    Private Sub CheckingLicense()
        Try
            Dim verificationLicense = New CLS_LicenseVerification()
            LicenseIsValid = verificationLicense.VerifyLicenseMinetra()
        Catch ex As Exception
            Functions.Log($"CheckingLicense: {ex.Message}", EventLogEntryType.Error, 0)
        Finally
            bCheckingLicense = False
        End Try
    End Sub

    Public Sub CheckRisks()


        Try
            ' There are four monitored tasks, one per risk level. Each Key is used for the
            ' due-time lookup and again in the Select Case below to choose the level.
            Dim taskList As New List(Of CLS_ScheduledTask_Info) From {
                New CLS_ScheduledTask_Info() With {
                    .Key = "CENTRO_DE_RIESGOS_CRITICO",
                    .MonitorTime = 1,
                    .Periodicity = ePeriodicidad.Periodic_Execution_By_Days
                },
                New CLS_ScheduledTask_Info() With {
                    .Key = "CENTRO_DE_RIESGOS_ALTO",
                    .MonitorTime = 2,
                    .Periodicity = ePeriodicidad.Periodic_Execution_By_Days
                },
                New CLS_ScheduledTask_Info() With {
                    .Key = "CENTRO_DE_RIESGOS_MEDIO",
                    .MonitorTime = 3,
                    .Periodicity = ePeriodicidad.Periodic_Execution_By_Days
                },
                New CLS_ScheduledTask_Info() With {
                    .Key = "CENTRO_DE_RIESGOS_BAJO",
                    .MonitorTime = 4,
                    .Periodicity = ePeriodicidad.Periodic_Execution_By_Days
                }
              }

            ' Created once and kept, so later passes reuse the same execution bookkeeping object.
            If ExecutionBal Is Nothing Then
                ExecutionBal = New CLS_Execution_BAL()
            End If

            ' incia monitoreo
            For Each oScheduledTaskInfo As CLS_ScheduledTask_Info In taskList

                Dim RiskLevel As CLS_Risks_Info.eRiskLevel

                ' A Nothing result or a task that is not yet due is skipped without starting
                ' anything.
                Dim oExecutionInfo As CLS_Execution_Info = ExecutionBal.IsTimeToExecuteMonitoringTask(oScheduledTaskInfo, True)

                If oExecutionInfo Is Nothing OrElse Not oExecutionInfo.IsTimeToExecute Then
                    Continue For
                End If

                ' The new LastExecution and Executing state are saved before the level check
                ' starts, so the record reflects this run even if that check fails.
                oExecutionInfo.LastExecution = DateTime.Now
                oExecutionInfo.Executing = True

                ExecutionBal.SaveFile(oExecutionInfo)

                ' The level is reset to -1 on each iteration and replaced only by a matching key.
                ' All four keys in taskList match.
                RiskLevel = CType(-1, CLS_Risks_Info.eRiskLevel)

                Select Case oScheduledTaskInfo.Key
                    Case "CENTRO_DE_RIESGOS_CRITICO"
                        RiskLevel = CLS_Risks_Info.eRiskLevel.Critical_Risk
                    Case "CENTRO_DE_RIESGOS_ALTO"
                        RiskLevel = CLS_Risks_Info.eRiskLevel.High_Risk
                    Case "CENTRO_DE_RIESGOS_MEDIO"
                        RiskLevel = CLS_Risks_Info.eRiskLevel.Medium_Risk
                    Case "CENTRO_DE_RIESGOS_BAJO"
                        RiskLevel = CLS_Risks_Info.eRiskLevel.Low_Risk
                End Select
                ' Comienza revision del centro de riesgos
                Thread.Sleep(100)

                ' The level task is started without waiting for it. CheckRisks therefore returns
                ' and clears bCheckingRisks while the level checks may still be running. The 100
                ' ms sleep above spaces the starts apart.
                Task.Factory.StartNew(Sub()

                                          CheckRisksByLevel(RiskLevel)

                                      End Sub)

            Next
        Catch ex As Exception
            Functions.Log($"CheckRisks: {ex.Message}", EventLogEntryType.Error, 0)
        Finally
            bCheckingRisks = False
        End Try

    End Sub

    Public Sub CheckRisksByLevel(RiskLevel As CLS_Risks_Info.eRiskLevel)
        Try

            ' Reads the project file written by
            ' CLS_Initializer_BAL.SincronizeAndCreateProjectFile. If there is no file content or
            ' the list is empty, the method returns at once.
            Dim oProjectsList As List(Of CLS_ProjectInfo) = New CLS_Project().DeserializeProjects()

            If oProjectsList Is Nothing OrElse Not oProjectsList.Any() Then
                Return
            End If


            ' Only projects whose eBook database name matches this value, ignoring case, are
            ' checked.
            For Each oProjecInfo As CLS_ProjectInfo In oProjectsList.FindAll(Function(x) x.EbookDatabase.Equals("db_sampleAuditaNet_E", StringComparison.CurrentCultureIgnoreCase))
                ' Any failure in this project is logged and the next project is checked.
                Try
                    ' The connection is built from the project's own eBook server, user, password
                    ' and database. A project that fails VerifyDatabaseConnection is logged and
                    ' skipped.
                    Dim oConnStr As String = SqlHelper.BuildSQLConnectionString(oProjecInfo.EbookServer, oProjecInfo.EbookUser, oProjecInfo.EbookPassword, oProjecInfo.EbookDatabase)
                    If Not SqlHelper.VerifyDatabaseConnection(oConnStr, 5) Then
                        Functions.Log($"CheckRisksByLevel: {oProjecInfo.ProjectName}: Conexión SQL invalida.", EventLogEntryType.Error, 0)
                        Continue For
                    End If

                    Dim oRiskBal As New CLS_Risks_BAL() With {
                        .ConnectionString = oConnStr
                    }
                    Dim TableData As DataTable = Nothing
                    ' A failure here is logged as the project lacking the risk-center structure.
                    ' TableData stays Nothing, and the check below skips the project.
                    Try
                        TableData = oRiskBal.GetAllRisksByLevel(RiskLevel)
                    Catch ex As Exception
                        Functions.Log($"CheckRisksByLevel: El proyecto {oProjecInfo.ProjectName} no cuneta con la estructura del centro de riesgos. {ex.Message}", EventLogEntryType.Error, 0)
                    End Try

                    If (TableData Is Nothing OrElse TableData.Rows.Count <= 0) Then
                        Continue For
                    End If


                    ' A project with no satellites is skipped entirely, including its risks that
                    ' have no module.
                    Dim oSatelliteList As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL() With {
                        .ConnectionString = oConnStr
                    }.GetAllSatellites()

                    If (oSatelliteList Is Nothing OrElse Not oSatelliteList.Any()) Then
                        Continue For
                    End If

                    ' These objects share the project's connection string and are built once per
                    ' project, then reused for every risk checked in it.
                    Dim oRiskNotificationBal As New CLS_RisksNotifications_BAL() With {
                        .ConnectionString = oConnStr
                    }

                    Dim oProceduresDbBal As New CLS_ProceduresDbBAL() With {
                        .ConnectionString = oConnStr
                    }

                    Dim ProgramParametersBAL As New CLS_ProgramParametersBAL() With {
                        .ConnectionString = oConnStr
                    }

                    Dim RisksCategoryBAL As New CLS_RisksCategory_BAL() With {
                        .ConnectionString = oConnStr
                    }

                    Dim rowList As DataRow() = Nothing

                    For Each satelliteInfo As CLS_SatelliteInfo In oSatelliteList
                        Try
                            ' The product license is verified only when SerialKey is not blank. A
                            ' satellite with a blank serial goes straight to the expiration check.
                            If Not String.IsNullOrWhiteSpace(satelliteInfo.SerialKey) AndAlso Not New CLS_LicenseVerification().VerifyProductLicense(satelliteInfo) Then
                                Functions.Log($"CheckRisksByLevel: {oProjecInfo.ProjectName}: La licencia del producto {satelliteInfo.ProgramCode} a expirado.", EventLogEntryType.Error, 0)
                                Continue For
                            End If

                            ' Expiry is inclusive. A satellite whose ExpirationDate is today is
                            ' already skipped.
                            If Now.Date >= satelliteInfo.ExpirationDate Then
                                Functions.Log($"CheckRisksByLevel: {oProjecInfo.ProjectName}: El producto {satelliteInfo.ProgramCode} a expirado .", EventLogEntryType.Error, 0)
                                Continue For
                            End If

                            ' Picks the risks whose ModuleName equals the satellite's trimmed
                            ' ProgramCode. For example, a ProgramCode of "ABC " matches rows with
                            ' ModuleName 'ABC'.
                            rowList = TableData.Select($"ModuleName = '{satelliteInfo.ProgramCode.Trim()}'")

                            If rowList Is Nothing OrElse rowList.Count <= 0 Then
                                Continue For
                            End If

                            For Each oRow As DataRow In rowList
                                Dim oRiskInfo As CLS_Risks_Info = oRiskBal.GetEntityHeader(oRow)
                                ' Rows with a non-positive Id or with Notify off are not
                                ' evaluated.
                                If oRiskInfo.Id <= 0 OrElse Not oRiskInfo.Notify Then
                                    Continue For
                                End If

                                VerifyAlertRule(oRiskInfo, oRiskBal, oRiskNotificationBal, oProceduresDbBal,
                                                ProgramParametersBAL, RisksCategoryBAL)
                            Next

                        Catch ex As Exception
                            Functions.Log($"CheckRisksByLevel: {oProjecInfo.ProjectName}: {satelliteInfo.ProgramCode}: {ex.Message}", EventLogEntryType.Error, 0)
                        End Try

                    Next

                    ' Risks with a null or empty ModuleName belong to no satellite. They are
                    ' checked once per project after the satellite loop, whatever the satellites'
                    ' licence state.
                    rowList = TableData.Select($"isnull(ModuleName,'') = ''")

                    If rowList Is Nothing OrElse rowList.Count <= 0 Then
                        Continue For
                    End If

                    For Each oRow As DataRow In rowList
                        Dim oRiskInfo As CLS_Risks_Info = oRiskBal.GetEntityHeader(oRow)
                        If oRiskInfo.Id <= 0 OrElse Not oRiskInfo.Notify Then
                            Continue For
                        End If

                        VerifyAlertRule(oRiskInfo, oRiskBal, oRiskNotificationBal, oProceduresDbBal,
                                        ProgramParametersBAL, RisksCategoryBAL)
                    Next
                Catch ex As Exception
                    Functions.Log($"CheckRisksByLevel: {oProjecInfo.ProjectName}: {ex.Message}", EventLogEntryType.Error, 0)
                End Try

            Next
        Catch ex As Exception
            Functions.Log($"CheckRisksByLevel: {ex.Message}", EventLogEntryType.Error, 0)
        End Try
    End Sub

    ''' <summary>
    ''' A risk yields a notification only when it has a positive AlertRule whose stored procedure
    ''' returns at least one row, and no notification exists yet for its key.
    ''' </summary>
    Private Sub VerifyAlertRule(RiskInfo As CLS_Risks_Info, RisksBal As CLS_Risks_BAL, RiskNotificationBal As CLS_RisksNotifications_BAL, procedureDbBAl As CLS_ProceduresDbBAL, ProgramParametersBAL As CLS_ProgramParametersBAL, RisksCategoryBAL As CLS_RisksCategory_BAL)
        Try
            If RiskInfo.Id <= 0 OrElse Not RiskInfo.Notify Then
                Return
            End If

            Dim bVerifyingRule As Boolean = False
            ' With AlertRule 0 or less, bVerifyingRule stays False and nothing is saved.
            If RiskInfo.AlertRule > 0 Then
                Try
                    Dim procedureDbInfo As CLS_ProceduresDbInfo = procedureDbBAl.GetEntityObjects(RiskInfo.AlertRule)
                    Dim programParametersInfoList As List(Of CLS_ProgramParametersInfo) = Nothing
                    If procedureDbInfo IsNot Nothing Then
                        programParametersInfoList = ProgramParametersBAL.GetEntityObjectsList(procedureDbInfo.Id)
                    End If
                    ' Each parameter's DefaultValue is passed under its Name. A duplicate name
                    ' makes Hashtable.Add throw, which the Catch below treats as the rule not
                    ' firing.
                    Dim oHashTable As Hashtable = New Hashtable()
                    If programParametersInfoList IsNot Nothing AndAlso programParametersInfoList.Count > 0 Then
                        For Each ProgramParameter As CLS_ProgramParametersInfo In programParametersInfoList
                            oHashTable.Add(ProgramParameter.Name, ProgramParameter.DefaultValue)
                        Next
                    End If
                    ' Runs "usp_" plus the stored name on the project connection. A Nothing
                    ' procedureDbInfo throws here and counts as not firing.
                    Dim dtResult As DataTable = SqlHelper.GetTableFromStoredProcedure($"usp_{procedureDbInfo.Name}", oHashTable, RisksBal.ConnectionString, 0)
                    ' The rule fires when the procedure returns any row. A Nothing result or zero
                    ' rows counts as not firing.
                    bVerifyingRule = dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0
                Catch
                    bVerifyingRule = False
                End Try
            End If
            If bVerifyingRule Then
                ' An existing notification for the same risk key stops the method, so later passes
                ' do not duplicate it.
                If RiskNotificationBal.GetId(RiskInfo.Key) > 0 Then
                    Return
                End If
                Dim RiskCategoryInfo As CLS_RisksCategory_Info = RisksCategoryBAL.GetEntityObject(RiskInfo.Category)
                ' The notification copies the risk's fields, stores the level as its enum
                ' description and the category by name, and starts unsolved.
                Dim RisksNotificationsInfo As New CLS_RisksNotifications_Info()
                RisksNotificationsInfo.RiskKey = RiskInfo.Key
                RisksNotificationsInfo.Name = RiskInfo.Name
                RisksNotificationsInfo.Description = RiskInfo.Description
                RisksNotificationsInfo.RiskLevel = PROCNASA.Funciones.GetEnumDescription(RiskInfo.RiskLevel)
                RisksNotificationsInfo.ModuleName = RiskInfo.ModuleName
                RisksNotificationsInfo.Category = RiskCategoryInfo.Name
                RisksNotificationsInfo.Solved = False
                RiskNotificationBal.Save(RisksNotificationsInfo)
            End If

        Catch ex As Exception
            Functions.Log($"VerifyAlertRule: {ex.Message}", EventLogEntryType.Error, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the milliseconds slept. For example, a 300 ms pass sleeps 700 ms. A 1500 ms pass
    ''' gives Max(1, -500), so it sleeps 1 ms.
    ''' </summary>
    Private Function TryToWaitASecond(startTime As Date) As Integer
        Dim lasted = (Date.Now - startTime).TotalMilliseconds
        Dim remaining As Integer = CInt(Math.Max(1, 1000 - Math.Round(lasted)))
        Thread.Sleep(remaining)
        Return remaining
    End Function


End Class
End Namespace
