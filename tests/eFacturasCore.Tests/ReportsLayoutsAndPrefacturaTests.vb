Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

''' <summary>
''' Facturak's business classes on a new project: the basic reports run again, the foreign payments'
''' layout and the multi-company pre-invoice import.
''' </summary>
Public Class ReportsLayoutsAndPrefacturaTests
    Implements IClassFixture(Of FacturakProject)

    Public Sub New(ByVal Project As FacturakProject)
    End Sub

    <Fact>
    Public Sub TheConsecutiveInvoicesReportKeepsItsIdOnASecondRun()
        Dim Reports As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
        Record.Exception(Sub() CLS_BasicReportsBAL.CreateFacturakReports())
        Dim First As Integer = Reports.GetReport(BasicReportsBAL.Name.FacturasConsecutivo).Id
        Record.Exception(Sub() CLS_BasicReportsBAL.CreateFacturakReports())
        Assert.NotEqual(0, First)
        Assert.Equal(First, Reports.GetReport(BasicReportsBAL.Name.FacturasConsecutivo).Id)
    End Sub

    <Fact>
    Public Sub TheForeignPaymentsLayoutIsAFacturakModuleBook()
        Dim Book = New Complementos.CLS_PagosExtranjerosBAL().GetBookStructure("eFacturas").Book
        Assert.True(Book.IsForModule)
        Assert.Equal(LORVAVEX.MINETRA.Satelites.Facturak.ModuleInformation.Facturak, Book.ModuleName)
    End Sub

    <Fact>
    Public Sub AMultiCompanyImportWithOneConnectionSavesNothingAndSaysSo()
        Dim Connections As New CLS_DatabaseConnection()
        Connections.InsertRecord(New CLS_DatabaseConnectionInfo With {.ProgramName = LORVAVEX.MINETRA.Satelites.Facturak.CLS_Common_Values.Satellite_FCFDi_Wizard_Step_1,
                                 .ProgramSectionName = LORVAVEX.MINETRA.Satelites.Facturak.CLS_Common_Values.DatabaseConnection_String, .Server = "127.0.0.1", .Database = "Facturas"})
        Try
            Dim Split As New DataSet()
            For Each Name As String In {"Directos", "Indirectos", "Archivo"}
                Split.Tables.Add(Name)
            Next
            ' A message box the save shows (an empty table: "No hay conceptos ...") is closed and kept.
            Using Closer As New DialogCloser()
                Dim Failure = Record.Exception(Sub() Call New Interfaces.CLS_GalbedexOnQBAL().SavePrefactura(Split, "prefactura.csv"))
                Assert.Equal("No Es posible obtener la configuración de conexion a la base de datos del facturador.", Failure.Message)
                Assert.Empty(Closer.Windows)
            End Using
        Finally
            For Each Info In Connections.GetAll()
                Connections.DeleteRecord(Info.Id)
            Next
        End Try
    End Sub
End Class
