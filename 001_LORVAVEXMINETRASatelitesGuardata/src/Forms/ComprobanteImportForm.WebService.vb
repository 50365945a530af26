Imports System.Configuration
Imports System.ComponentModel
Imports DevExpress.Office.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO
Imports LORVAVEX.EVRERA.ExceptionHandling
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.IO
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.WinForms

Namespace Forms
Partial Public Class ComprobanteImportForm
    Inherits eBookGeneralRibbonForm
#Region "Variables"

#End Region

#Region "METODOS PRIVADOS"
    Public Function getComprobantesXMLTest() As ZW08_ST_LIST_XML()
        Try
            Dim files = Directory.GetFiles("xmlTest")
            Dim aListaXMLTest(files.Count - 1) As ZW08_ST_LIST_XML
            Dim x As Integer = 0
            For Each oFile In files
                Dim oListaXMLTest As New ZW08_ST_LIST_XML
                Dim binary As Byte() = System.Text.Encoding.UTF8.GetBytes(File.ReadAllText(oFile))
                oListaXMLTest.XML = binary
                aListaXMLTest(x) = oListaXMLTest
                x += 1
            Next
            Dim waitTime As String = String.Format("0.00:00:{0}", "10")
            Dim interval As TimeSpan = TimeSpan.Parse(waitTime)
            'define the time you want to stop
            Dim endTime As DateTime = DateTime.Now.Add(interval)
            'loop until the endtime is reached
            Do Until DateTime.Now() >= endTime
            Loop
            Return aListaXMLTest
        Catch ex As Exception
            Throw New Exception(String.Format("getComprobantesXMLTest: {0}", ex.Message).ToString())
        End Try
    End Function

    Public Sub saveLog(ByVal Message As String, ByVal type As String)
        Try

            Dim fileFullName As String = String.Format("{0}/{4}/{1}{2}-{3}{4}.txt", PathLog, FileLog, DateTime.Now.ToString("yyyyMMdd"), gUsuario.Iniciales, CONFIG.ProjectCode)

            If (Not Directory.Exists(PathLog)) Then
                Directory.CreateDirectory(PathLog)
            End If
            If (Not Directory.Exists(String.Format("{0}/{1}", PathLog, CONFIG.ProjectCode))) Then
                Directory.CreateDirectory(String.Format("{0}/{1}", PathLog, CONFIG.ProjectCode))
            End If

            If (System.IO.File.Exists(fileFullName) = False) Then
                System.IO.File.Create(fileFullName).Dispose()
            End If

            Dim sw As StreamWriter = System.IO.File.AppendText(fileFullName)
            sw.Write(String.Format("{0} [{1}]:{2}", Date.Now, type, Message))
            sw.WriteLine()
            sw.Flush()
            sw.Close()
        Catch exception As Exception
        End Try

    End Sub

#End Region

