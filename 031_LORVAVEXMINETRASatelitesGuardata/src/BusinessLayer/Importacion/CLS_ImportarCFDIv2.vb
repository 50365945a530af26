' Imports CFDI XML files into SQL Server tables described by a field-mapping configuration, one
' package of files at a time. StartImport groups file paths into packages and passes them to
' ProcessImportXML. For each package, LoaderDataSet parses the XML into a DataSet,
' SetCamposHomologados stamps book key and creation date columns, and ImportBulk writes everything
' in one transaction: it optionally deletes rows whose UUIDs already exist, renumbers local
' NUM_DOC and foreign keys with database folios in SetIds, and bulk-copies each table. Catalog
' rows gathered by the loader are then loaded through ImportBooksAdicionales, and each package's
' master, log and summary tables are merged into the public result tables.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Threading.Tasks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Importacion
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper

Namespace BusinessLayer.Importacion

    ''' <summary>
    ''' Holds the configuration read at construction and result tables that accumulate across
    ''' imports, so one instance carries state from one StartImport call to the next.
    ''' </summary>
    Public Class CLS_ImportarCFDIv2


        ''' <summary>
        ''' Used only on the overwrite path in ImportBulk, to create, delete from and drop the
        ''' temporary UUID table on the import transaction.
        ''' </summary>
        Dim gMaestraBAL As CLS_gMaestraBAL = New CLS_gMaestraBAL()

        Dim ImpProductosBAL As CLS_ImpuestoProducto_BAL = New CLS_ImpuestoProducto_BAL()


        ''' <summary>
        ''' Supplies the header table name of the gMaestra book, which ProcessImportXML hands to the
        ''' loader for its UUID lookup.
        ''' </summary>
        Private _MaestraDAL As eBOOK.DataLayer.CLS_MAESTRA
        ''' <summary>
        ''' Progress object shared with LoaderDataSet in every package through ImportMessage;
        ''' StartImport and ImportBulk also update its Title and Total.
        ''' </summary>
        Public Property Message As ImportCore.Import.ImportMessagesDto = New ImportCore.Import.ImportMessagesDto()
        Private ConfGeneralBAL As CLS_GeneralConfigBAL
        ''' <summary>
        ''' General configuration read once in the constructor; it supplies the auto-import flags,
        ''' error folder and date type passed to the loader, and the fuel statement switch checked
        ''' in SetIds.
        ''' </summary>
        Private _ConfGeneralInfo As CLS_GeneralConfigInfo


        Private ReadOnly _CompaniaBAL As eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        ''' <summary>
        ''' Company data read once; its Rfc is passed to the loader settings as RFCCompany.
        ''' </summary>
        Private ReadOnly _CompaniaInfo As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        Private ReadOnly _AgrupacionesBAL As CLS_AgrupacionesBAL
        ''' <summary>
        ''' Default groupings loaded once in the constructor and converted by GetAgrupaciones for
        ''' the loader settings.
        ''' </summary>
        Private ReadOnly _Agrupaciones As List(Of CLS_AgrupacionesInfo)
        Private LIMIT_XML As Int64 = 1000
        ''' <summary>
        ''' Size threshold in bytes used by StartImport(FileInfo()): a package is closed once the
        ''' cumulative length of its files reaches this value.
        ''' </summary>
        Private LIMIT_XML_MB As Int64 = 10485760
        Private _ConfigFields_BAL As CLS_FieldsImport_BAL
        ''' <summary>
        ''' Field-mapping rows for the "Guardata" product, loaded once. Each row links a source
        ''' table name (BookOrigen) to a destination book (BookDestino), its internal table
        ''' (BookDestinoInterno) and its column mappings (Detalle); the list order also sets the
        ''' order in which SetIds renumbers tables.
        ''' </summary>
        Private _ConfigFields As List(Of CLS_FieldsImport_Info)
        ''' <summary>
        ''' Resolves the destination book whose Id SetCamposHomologados writes into CVE_BLOQ.
        ''' </summary>
        Private _BookBAL As eBOOK.BusinessLayer.CLS_Book
        Dim ConnectionString As String
        ''' <summary>
        ''' When True, SetIds leaves EstadoDeCuentaCombustible rows with their local numbers even if
        ''' the general configuration enables that book.
        ''' </summary>
        Public Property IsNullEstadoDeCuentaCombustible As Boolean

        ''' <summary>
        ''' Folio source for SetIds (GetFolioOnly, GetNextId) and ImportBulk (GetFolio); each call
        ''' receives the import transaction's connection and transaction.
        ''' </summary>
        Private _gMaestraDAL As CLS_gMaestraDAL

        ''' <summary>
        ''' UUIDs the loader reports as already existing for the current package; replaced at the
        ''' start of each package and read by ImportBulk only when overwriting.
        ''' </summary>
        Private dtUUIDsExistentes As DataTable = New DataTable()
        ''' <summary>
        ''' These three tables accumulate across packages and across calls on this instance; nothing
        ''' in the class clears dtMaestra, dtBitacora or dtResumen, so repeated imports append to
        ''' them.
        ''' </summary>
        Public dtMaestra As DataTable = New DataTable()
        Public dtBitacora As DataTable = New DataTable()
        Public dtResumen As DataTable = New DataTable()

        ''' <summary>
        ''' Decides whether InitResume creates dtResume and whether package summaries are merged
        ''' into it; it has to be set before StartImport is called.
        ''' </summary>
        Private _ActiveResumen As Boolean = False

        Public Property ActiveResume As Boolean
            Get
                Return _ActiveResumen
            End Get
            Set(value As Boolean)
                _ActiveResumen = value
            End Set
        End Property

        ''' <summary>
        ''' Summary table returned by GetResumenImport; it stays Nothing unless ActiveResume was
        ''' True when an import started.
        ''' </summary>
        Private Property dtResume As DataTable


