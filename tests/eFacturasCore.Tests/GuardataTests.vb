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

''' <summary>
''' Guardata's XML import of a supplier's invoice (CLS_AdditionalComponentsBAL.FillAdditionalBooks,
''' origin ProveedoresMod19): its concepts become products of that supplier in the products-per-supplier book;
''' gathered for a later save (the overload with the books' datasets), each supplier comes once with all its new products.
''' </summary>
Public Class GuardataSupplierProductsTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub TheInvoiceConceptsAreStoredAsTheSuppliersProducts()
        Dim Xml As String = Path.Combine(Path.GetTempPath(), "efc_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" version=""3.2"" fecha=""2017-03-01T10:00:00"" subTotal=""25.50"" total=""25.50"" tipoDeComprobante=""ingreso"">" &
            "<cfdi:Emisor rfc=""PRO010101AB1"" nombre=""Proveedora del Norte""/><cfdi:Receptor rfc=""REC010101CD2"" nombre=""Receptora""/>" &
            "<cfdi:Conceptos><cfdi:Concepto cantidad=""1"" unidad=""Pieza"" noIdentificacion=""TOR-10"" descripcion=""Tornillo"" valorUnitario=""25.50"" importe=""25.50""/></cfdi:Conceptos>" &
            "</cfdi:Comprobante>")
        Try
            Call New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AdditionalComponentsBAL().FillAdditionalBooks("ProveedoresMod19", Xml, New List(Of Boolean) From {False, False, False, False, True, False})
        Finally
            File.Delete(Xml)
        End Try

        Dim Products = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}.
            FindBy(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = "TOR-10", .RFCProveedor = "PRO010101AB1"})
        Assert.Single(Products)
        Assert.Equal("Tornillo", Products(0).Name)
        Assert.Equal("Proveedora del Norte", Products(0).RazonSocialProveedor)
    End Sub

    <Fact>
    Public Sub TwoInvoicesOfOneSupplierAreGatheredWithAllTheirNewProducts()
        Dim Clients, Suppliers, Workers, Products, SupplierProducts, WorkerProducts As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
        ' The installer's step that gives the book its product columns (CLS_Guardata).
        Call New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}.AltergProductSupplier()
        For Each Concepts As String In {"<cfdi:Concepto ClaveProdServ=""31161700"" NoIdentificacion=""TUE-8"" Cantidad=""1"" ClaveUnidad=""H87"" Unidad=""Pieza"" Descripcion=""Tuerca"" ValorUnitario=""3.00"" Importe=""3.00""/>" &
                                        "<cfdi:Concepto ClaveProdServ=""31161800"" NoIdentificacion=""RON-4"" Cantidad=""1"" ClaveUnidad=""H87"" Unidad=""Pieza"" Descripcion=""Rondana"" ValorUnitario=""1.00"" Importe=""1.00""/>",
                                        "<cfdi:Concepto ClaveProdServ=""31161600"" NoIdentificacion=""CLA-2"" Cantidad=""1"" ClaveUnidad=""H87"" Unidad=""Pieza"" Descripcion=""Clavo"" ValorUnitario=""2.00"" Importe=""2.00""/>" &
                                        "<cfdi:Concepto ClaveProdServ=""31161700"" NoIdentificacion=""TUE-8"" Cantidad=""1"" ClaveUnidad=""H87"" Unidad=""Pieza"" Descripcion=""Tuerca"" ValorUnitario=""3.00"" Importe=""3.00""/>"}
            Dim Xml As String = Path.Combine(Path.GetTempPath(), "efc_" & Guid.NewGuid().ToString("N") & ".xml")
            File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""UTF-8""?>" &
                "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" Version=""3.3"" Fecha=""2018-03-01T10:00:00"" SubTotal=""5.00"" Moneda=""MXN"" Total=""5.00"" TipoDeComprobante=""I"" LugarExpedicion=""64000"">" &
                "<cfdi:Emisor Rfc=""PRO020202EF3"" Nombre=""Ferretera del Sur"" RegimenFiscal=""601""/><cfdi:Receptor Rfc=""REC010101CD2"" Nombre=""Receptora"" UsoCFDI=""G01""/>" &
                "<cfdi:Conceptos>" & Concepts & "</cfdi:Conceptos></cfdi:Comprobante>")
            Try
                Call New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AdditionalComponentsBAL().FillAdditionalBooks("ProveedoresMod19", Xml, Clients, Suppliers, Workers, Products, SupplierProducts, WorkerProducts)
            Finally
                File.Delete(Xml)
            End Try
        Next

        Assert.Equal("PRO020202EF3", Assert.Single(Suppliers.HeaderTable.Rows.Cast(Of DataRow)())("RFC"))
        Assert.Equal({"CLA-2", "RON-4", "TUE-8"}, SupplierProducts.HeaderTable.Rows.Cast(Of DataRow)().Select(Function(Row) CStr(Row("Clave"))).OrderBy(Function(Code) Code))
    End Sub
End Class

''' <summary>
''' Guardata's installer step that gives the additional books their default subsets (CLS_Guardata.SetAlterTables):
''' the suppliers' and the products-per-supplier subsets are made over their books' views, once.
''' </summary>
Public Class GuardataSupplierSubsetsTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub TheSuppliersSubsetsAreMadeOverTheirBooks()
        Dim Suppliers = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AdditionalComponentsBAL.eSupplier().GetOrCreateDefaultSubset()
        Dim Products = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AdditionalComponentsBAL.eProductSupplier().GetOrCreateDefaultSubset()

        Assert.NotNull(Suppliers)
        Assert.True(Suppliers.SourceId > 0)
        Assert.NotNull(Products)
        Assert.Equal("Productos proveedores", Products.Title)
        Assert.True(Products.SourceId > 0)
        Assert.Equal(Products.Id, New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AdditionalComponentsBAL.eProductSupplier().GetOrCreateDefaultSubset().Id)
    End Sub
End Class

''' <summary>
''' Facturak's XML import (CLS_IoXMLBAL, whose Guardata interface fills Guardata's books): its check of a
''' file before the import reads it.
''' </summary>
Public Class GuardataXmlImportTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    ''' <summary>A valid invoice whose issuer's name holds an apostrophe passes the check and is read as written.</summary>
    <Fact>
    Public Sub AnInvoiceWithAnApostropheInANameIsValid()
        Dim Xml As String = Path.Combine(Path.GetTempPath(), "efc_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""3.3"" Fecha=""2018-03-01T10:00:00"" SubTotal=""100.00"" Total=""116.00"" TipoDeComprobante=""I"">" &
            "<cfdi:Emisor Rfc=""AAA010101AAA"" Nombre=""Comercializadora D'Angelo""/><cfdi:Receptor Rfc=""XAXX010101000"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""01010101"" Cantidad=""1"" ClaveUnidad=""H87"" Descripcion=""Producto"" ValorUnitario=""100.00"" Importe=""100.00""/></cfdi:Conceptos>" &
            "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=""1.1"" UUID=""6F1A2B3C-0000-4000-8000-000000000003"" FechaTimbrado=""2018-03-01T10:05:00"" SelloCFD=""A"" NoCertificadoSAT=""20001000000300022323"" SelloSAT=""B""/></cfdi:Complemento>" &
            "</cfdi:Comprobante>")
        Try
            Dim IoXml As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL
            Assert.True(IoXml.IsValid(Xml))
            Assert.Equal("Comercializadora D'Angelo", IoXml.ActualDataSet.Tables("Emisor").Rows(0)("Nombre").ToString())
        Finally
            File.Delete(Xml)
        End Try
    End Sub

    ''' <summary>The foreign-trade complement of an export invoice gives its issuer's CURP and its receiver's tax id, which carry no address.</summary>
    <Fact>
    Public Sub TheForeignTradeIssuerAndReceiverAreRead()
        Dim Xml As String = Path.Combine(Path.GetTempPath(), "efc_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:cce11=""http://www.sat.gob.mx/ComercioExterior11"" Version=""3.3"" Fecha=""2018-03-01T10:00:00"" SubTotal=""100.00"" Total=""100.00"" TipoDeComprobante=""I"">" &
            "<cfdi:Emisor Rfc=""AAA010101AAA"" Nombre=""Exportadora""/><cfdi:Receptor Rfc=""XEXX010101000"" UsoCFDI=""P01""/>" &
            "<cfdi:Complemento><cce11:ComercioExterior Version=""1.1"" TipoOperacion=""2"" Incoterm=""FOB"">" &
            "<cce11:Emisor Curp=""AAAA010101HDFRRN09""/><cce11:Receptor NumRegIdTrib=""123456789""/></cce11:ComercioExterior></cfdi:Complemento>" &
            "</cfdi:Comprobante>")
        Try
            Dim ComercioExterior = New LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gMaestraDAL().GetComercioExterior(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(Xml))
            Assert.Equal("AAAA010101HDFRRN09", ComercioExterior(0).Emisor.Curp)
            Assert.Equal("123456789", ComercioExterior(0).Receptor.NumRegIdTrib)
        Finally
            File.Delete(Xml)
        End Try
    End Sub
End Class

''' <summary>
''' Guardata's list of the vouchers stamped between two dates (CLS_gMaestraDAL.GetEntityObjectsbyFechas2), with the origins
''' written as its business layer and AuditaNET's window pass them (unquoted, comma-separated): only those origins are listed.
''' </summary>
Public Class GuardataDateListTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub OnlyTheVouchersOfTheOriginAskedForAreListed()
        Dim Fields As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames
        For Each Voucher As String() In {New String() {"6F1A2B3C-0000-4000-8000-000000000651", "Clientes"}, New String() {"6F1A2B3C-0000-4000-8000-000000000652", "Recibos de Nómina"}}
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gMaestraDAL.m_BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(Fields.uuid, Voucher(0)),
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(Fields.Origen, Voucher(1)),
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(Fields.FechaTimbrado, New Date(2018, 3, 5), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date)})
        Next

        Dim Listed = New LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gMaestraDAL().GetEntityObjectsbyFechas2(New Date(2017, 12, 1), New Date(2018, 3, 31), Fields, "Recibos de Nómina")

        Assert.Equal("6F1A2B3C-0000-4000-8000-000000000652", Assert.Single(Listed).uuid)
    End Sub
End Class

''' <summary>
''' Guardata's groupings (CLS_AgrupacionesBAL.Save), as its print-format window saves them: each through a new
''' instance that has read nothing before, first the new grouping and then its print format.
''' </summary>
Public Class GuardataGroupingsTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub AGroupingAndItsPrintFormatAreStored()
        Dim Grouping As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo With {.Nombre = "Viaticos", .Origen = "Clientes", .TipoComprobante = "Ingreso"}
        Grouping.Id = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL().Save(Grouping)
        Grouping.PrintFormaName = "Viaticos.rpt"
        Call New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL().Save(Grouping)

        Dim Stored = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL().GetEntityObjects(Grouping.Id)
        Assert.NotNull(Stored)
        Assert.Equal("Viaticos", Stored.Nombre)
        Assert.Equal("Viaticos.rpt", Stored.PrintFormaName)
    End Sub
End Class

''' <summary>
''' gMaestra's documents as AuditaNET's windows read them: the month's list (CLS_gMaestraBAL.GetDTbyMesAño,
''' the balances window), the month's documents of the origins asked for, the cancelled left out when so asked;
''' a document's cancellation receipt (GetAcuseCancelado), none for a document never cancelled.
''' </summary>
Public Class GuardataMasterBookTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub TheMonthsDocumentsAreListedWithoutTheCancelled()
        Dim Table As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestra")
        For Each Document In {(91, "6F1A2B3C-0000-4000-8000-000000000091", 0), (92, "6F1A2B3C-0000-4000-8000-000000000092", 1)}
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, Mes, Anio, Origen, TipoComprobante, UUID, Cancelado) VALUES ({1}, {1}, 'Marzo', 2018, 'Clientes', 'I', '{2}', {3})",
                                                                               Table, Document.Item1, Document.Item2, Document.Item3), [GLOBAL].CONFIG.SystemConnectionString)
        Next

        Dim Listed As DataTable = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL().GetDTbyMesAño("Marzo", 2018, False, New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames(), "'Clientes'")

        Assert.Equal("6F1A2B3C-0000-4000-8000-000000000091", CStr(Assert.Single(Listed.Rows.Cast(Of DataRow)())("uuid")))
    End Sub

    <Fact>
    Public Sub ADocumentNeverCancelledHasNoCancellationReceipt()
        Dim Table As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestra")
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, UUID) VALUES (93, 93, '6F1A2B3C-0000-4000-8000-000000000093')", Table), [GLOBAL].CONFIG.SystemConnectionString)

        Assert.Equal(String.Empty, New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL().GetAcuseCancelado("6F1A2B3C-0000-4000-8000-000000000093"))
    End Sub