#Region "EVENTOS"

    Private Sub WSBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles WSBackgroundWorker.DoWork
        Try

            XMLALEN = New List(Of ListaXML)
            ErrorQuery = New List(Of DateTime)
            Me.Invoke(New MethodInvoker(Sub()
                                            CancelBarButtonItem.Enabled = True
                                            ImportDayBarButtonItem.Enabled = False
                                        End Sub))
            SplashScreenManager2.ShowWaitForm()
            SplashScreenManager2.SetWaitFormCaption("Obteniendo información")

            Dim dtInicio As Date = CDate(FiniTextEdit.EditValue)
            Dim dtFinal As Date = CDate(FfinTextEdit.EditValue)
            gConfiguracionWSBAL = New CLS_gConfiguracionWS_BAL
            Dim ConfiguracionInfo As Facturak.Entities.Guardata.CLS_gConfiguracionWS_Info
            ConfiguracionInfo = gConfiguracionWSBAL.GetEntityObject()
            If ConfiguracionInfo Is Nothing Then
                Throw New Exception("No se ha encontrado la configuración del Web service")
            End If
            Dim Cont As Integer = 0

            While dtInicio <= dtFinal
                If CancelImport OrElse WSBackgroundWorker.CancellationPending Then
                    e.Cancel = True
                    Exit While
                End If
                Dim SI_ListaXML_OBClient As SI_ListaXML_OBClient = ConnectionWS()
                If SI_ListaXML_OBClient Is Nothing Then
                    Exit While
                End If
                If (TipoDocumentoLookUpEdit.EditValue = "ALL") Then

                    Try
                        For Each row As DataRow In dsTiposDocumentos.HeaderTable.Rows
                            If CancelImport OrElse WSBackgroundWorker.CancellationPending Then Exit For
                            Try
                                If row("TypeDocument").Equals("ALL") Then Continue For

                                Dim fechas As List(Of RSDSSELOPT) = New List(Of RSDSSELOPT)
                                fechas.Add(New RSDSSELOPT() With {
                                    .SIGN = ConfiguracionInfo.wsSing,
                                    .OPTION = ConfiguracionInfo.wsOption,
                                    .LOW = dtInicio.ToString("yyyMMdd"),
                                    .HIGH = dtInicio.ToString("yyyMMdd")
                                    })

                                SplashScreenManager2.SetWaitFormCaption(String.Format("Obteniendo información ({0})", MessagePercentage))

                                Dim msg As String = String.Format("Verificando {0}[{1}] - [{2}]", row("Description"), row("TypeDocument"), dtInicio.ToShortDateString())
                                SplashScreenManager2.SetWaitFormDescription(msg)
                                Me.saveLog(String.Format("Mensaje: {0}", msg), "INFO")

                                Dim lstXML As ZW08_ST_LIST_XML() = SI_ListaXML_OBClient.SI_ListaXML_OB("", fechas.ToArray(), RFCTextEdit.Text, row("TypeDocument"))
                                If lstXML IsNot Nothing Then
                                    Dim filesXML As New ListaXML() With {
                                        .Fecha = dtInicio,
                                        .Tipo = row("Description"),
                                        .Lista = lstXML
                                    }

                                    XMLALEN.Add(filesXML)
                                End If
                            Catch exception As Exception
                                Me.saveLog(String.Format("WSBackgroundWorker_DoWork: {0}", exception.Message), "ERROR")
                            Finally
                                Cont += 1
                                Dim total_progress As Integer = (DateDiff(DateInterval.Day, FiniTextEdit.DateTime, FfinTextEdit.DateTime) + 1) * dsTiposDocumentos.HeaderTable.Rows.Count
                                Dim percentage = (100 * Cont) / total_progress
                                WSBackgroundWorker.ReportProgress(percentage)
                            End Try
                        Next
                    Catch exception As Exception
                        Me.saveLog(String.Format("WSBackgroundWorker_DoWork: {0}", exception.Message), "ERROR")
                    Finally
                        dtInicio = dtInicio.AddDays(1)
                    End Try
                Else
                    Try
                        If CancelImport Then
                            WSBackgroundWorker.CancelAsync()
                        End If
                        Dim fechas As List(Of RSDSSELOPT) = New List(Of RSDSSELOPT)
                        fechas.Add(New RSDSSELOPT() With {
                            .SIGN = ConfiguracionInfo.wsSing,
                            .OPTION = ConfiguracionInfo.wsOption,
                            .LOW = dtInicio.ToString("yyyMMdd"),
                            .HIGH = dtInicio.ToString("yyyMMdd")})
                        SplashScreenManager2.SetWaitFormCaption(String.Format("Obteniendo información ({0})", MessagePercentage))
                        Dim msg As String = String.Format("Verificando {0}[{1}] - [{2}]", TipoDocumentoLookUpEdit.Text, TipoDocumentoLookUpEdit.EditValue, dtInicio.ToShortDateString())
                        SplashScreenManager2.SetWaitFormDescription(msg)
                        Me.saveLog(String.Format("Mensaje: {0}", msg), "INFO")

                        Dim lstXML As ZW08_ST_LIST_XML() = SI_ListaXML_OBClient.SI_ListaXML_OB("", fechas.ToArray(), RFCTextEdit.Text, TipoDocumentoLookUpEdit.EditValue)

                        Dim filesXML As New ListaXML() With {
                            .Fecha = dtInicio,
                            .Tipo = TipoDocumentoLookUpEdit.Text,
                            .Lista = lstXML
                        }

                        XMLALEN.Add(filesXML)

                    Catch exception As Exception
                        Me.saveLog(String.Format("WSBackgroundWorker_DoWork: TipoDocumento: {0}", exception.Message), "ERROR")

                    Finally
                        dtInicio = dtInicio.AddDays(1)
                        Cont += 1
                        Dim total_progress As Integer = DateDiff(DateInterval.Day, FiniTextEdit.DateTime, FfinTextEdit.DateTime) + 1
                        Dim percentage As Integer = Convert.ToInt32((100 * Cont) / total_progress)
                        WSBackgroundWorker.ReportProgress(percentage)
                    End Try

                End If
                Try
                    SI_ListaXML_OBClient.Close()
                Catch
                    SI_ListaXML_OBClient.Abort()
                End Try
            End While

        Catch threadAbort As Threading.ThreadAbortException
        Catch exception As Exception
            If Not ImportXML Then
                MessageBox.Show(String.Format("WSBackgroundWorker_DoWork: {0}", exception.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Finally
            MessagePercentage = "0%"

            If SplashScreenManager2.IsSplashFormVisible Then
                SplashScreenManager2.CloseWaitForm()
            End If

            SetProgramMessage("")
            Me.CancelImport = False

        End Try
    End Sub

    Private Sub WSBackgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles WSBackgroundWorker.ProgressChanged
        MessagePercentage = String.Format("{0}%", e.ProgressPercentage.ToString())
    End Sub

    Private Sub WSBackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles WSBackgroundWorker.RunWorkerCompleted

        Try
            SplashScreenManager2.ShowWaitForm()
            If (XMLALEN IsNot Nothing) Then

                If (XMLALEN.Count > 0) Then
                    For Each XML As ListaXML In XMLALEN
                        Try
                            Me.ImportResults(XML)
                        Catch exception As Exception
                            Me.saveLog(String.Format("WSBackgroundWorker_RunWorkerCompleted Import: {0}", exception.Message), "ERROR")
                        End Try
                    Next
                End If
            End If

            SplashScreenManager2.CloseWaitForm()
            If ImportXML Then
                Me.Close()
            Else
                MessageBox.Show("Proceso completo", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                MessagePercentage = "0%"
                CancelBarButtonItem.Enabled = False
                ImportDayBarButtonItem.Enabled = True
                FiniTextEdit.ReadOnly = False
                FfinTextEdit.ReadOnly = False
                TipoDocumentoLookUpEdit.ReadOnly = False
            End If
        Catch exception As Exception

        End Try

    End Sub

#End Region

#Region "METODOS PUBLICOS"
    Sub TaskImportXML()
        Try
            If Not ImportXML Then
                Return
            End If

            If (Not System.IO.File.Exists(FileName)) Then
                MessageBox.Show("No se encontro el archivo de configuración", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Return
            End If

            Dim ds As DataSet = New DataSet()

            ds.ReadXml(FileName)
            If (ds IsNot Nothing And ds.Tables.Count > 0) Then
                If (ds.Tables(0).Rows.Count > 0) Then
                    If ((ds.Tables(0).Columns.Contains("FechaInicio")) AndAlso (ds.Tables(0).Columns.Contains("FechaFin"))) Then

                        If (ds.Tables(0).Columns.Contains("Automatico") AndAlso Boolean.Parse(ds.Tables(0).Rows(0).Item("Automatico"))) Then
                            FiniTextEdit.EditValue = DateTime.Today.AddDays(Integer.Parse(ds.Tables(0).Rows(0).Item("Dias") * -1))
                            FfinTextEdit.EditValue = DateTime.Now
                        Else
                            FiniTextEdit.EditValue = If(Not ds.Tables(0).Rows(0).IsNull("FechaInicio"), CObj(DateTime.Parse(ds.Tables(0).Rows(0).Item("FechaInicio"))), Nothing)
                            FfinTextEdit.EditValue = If(Not ds.Tables(0).Rows(0).IsNull("FechaFin"), DateTime.Parse(ds.Tables(0).Rows(0).Item("FechaFin")), DateTime.Now)
                        End If

                        TipoDocumentoLookUpEdit.EditValue = "ALL"
                        ChkEValidaEstatusSAT.EditValue = False
                        CancelBarButtonItem.Enabled = True

                        WSBackgroundWorker.RunWorkerAsync()
                    End If
                End If
            End If
        Catch exception As System.Exception
            Throw New Exception(String.Format("TaskImportXML: {0}", exception.Message))

        End Try
    End Sub
    Function ConnectionWS() As SI_ListaXML_OBClient
        Try
            gConfiguracionWSBAL = New CLS_gConfiguracionWS_BAL
            Dim ConfiguracionInfo As Facturak.Entities.Guardata.CLS_gConfiguracionWS_Info
            ConfiguracionInfo = gConfiguracionWSBAL.GetEntityObject()
            If ConfiguracionInfo Is Nothing Then
                Throw New Exception("No se ha encontrado la configuración del Web service")
            End If

            Dim myHttpBinding As BasicHttpBinding = New BasicHttpBinding()
            ' Configure your service with TransportCredentialOnly and required client creadential type
            myHttpBinding.Security.Mode = BasicHttpSecurityMode.TransportCredentialOnly
            myHttpBinding.Security.Message.ClientCredentialType = BasicHttpMessageCredentialType.UserName

            myHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic

            Dim maxSize As Integer = Integer.Parse(ConfigurationManager.AppSettings("maxSize").ToString())
            Dim timeOut As TimeSpan = TimeSpan.FromMinutes(Integer.Parse(ConfigurationManager.AppSettings("timeOut").ToString()))
            myHttpBinding.CloseTimeout = timeOut
            myHttpBinding.OpenTimeout = timeOut
            myHttpBinding.ReceiveTimeout = timeOut
            myHttpBinding.SendTimeout = timeOut
            myHttpBinding.MaxBufferSize = maxSize
            myHttpBinding.MaxReceivedMessageSize = maxSize
            myHttpBinding.MaxBufferPoolSize = maxSize
            myHttpBinding.ReaderQuotas.MaxDepth = maxSize
            myHttpBinding.ReaderQuotas.MaxStringContentLength = maxSize
            myHttpBinding.ReaderQuotas.MaxArrayLength = maxSize
            myHttpBinding.ReaderQuotas.MaxBytesPerRead = maxSize
            myHttpBinding.ReaderQuotas.MaxNameTableCharCount = maxSize

            Dim myEndpointAddress = New EndpointAddress(ConfiguracionInfo.URL)

            Dim tstService = New SI_ListaXML_OBClient(myHttpBinding, myEndpointAddress)
            tstService.ClientCredentials.UserName.UserName = ConfiguracionInfo.UserName
            tstService.ClientCredentials.UserName.Password = ConfiguracionInfo.Password

            Return tstService

        Catch exception As Exception
            MessageBox.Show(String.Format("ConnectionWS: {0}", exception.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

#End Region

End Class
Public Class ListaXML
    Public Property Fecha As Date
    Public Property Tipo As String
    Public Property Lista As ZW08_ST_LIST_XML()
End Class
End Namespace
