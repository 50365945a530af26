Imports LORVAVEX.EVRERA

''' <summary>
''' A project with the books of Guardata's installer in eFacturasCore (CLS_Guardata), made by the
''' base install (its own steps after the books stop at report scripts whose text is hidden).
''' </summary>
Public Class GuardataProject
    Implements IDisposable

    Public ReadOnly Sql As New SqlServerStandIn()

    Public Sub New()
        [GLOBAL].CONFIG = Sql.Config()
        [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.ID = 1, .Login = "admin", .Nombre = "Administrador", .Iniciales = "ADM"}
        Call New InstallerBooks(New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Guardata()).ExecuteAssemblyBookStructure()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [GLOBAL].CONFIG = Nothing
        [GLOBAL].gUsuario = Nothing
        Sql.Dispose()
    End Sub
End Class

''' <summary>
''' Guardata's general configuration, which its XML import reads (the import, error and processed
''' folders; which parties and products it adds to their books): its default row is stored and read back.
''' </summary>
Public Class GuardataConfigurationTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub TheDefaultGeneralConfigurationIsStoredAndReadBack()
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSystemConfig.TempDirectory = Path.Combine(Path.GetTempPath(), "efc_" & Guid.NewGuid().ToString("N"))
        Dim Configuration As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL()

        Configuration.FillDefaulDataBase()

        Dim Stored = Configuration.GetGeneralConfig()
        Assert.Equal(Path.Combine(LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSystemConfig.TempDirectory, "Importacion de xml", "Archivos procesados"), Stored.ImportProcesedPath)
        Assert.True(Stored.AutoImportClient)
        Assert.True(Stored.AutoImportTrabajadorProducts)
        Assert.False(Stored.ValidarEstatusSAT)
    End Sub
End Class
