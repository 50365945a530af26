Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

''' <summary>The SAT catalogues' data layers: a catalogue's rows written to its table and read back.</summary>
Public Class SatCatalogTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    Private Sub Execute(ByVal Query As String)
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(Query, Project.ConnectionString)
    End Sub

    <Fact>
    Public Sub TheBanksCatalogueIsUpdatedAndReadThroughItsView()
        Execute("CREATE TABLE SATBancos (c_Banco VARCHAR(10), Descripcion VARCHAR(100), FechaInicioVigencia VARCHAR(20))")
        Execute("INSERT INTO SATBancos VALUES ('002', 'BANAMEX', '')")
        Execute("CREATE VIEW vw_Get_Bancos AS SELECT c_Banco, Descripcion, FechaInicioVigencia FROM SATBancos")
        Dim Bancos As New DataTable
        Bancos.Columns.Add("c_Banco")
        Bancos.Columns.Add("Descripcion")
        Bancos.Columns.Add("FechaInicioVigencia")
        Bancos.Rows.Add("002", "BANAMEX SA", "2017-01-01")

        Dim DAL As New CLS_SATBancosDAL
        DAL.VerifyData(Bancos)
        Dim Catalogo As DataTable = DAL.GetCatalogo()

        Assert.Equal("BANAMEX SA", CStr(Catalogo.Select("c_Banco = '002'")(0)("Descripcion")))
    End Sub

    <Fact>
    Public Sub TheTaxRegimeSyncUpdatesAnExistingRegimesDescription()
        Execute("CREATE TABLE tiporegimen (idregimen VARCHAR(10), Descripcion VARCHAR(100), FeInicioV VARCHAR(20), FeFinV VARCHAR(20), IdEstatus INT, Estatus INT, FechaEliminado DATETIME)")
        Execute("CREATE TABLE CATALOGOS_SAT (TABLA_SAT VARCHAR(50), FECHA_ULT_ACTUALIZACION DATETIME)")
        Execute("INSERT INTO tiporegimen (idregimen, Descripcion, IdEstatus, Estatus) VALUES ('02', 'Sueldos', 1, 1)")
        Dim Regimenes As New DataTable
        Regimenes.Columns.Add("idregimen")
        Regimenes.Columns.Add("Descripcion")
        Regimenes.Rows.Add("02", "Sueldos y salarios")

        Call New CLS_SATTipoRegimenDAL().VerifyData(Regimenes)

        Assert.Equal("Sueldos y salarios", CStr(Project.Scalar("SELECT Descripcion FROM tiporegimen WHERE idregimen = '02'")))
    End Sub
End Class