#Region "ImportXMLS"


        ''' <summary>
        ''' Every data-layer object receives the same connection string, and an empty or whitespace
        ''' argument falls back to the system connection. The general configuration, field mappings,
        ''' company data and groupings are read here once, so database changes made after
        ''' construction are not seen by this instance. _CompaniaBAL and _AgrupacionesBAL are
        ''' created without a connection string.
        ''' </summary>
        Sub New(Optional ConnectionString As String = "")
            Me.ConnectionString = If(String.IsNullOrWhiteSpace(ConnectionString), LORVAVEX.EVRERA.GLOBAL.[CONFIG].SystemConnectionString, ConnectionString)
            _MaestraDAL = New eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = Me.ConnectionString
            }
            _gMaestraDAL = New CLS_gMaestraDAL() With {
                .ConnectionString = Me.ConnectionString
            }
            ConfGeneralBAL = New CLS_GeneralConfigBAL() With {
                .ConnectionString = Me.ConnectionString
            }
            _ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfig()
            _ConfigFields_BAL = New CLS_FieldsImport_BAL("") With {
                .ConnectionString = Me.ConnectionString
            }
            _ConfigFields = _ConfigFields_BAL.GetFieldsByProduct("Guardata")
            _BookBAL = New eBOOK.BusinessLayer.CLS_Book With {
                .ConnectionString = Me.ConnectionString
            }
            _CompaniaBAL = New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
            _CompaniaInfo = _CompaniaBAL.GetCompaniaInfo()
            _AgrupacionesBAL = New CLS_AgrupacionesBAL()
            _Agrupaciones = _AgrupacionesBAL.GetAgreupacionesDefault()
        End Sub

        ''' <summary>
        ''' Treats the whole list as one package, so no size-based splitting happens on this path.
        ''' </summary>
        Public Function StartImport(OverWrite As Boolean, files As List(Of String)) As String

            Dim ListFiles = New List(Of List(Of String))()
            ListFiles.Add(files)

            Return ProcessImportXML(OverWrite, ListFiles)
        End Function

        ''' <summary>
        ''' Splits the files into packages by cumulative size and imports them. Example: with files
        ''' of 4,000,000 bytes each, the total before the 4th file is 12,000,000, which reaches the
        ''' threshold, so the package of 3 is closed and a new one starts. Any exception is returned
        ''' as text prefixed with "StartImport:" rather than thrown.
        ''' </summary>
        Public Function StartImport(OverWrite As Boolean, files As IO.FileInfo()) As String
            Try
                Dim CountFilesPackage As Integer = 0
                Dim CounterFiles As Integer = 0
                Dim LenthFiles As Integer = files.Length
                Dim ListTotalFiles = New List(Of List(Of String))()
                Dim ListFiles = New List(Of String)()
                Message.Title = "Leyendo información del directorio..."
                Message.Total = LenthFiles
                Dim _rest As Integer = 0

                Dim totalSize As Long = 0
                For Each file As IO.FileInfo In files

                    ' The check runs before a file is added, so the file that pushes the total
                    ' past the threshold stays in the current package; a package can exceed the
                    ' threshold by up to one file.
                    If totalSize >= LIMIT_XML_MB Then
                        ListTotalFiles.Add(ListFiles)
                        ListFiles = New List(Of String)

                        CountFilesPackage = 0
                        totalSize = 0
                        _rest = LenthFiles - CounterFiles
                        If _rest < LIMIT_XML Then

                            LIMIT_XML = _rest

                        End If

                    End If

                    ListFiles.Add(file.FullName.Trim)
                    CountFilesPackage += 1
                    CounterFiles += 1
                    totalSize += file.Length

                    ' The last package is added only here, when the final file is counted; an
                    ' empty array produces no packages, and ProcessImportXML then returns an empty
                    ' string.
                    If LenthFiles = CounterFiles Then
                        ListTotalFiles.Add(ListFiles)
                    End If
                Next

                Return ProcessImportXML(OverWrite, ListTotalFiles)

            Catch ex As Exception
                Return String.Format("StartImport: {0}", ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' Converts the configured groupings into the loader's DTO. A Nothing or empty list gives
        ''' an empty list, because the null-conditional count yields Nothing and the If condition is
        ''' then False.
        ''' </summary>
        Private Function GetAgrupaciones() As List(Of ImportCore.Import.AroupingsDto)
            Dim GroupingsDto = New List(Of ImportCore.Import.AroupingsDto)()
            If _Agrupaciones?.Count > 0 Then
                For Each grouping In _Agrupaciones
                    Dim AgrupacionDto = New ImportCore.Import.AroupingsDto() With {.Id = grouping.Id, .Name = grouping.Nombre, .Source = grouping.Origen, .TypeCFDI = grouping.TipoComprobante}
                    GroupingsDto.Add(AgrupacionDto)
                Next
            End If

            Return GroupingsDto

        End Function

        ''' <summary>
        ''' Runs the packages one after another: each is started on a task and waited for at once,
        ''' so packages never overlap. A failing package is recorded in the returned text and the
        ''' loop moves on to the next one, while packages already committed by ImportBulk stay in
        ''' the database. Error messages are concatenated without separators.
        ''' </summary>
        Private Function ProcessImportXML(OverWrite As Boolean, listFilesToImport As List(Of List(Of String))) As String

            InitResume()
            Dim msError As String = String.Empty
            ' One loader instance serves all packages; InitConfig is called on it before each
            ' Load.
            Dim LoaderDataSet = New ImportCore.Loader.LoaderDataSet(ConnectionString)
            Dim counterPackage As Integer = 0

            ' ImportType and SolicitudId are 0 and KeepFiles is True for every import; the user
            ' login and company RFC are taken at call time.
            LoaderDataSet.SetConfigImport(New ImportCore.Loader.LoaderSettingsDto() With {.ImportType = 0, .Overwrite = OverWrite, .IdSolicitud = "0", .Clients = _ConfGeneralInfo.AutoImportClient, .Suppliers = _ConfGeneralInfo.AutoImportSupplier, .Employees = _ConfGeneralInfo.AutoImportTrabajador, .Products = _ConfGeneralInfo.AutoImportProducts, .ProductSuppliers = _ConfGeneralInfo.AutoImportSupplierProducts, .ProductEmployees = _ConfGeneralInfo.AutoImportTrabajadorProducts, .SolicitudId = 0, .KeepFiles = True, .FolderErrorsDefault = _ConfGeneralInfo.ImportErrorPath, .TipoFecha = _ConfGeneralInfo.TipoFecha, .RFCCompany = _CompaniaInfo.Rfc, .Aroupings = GetAgrupaciones(), .User = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login})

            ' Tells the loader to look up existing UUIDs in the gMaestra header table, which is
            ' how dtUUIDsExistentes gets filled.
            Dim GmaestraBook As String = _MaestraDAL.GetHeaderTableName("gMaestra")
            LoaderDataSet.SetLoaderQuery(ConnectionString, GmaestraBook, "UUID")

            For Each filesToPacked As List(Of String) In listFilesToImport

                Try

                    ' The returned DataSet holds only the log, master and summary tables, created
                    ' from their schemas and filled by merging the loaded tables after they have
                    ' been written.
                    Dim task As Task(Of Data.DataSet) = Task(Of Data.DataSet).Factory.StartNew(Function()
                                                                                                   Dim dsReturn As DataSet = New DataSet()
                                                                                                   dsReturn.Tables.Add(ImportCore.Import.TablesSchemas.gBitacora())
                                                                                                   dsReturn.Tables.Add(ImportCore.Import.TablesSchemas.gMaestra())
                                                                                                   dsReturn.Tables.Add(ImportCore.Import.TablesSchemas.ResumenImport())

                                                                                                   LoaderDataSet.ImportMessage = Message
                                                                                                   LoaderDataSet.InitConfig()

                                                                                                   ' From the second package on, Counter is set to the
                                                                                                   ' row count of the previous package; a previous
                                                                                                   ' package of 3 files gives Counter 3.
                                                                                                   If (counterPackage > 0) Then
                                                                                                       LoaderDataSet.Counter = listFilesToImport(counterPackage - 1).Count
                                                                                                   End If

                                                                                                   Dim dataSet As System.Data.DataSet = LoaderDataSet.Load(filesToPacked)

                                                                                                   ' Reset before the loader's value is read, so a
                                                                                                   ' package without existing UUIDs never reuses the
                                                                                                   ' previous package's list in ImportBulk.
                                                                                                   dtUUIDsExistentes = New DataTable()
                                                                                                   If (Not LoaderDataSet.dtUUIDsExistentes Is Nothing) Then
                                                                                                       dtUUIDsExistentes = LoaderDataSet.dtUUIDsExistentes
                                                                                                   End If

                                                                                                   ' Columns are stamped before ImportBulk renumbers
                                                                                                   ' and writes. ImportBulk throws on failure, which
                                                                                                   ' skips the merge and the additional books for this
                                                                                                   ' package.
                                                                                                   SetCamposHomologados(dataSet)
                                                                                                   ImportBulk(dataSet, OverWrite, ConnectionString)


                                                                                                   Dim dtResume As DataTable = dataSet.Tables("ResumeImport")
                                                                                                   Dim dtMaster As DataTable = dataSet.Tables("gMaestra")
                                                                                                   Dim dtBitacora As DataTable = dataSet.Tables("gBitacora")
                                                                                                   dsReturn.Tables("ResumeImport").Merge(dtResume)
                                                                                                   dsReturn.Tables("gMaestra").Merge(dtMaster)
                                                                                                   dsReturn.Tables("gBitacora").Merge(dtBitacora)


                                                                                                   ' Catalog rows are loaded after the main transaction
                                                                                                   ' has committed and on their own connections, so
                                                                                                   ' their errors are appended to msError but do not
                                                                                                   ' undo the package.
                                                                                                   Dim msAditionals As String = ImportBooksAdicionales(LoaderDataSet.GetDsAditionals(), Me.ConnectionString)
                                                                                                   If Not String.IsNullOrEmpty(msAditionals) Then msError &= msAditionals

                                                                                                   Return dsReturn
                                                                                               End Function)

                    ' Wait rethrows a failure inside the task wrapped in an AggregateException,
                    ' which the Catch below turns into text.
                    task.Wait()
                    Threading.Thread.Sleep(1)

                    ' When the summary is active it is merged twice: into dtResume for
                    ' GetResumenImport and, whatever the flag, into dtResumen below.
                    If _ActiveResumen Then
                        If Not (task.Result Is Nothing) AndAlso task.Result.Tables.Contains("ResumeImport") AndAlso task.Result.Tables("ResumeImport").Rows.Count > 0 Then
                            dtResume.Merge(task.Result.Tables("ResumeImport"))
                        End If
                    End If
                    If Not (task.Result Is Nothing) AndAlso task.Result.Tables.Contains("gMaestra") AndAlso task.Result.Tables("gMaestra").Rows.Count > 0 Then
                        dtMaestra.Merge(task.Result.Tables("gMaestra"))
                    End If
                    If Not (task.Result Is Nothing) AndAlso task.Result.Tables.Contains("gBitacora") AndAlso task.Result.Tables("gBitacora").Rows.Count > 0 Then
                        dtBitacora.Merge(task.Result.Tables("gBitacora"))
                    End If
                    If Not (task.Result Is Nothing) AndAlso task.Result.Tables.Contains("ResumeImport") AndAlso task.Result.Tables("ResumeImport").Rows.Count > 0 Then
                        dtResumen.Merge(task.Result.Tables("ResumeImport"))
                    End If
                    GC.Collect()

                Catch ex As System.Exception
                    msError &= ex.Message
                    Console.WriteLine(ex.Message)
                End Try

            Next

            Return msError

        End Function


        ''' <summary>
        ''' Replaces the loader's local numbering with database folios. For each configured table
        ''' with rows, it reads the destination book's next folio and subtracts one, so local number
        ''' 1 receives that folio; the base is added to NUM_DOC, and foreign-key columns receive
        ''' their parent table's base. Example: GetFolioOnly returns 501, so the base is 500, local
        ''' NUM_DOC 1 and 3 become 501 and 503, and a child's IdgMaestra 3 becomes 503. Parent bases
        ''' start at 0 and are set only when their own case runs, so _ConfigFields must list parents
        ''' before children. Throws when no field mapping was loaded.
        ''' </summary>
        Private Sub SetIds(dataToImport As System.Data.DataSet, ByRef connection As SqlConnection, ByRef transacConnection As SqlTransaction)
            If _ConfigFields Is Nothing Then
                Throw New Exception(String.Format("No se a configurado el book de equivalencia de campo [{0}]", "gFieldsImport"))
            End If

            Dim NewIdImport As Integer = 0
            Dim NewIdValeEnc As Integer = 0
            Dim NewIdValeDet As Integer = 0
            Dim NewIdImpProducto As Integer = 0
            Dim NewIdTrasladoProducto As Integer = 0
            Dim NewIdRetencionProducto As Integer = 0
            Dim NewIdTrasladoGeneral As Integer = 0
            Dim NewIdRetencionGeneral As Integer = 0
            Dim NewIdJobsCost As Integer = 0
            Dim NewIdEstadoDeCta As Integer = 0


            Dim IdComplementoEnc As Integer = 0
            Dim NewComplementoPagosDoctoRelacionado As Integer = 0
            Dim NewComplementosPagosImpuestos As Integer = 0


            Dim NewComplementoPagosTraslado As Integer = 0
            Dim NewComplementoPagosRetencion As Integer = 0
            Dim NewComplementoPagosTotales As Integer = 0
            Dim NewRecibosPagos As Integer = 0

            Dim NewImpuestosLocales As Integer = 0
            Dim NewImpuestosTrasladosLocales As Integer = 0
            Dim NewImpuestosRetencionesLocales As Integer = 0

            Dim NewID_OrdenDeCompraAddenda As Integer = 0

            Dim NewAttributesCFDI As Integer = 0
            Dim NewExternalTrade As Integer = 0
            Dim NewGoodsExtedeDescription As Integer = 0
            Dim NewAttributesGoodsExterneDescription As Integer = 0
            Dim NewTRelation As Integer = 0
            Dim NewIdRelation As Integer = 0


            Dim NewDespensaENC As Integer = 0
            Dim NewDespensaDET As Integer = 0
            Dim NewEdoCtaCombustible As Integer = 0
            Dim NewACuentaTerceros As Integer = 0

            For Each config As CLS_FieldsImport_Info In Me._ConfigFields
                Dim DataTable As DataTable = dataToImport.Tables(config.BookOrigen)
                ' Missing or empty tables are skipped, which leaves their base variable at 0 for
                ' any later child case.
                If DataTable Is Nothing OrElse DataTable.Rows.Count <= 0 Then Continue For

                Select Case config.BookOrigen
                    Case "gMaestra"

                        NewIdImport = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewIdImport -= 1

                        For Each row As DataRow In dataToImport.Tables("gMaestra").Rows

                            ' Convert.ToInt32 on the text value throws for an empty or non-numeric
                            ' NUM_DOC, which rolls back the whole package in ImportBulk.
                            row("NUM_DOC") = NewIdImport + System.Convert.ToInt32(row("NUM_DOC").ToString)
                        Next

                    Case "gComprobanteENC"


                        NewIdValeEnc = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewIdValeEnc -= 1

                        For Each row As DataRow In dataToImport.Tables("gComprobanteENC").Rows
                            row("NUM_DOC") = NewIdValeEnc + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("IdgMaestra") = NewIdImport + System.Convert.ToInt32(row("IdgMaestra").ToString)
                        Next
                    Case "gComprobanteDET"

                        ' GetNextId reads from the detail table, but rows are shifted by the
                        ' header base NewIdValeEnc, so each detail's NUM_DOC lands on its header's
                        ' number; this depends on gComprobanteENC being handled first.
                        NewIdValeDet = _gMaestraDAL.GetNextId(New eBOOK.DataLayer.CLS_MAESTRA().GetDetailTableName(config.BookDestino), connection, transacConnection)
                        NewIdValeDet -= 1
                        For Each row As DataRow In dataToImport.Tables("gComprobanteDET").Rows
                            row("NUM_DOC") = NewIdValeEnc + System.Convert.ToInt32(row("NUM_DOC").ToString)
                        Next

                    Case "ImpuestoProducto"

                        NewIdImpProducto = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewIdImpProducto -= 1

                        For Each row As DataRow In dataToImport.Tables("ImpuestoProducto").Rows
                            row("NUM_DOC") = NewIdImpProducto + System.Convert.ToInt32(row("NUM_DOC").ToString)
                        Next

                    Case "ImpuestosTraslados"

                        NewIdTrasladoProducto = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewIdTrasladoProducto -= 1

                        For Each row As DataRow In dataToImport.Tables("ImpuestosTraslados").Rows
                            row("NUM_DOC") = NewIdTrasladoProducto + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' IdComprobante refers to the master row, so it is shifted by
                            ' NewIdImport rather than by a voucher header base.
                            row("IdComprobante") = NewIdImport + System.Convert.ToInt32(row("IdComprobante").ToString)
                        Next
                    Case "ImpuestosRetenciones"

                        NewIdRetencionProducto = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewIdRetencionProducto -= 1

                        For Each row As DataRow In dataToImport.Tables("ImpuestosRetenciones").Rows
                            row("NUM_DOC") = NewIdRetencionProducto + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("IdComprobante") = NewIdImport + System.Convert.ToInt32(row("IdComprobante").ToString)
                        Next

                    Case "ComplementosPagosPago"


                        ' Payment complement header; its base IdComplementoEnc is the parent key
                        ' for related documents and payment taxes, and the fallback parent for
                        ' transfers and withholdings. Example: base 200 and local OperacionId 2 in
                        ' a related document gives 202.
                        IdComplementoEnc = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        IdComplementoEnc -= 1

                        For Each row As DataRow In dataToImport.Tables("ComplementosPagosPago").Rows
                            row("NUM_DOC") = IdComplementoEnc + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("OperacionId") = NewIdImport + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "ComplementosPagosDoctoRelacionado"
                        NewComplementoPagosDoctoRelacionado = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewComplementoPagosDoctoRelacionado -= 1
                        For Each row As DataRow In dataToImport.Tables("ComplementosPagosDoctoRelacionado").Rows
                            row("NUM_DOC") = NewComplementoPagosDoctoRelacionado + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("OperacionId") = IdComplementoEnc + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "ComplementosPagosImpuestos"
                        NewComplementosPagosImpuestos = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewComplementosPagosImpuestos -= 1
                        For Each row As DataRow In dataToImport.Tables("ComplementosPagosImpuestos").Rows
                            row("NUM_DOC") = NewComplementosPagosImpuestos + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("OperacionId") = IdComplementoEnc + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "ComplementosPagosTraslado"

                        NewComplementoPagosTraslado = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewComplementoPagosTraslado -= 1

                        For Each row As DataRow In dataToImport.Tables("ComplementosPagosTraslado").Rows
                            row("NUM_DOC") = NewComplementoPagosTraslado + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' Transfers attach to the payment taxes rows when that table got a
                            ' base above 0, and otherwise to the payment header. Example: tax base
                            ' 40 and local OperacionId 1 give 41; with no tax rows and header base
                            ' 200 they give 201.
                            row("OperacionId") = If(NewComplementosPagosImpuestos > 0, NewComplementosPagosImpuestos, IdComplementoEnc) + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "ComplementosPagosRetencion"


                        NewComplementoPagosRetencion = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewComplementoPagosRetencion -= 1

                        For Each row As DataRow In dataToImport.Tables("ComplementosPagosRetencion").Rows
                            row("NUM_DOC") = NewComplementoPagosRetencion + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' Withholdings follow the same parent rule as transfers above.
                            row("OperacionId") = If(NewComplementosPagosImpuestos > 0, NewComplementosPagosImpuestos, IdComplementoEnc) + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "ComplementosPagosTotales"
                        NewComplementoPagosTotales = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewComplementoPagosTotales -= 1
                        For Each row As DataRow In dataToImport.Tables("ComplementosPagosTotales").Rows
                            row("NUM_DOC") = NewComplementoPagosTotales + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' Totals attach directly to the master row, not to the payment header.
                            row("OperacionId") = NewIdImport + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next
                    Case "gRecibos"

                        NewRecibosPagos = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewRecibosPagos -= 1


                        For Each row As DataRow In dataToImport.Tables("gRecibos").Rows
                            row("NUM_DOC") = NewRecibosPagos + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' Receipts carry two parents: ComprobanteId uses the voucher header
                            ' base and IdOperation uses the master base.
                            row("ComprobanteId") = NewIdValeEnc + System.Convert.ToInt32(row("ComprobanteId").ToString)
                            row("IdOperation") = NewIdImport + System.Convert.ToInt32(row("IdOperation").ToString)
                        Next

                    Case "ImpuestosLocales"

                        NewImpuestosLocales = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewImpuestosLocales -= 1

                        For Each row As DataRow In dataToImport.Tables("ImpuestosLocales").Rows
                            row("NUM_DOC") = NewImpuestosLocales + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("IdgMaestra") = NewIdImport + System.Convert.ToInt32(row("IdgMaestra").ToString)
                        Next

                    Case "ImpuestosTrasladosLocales"

                        NewImpuestosTrasladosLocales = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewImpuestosTrasladosLocales -= 1

                        For Each row As DataRow In dataToImport.Tables("ImpuestosTrasladosLocales").Rows
                            row("NUM_DOC") = NewImpuestosTrasladosLocales + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("IdgMaestra") = NewIdImport + System.Convert.ToInt32(row("IdgMaestra").ToString)
                            ' IdImpuestoLocal points at the local tax header, so ImpuestosLocales
                            ' has to be numbered before this case and the next.
                            row("IdImpuestoLocal") = NewImpuestosLocales + System.Convert.ToInt32(row("IdImpuestoLocal").ToString)

                        Next

                    Case "ImpuestosRetencionesLocales"
                        NewImpuestosRetencionesLocales = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewImpuestosRetencionesLocales -= 1

                        For Each row As DataRow In dataToImport.Tables("ImpuestosRetencionesLocales").Rows
                            row("NUM_DOC") = NewImpuestosRetencionesLocales + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("IdgMaestra") = NewIdImport + System.Convert.ToInt32(row("IdgMaestra").ToString)
                            row("IdImpuestoLocal") = NewImpuestosLocales + System.Convert.ToInt32(row("IdImpuestoLocal").ToString)


                        Next

                    Case "AddendaNumOrden"
                        NewID_OrdenDeCompraAddenda = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewID_OrdenDeCompraAddenda -= 1

                        For Each row As DataRow In dataToImport.Tables("AddendaNumOrden").Rows
                            ' A null NUM_DOC counts as 0, so such a row receives the base itself,
                            ' one below the folio read.
                            row("NUM_DOC") = NewID_OrdenDeCompraAddenda + If(row("NUM_DOC") IsNot DBNull.Value, System.Convert.ToInt32(row("NUM_DOC").ToString), 0)
                        Next

                    Case "ComercioExterior"
                        NewExternalTrade = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewExternalTrade -= 1

                        For Each row As DataRow In dataToImport.Tables("ComercioExterior").Rows
                            row("NUM_DOC") = NewExternalTrade + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("OperacionId") = NewIdImport + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "ComercioExteriorMercancia"
                        NewGoodsExtedeDescription = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewGoodsExtedeDescription -= 1

                        For Each row As DataRow In dataToImport.Tables("ComercioExteriorMercancia").Rows
                            row("NUM_DOC") = NewGoodsExtedeDescription + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' Three-level chain: goods rows point at foreign trade rows, and
                            ' specific-description rows in the next case point at goods rows
                            ' through NewGoodsExtedeDescription.
                            row("OperacionId") = NewExternalTrade + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "MercanciaDescripcionEspecifica"
                        NewAttributesGoodsExterneDescription = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewAttributesGoodsExterneDescription -= 1

                        For Each row As DataRow In dataToImport.Tables("MercanciaDescripcionEspecifica").Rows
                            row("NUM_DOC") = NewAttributesGoodsExterneDescription + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("OperacionId") = NewGoodsExtedeDescription + System.Convert.ToInt32(row("OperacionId").ToString)
                        Next

                    Case "ValesDeDespensaENC"
                        NewDespensaENC = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewDespensaENC -= 1

                        For Each row As DataRow In dataToImport.Tables("ValesDeDespensaENC").Rows
                            row("NUM_DOC") = NewDespensaENC + System.Convert.ToInt32(row("NUM_DOC").ToString)
                        Next

                    Case "ValesDeDespensaDET"

                        ' Detail rows are shifted by the header base NewDespensaENC, so detail
                        ' NUM_DOC values match their header's numbering, as with gComprobanteDET.
                        NewDespensaDET = NewDespensaENC
                        NewDespensaDET -= 1

                        For Each row As DataRow In dataToImport.Tables("ValesDeDespensaDET").Rows
                            row("NUM_DOC") = NewDespensaENC + System.Convert.ToInt32(row("NUM_DOC").ToString)
                        Next

                    Case "EstadoDeCuentaCombustible"
                        ' Renumbered only when the general configuration enables the fuel
                        ' statement book and IsNullEstadoDeCuentaCombustible is False; otherwise
                        ' the rows keep the loader's local numbers.
                        If _ConfGeneralInfo.EstadoDeCuentaCombustible AndAlso (Not Me.IsNullEstadoDeCuentaCombustible) Then
                            NewEdoCtaCombustible = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                            NewEdoCtaCombustible -= 1
                            For Each row As DataRow In dataToImport.Tables("EstadoDeCuentaCombustible").Rows
                                row("NUM_DOC") = NewEdoCtaCombustible + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            Next
                        End If


                    Case "ACuentaTerceros"
                        NewACuentaTerceros = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewACuentaTerceros -= 1

                        For Each row As DataRow In dataToImport.Tables("ACuentaTerceros").Rows
                            row("NUM_DOC") = NewACuentaTerceros + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' gMaestraID links third-party rows to the master row through
                            ' NewIdImport.
                            row("gMaestraID") = NewIdImport + System.Convert.ToInt32(row("gMaestraID").ToString)
                        Next

                    Case "TipoRelacionCFDI"
                        NewTRelation = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewTRelation -= 1

                        For Each row As DataRow In dataToImport.Tables("TipoRelacionCFDI").Rows
                            row("NUM_DOC") = NewTRelation + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            row("IdOperacion") = NewIdImport + System.Convert.ToInt32(row("IdOperacion").ToString)
                        Next

                    Case "UUIDRelacionadoCFDI"
                        NewIdRelation = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        NewIdRelation -= 1

                        For Each row As DataRow In dataToImport.Tables("UUIDRelacionadoCFDI").Rows
                            row("NUM_DOC") = NewIdRelation + System.Convert.ToInt32(row("NUM_DOC").ToString)
                            ' IdTipo points at the relation type rows, so TipoRelacionCFDI must be
                            ' numbered before this case.
                            row("IdTipo") = NewTRelation + System.Convert.ToInt32(row("IdTipo").ToString)
                            row("IdOperacion") = NewIdImport + System.Convert.ToInt32(row("IdOperacion").ToString)
                        Next

                    Case "gBitacora"
                        Dim IdBitacora As Integer = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        IdBitacora -= 1
                        For Each row As DataRow In dataToImport.Tables("gBitacora").Rows
                            ' Log numbers are converted as Int64, and IdgMaestra is shifted only
                            ' when it holds a value, so log rows with a blank master reference
                            ' keep it blank.
                            row("NUM_DOC") = IdBitacora + System.Convert.ToInt64(row("NUM_DOC").ToString)
                            If Not String.IsNullOrWhiteSpace(row("IdgMaestra").ToString()) Then
                                row("IdgMaestra") = NewIdImport + System.Convert.ToInt32(row("IdgMaestra").ToString)
                            End If
                        Next

                    Case "FailImportXml"
                        Dim IdFail = _gMaestraDAL.GetFolioOnly(config.BookDestino, connection, transacConnection)
                        IdFail -= 1
                        For Each row As DataRow In dataToImport.Tables("FailImportXml").Rows
                            ' Failed-file rows have no parent key and are numbered on their own.
                            row("NUM_DOC") = IdFail + System.Convert.ToInt64(row("NUM_DOC").ToString)
                        Next


                End Select

            Next

        End Sub

        ''' <summary>
        ''' Gives every configured table found in the DataSet a fresh CVE_BLOQ holding the
        ''' destination book Id and a FHA_ALTA holding the current time. Existing columns with those
        ''' names are removed first, so any loader values in them are discarded. A column added with
        ''' a DefaultValue fills rows that already exist, so all rows of one table share one
        ''' timestamp, taken when its column is added.
        ''' </summary>
        Private Sub SetCamposHomologados(dataSet As DataSet)

            Try
                For Each config As CLS_FieldsImport_Info In Me._ConfigFields
                    Dim DataTableConfig As DataTable = dataSet.Tables(config.BookOrigen)

                    If DataTableConfig Is Nothing Then Continue For

                    If DataTableConfig.Columns.Contains("CVE_BLOQ") Then
                        DataTableConfig.Columns.Remove("CVE_BLOQ")
                    End If

                    If DataTableConfig.Columns.Contains("FHA_ALTA") Then
                        DataTableConfig.Columns.Remove("FHA_ALTA")
                    End If


                    Dim columnCveBook As New DataColumn
                    columnCveBook.ColumnName = "CVE_BLOQ"
                    columnCveBook.DataType = GetType(Decimal)
                    ' The book is looked up by BookDestino again for every table of every package.
                    columnCveBook.DefaultValue = Me._BookBAL.GetBook(config.BookDestino)?.Id

                    DataTableConfig.Columns.Add(columnCveBook)


                    Dim columnFechaAlta As New DataColumn
                    columnFechaAlta.ColumnName = "FHA_ALTA"
                    columnFechaAlta.DataType = GetType(Date)
                    columnFechaAlta.DefaultValue = Date.Now
                    DataTableConfig.Columns.Add(columnFechaAlta)
                Next

            Catch ex As Exception
                Throw ex
            End Try


        End Sub

        ''' <summary>
        ''' Writes one package inside a single ReadCommitted transaction on a new connection, so
        ''' either every table of the package is stored or none is. The steps run in a fixed order:
        ''' optional deletion of existing UUIDs, renumbering by SetIds, then one bulk copy per
        ''' table. On any error the transaction is rolled back and the exception rethrown to
        ''' ProcessImportXML.
        ''' </summary>
        Private Sub ImportBulk(dataSet As DataSet, OverWrite As Boolean, ConnectionString As String)

            Dim connection As SqlConnection = Nothing
            ' In a SqlClient connection string, "timeout" is the connect timeout in seconds,
            ' separate from the per-copy BulkCopyTimeout set below.
            connection = New SqlConnection(String.Format("{0}; timeout=9999", ConnectionString))

            Dim transac As SqlTransaction = Nothing

            Try

                connection.Open()
                transac = connection.BeginTransaction(IsolationLevel.ReadCommitted)
                Message.Title = "Importando Xmls..."

                Dim GmaestraBook As String = String.Empty
                'Sobre escritura
                If OverWrite Then

                    ' Deletion runs only when overwriting and the loader found existing UUIDs. The
                    ' temporary table is created, filled, used and dropped on the same connection
                    ' and transaction, so a later failure also rolls back the deletion.
                    If (Not dtUUIDsExistentes Is Nothing) AndAlso dtUUIDsExistentes.Rows.Count > 0 Then
                        gMaestraBAL.CreateTableUUIDS_TMP(transac)
                        ImportBulkUUID_TMP(dtUUIDsExistentes, connection, transac)
                        gMaestraBAL.ExecDeleteUUIDs(transac)
                        gMaestraBAL.DROPTableUUIDS_TMP(transac)

                    End If

                End If

                ' SetIds must run before the copies, since each copy writes NUM_DOC and the
                ' foreign keys exactly as they are at that moment.
                SetIds(dataSet, connection, transac)

                For Each dt As DataTable In dataSet.Tables


                    ' The summary table goes back to the caller but is never written to the
                    ' database.
                    If dt.TableName = "ResumeImport" Then
                        Continue For
                    End If

                    Using bulk As SqlBulkCopy = New SqlBulkCopy(connection, SqlBulkCopyOptions.Default, transac)

                        If dt.Rows.Count > 0 Then


                            ' Tables with no rows or no configuration entry are not written.
                            Dim config As CLS_FieldsImport_Info = Me._ConfigFields.Find(Function(x) x.BookOrigen = dt.TableName)
                            If config Is Nothing Then
                                Continue For
                            End If

                            bulk.DestinationTableName = config.BookDestinoInterno
                            ' When Detalle is Nothing no mappings are added, and SqlBulkCopy then
                            ' maps columns by position.
                            config.Detalle?.ForEach(Sub(leconfig_Info) bulk.ColumnMappings.Add(leconfig_Info.CampoOrigen, leconfig_Info.CampoDestino))

                            bulk.BulkCopyTimeout = 9999
                            bulk.WriteToServer(dt)

                            ' Only tables whose source name does not contain "DET" pass their row
                            ' count to GetFolio for the destination book; gComprobanteDET and
                            ' ValesDeDespensaDET take their numbers from their header in SetIds
                            ' and skip this step.
                            If Not config.BookOrigen.Contains("DET") Then
                                Dim Resutl As Integer = Me._gMaestraDAL.GetFolio(config.BookDestino, dt.Rows.Count, connection, transac)
                            Else
                                If config.BookOrigen = "gComprobanteDET" Then
                                    GmaestraBook = config.[BookDestinoInterno]
                                End If

                            End If

                        End If

                    End Using
                Next

                ' Commit happens only after every table has been written; the Finally then closes
                ' the connection and disposes the transaction.
                transac.Commit()

            Catch ex As Exception
                If transac IsNot Nothing Then
                    transac.Rollback()
                End If
                Throw ex

            Finally
                If connection IsNot Nothing Then
                    connection.Close()
                    connection.Dispose()
                End If

                If transac IsNot Nothing Then
                    transac.Dispose()
                End If
            End Try

        End Sub


        ''' <summary>
        ''' Writes every configured, non-empty table on a connection and transaction owned by the
        ''' caller and does not commit. Unlike the other overload, it does not skip ResumeImport by
        ''' name, and it passes the row count plus one to GetFolio.
        ''' </summary>
        Private Sub ImportBulk(dataSet As DataSet, ByRef Connection As SqlConnection, ByRef transacConnection As SqlTransaction)

            Try

                For Each dt As DataTable In dataSet.Tables
                    Using bulk As SqlBulkCopy = New SqlBulkCopy(Connection, SqlBulkCopyOptions.Default, transacConnection)

                        If dt.Rows.Count > 0 Then


                            Dim config As CLS_FieldsImport_Info = Me._ConfigFields.Find(Function(x) x.BookOrigen = dt.TableName)
                            If config Is Nothing Then
                                Continue For
                            End If

                            bulk.DestinationTableName = config.BookDestinoInterno
                            config.Detalle?.ForEach(Sub(leconfig_Info) bulk.ColumnMappings.Add(leconfig_Info.CampoOrigen, leconfig_Info.CampoDestino))

                            bulk.BulkCopyTimeout = 9999
                            bulk.WriteToServer(dt)

                            If Not config.BookOrigen.Contains("DET") Then
                                Dim Resutl As Integer = Me._gMaestraDAL.GetFolio(config.BookDestino, dt.Rows.Count + 1, Connection, transacConnection)
                            End If

                        End If

                    End Using
                Next


            Catch ex As Exception

                Throw ex

            End Try


        End Sub

        ''' <summary>
        ''' "#UUIDExistentes" is a session temporary table, visible only on the connection that
        ''' created it, so this must run on the connection used by CreateTableUUIDS_TMP. Columns are
        ''' mapped by position, so dtUUIDs must match that table's layout.
        ''' </summary>
        Private Sub ImportBulkUUID_TMP(dtUUIDs As DataTable, ByVal Connection As SqlConnection, ByVal transacConnection As SqlTransaction)

            Try

                Using bulk As SqlBulkCopy = New SqlBulkCopy(Connection, SqlBulkCopyOptions.Default, transacConnection)
                    bulk.DestinationTableName = "#UUIDExistentes" ' esta existe
                    bulk.BulkCopyTimeout = 9999
                    bulk.WriteToServer(dtUUIDs)
                End Using

            Catch ex As Exception

                Throw ex

            End Try

        End Sub

        ''' <summary>
        ''' Bulk-copies a table without a transaction and reports failure as the exception message
        ''' instead of throwing. An empty string means either success or that nothing was attempted,
        ''' because the table was Nothing or the destination name was empty.
        ''' </summary>
        Public Shared Function InsertTable(dt As DataTable, DestinationTable As String, ByRef connection As SqlConnection) As String

            If dt Is Nothing Then Return String.Empty
            If String.IsNullOrEmpty(DestinationTable) Then Return String.Empty

            Using bulk As SqlBulkCopy = New SqlBulkCopy(connection)

                Try

                    bulk.DestinationTableName = DestinationTable
                    bulk.WriteToServer(dt)
                    bulk.Close()

                Catch ex As System.Exception
                    Return ex.Message
                End Try

                Return String.Empty

            End Using

        End Function


        ''' <summary>
        ''' Loads the catalog rows collected by the loader into their books. For each book listed in
        ''' AditionalBooksMaster whose table has rows, it opens its own connection and runs three
        ''' steps: CreateBookTemp creates a table shaped after the book template, InsertTable copies
        ''' the deduplicated rows into it, and SP_BulkInsertToTables moves them to the destination.
        ''' A failure in one book is recorded as "message|" and the next book is still processed;
        ''' the collected text is returned.
        ''' </summary>
        Public Function ImportBooksAdicionales(_dsAditionals As DataSet, ConnectionString As String) As String

            Try

                Dim MessageErrors As String = String.Empty


                If _dsAditionals IsNot Nothing AndAlso
                   _dsAditionals.Tables IsNot Nothing AndAlso
                   _dsAditionals.Tables.Count > 0 AndAlso
                   _dsAditionals.Tables("AditionalBooksMaster") IsNot Nothing Then

                    'Para cada book de configuracion de crear campo:creamos el book de Captura via temp
                    For Each Row As DataRow In _dsAditionals.Tables("AditionalBooksMaster").Rows

                        ' Books whose table has no rows are skipped without opening a connection.
                        If _dsAditionals.Tables(Row("Book").ToString).Rows?.Count > 0 Then

                            Dim Connection As New SqlClient.SqlConnection(ConnectionString)

                            Try
                                Connection.Open()

                                ''Crea la tabla temporal
                                ''Paso 1: Crear Tabla Temporal
                                CreateBookTemp(Row("Book").ToString, Row("TableTemp").ToString, _dsAditionals, Connection)

                                ''Llena la tabla temporal
                                ''Paso 2: Cargar valores en tabla temporal

                                Dim ReturnMessage As String = InsertTable(GetDataTempByBookName(Row("Book").ToString, _dsAditionals), Row("TableTemp").ToString, Connection)

                                ' Row("Fields") is read here, after CreateBookTemp has replaced it
                                ' with the field names found in the template. Text arguments go
                                ' inside quotes with embedded quotes doubled by EscapeSqlText,
                                ' while Overwrite is placed unquoted.
                                If (String.IsNullOrEmpty(ReturnMessage)) Then

                                    ''Manda a llamar exec para pasar la informacion de la tabla temporal a la tabla destino
                                    ''Paso 3: Cargar valores en la tabla destino

                                    Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable($"EXEC [dbo].[{"SP_BulkInsertToTables"}] '{EscapeSqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales)}', '{EscapeSqlText(Row("TableTemp"))}', '{EscapeSqlText(Row("Book"))}', '{EscapeSqlText(Row("Fields"))}', '{EscapeSqlText(Row("FieldsKey"))}', {Row("Overwrite")}", Connection)
                                    ' The procedure reports an error by returning a non-empty
                                    ' value in the first cell of its first row; that text is
                                    ' thrown and collected like any other failure.
                                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso
                                       dt.Rows(0)(0) IsNot DBNull.Value AndAlso
                                       Not String.IsNullOrEmpty(dt.Rows(0)(0).ToString) Then

                                        Throw New Exception(dt.Rows(0)(0).ToString)
                                    End If

                                Else
                                    Throw New Exception(ReturnMessage)
                                End If

                            Catch ex As System.Exception

                                MessageErrors &= $"{ex.Message}|"

                            Finally
                                Connection.Close()
                                Connection.Dispose()
                            End Try

                        End If

                    Next

                    ' The DataSet is disposed only when it had an AditionalBooksMaster table.
                    _dsAditionals.Dispose()

                End If

                Return MessageErrors

            Catch ex As System.Exception
                ' A failure outside the per-book handling returns just its own message, and any
                ' messages collected so far are dropped.
                Return ex.Message
            End Try

            Return String.Empty

        End Function

        ''' <summary>
        ''' Turns the value into text, so Nothing becomes empty, and doubles each single quote so it
        ''' can sit inside a T-SQL string literal; O'Neil becomes O''Neil.
        ''' </summary>
        Private Shared Function EscapeSqlText(value As Object) As String
            Return String.Format("{0}", value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Builds a CREATE TABLE from the columns of the book's DataTable that exist in its
        ''' template with the "E" option, then writes the list of those field names back into the
        ''' book's Fields value in AditionalBooksMaster. CLAVE, TEXTO and ARCHIVO become nvarchar of
        ''' the template length, or nvarchar(MAX) above 4000, so 120 gives nvarchar(120) and 5000
        ''' gives nvarchar(MAX). NUMERO becomes float, FECHA datetime and SINO bit.
        ''' </summary>
        Private Sub CreateBookTemp(BookName As String, TableNameTemp As String, ByRef _dsAditionals As DataSet, ByRef connection As SqlConnection)
            Dim _TListTntFiels As New List(Of String)
            Dim _ListEditedFields As New List(Of String)
            Dim _BookBal As New eBook.BusinessLayer.CLS_Book
            Dim _Book = _BookBal.GetBook(BookName)
            Dim _Template As New eBook.BusinessLayer.CLS_Template(_Book.TemplateId)
            If _Template Is Nothing Then
                Exit Sub
            End If
            For Each Column As DataColumn In GetColsTableTempByBookName(BookName, _dsAditionals)
                If _Template.Fields.Contains(Column.ColumnName) Then

                    Dim _Fields As eBook.BusinessLayer.CLS_Template_Fields = _Template.Fields.GetField(Column.ColumnName, "E"c)
                    If _Fields Is Nothing Then
                        Continue For
                    End If

                    ' The name is recorded before the type switch, so a field of any other type
                    ' appears in Fields but gets no column in the table.
                    _ListEditedFields.Add(_Fields.FieldName)
                    Select Case _Fields.FieldType.ToUpper
                        Case "CLAVE", "TEXTO", "ARCHIVO"
                            _TListTntFiels.Add(String.Format("{0} nvarchar({1})", _Fields.FieldName, If(_Fields.Length > 4000, "MAX", _Fields.Length.ToString)))
                        Case "NUMERO"
                            _TListTntFiels.Add(String.Format("{0} float", _Fields.FieldName))
                        Case "FECHA"
                            _TListTntFiels.Add(String.Format("{0} datetime", _Fields.FieldName))
                        Case "SINO"
                            _TListTntFiels.Add(String.Format("{0} bit", _Fields.FieldName))


                    End Select
                End If
            Next
            ' The table is created in dbo rather than as a # table, and SP_BulkInsertToTables
            ' receives its name in the next step.
            Dim Query As String = $"CREATE TABLE [dbo].[{TableNameTemp}] ({String.Join(",", _TListTntFiels)});"


            ExecuteNonQuery(Query, connection, Nothing, 0)

            ' Rows.Find needs a primary key on AditionalBooksMaster and locates the row whose key
            ' equals BookName; ImportBooksAdicionales reads Fields from that row after this call.
            _dsAditionals.Tables("AditionalBooksMaster").Rows.Find(BookName).BeginEdit()
            _dsAditionals.Tables("AditionalBooksMaster").Rows.Find(BookName)("Fields") = String.Join(",", _ListEditedFields)
            _dsAditionals.Tables("AditionalBooksMaster").Rows.Find(BookName).EndEdit()
        End Sub

        ''' <summary>
        ''' Reduces each catalog table to one row per key: RFC for clients and suppliers,
        ''' NumEmpleado for employees, Clave for products, and a key pair for each of the two
        ''' product relation books. Any other book name returns Nothing, which InsertTable treats as
        ''' nothing to write.
        ''' </summary>
        Private Function GetDataTempByBookName(BookName As String, ByRef _dsAditionals As DataSet) As DataTable
            Dim Table As DataTable = _dsAditionals.Tables(BookName)
            Select Case BookName
                Case "eClient", "eSupplier"
                    Return GetReadyData(Table, {"RFC"})
                Case "eEmployee"
                    Return GetReadyData(Table, {"NumEmpleado"})
                Case "eProduct"
                    Return GetReadyData(Table, {"Clave"})
                Case "eProductSupplier"
                    Return GetReadyData(Table, {"Clave", "RFCProveedor"})
                Case "eProductTrabajador"
                    Return GetReadyData(Table, {"Clave", "CodigoProducto"})

            End Select

            Return Nothing
        End Function
        ''' <summary>
        ''' Keeps the first row for each distinct combination of key columns. Example: eClient rows
        ''' with RFC A, A, B give two rows, the first A row and the B row. ToTable(True, colsName)
        ''' lists the distinct combinations, each becomes a Select filter with quotes doubled, and
        ''' the first match is imported into a table with the same column names and types. The ByRef
        ''' parameter is reassigned to that new table.
        ''' </summary>
        Private Function GetReadyData(ByRef dt As DataTable, colsName As String()) As DataTable
            Dim dtDT As DataTable = dt.DefaultView().ToTable(True, colsName)
            Dim dtTemp As New DataTable()

            For Each Columnas As DataColumn In dt.Columns
                dtTemp.Columns.Add(New DataColumn(Columnas.ColumnName, Columnas.DataType))
            Next

            For Each Row As DataRow In dtDT.Rows
                Dim Filter As New List(Of String)
                For index = 0 To colsName.Length - 1
                    ' Row(index) reads the distinct table by position, which matches colsName
                    ' because ToTable creates its columns in that order.
                    Filter.Add($"{colsName(index)}='{Row(index).ToString.Replace("'", "''")}'")
                Next
                dtTemp.ImportRow((dt.Select(String.Join(" AND ", Filter))(0)))

            Next

            dt = dtTemp
            Return dt
        End Function
        ''' <summary>
        ''' Returns the columns of the table named after the book for the six known catalog books,
        ''' and Nothing for any other name.
        ''' </summary>
        Private Function GetColsTableTempByBookName(BookName As String, ByRef _dsAditionals As DataSet) As DataColumnCollection
            Select Case BookName
                Case "eClient"
                    Return _dsAditionals.Tables("eClient").Columns
                Case "eSupplier"
                    Return _dsAditionals.Tables("eSupplier").Columns
                Case "eEmployee"
                    Return _dsAditionals.Tables("eEmployee").Columns
                Case "eProduct"
                    Return _dsAditionals.Tables("eProduct").Columns
                Case "eProductSupplier"
                    Return _dsAditionals.Tables("eProductSupplier").Columns
                Case "eProductTrabajador"
                    Return _dsAditionals.Tables("eProductTrabajador").Columns
            End Select

            Return Nothing
        End Function

#End Region

#Region "Resumen Importacion"

        ''' <summary>
        ''' Creates a new summary table only when ActiveResume is True, so an import run with it off
        ''' leaves the previous dtResume in place for GetResumenImport.
        ''' </summary>
        Private Sub InitResume()
            If (_ActiveResumen) Then
                dtResume = New DataTable()
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing until an import has run with ActiveResume set.
        ''' </summary>
        Public Function GetResumenImport() As DataTable
            Return dtResume
        End Function

#End Region


    End Class

End Namespace
