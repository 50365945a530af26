' Appends timestamped lines to log files kept in one folder per day under
' GlobalProperties.LogsPathRoot. Both Save overloads call WriteFile, one with the default name,
' and they swallow its exceptions after reporting them through Trace.
Imports System.IO

Namespace MinetraUpdaterCore.Classes.Logs
Public Class FileLog
    Private Shared DefaultLogFileName As String = "LogService.txt"
    Public Shared Sub Save(message As String)
        Try
            WriteFile(message, DefaultLogFileName)
        Catch ex As Exception
            ConsoleLog(String.Format("Save: {0}", ex.Message))
            Return
        End Try
    End Sub

    Public Shared Sub Save(message As String, fileName As String)
        Try
            WriteFile(message, fileName)
        Catch ex As Exception
            ConsoleLog(String.Format("Save: {0}", ex.Message))
            Return
        End Try
    End Sub

    Private Shared Sub ConsoleLog(message As String)
        Dim outputMessage = String.Format("{0} - {1}", DateTime.Now, message)
        Trace.WriteLine(outputMessage)
    End Sub

    Private Shared Sub WriteFile(message As String, logFileName As String)
        ' The folder name is the current date as year-month-day, so entries from different days
        ' land in separate folders, each created on its first write.
        Dim folderName = String.Format("{0:yyyy-MM-dd}", DateTime.Now)
        Dim logDirectoryPath = IO.Path.Combine(GlobalProperties.LogsPathRoot, String.Format("{0}", folderName))
        If Not Directory.Exists(logDirectoryPath) Then
            Directory.CreateDirectory(logDirectoryPath)
        End If

        ' The test looks for .txt anywhere in the name: "errors" becomes "errors.txt", while
        ' "a.txt.bak" is kept unchanged.
        If Not logFileName.Contains(".txt") Then
            logFileName = String.Format("{0}.txt", logFileName)
        End If

        Dim logFilePath = IO.Path.Combine(logDirectoryPath, logFileName)

        ' Each entry is the current time, the message, then a line break, and AppendAllText
        ' creates the file when it is missing.
        Dim LogMessage = String.Format("{0} - {1} {2}", DateTime.Now, message, Environment.NewLine)
        File.AppendAllText(logFilePath, LogMessage)
    End Sub

End Class
End Namespace
