' Runs a timer-driven search for pending CFDI cancellation responses, for clients and for
' suppliers, across every configured project. It writes each step to a daily log file and to the
' list view, then exports the rows it found to XLS files and emails them to the administrator.
' Load builds the configuration and reads or creates the last-search timestamp files. The toggle
' button starts and stops the timer, and its LargeImageIndex is the on/off state that IsEnabled
' reads. Each tick calls CheckNewInvoices, which asks the IsOkItFor... guards whether a search is
' due; those guards use the timestamp files and the retry counters kept in the fields.
' ActivateProject rewrites the global project configuration, so it runs before each project's
' queries.
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo

Public NotInheritable Class CancelationMainForm

    'Variable para el alcance del archivo de configuración general
    Private config As CLS_CancelacionConfig_Info
    ''' <summary>
    ''' Only NotificarAdministrador is called on this form-level instance; the search loops build
    ''' local instances of the same name, which shadow this field inside those loops.
    ''' </summary>
    Private cfdiCancelBusinessObject As CLS_CancelacionCFDI
    ''' <summary>
    ''' A WinForms timer raises Tick on the UI thread. The first tick comes after 1 s, and
    ''' OnTimedEvent recomputes the interval for the ticks after that.
    ''' </summary>
    Private timer As System.Windows.Forms.Timer

    ''' <summary>
    ''' True from the moment either search branch starts until the Finally of CheckNewInvoices.
    ''' While it is true the settings dialog will not open, and it decides whether the notification,
    ''' export and email phase runs.
    ''' </summary>
    Private bDownloadOnProgress As Boolean = False
    ''' <summary>
    ''' Starts True, so the first tick skips the client search. Each branch sets it True, and
    ''' CheckNewInvoices' Finally sets it back to False every tick, so from the second tick on only
    ''' the due check or exit mode decides.
    ''' </summary>
    Private bClientWasLastSearched As Boolean = True
    ''' <summary>
    ''' Plays the same role for the supplier search as bClientWasLastSearched does for the client
    ''' search, with the same first-tick behaviour.
    ''' </summary>
    Private bSearchWasAutomatic As Boolean = True
    ''' <summary>
    ''' Path of the file that holds the last client search time. It is written with CStr and read
    ''' with CDate, so both steps follow the current culture's date format.
    ''' </summary>
    Private sLastModifyFile As String = String.Empty
    ''' <summary>
    ''' Overwritten for each project in the client loop, so after the loop it holds only the last
    ''' project's outcome; the retry branch of IsOkItForSearchClientCancellation reads it.
    ''' </summary>
    Private bErrorInLastSearch As Boolean = False
    ''' <summary>
    ''' Number of client retries made since the last successful client search. It is incremented
    ''' before each retry and shown in the log as "Intento n de Attemps".
    ''' </summary>
    Private iAttempsCountdown As Integer = 0
    ''' <summary>
    ''' Path of the file that holds the last supplier search time, read and written by the supplier
    ''' cache routines.
    ''' </summary>
    Private bErrorInLastSearchFileName As String = String.Empty
    ''' <summary>
    ''' Supplier counterpart of bErrorInLastSearch, set per project in the supplier loop.
    ''' </summary>
    Private bErrorInLastSearchCountdownSupplier As Boolean = False
    ''' <summary>
    ''' Supplier counterpart of iAttempsCountdown, used as a retry counter and printed in the
    ''' supplier log line.
    ''' </summary>
    Private bErrorInLastSearchCountdownLastSupplier As Integer = 0

    ''' <summary>
    ''' When set before load, the form runs unattended: it starts minimized, forces the automatic
    ''' search on, runs both searches on the first tick, closes after that tick and replaces message
    ''' boxes with closing.
    ''' </summary>
    Private bExitRequested As Boolean
    Public Function IsExitRequested() As Boolean
        IsExitRequested = bExitRequested
    End Function

    Public Sub SetExitRequested(pvalue As Boolean)
        bExitRequested = pvalue
    End Sub

    Private Sub rSPCShow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Order matters: today's log is loaded before the first WriteInLog. The timer is created
        ' before InitializeSearchScheduleFromCache, because that method may click the toggle,
        ' which starts the timer.
        Try
            If IsExitRequested() Then
                Me.WindowState = FormWindowState.Minimized
            End If
            LoadInitialState()
            WriteInLog(vbCrLf, True)
            WriteInLog("OctoNET", True)
            Me.FormNameBarStaticItem.Caption = Me.Name
            Me.Focus()
            Me.EnableListViewOver(True)

            timer = New System.Windows.Forms.Timer With {.Interval = 1000}
            AddHandler timer.Tick, AddressOf OnTimedEvent

            ' These paths are set again inside InitializeSearchScheduleFromCache; both point to
            ' files under the current directory.
            Me.sLastModifyFile = IO.Path.Combine(Environment.CurrentDirectory, "CancelaNET.dat")
            bErrorInLastSearchFileName = IO.Path.Combine(Environment.CurrentDirectory, "CancelaNETError.dat")
            InitializeSearchScheduleFromCache()

            LogListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        Catch ex As Exception
            ' In exit mode a load failure closes the form instead of blocking on a dialog.
            If IsExitRequested() Then
                Me.Close()
            Else
                MessageBox.Show(String.Format("Hubo un error al cargar los datos de configuración. {0}", ex.Message),
                            "CancelaNET",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

    Private Sub SettingsItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SettingsItem.ItemClick

        ' bEnableEvents stops the settings and toggle handlers from running inside each other
        ' while one of them is busy.
        If bEnableEvents = True Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            ' The dialog never opens during a search, because bDownloadOnProgress is only cleared
            ' in CheckNewInvoices' Finally.
            If Not Me.bDownloadOnProgress Then
                Dim bDownloadEnabled As Boolean = IsEnabled()
                If bDownloadEnabled Then
                    AutomaticToggleItem.PerformClick()
                End If

                Try
                    Dim configForm As New ConfigurationDialog
                    configForm.SetConfigObject(Me.config)

                    ' With more than one project, Attemps becomes 0. Both retry guards then
                    ' require a counter below 0, which never holds because the counters start at 0
                    ' and only grow, so no retries happen.
                    If Me.config.ProjectsConfig.Count > 1 Then
                        Me.config.GeneralConfig.Attemps = 0
                    End If

                    configForm.ShowDialog()
                Catch ex As Exception
                    If IsExitRequested() Then
                        Me.Close()
                    Else
                        MessageBox.Show(String.Format("Hubo un error al mostrar los datos de configuración. {0}", ex.Message),
                            "CancelaNET",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
                    End If
                Finally
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True

                    If bDownloadEnabled Then 'Hay que encender el buscador implícitamente
                        AutomaticToggleItem.PerformClick()
                    End If
                End Try
            End If
        End If
    End Sub

    Private Sub AutomaticToggleItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AutomaticToggleItem.ItemClick
        ' Image index 2 means stopped and 3 means running. Starting disables Settings and restarts
        ' the timer at 1 s, so the first search check comes quickly instead of after the
        ' configured interval.
        If bEnableEvents = True Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If AutomaticToggleItem.ImageOptions.LargeImageIndex = 2 Then
                    SettingsItem.Enabled = False

                    Me.timer.Interval = 1000
                    Me.timer.Start()

                    AutomaticToggleItem.ImageOptions.LargeImageIndex = 3
                    AutomaticToggleItem.Caption = "Detener búsqueda"

                    WriteInLog(vbCrLf, True)
                    WriteInLog("Se inició el buscador automático", True)
                Else
                    ' Stopping re-enables Settings. A tick already running finishes, but
                    ' OnTimedEvent restarts the timer only while IsEnabled is true.
                    SettingsItem.Enabled = True
                    Me.timer.Interval = 1000
                    Me.timer.Stop()

                    AutomaticToggleItem.ImageOptions.LargeImageIndex = 2
                    AutomaticToggleItem.Caption = "Iniciar búsqueda"

                    WriteInLog(vbCrLf, True)
                    WriteInLog("Se detuvo el buscador automático", True)
                End If
            Catch ex As Exception
                If IsExitRequested() Then
                    Me.Close()
                Else
                    MessageBox.Show(String.Format("Hubo un error al generar o descargar las facturas. {0}", ex.Message),
                        "CancelaNET",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning)
                End If
            Finally
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub OnTimedEvent(iSender As Object, i As EventArgs)
        Try
            ' The timer is stopped while the tick works so that no second tick starts during a
            ' long search; the Finally restarts it.
            Me.timer.Stop()

            ' TimeInterval is in seconds, with a floor of 3 s. For example, 2 gives 2000 ms, which
            ' is raised to 3000, and 60 gives 60000 ms.
            Dim iInterval = Me.config.GeneralConfig.TimeInterval * 1000

            If iInterval < 3000 Then
                iInterval = 3000
            End If
            Me.timer.Interval = iInterval

            Me.CheckNewInvoices()
        Catch exm As Exception
            WriteInLog(String.Format("Hubo un error en el ciclo de descarga principal. {0}",
                                         exm.Message), True)
        Finally

            ' The timer restarts only if the toggle is still on, even when the cycle threw.
            If IsEnabled() Then
                Me.timer.Start()
            End If

            ' In exit mode the single tick ends the program. FormClosing does not ask for
            ' confirmation in exit mode, so the close goes through.
            If IsExitRequested() Then
                System.Threading.Thread.Sleep(2000)
                Me.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Envía la forma a la bandeja del sistema si el buscador automático está activo
    ''' </summary>
    Private Sub OnFormResize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Resize also fires when the window is minimized, which is when MinimizeToTray acts; with
        ' the automatic search off, a minimized form stays on the taskbar.
        If Me.IsEnabled Then
            Me.MinimizeToTray()
        End If
    End Sub

    Private Sub OnClosedForm(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Each WriteInLog call adds its entry both to the list view and to today's log file.
            WriteInLog(vbCrLf, True)
            WriteInLog("Se cerró el programa", True)
        Catch ex As Exception
            If IsExitRequested() Then
                Me.Close()
            Else
                MessageBox.Show(String.Format("Hubo un error al cerrar la forma. {0}", ex.Message),
                    "CancelaNET",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

    Private Sub OnClosingForm(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Confirmation is asked only when the automatic search is running and the form is not in
        ' exit mode; any answer other than Yes cancels the close.
        If IsEnabled() Then
            If Not IsExitRequested() Then
                e.Cancel = MessageBox.Show("El programa tiene activa la descarga automática, si lo cierra perderá esta funcionalidad. ¿Desea continuar?",
                               String.Empty,
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes
            End If
        End If
    End Sub

    Private Sub TrayIcon_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TrayIcon.MouseDoubleClick
        ' In exit mode the form stays hidden in the tray.
        If Not IsExitRequested() Then
            ShowForm()
        End If
    End Sub

    Private Function IsEnabled() As Boolean
        ' Any image index other than 2 counts as running; this is the only state the form keeps
        ' for the automatic search.
        IsEnabled = AutomaticToggleItem.ImageOptions.LargeImageIndex <> 2
    End Function

    Private Sub LoadInitialState()
        Dim sPath As String
        Dim sLines() As String

        Try
            ' WriteInLog treats CancelaNET.log as a directory holding one file per day named
            ' CancelaNET.log.dd-MM-yyyy; only today's file is loaded into the list.
            Dim sLogFileName As String = IO.Path.Combine(Environment.CurrentDirectory, "CancelaNET.log")
            Dim sLogFile As String = String.Format("CancelaNET.log.{0}", Now.ToString("dd-MM-yyyy"))
            sPath = IO.Path.Combine(sLogFileName, sLogFile)

            If IO.File.Exists(sPath) Then
                sLines = IO.File.ReadAllLines(sPath)
                For index = 0 To sLines.Length - 1
                    LogListView.Items.Add(sLines(index))
                Next
            End If
            ' Every failure here, including a missing directory, is ignored, so the form opens
            ' with an empty list.
            LogListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            LogListView.EnsureVisible(LogListView.Items.Count - 1)
        Catch
        End Try
    End Sub

    Private Sub WriteInLog(message As String, Optional bIsGeneralMessage As Boolean = False)
        Dim sDirName As String
        Dim sPath As String
        Dim sEventLine As String

        Try
            ' Log files go to one file per day inside the CancelaNET.log directory, which is
            ' created on first use.
            sDirName = IO.Path.Combine(Environment.CurrentDirectory, "CancelaNET.log")
            Dim sLogFile As String = String.Format("CancelaNET.log.{0}", Now.ToString("dd-MM-yyyy"))

            sPath = IO.Path.Combine(sDirName, sLogFile)

            If Not IO.Directory.Exists(sDirName) Then
                IO.Directory.CreateDirectory(sDirName)
            End If

            ' The first write of a day finds no file for that day and clears the list view, so the
            ' list shows only today's entries, matching what LoadInitialState reloads.
            If Not IO.File.Exists(sPath) Then
                LogListView.Items.Clear()
            End If

            sEventLine = String.Empty
            ' An empty message becomes a line break and vbCrLf is written as is. A general message
            ' becomes "[dd/MM/yyyy hh:mm:ss tt]: text " plus CRLF, on a 12-hour clock with the
            ' AM/PM mark. Any other message becomes the text, a space and CRLF.
            Select Case message
                Case Is = String.Empty
                    sEventLine = vbCrLf
                Case Is = vbCrLf
                    sEventLine = message
                Case Else
                    If bIsGeneralMessage Then
                        sEventLine = String.Format("[{0}]: {1} {2}",
                                                   Now.ToString("dd/MM/yyyy hh:mm:ss tt"),
                                                   message,
                                                   vbCrLf)
                    Else
                        sEventLine = String.Format("{0} {1}",
                                                   message,
                                                   vbCrLf)
                    End If

            End Select

            LogListView.Items.Add(sEventLine)
            LogListView.EnsureVisible(LogListView.Items.Count - 1)
            IO.File.AppendAllText(sPath, sEventLine)
        Catch ex As Exception
            ' Failures are rethrown, so the caller's Catch runs; a WriteInLog call inside a Catch
            ' can therefore raise a new exception out of that block.
            Throw New Exception(String.Format("Hubo un error al guardar la actividad del programa. {0}", ex.Message))
        End Try

    End Sub

    Private Sub WriteInLog(messages As List(Of String))
        Try
            ' Entries from the business layer are written without a timestamp; a null or empty
            ' list writes nothing.
            If messages IsNot Nothing AndAlso
                messages.Count > 0 Then
                For Each message In messages
                    WriteInLog(message)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub EnableListViewOver(bEnable As Boolean)
        Try
            ' DoubleBuffered is not public on ListView, so it is set through reflection; searches
            ' turn it off and the Finally of CheckNewInvoices turns it back on. Any failure is
            ' ignored.
            Dim propertyInfo As Reflection.PropertyInfo = GetType(ListView).GetProperty("DoubleBuffered",
                                                                                         Reflection.BindingFlags.Instance Or
                                                                                         Reflection.BindingFlags.NonPublic)
            propertyInfo.SetValue(Me.LogListView, bEnable, Nothing)
        Catch
        End Try
    End Sub

    Private Sub MinimizeToTray()
        ' Acts only on an already minimized window that is not yet in the tray; the balloon is
        ' skipped in exit mode.
        If Me.WindowState = FormWindowState.Minimized Then
            If Not Me.TrayIcon.Visible Then
                Me.Hide()
                Me.TrayIcon.Visible = True
                If Not IsExitRequested() Then
                    Me.TrayIcon.BalloonTipTitle = "Buscador de cancelaciones"
                    Me.TrayIcon.BalloonTipText = "La aplicación continuará sus actividades en segundo plano."
                    Me.TrayIcon.ShowBalloonTip(3000)
                End If
            End If
        End If
    End Sub

    Private Sub ShowForm()
        ' Reverses MinimizeToTray, and does nothing if the form is not in the tray.
        If Me.TrayIcon.Visible Then
            Me.Show()
            Me.WindowState = FormWindowState.Normal
            Me.TrayIcon.Visible = False
        End If
    End Sub

#Region "Rutinas de búsqueda"

    ''' <summary>
    ''' Indica si corresponde buscar las cancelaciones pendientes de clientes
    ''' </summary>
    Private Function IsOkItForSearchClientCancellation() As Boolean
        ' Returns True either when a daily hour is due or when a retry is due. A daily hour H is
        ' due when the last search was on another date, or earlier than H today, and the current
        ' time is at or past H. For example, with hours 09:00 and 15:00, a last search today at
        ' 09:05 and the time now 15:10, the 09:00 hour fails (09:05 is not before 09:00) but 15:00
        ' passes. At 12:00, 15:00 fails the current-time check and the retry rule decides.
        Try
            Dim lastUpdateDate As DateTime = GetLastClientCancellationFromCache()

            If Me.config.DailyHours IsNot Nothing AndAlso
                Me.config.DailyHours.Count > 0 Then
                For Each item As CancelacionConfigDailyHours In Me.config.DailyHours
                    If Now.Date <> lastUpdateDate.Date OrElse
                        lastUpdateDate.TimeOfDay < item.Hour.TimeOfDay Then
                        If Now.TimeOfDay >= item.Hour.TimeOfDay Then
                            Return True
                        End If
                    End If
                Next
            End If

            ' A retry needs a failed last search, fewer retries than Attemps, and TimeAttemp
            ' minutes since the stored time. With Attemps 3, TimeAttemp 10 and a failure at 09:00,
            ' retries come at about 09:10, 09:20 and 09:30 (each failure rewrites the time), and
            ' then stop until the next daily hour.
            If Me.bErrorInLastSearch AndAlso
                Me.iAttempsCountdown < Me.config.GeneralConfig.Attemps AndAlso
                Now >= lastUpdateDate.AddMinutes(Me.config.GeneralConfig.TimeAttemp) Then
                ' Incremented before the search runs, so the log of the search shows the number of
                ' the attempt in progress; only a successful search resets it.
                iAttempsCountdown += 1
                Return True
            Else
                Return False
            End If
        Catch exm As Exception
            ' Any error, such as a missing config, counts as not due, so the cycle continues
            ' without searching.
            Me.WriteInLog(String.Format("Hubo un error al procesar el ciclo de descarga. {0}", exm.Message), True)
            Return False
        End Try
    End Function

    Private Function GetLastClientCancellationFromCache() As DateTime
        Try
            ' If the file does not exist, it is created holding a time one day back. A daily hour
            ' already passed today then counts as due on the first run.
            If IO.File.Exists(Me.sLastModifyFile) Then
                Dim lastUpdateDateString = IO.File.ReadAllText(Me.sLastModifyFile)

                GetLastClientCancellationFromCache = CDate(lastUpdateDateString)
            Else
                Dim lastUpdateDate As Date = Now
                GetLastClientCancellationFromCache = SetLastClientCancellationToCache(lastUpdateDate.AddDays(-1))
            End If
        Catch exd As Exception
            ' A file that cannot be parsed is not rewritten; each call logs the error again and
            ' returns a time one day back, so the daily hours keep counting as due until a search
            ' rewrites the file.
            Me.WriteInLog(String.Format("HUbo un error al cargar la fecha de la última búsqueda de proveedores. {0}", exd.Message), True)
            Dim lastUpdateDate As Date = Now
            Return lastUpdateDate.AddDays(-1)
        End Try
    End Function

    Private Function SetLastClientCancellationToCache(lastUpdateDate As DateTime) As DateTime
        Try
            ' A write failure is only logged; the given time is still returned, so callers such as
            ' GetLastClientCancellationFromCache get a usable value.
            IO.File.WriteAllText(sLastModifyFile, CStr(lastUpdateDate))
        Catch exd As Exception
            WriteInLog(String.Format("Hubo un error al guardar  la última fecha de búsqueda de proveedores. {0}", exd.Message), True)
        End Try

        Return lastUpdateDate
    End Function

    ''' <summary>
    ''' Indica si corresponde buscar las cancelaciones pendientes de proveedores
    ''' </summary>
    Private Function IsOkItForSearchSupplierCancellation() As Boolean
        ' Same rules as IsOkItForSearchClientCancellation and the same DailyHours, but with the
        ' supplier file, error flag and counter, so the two searches are scheduled and retried
        ' independently.
        Try
            Dim lastUpdateDate As DateTime = GetLastSupplierCancellationFromCache()

            If Me.config.DailyHours IsNot Nothing AndAlso
                Me.config.DailyHours.Count > 0 Then
                For Each item As CancelacionConfigDailyHours In Me.config.DailyHours
                    If Now.Date <> lastUpdateDate.Date OrElse
                        lastUpdateDate.TimeOfDay < item.Hour.TimeOfDay Then
                        If Now.TimeOfDay >= item.Hour.TimeOfDay Then
                            Return True
                        End If
                    End If
                Next
            End If

            If Me.bErrorInLastSearchCountdownSupplier AndAlso
                Me.bErrorInLastSearchCountdownLastSupplier < Me.config.GeneralConfig.Attemps AndAlso
                Now >= lastUpdateDate.AddMinutes(Me.config.GeneralConfig.TimeAttemp) Then
                ' Incremented before the search, so the supplier log line shows the current
                ' attempt number.
                Me.bErrorInLastSearchCountdownLastSupplier += 1

                Return True
            Else
                Return False
            End If
        Catch exm As Exception
            Me.WriteInLog(String.Format("Hubo un error al procesar el ciclo de descarga. {0}", exm.Message), True)
            Return False
        End Try
    End Function

    Private Function GetLastSupplierCancellationFromCache() As DateTime
        Try
            ' Reads the supplier timestamp file, or creates it one day back when it is missing,
            ' with the same fallback as the client version.
            If System.IO.File.Exists(Me.bErrorInLastSearchFileName) Then
                Dim lastUpdateDateString = System.IO.File.ReadAllText(Me.bErrorInLastSearchFileName)

                GetLastSupplierCancellationFromCache = CDate(lastUpdateDateString)
            Else
                Dim lastUpdateDate As Date = Now
                GetLastSupplierCancellationFromCache = SetLastSupplierCancellationToCache(lastUpdateDate.AddDays(-1))
            End If
        Catch exd As Exception
            ' As on the client side, an unreadable value is logged and replaced by one day back
            ' without rewriting the file.
            Me.WriteInLog(String.Format("HUbo un error al cargar la fecha de la última búsqueda de proveedores. {0}", exd.Message), True)
            Dim lastUpdateDate As Date = Now
            Return lastUpdateDate.AddDays(-1)
        End Try
    End Function

    Private Function SetLastSupplierCancellationToCache(lastUpdateDate As DateTime) As DateTime
        Try
            ' A failure is logged, and the given time is returned anyway.
            IO.File.WriteAllText(bErrorInLastSearchFileName, CStr(lastUpdateDate))
        Catch exd As Exception
            WriteInLog(String.Format("Hubo un error al guardar  la última fecha de búsqueda de proveedores. {0}", exd.Message), True)
        End Try

        Return lastUpdateDate
    End Function

#End Region

#Region "Estado de la interfaz de usuario"

    Private Sub DisableAllButtons()
        Try
            ' Called when a search starts so that no settings change or toggle happens while
            ' projects are being switched.
            SettingsItem.Enabled = False
            AutomaticToggleItem.Enabled = False
        Catch
        End Try
    End Sub

    Private Sub EnableAllButtons()
        Try
            ' Settings comes back only when the automatic search is off, matching the rule applied
            ' by the toggle handler.
            If Not IsEnabled() Then
                SettingsItem.Enabled = True
            End If
            AutomaticToggleItem.Enabled = True
        Catch
        End Try
    End Sub

#End Region

#Region "Inicia el calendario de búsquedas"

    Private Sub InitializeSearchScheduleFromCache()
        Try
            ' The form-level business object gets its two collaborators here; CheckNewInvoices
            ' uses it only for NotificarAdministrador.
            Me.cfdiCancelBusinessObject = New CLS_CancelacionCFDI With {
                .Interface2Guardata = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Interface2Guardata,
                .InvoiceFunctions = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Invoices
            }

            Dim companyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()

            ' Company data read through the current connection is required, because its RFC seeds
            ' the default project entry.
            If companyInfo Is Nothing Then
                Throw New Exception("No se pudo cargar la información de su compañía, por favor, verifique los datos de conexión.")
            End If

            ' The seeded default holds the current project, with the company RFC and the numeric
            ' ProjectCode. The object returned by LoadOrSaveFromFile for
            ' "<ProjectCode>\CancelaNET.xml", a relative path, replaces it.
            Me.config = New CLS_CancelacionConfig_Info()
            Me.config.ProjectsConfig.Add(New CancelacionConfigProjectsConfig With
                                               {
                                                   .RFC = companyInfo.Rfc,
                                                   .ProjectId = CInt(LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode)
                                               })

            Me.config = Me.config.LoadOrSaveFromFile(String.Format("{0}\CancelaNET.xml", LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode))
            ' Same reason as in the settings handler: with several projects, retries are turned
            ' off.
            If Me.config.ProjectsConfig.Count > 1 Then
                Me.config.GeneralConfig.Attemps = 0
            End If
            If IsExitRequested() Then
                Me.config.GeneralConfig.AutomaticEnabled = True
            End If

            ' Clicking the toggle here starts the timer, which is why Load creates the timer
            ' before calling this method.
            If Me.config.GeneralConfig.AutomaticEnabled Then
                AutomaticToggleItem.PerformClick()
            End If

            Me.sLastModifyFile = IO.Path.Combine(Environment.CurrentDirectory, "CancelaNET.dat")
            bErrorInLastSearchFileName = IO.Path.Combine(Environment.CurrentDirectory, "CancelaNETError.dat")

            ' Creates both timestamp files one day back if they are missing; the returned values
            ' are not used here.
            GetLastClientCancellationFromCache()
            GetLastSupplierCancellationFromCache()
        Catch ex As Exception
            ' Wrapped with a schedule message and handled by the Catch in Load.
            Throw New Exception(String.Format("No se pudo cargar el calendario. {0}", ex.Message))
        End Try
    End Sub

#End Region

    Private Sub CheckNewInvoices()
        ' Runs at most one client search and one supplier search per tick. It then, only if a
        ' search ran, notifies each project's administrator, exports the rows found and emails
        ' them. The Finally always clears the first-tick flags and restores the UI when a search
        ' ran.
        Dim sNotificationMessage As String = String.Empty
        Dim dtSuccessfullDownload As DataTable
        Dim dtFailedDownload As DataTable
        ' Maps each project id to the messages from both searches, for NotificarAdministrador.
        Dim dictFiles As New Dictionary(Of Integer, List(Of String))
        ' Client-search rows go to dtSuccessfullDownload, exported as "Cancelaciones resueltas".
        ' Supplier-search rows go to dtFailedDownload, exported as "Cancelaciones pendientes".
        dtSuccessfullDownload = New DataTable
        dtFailedDownload = New DataTable

        If Me.config.GeneralConfig.SearchForClientCancellation Then
            Try
                Dim bErrorInSearchData As String

                ' In exit mode the search runs without any due check; otherwise it needs both the
                ' first-tick flag cleared and a due schedule or retry.
                If (Not bClientWasLastSearched AndAlso
                    IsOkItForSearchClientCancellation()) OrElse
                    IsExitRequested() Then

                    Me.bDownloadOnProgress = True
                    bClientWasLastSearched = True
                    Me.EnableListViewOver(False)

                    Me.DisableAllButtons()
                    SetProgramMessage("Buscando nuevas cancelaciones")

                    sNotificationMessage &= "Búsqueda de cancelaciones pendientes de clientes"

                    bErrorInSearchData = String.Empty
                    ' A non-zero counter means this run is a retry, so the attempt number goes
                    ' into both the log and the balloon.
                    If iAttempsCountdown > 0 Then
                        bErrorInSearchData = String.Format(" (Intento {0} de {1})",
                                                            iAttempsCountdown,
                                                            Me.config.GeneralConfig.Attemps)

                        sNotificationMessage &= bErrorInSearchData
                    End If

                    WriteInLog(vbCrLf, True)
                    WriteInLog(String.Concat("Se inicia búsqueda de cancelaciones de clientes", bErrorInSearchData), True)
                    For Each project As CancelacionConfigProjectsConfig In Me.config.ProjectsConfig
                        Try
                            ' A failed activation is tolerated only when the id equals the current
                            ' ProjectCode, so that project runs on the connection already set.
                            ' Each successful activation changes ProjectCode, so later projects
                            ' are compared with the last one activated.
                            If Not ActivateProject(project.ProjectId) AndAlso CStr(project.ProjectId) <> LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode Then
                                Throw New Exception("No se pudo activar el proyecto.")
                            End If
                            Dim companyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()

                            If companyInfo Is Nothing Then
                                Throw New Exception("No se pudo cargar la información de su compañía, por favor, verifique los datos de conexión.")
                            End If

                            WriteInLog(String.Format("Búsqueda de cancelaciones pendientes de clientes para {0}", companyInfo.Rfc), True)

                            Dim result As New List(Of String)
                            Dim cfdiCancelBusinessObject As New CLS_CancelacionCFDI
                            ' The call returns True on success. The flag is stored negated and
                            ' overwritten for each project, so only the last project decides
                            ' whether the client retry runs.
                            Me.bErrorInLastSearch = Not cfdiCancelBusinessObject.ConsultarRespuestasPendientesDeClientes(Me.config.GeneralConfig.AfterHour,
                                                                                                      result,
                                                                                                          Nothing,
                                                                                                          False)

                            If cfdiCancelBusinessObject.LastConsultedUUIDs IsNot Nothing Then
                                If cfdiCancelBusinessObject.LastConsultedUUIDs.Count > 0 Then
                                    ' The UUIDs the search consulted are looked up again, and
                                    ' their cancellation rows are merged into one table across
                                    ' projects; the first merge into the empty table takes its
                                    ' schema.
                                    Dim dtConsultData = New CLS_FacturasCancelacion_BAL().GetCancelaciones(cfdiCancelBusinessObject.LastConsultedUUIDs)
                                    If dtConsultData IsNot Nothing Then
                                        dtSuccessfullDownload.Merge(dtConsultData)
                                    End If
                                End If
                            End If

                            ' Dictionary.Add throws on a duplicate key. A project id listed twice
                            ' is therefore logged as a failed load after its search has run.
                            dictFiles.Add(project.ProjectId, result)
                            WriteInLog(result)
                        Catch ex As Exception
                            WriteInLog(String.Format("No se pudo completar la carga de cancelaciones del cliente '{0}'. {1}", project.RFC, ex.Message), True)
                        End Try
                    Next

                    ' The counter resets only after a successful search; after a failure it is
                    ' kept so the retry rule can continue.
                    If Not bErrorInLastSearch Then
                        bErrorInLastSearch = False
                        iAttempsCountdown = 0
                    End If
                    ' The time is saved whatever the outcome. TimeAttemp counts from the end of
                    ' this search, and the daily hour just served stops counting as due.
                    Me.SetLastClientCancellationToCache(Now)
                End If
            Catch exm As Exception
                WriteInLog(String.Format("Hubo un error al procesar el ciclo de búsqueda de cancelaciones de clientes. {0}", exm.Message), True)
            End Try
        End If

        If Me.config.GeneralConfig.SearchForSupplierCancellation Then
            Try
                Dim bErrorInSearchData As String

                ' Supplier gate, with the same shape as the client gate but using its own
                ' first-tick flag and the supplier due check.
                If (Not Me.bSearchWasAutomatic AndAlso
                    Me.IsOkItForSearchSupplierCancellation) OrElse
                    Me.IsExitRequested Then
                    Me.bDownloadOnProgress = True
                    Me.bSearchWasAutomatic = True
                    Me.EnableListViewOver(False)

                    Me.DisableAllButtons()
                    MyBase.SetProgramMessage("Buscando nuevas cancelaciones.")

                    ' When both searches run, the balloon text lists them on separate lines.
                    If Not String.IsNullOrWhiteSpace(sNotificationMessage) Then
                        sNotificationMessage &= vbCrLf
                    End If

                    sNotificationMessage &= "Búsqueda de cancelaciones pendientes de proveedores"

                    bErrorInSearchData = String.Empty
                    If Me.bErrorInLastSearchCountdownLastSupplier > 0 Then
                        bErrorInSearchData = String.Format(" (Intento {0} de {1})",
                                                            Me.bErrorInLastSearchCountdownLastSupplier,
                                                            Me.config.GeneralConfig.Attemps)

                        sNotificationMessage &= bErrorInSearchData
                    End If

                    Me.WriteInLog(vbCrLf, True)
                    Me.WriteInLog(String.Concat("Se inicia búsqueda de cancelaciones de proveedores", bErrorInSearchData), True)
                    For Each project As CancelacionConfigProjectsConfig In Me.config.ProjectsConfig
                        Try
                            If Not Me.ActivateProject(project.ProjectId) AndAlso CStr(project.ProjectId) <> LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode Then
                                Throw New Exception("No se pudo activar el proyecto.")
                            End If
                            Dim companyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()

                            If companyInfo Is Nothing Then
                                Throw New Exception("No se pudo cargar la información de su compañía, por favor, verifique los datos de conexión.")
                            End If

                            Me.WriteInLog(String.Format("Búsqueda de cancelaciones pendientes de clientes para {0}", companyInfo.Rfc), True)

                            Dim result As New List(Of String)
                            Dim cfdiCancelBusinessObject As New CLS_CancelacionCFDI
                            ' Negated success of the supplier query.
                            ' AutoCompletarInformacionComprobantes runs before the UUIDs are read
                            ' for the export.
                            Me.bErrorInLastSearchCountdownSupplier = Not cfdiCancelBusinessObject.ConsultarRespuestasPendientesAProveedores(result,
                                                                                                      False)

                            cfdiCancelBusinessObject.AutoCompletarInformacionComprobantes()

                            If cfdiCancelBusinessObject.LastConsultedUUIDs IsNot Nothing Then
                                If cfdiCancelBusinessObject.LastConsultedUUIDs.Count > 0 Then
                                    Dim dtConsultData = New CLS_FacturasCancelacion_BAL().GetCancelaciones(cfdiCancelBusinessObject.LastConsultedUUIDs)
                                    If dtConsultData IsNot Nothing Then
                                        dtFailedDownload.Merge(dtConsultData)
                                    End If
                                End If
                            End If

                            ' The client branch may already hold a list for this project, so the
                            ' supplier messages are appended to it; otherwise the supplier list
                            ' starts the entry.
                            If dictFiles.ContainsKey(project.ProjectId) Then
                                Dim dictCurrentList As List(Of String) = dictFiles.Item(project.ProjectId)

                                If dictCurrentList Is Nothing Then
                                    dictCurrentList = New List(Of String)
                                End If

                                dictCurrentList.AddRange(result)
                                dictFiles.Item(project.ProjectId) = dictCurrentList
                            Else
                                dictFiles.Add(project.ProjectId, result)
                            End If
                            WriteInLog(result)
                        Catch ex As Exception
                            WriteInLog(String.Format("No se pudo completar la carga de cancelaciones del cliente '{0}'. {1}",
                                                     project.RFC,
                                                     ex.Message), True)
                        End Try
                    Next

                    ' Same rule as the client side: only a successful supplier search clears the
                    ' retry counter.
                    If Not Me.bErrorInLastSearchCountdownSupplier Then
                        Me.bErrorInLastSearchCountdownSupplier = False
                        Me.bErrorInLastSearchCountdownLastSupplier = 0
                    End If
                    ' Saved whatever the outcome, so the supplier retry delay counts from here.
                    Me.SetLastSupplierCancellationToCache(Now)
                End If
            Catch exm As Exception
                WriteInLog(String.Format("Hubo un error al procesar el ciclo de búsqueda de cancelaciones de proveedores. {0}",
                                         exm.Message),
                           True)
            End Try
        End If

        Try
            ' The balloon appears only while the form is in the tray and at least one search added
            ' text.
            If TrayIcon.Visible AndAlso
                Not String.IsNullOrEmpty(sNotificationMessage.Trim) Then
                Me.TrayIcon.BalloonTipTitle = "Consulta de cancelaciones"
                Me.TrayIcon.BalloonTipText = String.Format("Se está realizando {0}", sNotificationMessage)
                Me.TrayIcon.ShowBalloonTip(5000)
            End If

            ' True only when at least one search branch ran this tick.
            If bDownloadOnProgress Then
                For Each project As CancelacionConfigProjectsConfig In Me.config.ProjectsConfig
                    Try
                        ' The return value is ignored here, so notification proceeds on whatever
                        ' connection is current.
                        Me.ActivateProject(project.ProjectId)
                        Me.WriteInLog(vbCrLf, True)
                        ' dictFiles.Item throws KeyNotFoundException for a project that never
                        ' reached Add, for example one whose activation failed. The per-project
                        ' Catch logs it, and the loop continues.
                        If Me.cfdiCancelBusinessObject.NotificarAdministrador(dictFiles.Item(project.ProjectId)) Then
                            WriteInLog(String.Format("El sistema envió un correo electrónico al administrador del cliente {0} con la lista de cancelaciones realizadas correctamente.",
                                                          project.RFC), True)
                        End If
                    Catch ex As Exception
                        WriteInLog(String.Format("No se pudo completar la carga de cancelaciones del cliente '{0}'. {1}",
                                                  project.RFC,
                                                  ex.Message), True)
                    End Try
                Next

                Try
                    ' The XLS files are created in an Errores folder under the current directory
                    ' and deleted only after the email is sent.
                    Dim directoryPath As String = IO.Path.Combine(Environment.CurrentDirectory, "Errores")
                    If Not IO.Directory.Exists(directoryPath) Then
                        IO.Directory.CreateDirectory(directoryPath)
                    End If

                    Dim listFiles As New List(Of String)

                    'Exporta en modo XLS las cancelaciones resueltas
                    If dtSuccessfullDownload IsNot Nothing AndAlso dtSuccessfullDownload.Rows.Count > 0 Then
                        ' Adds a text column that GetEstatusCancelacion fills from the integer
                        ' estatus_cancelacion cast to eEstatusCancelacion. A row without that
                        ' column throws, and the whole export and email step is skipped and
                        ' logged.
                        If Not dtSuccessfullDownload.Columns.Contains("estatus_cancelacion_texto") Then
                            dtSuccessfullDownload.Columns.Add("estatus_cancelacion_texto")
                        End If

                        For Each row As DataRow In dtSuccessfullDownload.Rows
                            row("estatus_cancelacion_texto") = CLS_CancelacionCFDI.GetEstatusCancelacion(CType(row("estatus_cancelacion"), eEstatusCancelacion))
                        Next

                        ' The grid is bound to this table and grouped by rfc_emisor before export,
                        ' so the file follows the grid's layout at this moment.
                        PendingGridControl.DataSource = dtSuccessfullDownload

                        Dim column = PendingGridView.Columns.Item("rfc_emisor")
                        If column IsNot Nothing Then
                            PendingGridView.Columns.Item(column.FieldName).Group()
                        End If

                        Dim sFileBooksAPath As String = IO.Path.Combine(directoryPath, "Cancelaciones resueltas.xls")
                        PendingGridControl.ExportToXls(sFileBooksAPath)
                        listFiles.Add(sFileBooksAPath)
                    End If


                    'Exporta en modo XLS las cancelaciones pendientes
                    If dtFailedDownload IsNot Nothing AndAlso dtFailedDownload.Rows.Count > 0 Then
                        If Not dtFailedDownload.Columns.Contains("estatus_cancelacion_texto") Then
                            dtFailedDownload.Columns.Add("estatus_cancelacion_texto")
                        End If

                        For Each row As DataRow In dtFailedDownload.Rows
                            row("estatus_cancelacion_texto") = CLS_CancelacionCFDI.GetEstatusCancelacion(CType(row("estatus_cancelacion"), eEstatusCancelacion))
                        Next

                        ' The same grid is rebound to the supplier rows and grouped by
                        ' rfc_receptor, and this second file is exported after the first one.
                        PendingGridControl.DataSource = dtFailedDownload

                        Dim column = PendingGridView.Columns.Item("rfc_receptor")
                        If column IsNot Nothing Then
                            PendingGridView.Columns.Item(column.FieldName).Group()
                        End If

                        Dim sFileBooksAPath As String = IO.Path.Combine(directoryPath, "Cancelaciones pendientes.xls")
                        PendingGridControl.ExportToXls(sFileBooksAPath)
                        listFiles.Add(sFileBooksAPath)
                    End If


                    'Envía el correo al administrador
                    If listFiles IsNot Nothing AndAlso
                        listFiles.Count > 0 AndAlso
                        config.EmailConfig IsNot Nothing Then
                        Dim smtpSettings As New LORVAVEX.EVRERA.EntityObjects.CLS_EmailSenderInfo
                        smtpSettings.SmtpServer = config.EmailConfig.Server
                        smtpSettings.SmtpPort = config.EmailConfig.Port
                        smtpSettings.SmtpLogin = config.EmailConfig.Login
                        ' The password is stored encrypted in the configuration and decrypted only
                        ' to build the SMTP settings.
                        smtpSettings.SmtpPassword = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(config.EmailConfig.Password)
                        smtpSettings.EnableSSL = config.EmailConfig.EnableSSL

                        smtpSettings.HighPriority = True
                        smtpSettings.DisplayName = "Reporte de consulta de cancelaciones"
                        smtpSettings.Subject = "Reporte de consulta de cancelaciones"
                        smtpSettings.Body = "Dentro de este mensaje, le adjuntamos los archivos resultantes de la consulta de cancelaciones pendientes."

                        smtpSettings.Sender = smtpSettings.SmtpLogin
                        smtpSettings.ReceiverList = New System.Collections.Specialized.StringCollection()
                        ' The only recipient is the configured AdminEmail.
                        smtpSettings.ReceiverList.Add(config.GeneralConfig.AdminEmail)


                        If smtpSettings Is Nothing Then
                            Throw New Exception("No se proporcionaron  los datos de configuración de correo mínimos para cargar las cancelaciones pendentes al buzón.")
                        End If

                        ' A missing server, login or password, or a port of 0 or less, aborts the
                        ' send. The Catch below logs it, and the exported files are not deleted.
                        If String.IsNullOrWhiteSpace(smtpSettings.SmtpServer) OrElse
                            smtpSettings.SmtpPort <= 0 OrElse
                            String.IsNullOrWhiteSpace(smtpSettings.SmtpLogin) OrElse
                            String.IsNullOrWhiteSpace(smtpSettings.SmtpPassword) Then
                            Throw New Exception("Los datos suministrados para la configuración del correo no son correctos.")
                        End If

                        Dim listReceiver As New List(Of String)
                        ' The recipient is kept only if it is non-blank and passes
                        ' IsValidEmailAddress; an empty result aborts the send.
                        For Each receiver As String In smtpSettings.ReceiverList
                            If Not String.IsNullOrWhiteSpace(receiver) AndAlso
                                LORVAVEX.EVRERA.BusinessLayer.CLS_Email.IsValidEmailAddress(receiver) Then
                                listReceiver.Add(receiver)
                            End If
                        Next

                        If listReceiver.Count <= 0 Then
                            Throw New Exception("No se proporcionaron los correos electrónicos a los que se enviará la notificación.")
                        End If

                        ' The exported files in listFiles are sent as attachments.
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(smtpSettings.SmtpServer,
                                                      smtpSettings.SmtpPort,
                                                      smtpSettings.SmtpLogin,
                                                      smtpSettings.SmtpPassword,
                                                      smtpSettings.Sender,
                                                      smtpSettings.DisplayName,
                                                      listReceiver,
                                                      smtpSettings.Subject,
                                                      smtpSettings.Body,
                                                      False,
                                                      True,
                                                      listFiles,
                                                      smtpSettings.EnableSSL)

                        Me.WriteInLog(String.Format("El sistema envió correctamente la lista de cancelaciones al correo electrónico {0}.",
                                                    config.GeneralConfig.AdminEmail), True)

                        Try
                            ' Exported files are removed only after a successful send; deletion
                            ' errors are ignored.
                            For Each sFile As String In listFiles
                                If Not String.IsNullOrWhiteSpace(sFile) AndAlso
                                    IO.File.Exists(sFile) Then
                                    IO.File.Delete(sFile)
                                End If
                            Next
                        Catch
                        End Try

                    End If
                Catch ex As Exception
                    ' Logs export, settings or send failures without stopping the tick.
                    WriteInLog(ex.Message, True)
                End Try

            End If
        Catch ex As Exception
            WriteInLog(ex.Message, True)
        Finally
            ' Runs every tick, which is why the first-tick flags only ever block the first tick
            ' after load.
            Me.bClientWasLastSearched = False
            Me.bSearchWasAutomatic = False

            ' UI state is restored only if a search started; ticks without a search leave the
            ' buttons as they are.
            If bDownloadOnProgress Then
                Me.EnableListViewOver(True)
                Me.EnableAllButtons()
                MyBase.SetProgramMessage(String.Empty)
                Me.bDownloadOnProgress = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Realiza todas las acciones para conectarse a la base de datos
    ''' de la configuración del cliente
    ''' </summary>
    ''' <param name="iProjectId">identificador del cliente en el productor de licencias</param>
    ''' <remarks></remarks>
    Public Function ActivateProject(iProjectId As Integer) As Boolean
        ' Returns False without changing the globals when the id is 0 or less, when the project is
        ' not found, or when any call throws. The project is looked up locally first, and the
        ' license service is tried when that returns Nothing; LicenseServiceActive is called
        ' before either lookup. On success, the global name, license data, ProjectCode and the
        ' three connection strings, with their CONN_STRING aliases, are replaced, and they stay
        ' set after the caller finishes.
        Dim bReturnValue As Boolean = False

        Try
            If iProjectId > 0 Then
                Dim licenseServiceObject As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                licenseServiceObject.LicenseServiceActive()
                Dim projectObject = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(iProjectId)

                If projectObject Is Nothing Then
                    projectObject = licenseServiceObject.GetProject(iProjectId)
                End If

                If projectObject IsNot Nothing AndAlso projectObject.Id > 0 Then
                    With LORVAVEX.EVRERA.[GLOBAL].CONFIG
                        .ProjectName = projectObject.ConfigurationName
                        .LicenseSerial = projectObject.LicenseSerial
                        .LicenseObjectId = projectObject.LicenseObjectId
                        .ProjectCode = CStr(projectObject.Id)
                        .SystemConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(projectObject.EbookServer, projectObject.EbookUser, projectObject.EbookPassword, projectObject.EbookDatabase)
                        .EstuderConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(projectObject.EstuderServer, projectObject.EstuderUser, projectObject.EstuderPassword, projectObject.EstuderDatabase)
                        .PassConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(projectObject.PasswordServer, projectObject.PasswordUser, projectObject.PasswordPassword, projectObject.PasswordDatabase)
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                        bReturnValue = True

                    End With
                End If
            End If
        Catch
        End Try

        Return bReturnValue
    End Function

End Class
