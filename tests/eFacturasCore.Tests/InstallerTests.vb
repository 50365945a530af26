''' <summary>eFacturas' installer on a new project.</summary>
Public Class InstallerTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    <Fact>
    Public Sub TheInstallerCreatesItsBooksOnce()
        Assert.True(Project.InstallerResults(0) > 0)
        Assert.Equal(0, Project.InstallerResults(1))
        For Each Book In {"__STRUCTURE_EMISOR_FACTURAK3.3_SERIES__", "ConfiguracionCertificados", "eFact_GralConfig", "eFactCancelacion"}
            Assert.Equal(1, CInt(Project.Scalar("SELECT COUNT(*) FROM CONF_BLOQ WHERE [Name] = '" & Book & "'")))
        Next
        ' The series' query of the operations' book check reads the series book's header.
        Assert.Empty(New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_SerieDAO().GetSeriesComprobantes())
    End Sub

    <Fact>
    Public Sub TheEmissionBookCheckAddsItsColumnsAndFieldsOnce()
        For Run As Integer = 1 To 2
            Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().VerifyComprobanteBook()
        Next
        Dim Table As String = CStr(Project.Scalar("SELECT HeaderTableName FROM CONF_BLOQ WHERE [Name] = 'eFact_Cfds'"))
        If String.IsNullOrEmpty(Table) Then Table = "T_" & CStr(Project.Scalar("SELECT Id FROM CONF_BLOQ WHERE [Name] = 'eFact_Cfds'"))
        Dim Columns As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM [" & Table & "] WHERE 1 = 2", Project.ConnectionString)
        For Each Column In {"Serie", "Comprobante", "PuntoEmision", "Notas", "NumOrdenColegio"}
            Assert.True(Columns.Columns.Contains(Column), Column)
        Next
        Dim Template As Object = Project.Scalar("SELECT TemplateId FROM CONF_BLOQ WHERE [Name] = 'eFact_Cfds'")
        Assert.Equal(1, CInt(Project.Scalar("SELECT COUNT(*) FROM DOC_GRL01 WHERE Nombre = 'Comprobante' AND Cve_Doc = " & CInt(Template))))
        Assert.Equal(1, CInt(Project.Scalar("SELECT COUNT(*) FROM sysobjects WHERE name = '" & Table & "_basic'")))
    End Sub

    <Fact>
    Public Sub TheReceiptTypesStepAddsTheBooksColumnsAndWritesTheDefaultTypesOnce()
        ' As the installers call it, twice. (It stops later, at the payment receipt's report attachment: see the README.)
        For Run As Integer = 1 To 2
            Dim Stop_ = Record.Exception(Sub() Call New LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoComprobanteBAL().AlterTableFieldReport())
            If Stop_ IsNot Nothing Then Assert.StartsWith("Ocurrio un error al Verificar los Tipos de Comprobante", Stop_.Message)
        Next
        Dim Types = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoComprobanteBAL().GetTiposComprobante()
        Assert.Equal(1, Types.FindAll(Function(t) t.Descripcion = "Factura").Count)
        Assert.True(Types.Find(Function(t) t.Descripcion = "Retencion").IsRetencion)
        Assert.True(Types.Find(Function(t) t.Descripcion = "Recibos de Pago").Id > 0)
    End Sub
End Class
