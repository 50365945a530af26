Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer

''' <summary>
''' CancelaNET's answers to the suppliers' cancellation requests (CLS_Cancelacion_BAL), as the requests
''' window runs them: each issuer's requests are answered, then the issuer is told.
''' </summary>
Public Class CancelacionBALTests

    ''' <summary>Runs each report at once, on the worker's thread, as the window's thread would in turn.</summary>
    Private Class InlineContext
        Inherits Threading.SynchronizationContext

        Public Overrides Sub Post(ByVal d As Threading.SendOrPostCallback, ByVal state As Object)
            d(state)
        End Sub
    End Class

    ''' <summary>
    ''' Two issuers whose requests all fail (their receiver has no project): each request is reported
    ''' with its error and the process ends, the second issuer answered as the first.
    ''' </summary>
    <Fact>
    Public Sub An_issuer_whose_requests_all_fail_leaves_the_next_issuer_answered()
        Dim Previous As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Using StandIn As New SqlServerStandIn(), Licence As New LicenseServiceStandIn()
            Try
                CancellationTests.CheckProject(StandIn)
                CancellationTests.Install()
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'AAA010101AAA', 'Empresa')", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName)), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                Dim Requests As DataTable = New CLS_Cancelacion_BAL().ConfiguracionTablaComprobantes()
                For Each Issuer As String In {"BBB010101BBB", "CCC010101CCC"}
                    Requests.Rows.Add(Requests.Rows.Count + 1, Issuer, "XAXX010101000", Guid.NewGuid().ToString(), Now, "Proveedor", "Cliente", Now, 116, "EnProceso", "", "", "Pago devuelto", "")
                Next
                Threading.SynchronizationContext.SetSynchronizationContext(New InlineContext())
                Dim Steps As New List(Of LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo)
                Dim CallBack As New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack()
                AddHandler CallBack.GralCallBack, Sub(sender, e) Steps.Add(e.Response)

                Call New CLS_Cancelacion_BAL().ReponderSolicitudesCancelacion(CallBack, Requests, True)

                Assert.DoesNotContain(Steps, Function(s) s.StepCustom = Literales.ErrorEnElProcesoDeReponderCancelaciones)
                Assert.Equal(Requests.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(Literales.UUID))),
                             Steps.Where(Function(s) s.StepCustom = Literales.ActualizarSolicitudDeCancelacion).Select(Function(s) s.MssgDet))
                Assert.Contains(Steps, Function(s) s.StepCustom = Literales.FinDeProcesoDeReponderCancelaciones)
            Finally
                Threading.SynchronizationContext.SetSynchronizationContext(Previous)
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

End Class
