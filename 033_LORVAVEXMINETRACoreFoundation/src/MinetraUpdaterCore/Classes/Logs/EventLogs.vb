' Writes a message to the Windows event log under a fixed source, and registers that source first
' when it is absent. Any failure along the way goes to FileLog instead.
Namespace MinetraUpdaterCore.Classes.Logs
Public Class EventLogs
    Public Shared Sub Save(msg As String, EntryType As EventLogEntryType)
    Try
        Dim sSource As String = "Properties.Resources.EventSourceName"

        ' Checking or creating a source can throw without administrative rights, and the catch
        ' then reroutes the report to the file log.
        If Not EventLog.SourceExists(sSource) Then
            EventLog.CreateEventSource(sSource, "Properties.Resources.EventRegisterName")
        End If

        Using windowsEventLog As New EventLog("Properties.Resources.EventRegisterName")
        windowsEventLog.Source = "Properties.Resources.EventSourceName"
        windowsEventLog.Log = "Properties.Resources.EventRegisterName"
        windowsEventLog.WriteEntry(msg, EntryType)
        End Using
    Catch ex As Exception
        FileLog.Save(String.Format("Error al escribir en registro de eventos de windows. {0} | {1}", ex.Message, EntryType))
    End Try
    End Sub
End Class
End Namespace