End Class

''' <summary>
''' The status of an invoice in Guardata's books after a cancellation (CLS_gMaestraBAL.ActualizarFechaCambioEstatus,
''' as CLS_CancelacionCFDI.CancelarEnGuardata calls it): the record keeps the date of the change.
''' </summary>
Public Class GuardataStatusTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub ACancelledInvoiceKeepsTheDateOfTheChange()
        Dim Table As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestra")
        Using Connection As New SqlClient.SqlConnection([GLOBAL].CONFIG.SystemConnectionString),
              Insert As New SqlClient.SqlCommand("INSERT INTO " & Table & " (Num_Doc, UUID, Cancelado, IsValid) VALUES (@Id, 'A1', 0, 1)", Connection),
              Read As New SqlClient.SqlCommand("SELECT FechaCambioEstatus FROM " & Table & " WHERE Num_Doc = @Id", Connection)
            Insert.Parameters.AddWithValue("@Id", 9)
            Read.Parameters.AddWithValue("@Id", 9)
            Connection.Open()
            Insert.ExecuteNonQuery()

            Call New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL().ActualizarFechaCambioEstatus(New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo With {.ID = 9, .Cancelado = True, .Informacion = "Cancelado", .IsValid = True})

            Assert.Equal(DateTime.Today, Assert.IsType(Of DateTime)(Read.ExecuteScalar()).Date)
        End Using
    End Sub
End Class
