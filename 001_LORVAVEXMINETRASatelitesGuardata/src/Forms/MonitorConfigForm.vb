' Edits the monitor's settings and tests its connection to a web service. On load, the URL,
' credentials and SING/OPTION parameters come from the entity returned by
' CLS_gConfiguracionWS_BAL, and the schedule (days, hour, date range, automatic flag) comes from a
' local XML file. Saving writes the schedule back to that file and the service fields back through
' the same BAL object. The two fields set in Load are shared with the save and test handlers, so
' Load must run first. Two test buttons send one request per document type from the
' gTipoDocumentos book, one through a ChannelFactory channel and one through the generated client,
' and show the returned XML.
Imports System.Configuration
Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Text
Imports System.Xml
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO

Namespace Forms
    Public Class MonitorConfigForm

        ''' <summary>
        ''' A relative name, so the file is read and written in the process's current directory, not
        ''' next to the executable.
        ''' </summary>
        Private Const FileName As String = "MonitorWebServiceNorvex.xml"

        ''' <summary>
        ''' Set in Load and reused by SaveEntityObject to persist the edited entity.
        ''' </summary>
        Private gConfiguracionWSBAL As CLS_gConfiguracionWS_BAL
        ''' <summary>
        ''' The entity loaded in Load; the connection tests read URL and credentials from it, not
        ''' from the text boxes.
        ''' </summary>
        Private gConfiguracionWSInfo As CLS_gConfiguracionWS_Info

        Private Sub xSYSALIX320010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            gConfiguracionWSBAL = New CLS_gConfiguracionWS_BAL()
            gConfiguracionWSInfo = gConfiguracionWSBAL.GetEntityObject
            If gConfiguracionWSInfo IsNot Nothing Then
                With gConfiguracionWSInfo
                    URLTextEdit.Text = .URL
                    UserNameTextEdit.Text = .UserName
                    PasswordTextEdit.Text = .Password
                    SINGTextEdit.Text = .wsSing
                    OptionTextEdit.Text = .wsOption
                End With
            End If
            ' DataSet.ReadXml infers one table from the Monitor/Configuracion structure written by
            ' the save handler, so Tables(0).Rows(0) is the single saved configuration row.
            If System.IO.File.Exists(FileName) Then
                Dim xmlDataSet As New DataSet
                xmlDataSet.ReadXml(FileName)
                If xmlDataSet.Tables IsNot Nothing And xmlDataSet.Tables(0).Rows.Count > 0 Then
                    DiasSpinEdit.EditValue = Integer.Parse(xmlDataSet.Tables(0).Rows(0)("Dias"))
                    HoraTimeEdit.EditValue = DateTime.Parse(xmlDataSet.Tables(0).Rows(0)("Hora"))
                    ' An empty FechaInicio, written when the date box was blank, leaves the
                    ' control at its designer value instead of failing in DateTime.Parse.
                    If Not String.IsNullOrEmpty(Convert.ToString(xmlDataSet.Tables(0).Rows(0)("FechaInicio"))) Then StartDateDateEdit.EditValue = DateTime.Parse(xmlDataSet.Tables(0).Rows(0)("FechaInicio"))
                    If Not String.IsNullOrEmpty(Convert.ToString(xmlDataSet.Tables(0).Rows(0)("FechaFin"))) Then EndDateDateEdit.EditValue = DateTime.Parse(xmlDataSet.Tables(0).Rows(0)("FechaFin"))
                    AutomaticoCheckEdit.EditValue = Boolean.Parse(xmlDataSet.Tables(0).Rows(0)("Automatico"))
                End If
            Else
                ' With no saved file, both date pickers start at the current moment.
                StartDateDateEdit.EditValue = DateTime.Now
                EndDateDateEdit.EditValue = DateTime.Now
            End If
        End Sub

        Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
            Try
                ' Hour and days are required before validation; otherwise only the prompt message
                ' is shown.
                If Not String.IsNullOrEmpty(HoraTimeEdit.EditValue) AndAlso Not String.IsNullOrEmpty(DiasSpinEdit.EditValue) Then
                    If FormValidate() Then
                        Dim settings As New XmlWriterSettings()
                        settings.Indent = True
                        ' A failed delete is ignored; if the file is still locked,
                        ' XmlWriter.Create below throws and the outer Catch reports it.
                        If System.IO.File.Exists(FileName) Then
                            Try
                                System.IO.File.Delete(FileName)
                            Catch ex As Exception
                            End Try
                        End If
                        Using writer As System.Xml.XmlWriter = XmlWriter.Create(FileName, settings)
                            writer.WriteStartDocument()
                            writer.WriteStartElement("Monitor")
                            writer.WriteStartElement("Configuracion")
                            ' The spin value is stored without its sign, so an entry of -3 is
                            ' written as 3.
                            writer.WriteElementString("Dias", Math.Abs(DiasSpinEdit.EditValue))
                            ' The long time string depends on the current culture and is parsed
                            ' back by DateTime.Parse in Load under the same culture.
                            writer.WriteElementString("Hora", DateTime.Parse(HoraTimeEdit.EditValue).ToLongTimeString())
                            writer.WriteElementString("Automatico", AutomaticoCheckEdit.EditValue)
                            ' A blank date box writes an empty element, which Load then skips.
                            writer.WriteElementString("FechaInicio", If(Not String.IsNullOrEmpty(StartDateDateEdit.Text), DateTime.Parse(StartDateDateEdit.EditValue).ToShortDateString(), String.Empty))
                            writer.WriteElementString("FechaFin", If(Not String.IsNullOrEmpty(EndDateDateEdit.Text), DateTime.Parse(EndDateDateEdit.EditValue).ToShortDateString(), String.Empty))
                            writer.WriteEndElement()
                            writer.WriteEndDocument()
                        End Using
                        ' Success needs both the XML file on disk and a positive result from
                        ' SaveEntityObject. That result is 0 when no entity was loaded.
                        If System.IO.File.Exists(FileName) AndAlso SaveEntityObject() > 0 Then
                            MessageBox.Show("Se ha guardado la información correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Else
                            MessageBox.Show("No se ha guardado la información correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        ' The form closes after either message, so a failed save is not retried
                        ' from here.
                        Me.Close()
                    End If
                Else
                    MessageBox.Show("Por favor, especifique la información solicitada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                MessageBox.Show($"GuardarBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub AutomaticoCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticoCheckEdit.CheckedChanged
            With CType(sender, CheckEdit)
                ' Checking Automatico disables the date range and enables the days spinner;
                ' unchecking does the reverse.
                StartDateDateEdit.Enabled = IIf(.EditValue, False, True)
                EndDateDateEdit.Enabled = IIf(.EditValue, False, True)
                DiasSpinEdit.Enabled = .EditValue
            End With
        End Sub

        ''' <summary>
        ''' Stops at the first empty field and shows its message. When a field is empty, the Return
        ''' True line is skipped and the function returns the Boolean default, False.
        ''' </summary>
        Public Function FormValidate() As Boolean
            Try
                If String.IsNullOrEmpty(UserNameTextEdit.Text) Then Throw New Exception("Debe ingresar el Usuario")
                If String.IsNullOrEmpty(PasswordTextEdit.Text) Then Throw New Exception("Debe ingresar la Contraseña")
                If String.IsNullOrEmpty(SINGTextEdit.Text) Then Throw New Exception("Debe ingresar el parámetro SING")
                If String.IsNullOrEmpty(OptionTextEdit.Text) Then Throw New Exception("Debe ingresar el parámetro OPTION")
                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Copies the text boxes into the loaded entity and returns whatever
        ''' CLS_gConfiguracionWS_BAL.Save returns; the caller treats a value above 0 as success.
        ''' </summary>
        Public Function SaveEntityObject()
            Try
                If gConfiguracionWSInfo IsNot Nothing Then
                    With gConfiguracionWSInfo
                        .UserName = UserNameTextEdit.Text
                        .URL = URLTextEdit.Text
                        .Password = PasswordTextEdit.Text
                        .wsSing = SINGTextEdit.Text
                        .wsOption = OptionTextEdit.Text
                    End With
                    Return gConfiguracionWSBAL.Save(gConfiguracionWSInfo)
                End If
                Return 0
            Catch ex As Exception
                MessageBox.Show($"SaveEntityObject: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        Private Sub ConexionSimpleButton_Click(sender As Object, e As EventArgs) Handles ConexionSimpleButton.Click
            Dim factory As ChannelFactory(Of SI_ListaXML_OBChannel) = Nothing
            Try
                ' The wait form stays up during the whole test and is closed in Finally on every
                ' path.
                MessageSplashScreenManager.ShowWaitForm()
                MessageSplashScreenManager.SetWaitFormCaption("Verificando conexión")
                Dim CLS_CompaniaBAL As New CLS_CompaniaBAL()
                Dim CompaniaInfo As New CLS_CompaniaInfo()
                CompaniaInfo = CLS_CompaniaBAL.GetCompaniaInfo()
                Dim myBasicHttpBinding As New BasicHttpBinding()
                ' TransportCredentialOnly with Basic sends the user name and password as HTTP
                ' Basic authentication over the transport.
                myBasicHttpBinding.Security.Mode = BasicHttpSecurityMode.TransportCredentialOnly
                myBasicHttpBinding.Security.Message.ClientCredentialType = BasicHttpMessageCredentialType.UserName
                myBasicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic

                ' Every size quota is set to Int32.MaxValue and every timeout to 30 minutes, so
                ' large XML responses are not rejected by the default binding limits.
                Dim maxSize As Int32 = Int32.MaxValue
                Dim openClose As TimeSpan = TimeSpan.FromMinutes(30)
                myBasicHttpBinding.CloseTimeout = openClose
                myBasicHttpBinding.OpenTimeout = openClose
                myBasicHttpBinding.ReceiveTimeout = openClose
                myBasicHttpBinding.SendTimeout = openClose
                myBasicHttpBinding.MaxBufferSize = maxSize
                myBasicHttpBinding.MaxReceivedMessageSize = maxSize
                myBasicHttpBinding.MaxBufferPoolSize = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxDepth = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxStringContentLength = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxArrayLength = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxBytesPerRead = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxNameTableCharCount = maxSize

                ' Uses the stored entity URL. Edits typed since the last save are not tested, and
                ' a missing entity raises an error caught by the outer Catch.
                Dim endpointAddr As New EndpointAddress(gConfiguracionWSInfo.URL)

                factory = New ChannelFactory(Of SI_ListaXML_OBChannel)(myBasicHttpBinding, endpointAddr)
                factory.Credentials.UserName.UserName = gConfiguracionWSInfo.UserName
                factory.Credentials.UserName.Password = gConfiguracionWSInfo.Password
                Dim proxy As SI_ListaXML_OBChannel = factory.CreateChannel
                proxy.Open()
                Dim lstParam As New List(Of RSDSSELOPT)
                ' One selection range covers today only. The "yyy" format prints a four-digit year
                ' in full, so LOW and HIGH are eight-digit strings.
                lstParam.Add(New RSDSSELOPT() With {
                                .SIGN = gConfiguracionWSInfo.wsSing,
                                .OPTION = gConfiguracionWSInfo.wsOption,
                                .LOW = DateTime.Now.ToString("yyyMMdd"),
                                .HIGH = DateTime.Now.ToString("yyyMMdd")
                            })

                Dim clsBook As New CLS_Book
                Dim tipoDocumentosDataset As CLS_BookDataset = Nothing
                ' Only document types whose NUM_DOC is above 0 are requested; without the book the
                ' test stops with an error.
                If clsBook.ChkifBookExists("gTipoDocumentos") Then
                    tipoDocumentosDataset = New CLS_BookDataset("gTipoDocumentos", "NUM_DOC > 0")
                End If

                If tipoDocumentosDataset Is Nothing Then Throw New Exception("No existe el libro gTipoDocumentos")
                For Each tipoDocumentosDataRow As DataRow In tipoDocumentosDataset.HeaderTable.Rows
                    ' Per-row Try: a failed request for one document type shows its error and the
                    ' loop moves on to the next type.
                    Try
                        ' The "ALL" row is skipped, so each request names a single document type.
                        If Not tipoDocumentosDataRow("TypeDocument").Equals("ALL") Then
                            Dim request As New SI_ListaXML_OBRequest
                            request.IM_BELNR = String.Empty
                            request.IM_REFDOCDT = lstParam.ToArray
                            request.IM_RFC = CompaniaInfo.Rfc
                            request.IM_TYPE_DOC = tipoDocumentosDataRow("TypeDocument")
                            MessageSplashScreenManager.SetWaitFormDescription($"{tipoDocumentosDataRow("Description")}-[{tipoDocumentosDataRow("TypeDocument")}]")
                            Dim response As SI_ListaXML_OBResponse = proxy.SI_ListaXML_OB(request)
                            Dim xmlString = response.EX_LIST_XML
                            ' The first type that returns any XML has its first entry decoded as
                            ' UTF-8 and shown, then the loop ends. Each empty type before it shows
                            ' "No results".
                            If xmlString IsNot Nothing AndAlso xmlString.Count > 0 Then
                                Dim utf8 As New UTF8Encoding()
                                MessageBox.Show(utf8.GetString(xmlString.First().XML))
                                Exit For
                            End If
                            MessageBox.Show("No se encontro resultados")
                        End If
                    Catch ex As Exception
                        MessageBox.Show($"ERROR: {ex.Message}")
                    End Try
                Next
                ' Close is reached only when the loop finishes without an outer exception; Abort
                ' in Finally releases the factory on either path.
                factory.Close()

            Catch ex As Exception
                MessageBox.Show($"ConnectSimpleButton_Click: {ex.Message}")
            Finally
                If factory IsNot Nothing Then factory.Abort()
                MessageSplashScreenManager.CloseWaitForm()
            End Try
        End Sub

        ''' <summary>
        ''' Same test as ConexionSimpleButton_Click, but it uses the generated client and reads
        ''' sizes and timeouts from app settings.
        ''' </summary>
        Private Sub WindowConSimpleButton_Click(sender As Object, e As EventArgs) Handles WindowConSimpleButton.Click
            Dim myChannel As SI_ListaXML_OBClient = Nothing
            Try
                MessageSplashScreenManager.ShowWaitForm()
                MessageSplashScreenManager.SetWaitFormCaption("Verificando conexión")
                Dim CLS_CompaniaBAL As New CLS_CompaniaBAL()
                Dim CompaniaInfo As New CLS_CompaniaInfo()
                CompaniaInfo = CLS_CompaniaBAL.GetCompaniaInfo()
                Dim myBasicHttpBinding As New BasicHttpBinding()
                myBasicHttpBinding.Security.Mode = BasicHttpSecurityMode.TransportCredentialOnly
                myBasicHttpBinding.Security.Message.ClientCredentialType = BasicHttpMessageCredentialType.UserName
                myBasicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic

                ' Both settings must exist and be integers. A missing key makes ToString fail on
                ' Nothing, and the outer Catch reports it. A timeOut of "30" gives 30-minute
                ' timeouts.
                Dim maxSize As Int32 = Int32.Parse(ConfigurationManager.AppSettings("maxSize").ToString)
                Dim openClose As TimeSpan = TimeSpan.FromMinutes(Int32.Parse(ConfigurationManager.AppSettings("timeOut").ToString))
                myBasicHttpBinding.CloseTimeout = openClose
                myBasicHttpBinding.OpenTimeout = openClose
                myBasicHttpBinding.ReceiveTimeout = openClose
                myBasicHttpBinding.SendTimeout = openClose
                myBasicHttpBinding.MaxBufferSize = maxSize
                myBasicHttpBinding.MaxReceivedMessageSize = maxSize
                myBasicHttpBinding.MaxBufferPoolSize = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxDepth = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxStringContentLength = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxArrayLength = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxBytesPerRead = maxSize
                myBasicHttpBinding.ReaderQuotas.MaxNameTableCharCount = maxSize

                Dim endpointAddr As New EndpointAddress(gConfiguracionWSInfo.URL)
                ' The generated client takes the same binding and endpoint, and its own
                ' ClientCredentials carries the Basic user name and password.
                myChannel = New SI_ListaXML_OBClient(myBasicHttpBinding, endpointAddr)
                myChannel.ClientCredentials.UserName.UserName = gConfiguracionWSInfo.UserName
                myChannel.ClientCredentials.UserName.Password = gConfiguracionWSInfo.Password
                myChannel.Open()
                Dim lstParam As New List(Of RSDSSELOPT)
                lstParam.Add(New RSDSSELOPT() With {
                                .SIGN = gConfiguracionWSInfo.wsSing,
                                .OPTION = gConfiguracionWSInfo.wsOption,
                                .LOW = DateTime.Now.ToString("yyyMMdd"),
                                .HIGH = DateTime.Now.ToString("yyyMMdd")
                            })

                Dim clsBook As New CLS_Book
                Dim tipoDocumentosDataset As CLS_BookDataset = Nothing
                If clsBook.ChkifBookExists("gTipoDocumentos") Then
                    tipoDocumentosDataset = New CLS_BookDataset("gTipoDocumentos", "NUM_DOC > 0")
                End If

                If tipoDocumentosDataset Is Nothing Then Throw New Exception("No existe el libro gTipoDocumentos")
                For Each tipoDocumentosDataRow As DataRow In tipoDocumentosDataset.HeaderTable.Rows
                    Try
                        If Not tipoDocumentosDataRow("TypeDocument").Equals("ALL") Then
                            MessageSplashScreenManager.SetWaitFormDescription($"{tipoDocumentosDataRow("Description")}-[{tipoDocumentosDataRow("TypeDocument")}]")
                            ' Calls the typed client method with an empty document number, today's
                            ' range, the company RFC and the current document type, and gets the
                            ' XML list directly.
                            Dim xmlString As ZW08_ST_LIST_XML() = myChannel.SI_ListaXML_OB("", lstParam.ToArray, CompaniaInfo.Rfc, tipoDocumentosDataRow("TypeDocument"))
                            ' Unlike the factory version, there is no Exit For, so every document
                            ' type shows either its first XML or a "No results" message.
                            If xmlString IsNot Nothing AndAlso xmlString.Count > 0 Then
                                Dim utf8 As New UTF8Encoding()
                                MessageBox.Show(utf8.GetString(xmlString.First().XML))
                            Else
                                MessageBox.Show("No se encontro resultados")
                            End If
                        End If
                    Catch ex As Exception
                        MessageBox.Show($"ERROR: {ex.Message}")
                    End Try
                Next
                myChannel.Close()
            Catch ex As Exception
                MessageBox.Show($"ConnectSimpleButton_Click: {ex.Message}")
            Finally
                ' Abort runs after a normal Close as well as after an exception, so the client is
                ' always released before the wait form closes.
                If myChannel IsNot Nothing Then myChannel.Abort()
                MessageSplashScreenManager.CloseWaitForm()
            End Try
        End Sub
    End Class
End Namespace
