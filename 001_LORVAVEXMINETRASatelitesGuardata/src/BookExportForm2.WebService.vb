' Pulls XML documents from the remote list service one day at a time in a background worker, then
' imports them into the book once the worker finishes. FetchDataInBackground calls the service for
' each day in the chosen range and queues each reply as a SatelliteDataHolder in _batches.
' OnWorkCompleted then hands each batch to ProcessXmlList, which writes every XML to a temporary
' file, loads it through AddXMLWithEncoding and ComputeDiscount, and deletes the file.
' _exportFileName is shared by both phases as the progress text shown on the wait screen.
' LoadSettings can start the whole run unattended from Settings.xml, and WriteLog records each
' step to a daily text file.
Imports System.Threading
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO
Imports System.IO
Imports System.Text

Partial Public NotInheritable Class BookExportForm2
    Inherits eBookGeneralRibbonForm


    ''' <summary>
    ''' Imports one day's batch. A Nothing batch is ignored. A failing entry is logged and skipped,
    ''' so the remaining entries still run; an error outside the loop is logged and also shown in a
    ''' message box.
    ''' </summary>
    Public Sub ProcessXmlList(Resultado As SatelliteDataHolder)
        Try

            If Not Resultado Is Nothing Then
                Dim contador As Integer = 0
                ' Builds the "done\total" counter shown on the wait screen. A batch with 5 entries
                ' starts at "0\5" and ends at "5\5".
                _exportFileName = String.Format("{0}\{1}", contador, If(Resultado.Entries Is Nothing, 0, Resultado.Entries.Count()))


                WriteLog(String.Format("Guardatas Obtenidas: {0}", String.Format("{0}, Fecha: {1}", Resultado.Label, Resultado.Timestamp.ToShortDateString())), "Info")
                If Resultado.Entries IsNot Nothing AndAlso Resultado.Entries.Count() > 0 Then

                    For Each _rwXML As ZW08_ST_LIST_XML In Resultado.Entries
                        Try
                            ' Entries with no XML payload are logged and counted but not imported.
                            If Not _rwXML Is Nothing AndAlso Not _rwXML.XML Is Nothing Then
                                WaitSplashScreen.SetWaitFormCaption(String.Format("Importando Guardatas {0}", cboIniciales.Text))
                                WaitSplashScreen.SetWaitFormDescription(String.Format("Iniciales:{0} Fecha:{1}, {2}", Resultado.Label, Resultado.Timestamp.ToShortDateString(), _exportFileName))

                                ' Every 4000 imported entries the loop pauses for three seconds
                                ' and resets the counter. _requestCount is a form field, so the
                                ' count carries across batches and across runs.
                                If _requestCount > 4000 Then
                                    WriteLog(String.Format("Limpiando mensajes {0}", _requestCount), "Info")
                                    Threading.Thread.Sleep(3000)
                                    _requestCount = 0
                                End If



                                ' The payload bytes are decoded as UTF-8 before being written back
                                ' out as text.
                                Dim strXMLS As String = New Text.UTF8Encoding().GetString(_rwXML.XML)
                                ' Builds a relative path, so the file is placed under the current
                                ' directory in a folder named after the batch day. The file name
                                ' is the current time to the millisecond, for example
                                ' 20240105\20240107093015123.xml.
                                Dim path As String = String.Format("{0}\{1}.xml", Date.Parse(CStr(Resultado.Timestamp)).ToString("yyyyMMdd"), DateTime.Now.ToString("yyyyMMddHHmmssfff"))

                                ' An existing file at the path is left as it is; the import below
                                ' still reads and deletes whatever is there.
                                If Not File.Exists(path) Then
                                    Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
                                    File.WriteAllText(path, strXMLS)
                                End If

                                'Leemos el xml que estamos importando
                                Dim EntidadBitacora As CLS_BitacoraInfo = Nothing
                                ' AddXMLWithEncoding reads the file just written and returns the
                                ' row that ComputeDiscount then works on, together with
                                ' EntidadBitacora.
                                Dim filtro As DataRow = AddXMLWithEncoding(_generalConfig, path, EntidadBitacora)

                                ComputeDiscount(filtro, EntidadBitacora)

                                ' The temporary file is removed after import, and a failed delete
                                ' is ignored so the loop can continue.
                                Try
                                    File.Delete(path)
                                Catch

                                End Try
                            Else
                                WriteLog(String.Format("{0} No se pudo obtener el contenido del xml", Resultado.Entries.Count()), "Info")
                            End If
                            ' These counters only advance when the entry did not throw. An entry
                            ' that fails is neither counted in the "done\total" text nor toward
                            ' the 4000 pause.
                            contador += 1
                            _requestCount += 1
                            _exportFileName = String.Format("{0}\{1}", contador, Resultado.Entries.Count())
                        Catch ex As Exception
                            WriteLog(String.Format("Exception {0}", ex.Message), "Excepción")
                        End Try
                    Next
                Else
                    WriteLog(String.Format("Guardatas Obtenidas: No hay conceptos con fecha/s"), "Info")

                End If
            End If
        Catch ex As Exception
            WriteLog(String.Format("Exception AddResult: {0}", ex.Message), "Excepción")
            MessageBox.Show(String.Format("Ocurrió un error al procesar los XML."), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Reads every file in a fixed folder, re-encodes its text as UTF-8 bytes and wraps each in a
    ''' ZW08_ST_LIST_XML. An empty folder gives a zero-length array. Before returning, it spins on
    ''' the clock for one minute, keeping the calling thread busy. Any failure is rethrown as a new
    ''' exception carrying only the message.
    ''' </summary>
    Public Function LoadXmlFiles() As ZW08_ST_LIST_XML()
        Try

            Dim AryArchivos As String() = Directory.GetFiles("Z:\LANTERO")
            ' Sized to the file count, since each file fills exactly one slot.
            Dim AryResult(AryArchivos.Count() - 1) As ZW08_ST_LIST_XML


            For I As Integer = 0 To AryArchivos.Length - 1
                Dim NameFile As String = AryArchivos(I)
                Dim ItemXML As New ZW08_ST_LIST_XML
                Dim XML As Byte() = ASCIIEncoding.UTF8.GetBytes(File.ReadAllText(NameFile))


                ItemXML.XML = XML
                AryResult(I) = ItemXML
            Next

            ' A one-minute span; the loop below compares the clock against it until that minute
            ' has passed.
            Dim concatTime As TimeSpan = TimeSpan.Parse(String.Format("{0}", "00:01:00"))
            Dim ProduceEndTime As DateTime = DateTime.Now.Add(concatTime)
            Dim ProduceCurrentTime As DateTime = DateTime.Now
            'Esperamos un 1 min
            While ProduceCurrentTime < ProduceEndTime
                ProduceCurrentTime = DateTime.Now
            End While

            Return AryResult

        Catch ex As Exception
            Throw New Exception(String.Format("Exception {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Appends one line, "time - title: message", to a file named from the log prefix, today's date
    ''' and the user's initials. It also makes sure the log folder and a subfolder named after the
    ''' project code exist. Every error is swallowed, so logging never interrupts the caller.
    ''' </summary>
    Public Sub WriteLog(msj As String, titulo As String)
        Try

            Dim DateNow As Date = DateTime.Now
            Dim Path_Log = String.Format("{0}\{1}_{2}_{3}.txt", _logDirectory, _logPrefix, DateNow.ToString("yyyyMMdd"), LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)
            If Not Directory.Exists(_logDirectory) Then
                Directory.CreateDirectory(_logDirectory)
            End If

            If Not Directory.Exists(String.Format("{0}\{1}", _logDirectory, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)) Then
                Directory.CreateDirectory(String.Format("{0}\{1}", _logDirectory, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode))
            End If

            'Si no existe el archivo lo creamos y lo cerramos
            If Not File.Exists(Path_Log) Then
                ' Dispose releases the handle from File.Create, so AppendText below can open the
                ' same file.
                File.Create(Path_Log).Dispose()
            End If

            Dim fsLOG As IO.StreamWriter = File.AppendText(Path_Log)
            fsLOG.Write(String.Format("{0} - {1}: {2}", DateTime.Now, titulo, msj))
            fsLOG.WriteLine()
            fsLOG.Flush()
            fsLOG.Close()

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' DoWork handler for bkwProcessConnectXMLs. It walks from the start date to the end date
    ''' inclusive, making one service call per day, or one per header row in "Sat WS" mode. Each
    ''' reply is appended to _batches for OnWorkCompleted. The per-day Finally blocks advance the
    ''' date and close the client even when a call fails, so one bad day does not stop the run.
    ''' </summary>
    Private Sub FetchDataInBackground(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' Fresh lists on every run, so batches from an earlier run are never imported twice.
            _batches = New List(Of SatelliteDataHolder)
            _dateList = New List(Of Date)


            ' Button state is changed through Invoke because this handler runs on the worker
            ' thread.
            Me.Invoke(New MethodInvoker(Sub()
                                            BbiCargaArchivosDeRuta.Enabled = True
                                            BbiCancelConnectXMLs.Enabled = False
                                        End Sub))
            WaitSplashScreen.ShowWaitForm()
            WaitSplashScreen.SetWaitFormCaption("Cargando el archivo")

            Dim DateStart = Convert.ToDateTime(dteFechaInicio.EditValue)
            Dim dateEndMax As Date = Convert.ToDateTime(bWaitPeriod.EditValue)

            _configWsLogic = New CLS_gConfiguracionWS_BAL
            Dim gConfiguracionWS = _configWsLogic.GetEntityObject()

            ' The service call needs the sign and option values from this configuration, so the
            ' run stops here without it.
            If gConfiguracionWS Is Nothing Then
                Throw New Exception("No existe el Metodo del WS.")
            End If

            Dim contador As Integer = 0

            While DateStart <= dateEndMax
                Dim WS_GUARDATA As SI_ListaXML_OBClient = CreateServiceClient()
                ' A client that could not be created ends the loop, and the days not yet fetched
                ' are dropped.
                If WS_GUARDATA Is Nothing Then
                    Exit While
                End If
                ' In "Sat WS" mode, one call is made per row of the header table. In other modes,
                ' one call is made using the combo's own text and value.
                If cboIniciales.EditValue = "Sat WS" Then

                    Dim listaSelopt As List(Of RSDSSELOPT)

                    Try
                        Try

                            For Each tmpRows As DataRow In _bookDataset.HeaderTable.Rows
                                Try
                                    ' Rows whose type is "Sat WS" are skipped, but the Finally
                                    ' below still counts them toward progress.
                                    If Not tmpRows("ZCTIPONOM").Equals("Sat WS") Then
                                        listaSelopt = New List(Of RSDSSELOPT)


                                        ' Low and high are both the current day, so each call asks
                                        ' for a single day in dd.MM.yyyy form.
                                        listaSelopt.Add(New RSDSSELOPT() With {
                                                        .SIGN = gConfiguracionWS.wsSing,
                                                        .OPTION = gConfiguracionWS.wsOption,
                                                        .Low = DateStart.ToString("dd.MM.yyyy"),
                                                        .HIGH = DateStart.ToString("dd.MM.yyyy")
                                    })


                                        WaitSplashScreen.SetWaitFormCaption(String.Format("Cargando XMLS - Concepto: {0}", _exportFileName))
                                        Dim Description As String = String.Format("Codigo:{0} CFDI: {1} Fecha {2}", tmpRows("SOPCode"), tmpRows("ZCTIPONOM"), DateStart.ToShortDateString())
                                        WaitSplashScreen.SetWaitFormDescription(Description)
                                        WriteLog(String.Format("Guardatas Obtenidas: {0}", Description), "Info")
                                        Dim GetListaXML_ = WS_GUARDATA.SI_ListaXML_OB(String.Empty, listaSelopt.ToArray(), cboIniciales.Text, CStr(tmpRows("ZCTIPONOM")))


                                        ' Only non-empty replies are queued in this mode, and each
                                        ' is labelled with the row's SOPCode.
                                        If GetListaXML_ IsNot Nothing Then
                                            Dim response As New SatelliteDataHolder()

                                            response.Timestamp = DateStart
                                            response.Label = CStr(tmpRows("SOPCode"))
                                            response.Entries = GetListaXML_
                                            _batches.Add(response)
                                        End If
                                    End If
                                Catch ex As Exception
                                    WriteLog(String.Format("Error en el proceso {0} ", ex.Message), "Excepción")
                                Finally
                                    contador += 1
                                    ' Total steps are the days in the range times the header rows.
                                    ' For example, 3 days and 4 rows give 12 steps, and the 6th
                                    ' step reports 50%.
                                    Dim TotalDate As Integer = CInt((DateDiff(DateInterval.Day, dteFechaInicio.DateTime, bWaitPeriod.DateTime) + 1) * _bookDataset.HeaderTable.Rows.Count)
                                    Dim porcent As Double = 100 * contador / TotalDate
                                    bkwProcessConnectXMLs.ReportProgress(CInt(porcent))
                                End Try
                            Next

                        Catch ex As Exception
                            WriteLog(String.Format("Error en el proceso {0} ", ex.Message), "Excepción")

                        End Try
                    Finally
                        ' Runs whatever the outcome, so the loop always moves on to the next day
                        ' and releases the client.
                        DateStart = DateStart.AddDays(1)
                        CloseServiceClient(WS_GUARDATA)
                    End Try
                Else
                    Try
                        Try
                            ' A cancel request from the form is turned into a worker cancellation
                            ' here. It is only checked in this branch, once per day.
                            If _cancelRequested Then
                                bkwProcessConnectXMLs.CancelAsync()
                            End If
                            If bkwProcessConnectXMLs.CancellationPending Then
                                e.Cancel = True
                                Exit While
                            End If

                            'este select options quiere decir que solo traeras informacion por dia.
                            Dim listaSelopt As New List(Of RSDSSELOPT)

                            listaSelopt.Add(New RSDSSELOPT() With {
                            .SIGN = gConfiguracionWS.wsSing,
                            .OPTION = gConfiguracionWS.wsOption,
                            .Low = DateStart.ToString("dd.MM.yyyy"),
                            .HIGH = DateStart.ToString("dd.MM.yyyy")
        })


                            WaitSplashScreen.SetWaitFormCaption(String.Format("Cargando XMLS - Concepto: {0}", _exportFileName))
                            Dim Description As String = String.Format("Codigo:{0} CFDI: {1} Fecha {2}", cboIniciales.Text, cboIniciales.EditValue, DateStart.ToShortDateString())
                            WaitSplashScreen.SetWaitFormDescription(Description)
                            WriteLog(String.Format("Guardatas Obtenidas: {0}", Description), "Info")
                            'Mandamos a llamar el banco de XML
                            Dim GetListaXML_ = WS_GUARDATA.SI_ListaXML_OB(String.Empty, listaSelopt.ToArray(), cboIniciales.Text, CStr(cboIniciales.EditValue))

                            ' Unlike the "Sat WS" branch, the reply is queued even when it is
                            ' Nothing. ProcessXmlList treats a batch with no entries as empty.
                            Dim response As New SatelliteDataHolder()

                            response.Timestamp = DateStart
                            response.Label = cboIniciales.Text
                            response.Entries = GetListaXML_
                            _batches.Add(response)


                        Catch ex As Exception
                            WriteLog(String.Format("GetListaXML: {0}", ex.Message), "Excepción")
                        End Try
                    Finally
                        ' Also runs when the cancel check exits the loop, so the last client is
                        ' still closed and progress is still reported.
                        DateStart = DateStart.AddDays(1)
                        CloseServiceClient(WS_GUARDATA)
                        contador += 1
                        ' Here the total steps are just the number of days in the range. For
                        ' example, from the 1st to the 5th there are 5 steps, and after 2 days the
                        ' worker reports 40%.
                        Dim TotalDate As Integer = CInt(DateDiff(DateInterval.Day, dteFechaInicio.DateTime, bWaitPeriod.DateTime) + 1)
                        Dim porcent As Integer = Convert.ToInt32(100 * contador / TotalDate)
                        bkwProcessConnectXMLs.ReportProgress(porcent)
                    End Try
                End If
            End While

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' The error is shown in a message box only when ExistProcess returns False; otherwise
            ' it is dropped silently.
            If Not ExistProcess() Then
                MessageBox.Show(String.Format("Error en el proceso {0} ", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Finally
            ' Resets the shared progress text and the cancel flag so the next run starts clean.
            _exportFileName = ""
            If WaitSplashScreen.IsSplashFormVisible Then
                WaitSplashScreen.CloseWaitForm()
            End If
            MyBase.SetProgramMessage(String.Empty)

            _cancelRequested = False
        End Try
    End Sub

    ''' <summary>
    ''' Close can throw when the channel has faulted. Abort then tears the channel down without
    ''' waiting.
    ''' </summary>
    Private Shared Sub CloseServiceClient(client As SI_ListaXML_OBClient)
        Try
            client.Close()
        Catch
            client.Abort()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the worker's percentage into _exportFileName. The fetch loop shows that text as the
    ''' wait-screen caption on its next call.
    ''' </summary>
    Private Sub UpdateProgressText(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        Dim Porcentaje As Integer = e.ProgressPercentage
        _exportFileName = String.Format("Procesando:  {0}%.", Porcentaje.ToString())
    End Sub

    ''' <summary>
    ''' Runs after the worker finishes, including after a cancel, and imports every queued batch in
    ''' order. If ExistProcess returns True it closes the form; otherwise it reports completion and
    ''' unlocks the inputs. All errors here are swallowed.
    ''' </summary>
    Private Sub OnWorkCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim Resultado As SatelliteDataHolder

        Try

            WaitSplashScreen.ShowWaitForm()

            ' Each batch has its own Try, so one failing batch does not block the ones after it.
            If _batches IsNot Nothing AndAlso _batches.Count > 0 Then
                For Each Resultado In _batches
                    Try
                        Me.ProcessXmlList(Resultado)
                    Catch ex As Exception
                        WriteLog(String.Format("Exception: {0}", ex.Message), "Excepción")
                    End Try
                Next
            End If


            WaitSplashScreen.CloseWaitForm()

            If Me.ExistProcess() Then
                MyBase.Close()
            Else
                MessageBox.Show("Proceso Terminado", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                _exportFileName = ""
                ' Sets the buttons opposite to the state set when fetching started.
                BbiCargaArchivosDeRuta.Enabled = False
                BbiCancelConnectXMLs.Enabled = True
                dteFechaInicio.ReadOnly = False
                bWaitPeriod.ReadOnly = False
                cboIniciales.ReadOnly = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts an unattended run, but only when ExistProcess returns True. It reads the date range
    ''' from the first row of Settings.xml in the current directory, sets "Sat WS" mode and starts
    ''' the worker. Any failure is rethrown with a combined message.
    ''' </summary>
    Public Sub LoadSettings()
        Try
            If ExistProcess() Then
                If Not File.Exists("Settings.xml") Then
                    MessageBox.Show("No se encontro archivo con los datos", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                    Exit Sub
                End If
                Dim datosFile As New DataSet

                datosFile.ReadXml("Settings.xml")


                If datosFile IsNot Nothing And datosFile.Tables.Count > 0 Then

                    ' BEGDA and ENDDA must both exist as columns even when LOADTODAY is used.
                    ' Otherwise nothing is set and the worker is not started.
                    If datosFile.Tables(0).Rows.Count > 0 AndAlso datosFile.Tables(0).Columns.Contains("BEGDA") AndAlso datosFile.Tables(0).Columns.Contains("ENDDA") Then

                        ' Boolean.Parse accepts only "True" or "False", ignoring case. Any other
                        ' value throws, and the error is rethrown below.
                        If datosFile.Tables(0).Columns.Contains("LOADTODAY") AndAlso Boolean.Parse(CStr(datosFile.Tables(0).Rows(0)("LOADTODAY"))) Then
                            ' Goes back RESTAR_DIAS days from today. With RESTAR_DIAS of 3 on the
                            ' 10th, the range runs from the 7th up to now.
                            dteFechaInicio.EditValue = Date.Today.AddDays(Integer.Parse(CStr(datosFile.Tables(0).Rows(0)("RESTAR_DIAS") * -1)))
                            bWaitPeriod.EditValue = DateTime.Now
                        Else
                            ' A missing BEGDA leaves the start date empty, and a missing ENDDA
                            ' falls back to now.
                            dteFechaInicio.EditValue = If(datosFile.Tables(0).Rows(0).IsNull("BEGDA") = False, CObj(Date.Parse(CStr(datosFile.Tables(0).Rows(0)("BEGDA")))), Nothing)
                            bWaitPeriod.EditValue = If(datosFile.Tables(0).Rows(0).IsNull("ENDDA") = False, Date.Parse(CStr(datosFile.Tables(0).Rows(0)("ENDDA"))), DateTime.Now)
                        End If

                        ' Forces the per-row mode, so an unattended run queries once per header
                        ' row for each day.
                        cboIniciales.EditValue = "Sat WS"
                        chkCancelarProceso.EditValue = False
                        BbiCargaArchivosDeRuta.Enabled = True
                        bkwProcessConnectXMLs.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al restaurar configuración e iniciar archivos: {0}", ex.Message))
        End Try
    End Sub
End Class
