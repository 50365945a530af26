''' <summary>
''' CancelaNet.exe: its start signs the user in and hands the option key to the cancellations' dispatcher, which runs
''' the installer's option for its host and tells it its progress through the pipe; a wrong password or an unknown
''' key ends with the user told why.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Lorvavex.config in the folder given, pointing at the stand-in's project. Run in process, the program reads it from
    ''' the test host's folder (Application.StartupPath), where the test removes it afterwards.
    ''' </summary>
    Private Shared Sub WriteConfig(ByVal StandIn As SqlServerStandIn, ByVal Folder As String)
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Dim Written As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Folder & "\")
        Written.Server = Config.Server : Written.Username = Config.Username : Written.Password = Config.Password : Written.DbSystem = Config.DbSystem
        Written.ServerPassword = Config.ServerPassword : Written.UsernamePassword = Config.UsernamePassword : Written.PasswordPassword = Config.PasswordPassword : Written.DbPass = Config.DbPass
        Written.ServerEstuder = Config.ServerEstuder : Written.UsernameEstuder = Config.UsernameEstuder : Written.PasswordEstuder = Config.PasswordEstuder : Written.DbEstuder = Config.DbEstuder
        Written.ProjectCode = "1" : Written.ProjectName = "Demo"
        Written.LoadXMLSchema() : Written.Save()
        LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
    End Sub

    <Fact>
    Public Sub CancelaNet_runs_its_installer_option_and_tells_its_host_the_progress()
        Dim Program As String = New Uri(GetType(LORVAVEX.MINETRA.CancellationMenuOptions).Assembly.CodeBase).LocalPath
        Using StandIn As New SqlServerStandIn()
            CancellationTests.CheckProject(StandIn)
            WriteConfig(StandIn, Path.GetDirectoryName(Program))
            Using Host As New PipeHost(LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.PipeServerName)
                ' (the program's installer then asks the licence service, which this test does not start)
                Assert.Contains("P_100", Host.Run(Program, "admin admin PB_CANCELACION_CFDI_CMD"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub The_issued_invoices_window_lists_a_pending_cancellation()
        Using StandIn As New SqlServerStandIn(), Licence As New LicenseServiceStandIn()
            Try
                CancellationTests.CheckProject(StandIn)
                CancellationTests.Install()
                Dim SystemDb As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                Dim Company As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName)
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'AAA010101AAA', 'Empresa')", Company), SystemDb)
                ' Outside production the window groups by the SAT status column, which its designer names by a hidden string.
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("UPDATE [{0}] SET CFDIEnProduccion = 1", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eFact_GralConfig")), SystemDb)
                ' A client's request answered by no one for two days, and one made now, not yet pending.
                For Each Requested As Date In {Now.AddDays(-2), Now}
                    Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturasCancelacion_BAL().Save(New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info With {
                        .Tipo = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente,
                        .UUID = Guid.NewGuid().ToString(), .RFCEmisor = "AAA010101AAA", .RFCReceptor = "XAXX010101000", .Total = 116, .FechaSolicitud = Requested,
                        .EstatusCancelacion = LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso})
                Next
                Using Closer As New DialogCloser(), Window As New LORVAVEX.MINETRA.InvoiceCancellationForm()
                    Window.SetCancelationType(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente)
                    Window.Show()
                    Dim Listed As DataTable = DirectCast(FindGrid(Window).DataSource, DataTable)
                    Assert.Empty(Closer.Texts)
                    Assert.Equal(1, CInt(Assert.Single(Listed.Rows.Cast(Of DataRow)())("ID_FACTURA_CANCELACION")))
                End Using
            Finally
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub The_issued_invoices_window_lists_nothing_again_for_a_project_it_cannot_open()
        Using StandIn As New SqlServerStandIn(), Licence As New LicenseServiceStandIn()
            Try
                CancellationTests.CheckProject(StandIn)
                CancellationTests.Install()
                Dim SystemDb As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'AAA010101AAA', 'Empresa')", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName)), SystemDb)
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("UPDATE [{0}] SET CFDIEnProduccion = 1", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eFact_GralConfig")), SystemDb)
                Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturasCancelacion_BAL().Save(New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info With {
                    .Tipo = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente,
                    .UUID = Guid.NewGuid().ToString(), .RFCEmisor = "AAA010101AAA", .RFCReceptor = "XAXX010101000", .Total = 116, .FechaSolicitud = Now.AddDays(-2),
                    .EstatusCancelacion = LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso})
                ' Its settings name a second company too, whose project stands nowhere.
                Dim Config As New LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects.CLS_CancelacionConfig_Info()
                Config.ProjectsConfig.Add(New LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects.CancelacionConfigProjectsConfig With {.RFC = "AAA010101AAA", .ProjectId = 1})
                Config.ProjectsConfig.Add(New LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects.CancelacionConfigProjectsConfig With {.RFC = "BBB010101BBB", .ProjectId = 2})
                Config.SaveToFile("1\CancelaNET.xml")
                Using Closer As New DialogCloser(), Window As New LORVAVEX.MINETRA.InvoiceCancellationForm()
                    Window.SetCancelationType(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente)
                    Window.Show()
                    Assert.Empty(Closer.Texts)
                    Assert.Single(DirectCast(FindGrid(Window).DataSource, DataTable).Rows)
                End Using
            Finally
                File.Delete(LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects.Config.PhysicalPath_TemporalPath & "1\CancelaNET.xml")
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub The_requests_window_answers_a_pending_request_and_mails_its_summary()
        Using Mail As New SmtpReceiver(), StandIn As New SqlServerStandIn(), Licence As New LicenseServiceStandIn()
            Try
                CancellationTests.CheckProject(StandIn)
                CancellationTests.Install()
                Dim Company As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName)
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'AAA010101AAA', 'Empresa')", Company), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("UPDATE dbCONFIG99 SET SmtpServer = '127.0.0.1', SmtpPort = {0}, SmtpLogin = 'facturas@example.com', SmtpPass = 'x'", Mail.Port), StandIn.ConnectionString("Estuder"))
                ' A supplier's request to cancel an invoice of the company, in process.
                Dim Requests As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturasCancelacion_BAL()
                Dim Uuid As String = Guid.NewGuid().ToString()
                Requests.Save(New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info With {
                    .Tipo = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor,
                    .UUID = Uuid, .RFCEmisor = "XAXX010101000", .RFCReceptor = "AAA010101AAA", .EmisorRazonSocial = "Proveedor", .ReceptorRazonSocial = "Empresa",
                    .Total = 116, .FechaEmision = Now.AddDays(-3), .FechaSolicitud = Now.AddDays(-2),
                    .EstatusCancelacion = LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso})
                Using Closer As New DialogCloser(), Window As New LORVAVEX.MINETRA.CancellationRequestsForm With {.SelectedUuids = New List(Of String) From {Uuid}}
                    Window.Show()
                    Dim Listed As DataTable = Nothing
                    Dim Deadline As Date = Now.AddSeconds(60)
                    Do While Listed Is Nothing AndAlso Closer.Texts.Count = 0 AndAlso Now < Deadline
                        Application.DoEvents()
                        Listed = TryCast(FindGrid(Window).DataSource, DataTable)
                    Loop
                    Assert.Empty(Closer.Texts)
                    Assert.Equal(Uuid, CStr(Assert.Single(Listed.Rows.Cast(Of DataRow)())("UUID")))
                    ' The reason and the supplier's address, given for every row, and the answer (a rejection).
                    Dim Member = Function(Name As String) Window.GetType().GetProperty(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Window)
                    DirectCast(Member("FilterTextEdit"), Control).Text = "No se recibió el pago"
                    DirectCast(Member("EmailTextEdit"), Control).Text = "proveedor@example.com"
                    DirectCast(Member("ApplyButton"), Button).PerformClick()
                    DirectCast(Member("RunButtonItem"), DevExpress.XtraBars.BarItem).PerformClick()
                    ' The job ends telling the user so.
                    Deadline = Now.AddSeconds(60)
                    Do While Closer.Texts.Count = 0 AndAlso Now < Deadline
                        Application.DoEvents()
                    Loop
                    Assert.Equal({"Fin del proceso de cancelaciones"}, Closer.Texts)
                    Assert.Equal("Se actualizó el estatus de la solicitud", Convert.ToString(Listed.Rows(0)("Resultado")))
                    Dim Sent As String = Nothing
                    Assert.True(Mail.Messages.TryPeek(Sent))
                    Assert.Equal(LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion, Requests.GetCancelacionInfo(Uuid).EstatusCancelacion)
                    Assert.Contains("proveedor@example.com", Sent)
                    ' The summary of the answered row (its text in base64).
                    Assert.Contains(Uuid, Text.Encoding.UTF8.GetString(Convert.FromBase64String(Sent.Substring(Sent.IndexOf("base64") + 6))))
                End Using
            Finally
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

    Private Shared Function FindGrid(ByVal Parent As Control) As DevExpress.XtraGrid.GridControl
        For Each Child As Control In Parent.Controls
            Dim Grid As DevExpress.XtraGrid.GridControl = If(TryCast(Child, DevExpress.XtraGrid.GridControl), FindGrid(Child))
            If Grid IsNot Nothing Then Return Grid
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub A_wrong_password_or_an_unknown_option_is_told_to_the_user()
        Using StandIn As New SqlServerStandIn()
            Try
                CancellationTests.CheckProject(StandIn)
                WriteConfig(StandIn, Application.StartupPath)
                Using Closer As New DialogCloser()
                    LORVAVEX.MINETRA.Program.Main({"admin", "wrong", "PCAN", "0"})
                    LORVAVEX.MINETRA.Program.Main({"admin", "admin", "NOSUCHOPTION"})
                    Assert.Equal({"No existe el usuario", "La opción NOSUCHOPTION no existe."}, Closer.Texts)
                End Using
            Finally
                File.Delete(Path.Combine(Application.StartupPath, "Lorvavex.config"))
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

End Class
