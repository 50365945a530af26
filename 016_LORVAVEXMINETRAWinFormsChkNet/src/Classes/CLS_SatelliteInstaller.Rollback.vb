Imports System.IO

Namespace Classes
    Partial Public Class CLS_SatelliteInstaller
        Partial Public Class CLS_Processes

            ''' <summary>
            ''' A failed download is tried again while retries remain (RetrySteps); then the
            ''' download step is undone and the download reports failure.
            ''' </summary>
            Private Function Rollback() As Boolean
                If File.Exists(PathFiles.DownloadFullFileName) Then File.Delete(PathFiles.DownloadFullFileName)
                If _RetryCount > 0 Then
                    _RetryCount -= 1
                    eventWaitHandleFinish.Reset()
                    Return DownloadVersion()
                End If
                Call Rollback(StepTypeUpdate.DownloadSatellite)
                Return False
            End Function

        End Class
    End Class
End Namespace
