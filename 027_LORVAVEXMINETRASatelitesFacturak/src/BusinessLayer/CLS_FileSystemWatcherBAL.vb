Imports System.IO

Namespace BusinessLayer

    ''' <summary>
    ''' Watches one folder for new files: FileCreated is raised for each file created there, and
    ''' FileWatchError when the watch fails.
    ''' </summary>
    Public Class CLS_FileSystemWatcherBAL

        Public Event FileCreated(ByVal e As FileSystemEventArgs)
        Public Event FileWatchError(ByVal ex As Exception)

        Private WithEvents m_Watcher As FileSystemWatcher

        Public Property FolderToMonitor As String = String.Empty

        ''' <summary>Starts watching FolderToMonitor (again, after StopWatch).</summary>
        Public Sub StartWatch()
            If m_Watcher Is Nothing Then m_Watcher = New FileSystemWatcher()
            m_Watcher.Path = FolderToMonitor
            m_Watcher.EnableRaisingEvents = True
        End Sub

        Public Sub StopWatch()
            If m_Watcher IsNot Nothing Then m_Watcher.EnableRaisingEvents = False
        End Sub

        Private Sub m_Watcher_Created(sender As Object, e As FileSystemEventArgs) Handles m_Watcher.Created
            RaiseEvent FileCreated(e)
        End Sub

        Private Sub m_Watcher_Error(sender As Object, e As ErrorEventArgs) Handles m_Watcher.Error
            RaiseEvent FileWatchError(e.GetException())
        End Sub
    End Class

End Namespace
