Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects

' The jobs share the programs' global configuration (LORVAVEX.EVRERA.GLOBAL), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' CancelaNET's library: its installer makes its books on a checked project and keeps them; a CFDI
''' of a mass cancellation is stored with what the SAT and the PAC answered, or why they could not
''' (the test makes that book as the installer makes each of its books).
''' </summary>
Public Class CancellationTests

    Friend Shared Sub CheckProject(ByVal StandIn As SqlServerStandIn)
        Dim Address As String = "127.0.0.1," & StandIn.Port
        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
            .Id = 1, .ProjectKey = "1", .ConfigurationName = "Demo",
            .EbookServer = Address, .EbookDatabase = "System", .EbookUser = SqlServerStandIn.User, .EbookPassword = SqlServerStandIn.Password,
            .PasswordServer = Address, .PasswordDatabase = "Pass", .PasswordUser = SqlServerStandIn.User, .PasswordPassword = SqlServerStandIn.Password,
            .EstuderServer = Address, .EstuderDatabase = "Estuder", .EstuderUser = SqlServerStandIn.User, .EstuderPassword = SqlServerStandIn.Password}
        Assert.True(New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(Project))
        LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin")
    End Sub

    ''' <summary>
    ''' The installer on the checked project, as its option runs it. It asks the licence service (the
    ''' stand-in, which refuses) for the project's downloaded folios, under the project's licence code.
    ''' </summary>
    Friend Shared Sub Install()
        LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseCode = "1"
        Call New CLS_Cancelacion_CHK().ExecuteAssemblyBookStructure()
    End Sub

    <Fact>
    Public Sub The_installer_runs_to_its_end_and_its_books_stay()
        Using StandIn As New SqlServerStandIn(), Licence As New LicenseServiceStandIn()
            Try
                CheckProject(StandIn)
                Install()
                ' Run again over its own books (a new version's installation) it ends as well.
                Install()
                Dim Books As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book()
                Assert.True(Books.GetId("eFactCancelacion") > 0)
                Assert.True(Books.GetId("ComprobantesACancelar") > 0)
                ' The company's book holds what the programs read.
                Dim Company As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName)
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'AAA010101AAA', 'Empresa')", Company), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                Assert.Equal("AAA010101AAA", New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo().Rfc)
            Finally
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub A_CFDI_to_cancel_is_stored_with_the_answer()
        Using StandIn As New SqlServerStandIn()
            Try
                CheckProject(StandIn)
                Call New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(New CLS_ComprobantesACancelar_BAL().GetBookStructure("Cancelaciones"), False)

                ' The SAT's status service is not reachable here: the request stays stored, not cancelled, with the reason.
                Dim Registro As CLS_ComprobantesACancelar_Info = New CLS_ComprobantesACancelar_BAL().CancelaComprobante(New CLS_ComprobantesACancelar_Info With {
                    .UUID = "aa285d21-56bb-4330-be1a-fefca62d4b29", .RFCEmisor = "AAA010101AAA", .RFCReceptor = "XAXX010101000", .Total = 116, .Observaciones = String.Empty})
                Assert.True(Registro.Id > 0)
                Assert.False(Registro.Cancelado)
                Assert.NotEmpty(Registro.Observaciones)
                Dim Stored As CLS_ComprobantesACancelar_Info = New LORVAVEX.MINETRA.Satelites.CancelaNET.DataLayer.CLS_ComprobantesACancelar_DAL().GetEntityObject(Registro.UUID)
                Assert.Equal(Registro.Id, Stored.Id)
                Assert.Equal(Registro.Observaciones, Stored.Observaciones)
                Assert.Single(New CLS_ComprobantesACancelar_BAL().GetVigentes().Rows.Cast(Of DataRow)().Where(Function(r) CStr(r("UUID")) = Registro.UUID))
            Finally
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

End Class
