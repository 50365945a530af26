Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

''' <summary>Jobs that keep their data in the project's databases, run against the SQL Server stand-in.</summary>
Public Class DatabaseJobTests
    Implements IClassFixture(Of SqlServerStandIn)

    Public Sub New(ByVal Sql As SqlServerStandIn)
        [GLOBAL].CONFIG = Sql.Config()
        [GLOBAL].gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1}
    End Sub

    ''' <summary>An entry written to the audit log is found there.</summary>
    <Fact>
    Public Sub AuditLogKeepsTheEntry()
        Dim Log As New CLS_Bitacora
        Dim Since As Date = Now.AddMinutes(-1)
        Log.PushBitacora(1, CLS_BitacoraInfo.eType.Error, "Fallo de prueba")

        Assert.True(Log.ExisteEnBitacora(Since, Now.AddMinutes(1), CLS_BitacoraInfo.eType.Error))
    End Sub

    ''' <summary>The project check's last step records the product version, and it is read back.</summary>
    <Fact>
    Public Sub ProductVersionIsRecorded()
        Dim Product As New Estuder.DataLayer.CLS_ProductInfo
        Product.Insert(New Estuder.EntityObjects.CLS_ProductInfo With {.EstuderVersion = "5.2.2.4"})

        Assert.Equal("5.2.2.4", Product.GetEntityObject().EstuderVersion)
    End Sub

    ''' <summary>An employee saved without a start date is stored and found by number.</summary>
    <Fact>
    Public Sub EmployeeWithoutStartDateIsStored()
        Dim Employees As New eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL
        Employees.Save(New eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo With {.NumEmpleado = "E-7", .Nombre = "Ana"})

        Assert.Equal("Ana", Employees.GetEmployeeByNumEmpleado("E-7").Nombre)
    End Sub

    ''' <summary>A satellite installer that names its menu entries installs each one once.</summary>
    <Fact>
    Public Sub MenuEntryByCodeIsCreatedOnce()
        Dim Menu As New CLS_MENU
        Dim First As Integer = Menu.CreateMenuItem("SPRF000000", 0, "Descargas SAT", "", "SATProcess")
        Dim Again As Integer = Menu.CreateMenuItem("SPRF000000", 0, "Descargas SAT", "", "SATProcess")

        Assert.True(First > 0)
        Assert.Equal(First, Again)
    End Sub

    ''' <summary>
    ''' A satellite expired weeks ago with no serial is stopped once it has been warned three
    ''' times (the warnings are counted in the audit log).
    ''' </summary>
    <Fact>
    Public Sub ExpiredSatelliteIsStoppedAfterThreeWarnings()
        Dim Satellites As New CLS_SatelliteBAL
        Satellites.RegisterSatellite("ANSJ", "1.0.0.0")
        Satellites.UpdateSatellite("ANSJ", Now.AddDays(-30), Now.AddDays(-30), False)
        Dim Log As New CLS_Bitacora
        For i As Integer = 1 To 3
            Log.PushBitacora(1, CLS_BitacoraInfo.eType.System, "ANSJ: Aviso expiración de su licencia.")
        Next

        Assert.False(Satellites.VerifyProductExpiration("ANSJ"))
    End Sub

    ''' <summary>A risk saved in the risk centre is listed under its level.</summary>
    <Fact>
    Public Sub RiskIsListedUnderItsLevel()
        Dim Risks As New CLS_Risks_BAL
        Risks.SaveRiskAndPermitsWithOutTransaction(New CLS_Risks_Info With {.Key = "R-001", .Name = "Facturas sin timbrar", .Description = "",
                                                                             .RiskLevel = CLS_Risks_Info.eRiskLevel.HIGH, .ModuleName = "Facturak", .Url = ""})

        Dim High As DataTable = Risks.GetAllRisksByLevel(CLS_Risks_Info.eRiskLevel.HIGH)
        Assert.Equal(1, High.Rows.Count)
        Assert.True(Risks.RiskExists("R-001"))
    End Sub

    ''' <summary>A document and its line added to a book's tables are numbered and stored together.</summary>
    <Fact>
    Public Sub BookDatasetStoresANewDocumentWithItsLine()
        Dim Book As New eBook.EntityObjects.CLS_BookInfo With {.Name = "UsoCFDI", .HeaderTableName = "UsoCFDI", .DetailTableName = "UsoCFDI_DET"}
        Book.Id = New eBOOK.DataLayer.CLS_Conf_Bloq().Insert(Book)
        Assert.True(New eBOOK.DataLayer.CLS_MAESTRA().CreateBookTablesOnlyFixedFields(Book.Id))
        Global.LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("ALTER TABLE [UsoCFDI] ADD [Clave] NVARCHAR(10) NULL", [GLOBAL].CONFIG.SystemConnectionString)
        Global.LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("ALTER TABLE [UsoCFDI_DET] ADD [Regimen] NVARCHAR(10) NULL", [GLOBAL].CONFIG.SystemConnectionString)

        Dim Data As New eBook.BusinessLayer.CLS_BookDataset(Book.Id, "Num_Doc > 0", "", True)
        Dim Header As DataRow = Data.HeaderTable.NewRow()
        Header("Clave") = "G01" : Header("row_guid") = 1
        Data.HeaderTable.Rows.Add(Header)
        Dim Line As DataRow = Data.DetailsTable.NewRow()
        Line("Regimen") = "601" : Line("parent_row_guid") = 1
        Data.DetailsTable.Rows.Add(Line)
        Data.Update()

        Dim Read As New eBook.BusinessLayer.CLS_BookDataset("UsoCFDI", "Clave = 'G01'")
        Assert.Equal(1, Read.HeaderTable.Rows.Count)
        Assert.Equal("601", Read.DetailsTable.Rows.Cast(Of DataRow)().Single()("Regimen"))
    End Sub

    ''' <summary>A book's documents read through a "starts with" filter are those whose field begins with its value.</summary>
    <Fact>
    Public Sub StartsWithFilterFindsTheDocumentsThatBeginWithItsValue()
        Dim Book As New eBook.EntityObjects.CLS_BookInfo With {.Name = "Regimenes", .HeaderTableName = "Regimenes", .DetailTableName = "Regimenes_DET"}
        Book.Id = New eBOOK.DataLayer.CLS_Conf_Bloq().Insert(Book)
        Assert.True(New eBOOK.DataLayer.CLS_MAESTRA().CreateBookTablesOnlyFixedFields(Book.Id))
        Global.LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("ALTER TABLE [Regimenes] ADD [Clave] NVARCHAR(10) NULL", [GLOBAL].CONFIG.SystemConnectionString)
        For Each Clave As String In {"601", "603", "701"}
            eBOOK.DataLayer.Functions.InsertinBook("Regimenes", New List(Of Common.DataLayer.CLS_FieldValues) From {New Common.DataLayer.CLS_FieldValues("Clave", Clave)})
        Next

        Dim Filter As String = CLS_TemplateFilters.GenerateFilterString(New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail) From {
            New eBook.BusinessLayer.CLS_TemplateFilters_Detail With {.FieldName = "Clave", .FieldBookType = "CHAR", .Operator = "STARTWITH", .DefValue = "60", .Concatena = "AND"}})
        Dim Read As New eBook.BusinessLayer.CLS_BookDataset("Regimenes", Filter)
        Assert.Equal({"601", "603"}, Read.HeaderTable.Rows.Cast(Of DataRow)().Select(Function(r) r("Clave").ToString()).OrderBy(Function(c) c))
    End Sub

    ''' <summary>A saved filter whose conditions were all removed keeps none.</summary>
    <Fact>
    Public Sub FilterSavedWithoutItsConditionsKeepsNone()
        Dim Filter As New CLS_TemplateFilters With {.TemplateId = 1, .FilterDescription = "Por clave", .FilterSelection = "([Clave]='601' )",
            .FilterCollection = New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail) From {
                New eBook.BusinessLayer.CLS_TemplateFilters_Detail With {.FieldName = "Clave", .FieldBookType = "CHAR", .Operator = "=", .DefValue = "601", .Concatena = "AND"}}}
        Dim Id As Integer = Filter.Save()

        Dim Loaded As New CLS_TemplateFilters(Id)
        Assert.Single(Loaded.FilterCollection)
        Loaded.FilterCollection.Clear()
        Loaded.FilterSelection = String.Empty
        Loaded.Save()

        Assert.Null(New CLS_TemplateFilters(Id).FilterCollection)
    End Sub
End Class
