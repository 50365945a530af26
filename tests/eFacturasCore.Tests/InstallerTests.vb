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
    Public Sub TheOldVersionsStepLeavesTheClientsOptionOfANewerEstuderAlone()
        ' Estuder 3.6.10.0, newer than the 3.6.6.3 the step is for, and the option that opens eFacturas' clients.
        Dim Estuder As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString
        Dim Installed As String = CStr(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar("SELECT EstuderVersion FROM PRODUCT_INFO", Estuder))
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("UPDATE PRODUCT_INFO SET EstuderVersion = '3.6.10.0'", Estuder)
        Dim Menus As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU()
        Menus.CreateMenuOption(Menus.CreateMenuItem(0, "Clientes", "", "eFacturas"), "Clientes", "", "EXE", "eFacturas.exe", "&USR &PASS BA", Nothing, "", "eFacturas")
        Try
            Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion().UpdateOldVersionSteps()
            Assert.Single(New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE().FindBy(New LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo With {.FileFullPath = "eFacturas.exe", .Parameters = "&USR &PASS BA"}, False))
        Finally
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("UPDATE PRODUCT_INFO SET EstuderVersion = '" & Installed & "'", Estuder)
        End Try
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

    <Fact>
    Public Sub TheProductKeysHelpStepPassesASeriesWhoseBookIsGone()
        ' The CFDI 3.3 update (CLS_CFDIMaster.ActualizarBooksCFDI33) makes the catalogue's book, then links its help to every series' book.
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion().VerifyStruct(New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure) From {
            New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIClaveProdServBAL().GetBookStructure("eFacturas")}, Nothing)
        Dim Series As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Project.ConnectionString}.GetHeaderTableName("__STRUCTURE_EMISOR_FACTURAK3.3_SERIES__")
        Project.Scalar(String.Format("INSERT INTO [{0}] (Num_Doc, SERIE, BOOKID) VALUES (900, 'ZZ', 99999)", Series))
        Try
            Assert.Null(Record.Exception(Sub() Call New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIClaveProdServBAL().GetOrCreateClaveProdServAyudaDET()))
        Finally
            Project.Scalar(String.Format("DELETE FROM [{0}] WHERE Num_Doc = 900", Series))
        End Try
    End Sub

    <Fact>
    Public Sub ThePaymentsWizardsPrintFormatIsStoredOnce()
        ' The installer's step for the payments' reception wizard, after its print templates' columns step, run twice:
        ' the second run finds the first's template.
        Call New LORVAVEX.MINETRA.Satelites.Facturak.CLS_PrintTemplateBAL().AlterTableFieldTemplate()
        Dim Payments As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
        Dim Id As Integer = Payments.GetOrCreateDefaultFormatPrint()
        Assert.True(Id > 0)
        Assert.Equal(Id, Payments.GetOrCreateDefaultFormatPrint())
    End Sub

    <Fact>
    Public Sub TheFormsSearchMethodIsReadFromItsDefaultRecord()
        ' The forms' configuration book of ValidaNET's installer, with the search method record its default values hold (by year and month, 0).
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion().VerifyStruct(New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure) From {
            New LORVAVEX.MINETRA.Satelites.Facturak.CLS_Configurar_Formulario_BAL().GetConf_FormularioBookStructure("ValidaNET")}, Nothing)
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(LORVAVEX.MINETRA.Satelites.Facturak.CLS_Configurar_Formulario_BAL.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Componente", "0", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String),
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Formulario", "SearchMothXYear", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String),
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Tipo", "ActualMEtodoBusqueda", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String),
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", 1, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Booleano)})
        Assert.Equal("0", New LORVAVEX.MINETRA.Satelites.Facturak.CLS_Configurar_Formulario_BAL().MetodoBusquedaActual("SearchMothXYear"))
    End Sub
End Class

''' <summary>
''' eFacturas' installer (CLS_eFacturacion) run whole on a new project: it changes the addendas' XML column, seeds
''' the notaries' property types, writes the collection statuses and the clients' accounts, and stops at the basic
''' reports' procedures, whose names are hidden (see README).
''' </summary>
Public Class WholeInstallerTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    <Fact>
    Public Sub TheInstallerRunsOnToTheBasicReportsProcedures()
        ' A client with a key and no ledger account yet: the clients' accounts step gives it its key as account.
        Call New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client().Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = "AAA010101AAA", .RazonSocial = "CLIENTE", .ClaveCliente = "C-0001"})
        Dim Stop_ = Record.Exception(Sub() Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion().ExecuteAssemblyBookStructure())
        ' The basic reports' procedure step has its procedure name, actions and message empty in the first commit.
        Assert.Equal("CLS_eFacturacion.ExecuteAssemblyBookStructure: ", Stop_.Message)
        Dim Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Project.ConnectionString}
        Assert.Equal("C-0001", CStr(Project.Scalar(String.Format("SELECT [CveCtaContable] FROM [{0}] WHERE [ClaveCliente] = 'C-0001'", Maestra.GetHeaderTableName("eClient")))))
        Using Connection As New Data.SqlClient.SqlConnection(Project.ConnectionString),
              XmlColumn As New Data.SqlClient.SqlCommand("SELECT DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @Table AND COLUMN_NAME = @Column", Connection)
            XmlColumn.Parameters.AddWithValue("@Table", Maestra.GetHeaderTableName(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_AddendaDAO.BookName))
            XmlColumn.Parameters.AddWithValue("@Column", LORVAVEX.MINETRA.Satelites.Facturak.BookDomainsIn.CAMPO_ADDENDAARCHIVOXML)
            Connection.Open()
            Assert.Equal("text", Convert.ToString(XmlColumn.ExecuteScalar()), ignoreCase:=True)
        End Using
        Assert.Equal(5, CInt(Project.Scalar(String.Format("SELECT COUNT([Id Inmueble]) FROM [{0}]", Maestra.GetHeaderTableName(New LORVAVEX.MINETRA.Satelites.Facturak.TipoInmuebleEnajenante().m_BookName)))))
        Assert.NotEqual(0, CInt(Project.Scalar(String.Format("SELECT COUNT([Name]) FROM [{0}]", Maestra.GetHeaderTableName(LORVAVEX.MINETRA.Satelites.Facturak.CLS_EstatusCobranzaDAL.m_BookNamePrefix)))))
    End Sub
End Class
