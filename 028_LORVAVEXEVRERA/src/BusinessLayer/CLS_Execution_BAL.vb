' Decides whether a scheduled task is due from a last-run record kept as JSON in one "<key>.date"
' file per task, under the application's TEMP\TASKEXEC folder. Both IsTimeToExecute methods start
' with LoadFile, compute NextExecution and IsTimeToExecute, and call SaveFile only to persist a
' seeded first run; neither writes the computed result. SaveFile labels the dates UTC and clears
' the flag before writing, and LoadFile relabels them Unspecified after reading. LoadFile always
' reads the default folder, so it does not find a record saved with a custom Path.
Imports System.IO
Imports LORVAVEX.EVRERA.EntityObjects

Namespace BusinessLayer
    Public Class CLS_Execution_BAL
        ''' <summary>
        ''' These are the source and log names passed to CLS_EventLog.Log when saving or loading
        ''' fails. The parameterless constructor leaves both Nothing.
        ''' </summary>
        Property EventSource As String
        Property EventRegisterName As String

        Public Sub New()

        End Sub

        Public Sub New(EventSource As String, EventRegisterName As String)
            Me.EventSource = EventSource
            Me.EventRegisterName = EventRegisterName
        End Sub

        ''' <summary>
        ''' Uses the daily schedule in normal mode and a fixed delay in retry mode. When LoadFile
        ''' returns Nothing, which happens after a read error or for a blank key, the result is a
        ''' record that is not due.
        ''' </summary>
        Public Function IsTimeToExecuteDailyTask(ScheduledTask As CLS_ScheduledTask_Info, Optional SaveDefaultExecution As Boolean = True) As CLS_Execution_Info
            Dim execution As CLS_Execution_Info = LoadFile(ScheduledTask.Key)
            If execution Is Nothing Then Return New CLS_Execution_Info With {.ScheduledTaskKey = ScheduledTask.Key, .IsTimeToExecute = False}
            Dim nowDate As DateTime = DateTime.Now
            Dim increment As Integer = 0

            ' Normal mode is used whenever CurrentAttempt is zero or less or the task allows no
            ' retries; otherwise the retry branch below runs.
            If execution.CurrentAttempt <= 0 OrElse ScheduledTask.Retries = 0 Then
                If execution.LastExecution = Date.MinValue Then
                    execution.HasLastExecution = False
                    ' On the first run ever, LastExecution is seeded so the step below lands on
                    ' the next occurrence of the scheduled time. With Time 08:00 and Frequency 1,
                    ' a check at 07:00 seeds yesterday and gives today 08:00, while a check at
                    ' 09:00 seeds today and gives tomorrow 08:00.
                    increment = If(nowDate.TimeOfDay >= ScheduledTask.Time.TimeOfDay, 0, -Math.Abs(ScheduledTask.Frequency))
                    execution.LastExecution = nowDate.AddDays(increment)
                    If SaveDefaultExecution Then
                        SaveFile(execution)
                    End If
                End If
                execution.NextExecution = New Date(execution.LastExecution.Year, execution.LastExecution.Month, execution.LastExecution.Day, ScheduledTask.Time.Hour, ScheduledTask.Time.Minute, ScheduledTask.Time.Second)
                ' Frequency days are added unless the last run is today and today's slot is still
                ' ahead. For example, with a last run on Monday, Frequency 2 and Time 08:00, a
                ' check on Tuesday gives Monday 08:00 + 2 days = Wednesday 08:00.
                If execution.LastExecution.Date <> nowDate.Date OrElse nowDate.TimeOfDay >= ScheduledTask.Time.TimeOfDay Then
                    execution.NextExecution = execution.NextExecution.AddDays(ScheduledTask.Frequency)
                End If
                execution.IsTimeToExecute = (nowDate >= execution.NextExecution)
                ' An Ocurrences limit of zero or less means unlimited. Otherwise, once the
                ' recorded count reaches the limit, the task is reported as not due.
                If ScheduledTask.Ocurrences > 0 AndAlso execution.Ocurrences >= ScheduledTask.Ocurrences Then
                    execution.IsTimeToExecute = False
                End If
            Else
                ' Retries ignore the time of day: a last attempt at 08:00 with RetryTime 15 makes
                ' the next one due at 08:15. The sign of RetryTime is dropped.
                execution.NextExecution = execution.LastExecution.AddMinutes(Math.Abs(ScheduledTask.RetryTime))
                execution.IsTimeToExecute = (nowDate >= execution.NextExecution)
            End If

            Return execution
        End Function

        ''' <summary>
        ''' A task is due once MonitorTime minutes have passed since LastExecution. The first call
        ''' seeds LastExecution with the current time, so with MonitorTime 30 a task first checked
        ''' at 10:00 is not due at 10:29 and is due from 10:30.
        ''' </summary>
        Public Function IsTimeToExecuteMonitoringTask(ScheduledTask As CLS_ScheduledTask_Info, Optional SaveDefaultExecution As Boolean = True) As CLS_Execution_Info
            Dim execution As CLS_Execution_Info = LoadFile(ScheduledTask.Key)
            If execution Is Nothing Then Return New CLS_Execution_Info With {.ScheduledTaskKey = ScheduledTask.Key, .IsTimeToExecute = False}
            Dim nowDate As DateTime = DateTime.Now

            If execution.LastExecution = Date.MinValue Then
                execution.HasLastExecution = False
                execution.LastExecution = nowDate
                If SaveDefaultExecution Then
                    SaveFile(execution)
                End If
            End If
            execution.NextExecution = execution.LastExecution.AddMinutes(ScheduledTask.MonitorTime)
            execution.IsTimeToExecute = (nowDate - execution.LastExecution).TotalMinutes >= ScheduledTask.MonitorTime

            Return execution
        End Function

        Public Function SaveFile(ExecutionInfo As CLS_Execution_Info) As Boolean
            Return SaveFile(ExecutionInfo, Nothing)
        End Function

        ''' <summary>
        ''' Returns False for a null record or a blank key. On any other failure it logs the error
        ''' and returns False rather than throwing. The caller's object is changed in place: its
        ''' dates are relabelled UTC and IsTimeToExecute is reset.
        ''' </summary>
        Public Function SaveFile(ExecutionInfo As CLS_Execution_Info, Path As String) As Boolean
            Try

                If ExecutionInfo Is Nothing OrElse String.IsNullOrWhiteSpace(ExecutionInfo.ScheduledTaskKey) Then
                    Return False
                End If

                Dim FilesPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP", "TASKEXEC")
                If Not String.IsNullOrWhiteSpace(Path) Then FilesPath = Path
                If Not IO.Directory.Exists(FilesPath) Then IO.Directory.CreateDirectory(FilesPath)

                Dim fileName As String = String.Format("{0}.date", ExecutionInfo.ScheduledTaskKey.Trim())
                Dim fileFullName As String = IO.Path.Combine(FilesPath, fileName)
                Dim json As String

                ExecutionInfo.LastExecution = DateTime.SpecifyKind(ExecutionInfo.LastExecution, DateTimeKind.Utc)
                ExecutionInfo.NextExecution = DateTime.SpecifyKind(ExecutionInfo.NextExecution, DateTimeKind.Utc)
                ExecutionInfo.IsTimeToExecute = False
                json = CLS_Json.SerializeObject(ExecutionInfo)

                CLS_EventLog.FileWriteAllText(fileFullName, json, 10000)

                Return True

            Catch ex As Exception
                Console.WriteLine(ex.Message)
                CLS_EventLog.Log(EventSource, EventRegisterName, String.Format("LoadLastScheduledTaskExecution: {0}", ex.Message), Diagnostics.EventLogEntryType.Error, 0)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' A missing file, or one that deserializes to Nothing, gives a new record with
        ''' LastExecution = Date.MinValue, which the callers treat as "never run" and seed. A blank
        ''' key or any exception gives Nothing.
        ''' </summary>
        Public Function LoadFile(ScheduledTaskKey As String) As CLS_Execution_Info
            If String.IsNullOrWhiteSpace(ScheduledTaskKey) Then Return Nothing

            Dim lastExec As CLS_Execution_Info = Nothing

            Try
                Dim FilesPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP", "TASKEXEC")
                If Not IO.Directory.Exists(FilesPath) Then IO.Directory.CreateDirectory(FilesPath)

                Dim fileName As String = String.Format("{0}.date", ScheduledTaskKey.Trim())
                Dim fileFullName As String = IO.Path.Combine(FilesPath, fileName)
                Dim json As String

                If Not File.Exists(fileFullName) Then Return New CLS_Execution_Info With {.ScheduledTaskKey = ScheduledTaskKey, .LastExecution = Date.MinValue, .CurrentAttempt = 0}
                json = CLS_EventLog.FileReadAllText(fileFullName, 10000)
                lastExec = TryCast(CLS_Json.DeserializeObject(json, GetType(CLS_Execution_Info)), CLS_Execution_Info)
                If lastExec Is Nothing Then Return New CLS_Execution_Info With {.ScheduledTaskKey = ScheduledTaskKey, .LastExecution = Date.MinValue, .CurrentAttempt = 0}

                ' SpecifyKind changes only the Kind label and keeps the stored clock value; this
                ' undoes the UTC label written by SaveFile.
                lastExec.LastExecution = DateTime.SpecifyKind(lastExec.LastExecution, DateTimeKind.Unspecified)
                lastExec.NextExecution = DateTime.SpecifyKind(lastExec.NextExecution, DateTimeKind.Unspecified)
                lastExec.IsTimeToExecute = False
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                CLS_EventLog.Log(EventSource, EventRegisterName, String.Format("LoadFromDisk: {0}", ex.Message), Diagnostics.EventLogEntryType.Error, 0)
            End Try

            Return lastExec
        End Function

    End Class

End Namespace
