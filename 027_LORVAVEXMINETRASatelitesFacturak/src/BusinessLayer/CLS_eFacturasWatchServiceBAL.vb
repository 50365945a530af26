' Watches a configured input folder and registers each complete pair of exchange files as a
' pending record. Start must run first: it loads the configuration, points the watcher at the
' input directory and begins watching. Each file-created event builds the header and detail paths
' from the file's directory and base name. When both files exist, it saves a new CLS_FileInfo
' through CLS_FileInfoBAL. Stop and Pause halt the watcher and Continue restarts it. Errors are
' written to the event log and never rethrown.
Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_eFacturasWatchServiceBAL
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const FORMAT_TRANSFERENCIA_PATH As String = "FORMAT_TRANSFERENCIA_PATH"
        Private Const FORMAT_TRANSFERENCIA_PATH_DETALLE As String = "FORMAT_TRANSFERENCIA_PATH_DETALLE"
        Private Const _LOG_NAME_ As String = "LOG_NAME_"
        Private Const _PRG_NAME_ As String = "PRG_NAME_"
        'Miembros privados
        Private WithEvents dr As New CLS_FileSystemWatcherBAL
        Private m_ConfiguracionInfo As CLS_ConfiguracionInfo
        Private inputDir As String
        Private outputDir As String

        Private myConnectionString As String

        Private Sub dr_FileCreated(ByVal e As System.IO.FileSystemEventArgs) Handles dr.FileCreated
            ' Reassigned before each step so that the catch can log the last stage reached.
            Dim METHOD_NAME As String = "dr_FileCreated"

            Try
                METHOD_NAME = "Iniciando proceso"
                ' The directory of the created file goes through mod_path_ before both exchange
                ' paths are formatted from it.
                Dim _path As String = mod_path_(Path.GetDirectoryName(e.FullPath))
                ' For "ABC.txt" the base is "ABC". Either file of a pair therefore gives the same
                ' two paths.
                Dim fileNoExtension As String = Path.GetFileNameWithoutExtension(e.Name)
                Dim encabezadoPath As String = String.Format(FORMAT_TRANSFERENCIA_PATH, _path, fileNoExtension)
                Dim detallePath As String = String.Format(FORMAT_TRANSFERENCIA_PATH_DETALLE, _path, fileNoExtension)
                Dim encabezadoInfo As New FileInfo(encabezadoPath)
                Dim detalle As New FileInfo(detallePath)

                METHOD_NAME = "Comprobando existen ambos archivos de intercambio"

                ' When only one file of the pair exists yet, the event is dropped silently. The
                ' event for the second file then finds both and saves.
                If Not (encabezadoInfo.Exists And detalle.Exists) Then Return
                Dim fileInfo As New CLS_FileInfo()
                fileInfo.FileName = fileNoExtension
                fileInfo.FileEncabezado = encabezadoPath
                fileInfo.FileDetalle = detallePath

                ' A new record starts unprocessed, with zero operation and voucher ids and the
                ' local time.
                fileInfo.IsProcessed = False
                fileInfo.OperationID = 0
                fileInfo.ComprobanteID = 0
                fileInfo.Fecha = DateTime.Now


                METHOD_NAME = "Insertando archivo"
                ' A new business object is made for each event.
                Dim _BAL As CLS_FileInfoBAL = New CLS_FileInfoBAL()
                _BAL.Save(fileInfo)

                METHOD_NAME = "Exito"

            Catch ex As Exception
                ' Logged instead of rethrown, so one bad file does not stop the watcher.
                CLS_EventLog.WriteToEventLog(String.Format("Error {0} {1}", ex.Message, METHOD_NAME), _LOG_NAME_, EventLogEntryType.Error, _PRG_NAME_)
            End Try
        End Sub

        ''' <summary>
        ''' Watcher errors are only logged; nothing restarts watching here.
        ''' </summary>
        Private Sub dr_FileWatchError(ByVal ex As Exception) Handles dr.FileWatchError

            Dim error_msg = "Error SincronizaInterfases.Transfers: {0}"
            CLS_EventLog.WriteToEventLog(String.Format(error_msg, ex.Message), _LOG_NAME_, EventLogEntryType.Error, _PRG_NAME_)

        End Sub
        Public Sub Start()
            Dim METHOD_NAME As String = "Start"
            Dim configurador As CLS_ConfiguracionBAL

            Try
                METHOD_NAME = "Iniciando proceso"
                METHOD_NAME = "Iniciando carga de configuracion"
                configurador = New CLS_ConfiguracionBAL()
                ' If loading fails, the catch logs it and the watch never starts.
                m_ConfiguracionInfo = configurador.LoadConfiguracionInterfase()
                METHOD_NAME = "Preparando Watch"
                inputDir = m_ConfiguracionInfo.InputDirectory
                outputDir = m_ConfiguracionInfo.OutputDirectory
                myConnectionString = [GLOBAL].CONFIG.SystemConnectionString

                METHOD_NAME = "Verificando valores"
                ' The folder is set before StartWatch so the watcher knows which path to monitor.
                dr.FolderToMonitor = inputDir
                CLS_EventLog.WriteToEventLog(String.Format("Monitoreando folder {0}", dr.FolderToMonitor), _LOG_NAME_, EventLogEntryType.Information, _PRG_NAME_)
                dr.StartWatch()
                CLS_EventLog.WriteToEventLog("Transfers Iniciado", _LOG_NAME_, EventLogEntryType.Information, _PRG_NAME_)

            Catch ex As Exception
                CLS_EventLog.WriteToEventLog(String.Format("ERROR: {0} {1}", ex.Message, METHOD_NAME), _LOG_NAME_, EventLogEntryType.Error, _PRG_NAME_)
            End Try

        End Sub
        ''' <summary>
        ''' Stop and Pause both call StopWatch; only Stop writes a log entry.
        ''' </summary>
        Public Sub [Stop]()
            Me.dr.StopWatch()
            CLS_EventLog.WriteToEventLog("Transfers Detenido", _LOG_NAME_, EventLogEntryType.Information, _PRG_NAME_)
        End Sub

        Public Sub Pause()
            Me.dr.StopWatch()
        End Sub

        Public Sub [Continue]()
            Me.dr.StartWatch()
        End Sub

        ''' <summary>
        ''' entrada must not be Nothing, because Trim would throw. The Boolean result of the log
        ''' write is not used.
        ''' </summary>
        Private Sub CrearEntrada(ByVal entrada As String)
            Dim result As Boolean = CLS_EventLog.WriteToEventLog(String.Format("Creando entrada: {0}", entrada.Trim()), _LOG_NAME_, EventLogEntryType.Information, _PRG_NAME_)
        End Sub

    End Class
End Namespace
