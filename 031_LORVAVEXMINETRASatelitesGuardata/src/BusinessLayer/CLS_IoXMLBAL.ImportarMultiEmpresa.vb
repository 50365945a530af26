' Imports comprobante XML files for the current company in blocks of up to 1000 entries. Each
' block first collects the UUID of each file, skipping empty or repeated ones, and asks the data
' layer which of them are already stored. Each remaining file is then checked by GetXmlFileInfo,
' parsed as version 3.2 or 3.3 and turned into rows in a fresh CLS_gMaestraDAL book list: master,
' comprobante, taxes, payments, nomina receipts and the other books. Those rows are written with
' one InsertBooksG call per block. Progress and per-row results reach the caller through Callback
' events named MESSAGESPLASH, NEWROW and UPDATEROW. Outcomes are gathered into lists, quoted
' file-name strings and the BitacoraInfo log declared outside this method, and the log is saved in
' the Finally even when the import throws.
Imports System.IO
Imports System.Xml
Imports System.Web
Imports System.Web.Mail
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.[GLOBAL].CONFIG
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports CLS_Pago = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.HelperModules
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports DevExpress.XtraPrinting.Native
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.Net.Mail
Imports LORVAVEX.MinetraCore.Funciones
Imports LORVAVEX.ExtendedFunctions
Imports DevExpress.Spreadsheet.Import.Xls
Imports LORVAVEX.EVRERA.Funciones.UniversalInvariant
Imports System.Security.Cryptography.Pkcs
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Guardata.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.Minetra.Win.Forms.Importadores

Namespace BusinessLayer
    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' DicFiles maps each XML file to a cancellation flag string, read further down either as a
        ''' number ("0"/"1") or as a Boolean literal. MoveXML only decides whether GetXmlFileInfo
        ''' gets the configured error folder. ShowAll changes the row index sent with UPDATEROW. The
        ''' method returns XMLImportados, a comma-separated list of single-quoted file names that
        ''' were imported or already existed. When DicFiles is empty, no Return is reached, so the
        ''' function ends and yields Nothing.
        ''' </summary>
        Public Function ImportarXMLBULKAndStatusMultiEmpresa(ByVal Callback As CLS_BackgroundCallBack, ByVal DicFiles As Dictionary(Of FileInfo, String), ByVal MoveXML As Boolean, Optional ByVal ShowAll As Boolean = True) As String
            ' These datasets are only passed on to FillAdditionalBooks after each successful file,
            ' and any exception from that call is ignored.
            Dim dsClientes As CLS_BookDataset
            Dim dsProveedores As CLS_BookDataset
            Dim dsEmpleados As CLS_BookDataset
            Dim dsProductos As CLS_BookDataset
            Dim dsUsuarios As CLS_BookDataset
            Dim dsCfdi_Pagos As CLS_BookDataset

            ' Every result row in this method comes from this table: it is passed to
            ' GetXmlFileInfo and used to build fallback rows in the per-file Catch. Its rows are
            ' what NEWROW events hand to the view.
            Dim SourceTable As DataTable = CreateSourceTableAndStatus

            Try

                Dim ComprobanteXmlStr As String = String.Empty
                Dim ErrorMessages As String

                ' Holds the UUID read before any payment suffix is added, and is what ListXMLFile
                ' records for each file that reaches the end of the parse path.
                Dim sUuidComprobante As String = String.Empty
                Dim IsCopiedToBase64Folder As Boolean = False
                Dim IsCopiedToXmlFolder As Boolean = False
                Dim IsFilesCopiedOK As Boolean = False
                Dim IsImportedCorrectly As Boolean = False
                Dim IsImportedOK As Boolean = False
                Dim IsMoreThan999 As Boolean = False
                Dim TerminaAllXml As Boolean = False

                ' Reused across files: its XML is set from the current file, and then it is
                ' replaced by CreategMaestraObject, so nothing from a previous file is read
                ' through it.
                Dim eMaestra As New CLS_gMaestraInfo
                Dim bMaestra As New CLS_gMaestraBAL
                Dim dgMaestra As New CLS_gMaestraDAL
                Dim dgComprobante As New CLS_gComprobanteDAL
                Dim daCompa As New CLS_CompaniaBAL
                ' The company read here supplies the RFC stamped on every result row, on every log
                ' detail and on BitacoraInfo itself.
                Dim eComp As New CLS_CompaniaInfo

                'MOD. ControlVersionIO. INICIO
                eComp = daCompa.GetCompaniaInfo
                'MOD. ControlVersionIO. FIN

                Dim ListXMLFile As New List(Of String)
                ' Schemas are fetched once per call and reused by every block. In the pairs shown
                ' here, "1" is used for the header book and "2" for its detail book (gComprobante,
                ' ValesDeDespensa). Each block wraps them in a new book list through
                ' AddDTToProcessG.
                Dim SchemaTableGL As DataTable = bMaestra.GetTableSchemaG(dgMaestra.BookName, "1")
                Dim SchemaTableComprobantesGL As DataTable = bMaestra.GetTableSchemaG(dgComprobante.BookName, "1")
                Dim SchemaTableComprobantes_DetailsGL As DataTable = bMaestra.GetTableSchemaG(dgComprobante.BookName, "2")
                Dim SchemaTableModulesG As DataTable
                Dim SchematraslapdosGL As DataTable = bMaestra.GetTableSchemaG("gTraslados", "1")
                Dim SchemaRetencionesGL As DataTable = bMaestra.GetTableSchemaG("gRetenciones", "1")
                'MOD Y. Pago
                Dim SchemaPagosPagoGL As DataTable = bMaestra.GetTableSchemaG("ComplementosPagosPago", "1")
                Dim SchemaPagosDoctoRelacionadoGL As DataTable = bMaestra.GetTableSchemaG("ComplementosPagosDoctoRelacionado", "1")
                Dim SchemaPagosImpuestosGL As DataTable = bMaestra.GetTableSchemaG("ComplementosPagosImpuestos", "1")
                Dim SchemaPagosTrasladoGL As DataTable = bMaestra.GetTableSchemaG("ComplementosPagosTraslado", "1")
                Dim SchemaPagosRetencionGL As DataTable = bMaestra.GetTableSchemaG("ComplementosPagosRetencion", "1")

                'MOD. Bitacora. Inicio
                Dim SchemaBitacora As DataTable = bMaestra.GetTableSchemaG("gBitacora", "1")
                'MOD. Recibo. Inicio
                Dim SchemaRecibo As DataTable = bMaestra.GetTableSchemaG("gRecibos", "1")
                Dim SchemaImpuestoProducto As DataTable = bMaestra.GetTableSchemaG("gImpuestoProducto", "1")
                'MOD. ComercioExterior. Inicio
                Dim SchemaComercioExterior As DataTable = bMaestra.GetTableSchemaG("gComercioExterior", "1")
                Dim SchemaComercioExteriorMercancia As DataTable = bMaestra.GetTableSchemaG("gComercioExteriorMercancia", "1")
                Dim SchemaMercanciaDescripcionEspecifica As DataTable = bMaestra.GetTableSchemaG("gMercanciaDescripcionEspecifica", "1")
                ' These three schemas stay Nothing unless the configured license string equals the
                ' literal below. The same test guards adding their books at the start of each
                ' block, so the two checks must stay identical.
                Dim SchemaAddendaNumOrden As DataTable = Nothing
                Dim SchemaValesDeDespensa As DataTable = Nothing
                Dim SchemaValesDeDespensaDet As DataTable = Nothing
                If CONFIG.CONN_STRING_LICENSE = "PACC-AR00-0000-0001" Then
                    SchemaAddendaNumOrden = bMaestra.GetTableSchemaG("AddendaNumOrden", "1")
                    SchemaValesDeDespensa = bMaestra.GetTableSchemaG("ValesDeDespensa", "1")
                    SchemaValesDeDespensaDet = bMaestra.GetTableSchemaG("ValesDeDespensa", "2")
                End If
                ' This schema is fetched with selector "3", unlike the other books, and is always
                ' added as the last book of each block's list.
                Dim SchemaFilesAttach As DataTable = bMaestra.GetTableSchemaG("dbFILESATTACH", "3")
                ' Filled per block with the rows already stored for the collected UUIDs. Column 0
                ' is read as the UUID and column 1 as the stored cancellation status.
                Dim dtEstatusUUIDs As New DataTable
                ' Collects UUIDs, with apostrophes already doubled, whose stored status is "0"
                ' while DicFiles marks them "1". They are all updated in one call after every
                ' block is done.
                Dim ListComprobantes As New List(Of String)

                ' The work list for one block. Each row pairs a file path with its UUID and the
                ' raw cancellation string from DicFiles. It is cleared at the start of every
                ' block.
                Dim dtLstUuid As New DataTable()
                dtLstUuid.Columns.Add("File")
                dtLstUuid.Columns.Add("UUID")
                dtLstUuid.Columns.Add("Cancelado")

                'Si Bitácora es nothing entonces se desea hacer una bitácora general de todas las empresas a importar
                If BitacoraInfo Is Nothing Then
                    ' A log is only created here when none was set beforehand. A caller can keep
                    ' one BitacoraInfo across several companies, since the counts below are added
                    ' to rather than reset.
                    BitacoraInfo = New CLS_BitacoraMultiempresa_Info
                    BitacoraInfo.FechaEjecucion = Date.Now
                    BitacoraInfo.FechaInicio = Date.Now
                    BitacoraInfo.FechaFin = Date.Now
                End If

                ' The RFC is overwritten with the current company on every call, while NumBuscados
                ' accumulates. For example, two calls of 10 and 5 files leave NumBuscados at 15.
                BitacoraInfo.RFC = eComp.Rfc
                BitacoraInfo.NumBuscados += DicFiles.Count
                ' Details are appended across calls for the same reason: the Finally recounts
                ' errors from this whole list.
                If BitacoraDetails Is Nothing Then
                    BitacoraDetails = New List(Of CLS_BitacoraMultiempresa_Info.detailsInfo)
                End If

                If DicFiles IsNot Nothing AndAlso DicFiles.Count > 0 Then
                    Dim objGralConfigBAL As New CLS_GeneralConfigBAL
                    Dim objGralConfig = objGralConfigBAL.GetGeneralConfig

                    ' With MoveXML False both paths are empty strings. Only ErrorFolderPath is
                    ' passed on, to GetXmlFileInfo.
                    Dim ErrorFolderPath As String = IIf(MoveXML, objGralConfig.ImportErrorPath, String.Empty)
                    Dim ProcesedFolderPath As String = IIf(MoveXML, objGralConfig.ImportProcesedPath, String.Empty)

                    Dim eTraslados As New CLS_gTrasladosInfo
                    Dim eRetenciones As New CLS_gRetencionesInfo

                    ' One-based position of the next row in the view. It rises once per file
                    ' processed in the ForEach, across all blocks, and is compared at the end of
                    ' each block to decide when the While stops.
                    Dim RowCountMoved As Integer = 1
                    ' A growing SQL-style list of quoted UUIDs, for example 'A1','B2'. It is never
                    ' reset between blocks, so the duplicate test and the status query see every
                    ' UUID collected so far in this call.
                    Dim sbUUIDS As String = String.Empty
                    Dim TotNumberOfFiles As Integer = 1
                    Dim dtLstUuidCopy As DataTable
                    ' Counts every DicFiles entry that gets no dtLstUuid row, either because its
                    ' UUID is empty or because it was already collected. It is used for the
                    ' progress denominators and for the stop test.
                    Dim errEmptyUUID As Integer = 0
                    Dim GeneralResult As String = String.Empty

                    If DicFiles.Count > 0 Then
                        ' Repeats the block pass until the stop test at the end of a block is met.
                        ' Each entry either adds a dtLstUuid row, later processed and counted in
                        ' RowCountMoved, or adds to errEmptyUUID. So after the last block the two
                        ' sum to DicFiles.Count and the loop ends.
                        While TerminaAllXml = False
                            ' iXml is the first dictionary index of the block: 0, 1000, 2000 and
                            ' so on. With 2500 files there are three blocks, starting at 0, 1000
                            ' and 2000.
                            For iXml As Integer = 0 To DicFiles.Count - 1 Step 1000
                                'SPLASH
                                Dim BulkImport As CLS_gMaestraDAL
                                Dim UUID_IsCancelled As String
                                ' Clearing here keeps a block from reprocessing rows already
                                ' imported by the previous block.
                                dtLstUuid.Clear()
                                Dim iCount = 0
                                Dim FileInfoXml As FileInfo
                                Dim drRow As DataRow
                                Dim drUUID As DataRow
                                Dim bacth As CLS_BackgroundResponseInfo

                                ' iCount runs from 0 through 999, so one pass reads at most 1000
                                ' entries, matching the For step. The last block stops early
                                ' through the Exit Do test.
                                Do
                                    Dim xCallback = Callback
                                    bacth = New CLS_BackgroundResponseInfo
                                    bacth.StepCustom = "MESSAGESPLASH"
                                    bacth.MssgGral = "Espere un momento"
                                    ' The splash text shows the one-based absolute position. For
                                    ' iXml 1000 and iCount 4 it reads "Verificando XML 1005 de N".
                                    bacth.MssgDet = String.Format("Verificando XML {0} de {1}", iXml + iCount + 1, DicFiles.Count)
                                    xCallback.FireEvent(bacth)

                                    ' The test runs before any read, so ElementAtOrDefault is
                                    ' never asked for an index past the end. The last block stops
                                    ' exactly at DicFiles.Count.
                                    If (iXml + iCount) = DicFiles.Count Then
                                        Exit Do
                                    End If

                                    'Si Cada 999 archivos realiza la Actualización de status
                                    'Puede ampliarse esta cantidad al numero disponible en SQL, pero por Temas de seguridad es bueno Importar cada 999 archivos para poder solo revertirlo por uno solo
                                    'si sale un error.
                                    FileInfoXml = DicFiles.Keys.ElementAtOrDefault(iXml + iCount)
                                    ' The UUID comes from the file contents through GetUUID. An
                                    ' empty result is counted as skipped rather than imported.
                                    Dim uuidXml = GetUUID(FileInfoXml.FullName)

                                    ' The matching value is read by the same index. Keys and
                                    ' Values of one unchanged Dictionary enumerate in
                                    ' corresponding order, so it belongs to the same file.
                                    UUID_IsCancelled = DicFiles.Values.ElementAtOrDefault(iXml + iCount)

                                    ' Files without a UUID never enter dtLstUuid, so they produce
                                    ' no view row and no log detail.
                                    If String.IsNullOrEmpty(uuidXml) Then
                                        errEmptyUUID += 1
                                    Else
                                        ' The search includes the surrounding quotes and doubled
                                        ' apostrophes, so it matches whole entries only. For
                                        ' example, 'A1' is found in 'X9','A1', but 'A' is not.
                                        If sbUUIDS.Contains("'" & uuidXml.Replace("'", "''") & "'") Then
                                            errEmptyUUID += 1
                                        Else
                                            drRow = dtLstUuid.NewRow
                                            drRow("File") = FileInfoXml.FullName
                                            drRow("UUID") = uuidXml
                                            drRow("Cancelado") = UUID_IsCancelled
                                            dtLstUuid.Rows.Add(drRow)
                                            ' The first UUID is written without a leading comma
                                            ' and later ones with one, giving a list ready for an
                                            ' IN clause.
                                            If String.IsNullOrEmpty(sbUUIDS) Then
                                                sbUUIDS = "'" & drRow("UUID").ToString.Replace("'", "''") & "'"
                                            Else
                                                sbUUIDS += ",'" & drRow("UUID").ToString.Replace("'", "''") & "'"
                                            End If
                                        End If
                                    End If

                                    ' The counter is advanced after both the skip path and the add
                                    ' path, so each dictionary index is visited once per block.
                                    iCount += 1
                                Loop While iCount <= 999

                                ' Assigned rather than added, so earlier per-file increments are
                                ' replaced by the running skip count. When BitacoraDetails has
                                ' entries, the final figure is recomputed in the Finally.
                                BitacoraInfo.NumError = errEmptyUUID
                                ' One query per block returns the already-stored rows for every
                                ' UUID collected so far. The per-file check below looks the
                                ' current UUID up in this table instead of querying again.
                                dtEstatusUUIDs = dgMaestra.GetListaUUIDGStatus(sbUUIDS)

                                Dim ErrorMsgByFile As String = String.Empty

                                ' A new DAL object per block means each InsertBooksG call writes
                                ' only that block's rows.
                                BulkImport = New CLS_gMaestraDAL

                                ' Each book is registered with its schema and the book name it is
                                ' inserted under. The nomina code below finds books by name
                                ' through BooksList.Find, so these names must match the literals
                                ' used there ("gComprobanteENC", "gComprobanteDET" and BookName).
                                BulkImport.BooksList = New List(Of CLS_gMaestraDAL.GuardataBooks)
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaTableGL, dgMaestra.BookName))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaTableComprobantesGL, dgComprobante.BookName))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaTableComprobantes_DetailsGL, dgComprobante.BookDetailName))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchematraslapdosGL, "gTraslados"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaRetencionesGL, "gRetenciones"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaPagosPagoGL, "ComplementosPagosPago"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaPagosDoctoRelacionadoGL, "ComplementosPagosDoctoRelacionado"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaPagosImpuestosGL, "ComplementosPagosImpuestos"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaPagosTrasladoGL, "ComplementosPagosTraslado"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaPagosRetencionGL, "ComplementosPagosRetencion"))

                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaRecibo, "gRecibos"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaBitacora, "gBitacora"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaImpuestoProducto, "gImpuestoProducto"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaComercioExterior, "gComercioExterior"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaComercioExteriorMercancia, "gComercioExteriorMercancia"))
                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaMercanciaDescripcionEspecifica, "gMercanciaDescripcionEspecifica"))

                                ' Must mirror the schema loading above: the three schemas are only
                                ' non-Nothing under this same license test.
                                If CONFIG.CONN_STRING_LICENSE = "PACC-AR00-0000-0001" Then
                                    BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaAddendaNumOrden, "AddendaNumOrden"))
                                    BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaValesDeDespensa, "ValesDeDespensa"))
                                    BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaValesDeDespensaDet, "ValesDeDespensaDET"))
                                End If

                                BulkImport.BooksList.Add(BulkImport.AddDTToProcessG(SchemaFilesAttach, "dbFILESATTACH"))

                                ' The per-book id counters restart at zero for every block. The
                                ' nomina code later uses them both as the next id and, minus one,
                                ' as row positions in the book tables, so it relies on each row's
                                ' index matching its id.
                                BulkImport.IdMaestra = 0
                                BulkImport.IdComprobante = 0
                                BulkImport.IdImpuestoTras = 0
                                BulkImport.IdImpuestoRet = 0
                                BulkImport.IdPago = 0
                                BulkImport.IdPagoDocto = 0
                                BulkImport.IdPagoImpuesto = 0
                                BulkImport.IdPagoRet = 0
                                BulkImport.IdPagoTras = 0
                                BulkImport.IdRecibo = 0
                                BulkImport.IdBitacora = 0
                                BulkImport.IdComercioExterior = 0
                                BulkImport.IdComercioExteriorMercancia = 0
                                BulkImport.IdMercanciaDescripcionEspecifica = 0

#Region "FOREACH"

                                'Con este listado de UUIDos se realiza la importación Individual
                                For Each drLstUuid As DataRow In dtLstUuid.Rows
                                    ' An empty sMessageResult at the Finally means the file was
                                    ' imported. Any exception in the Try sets it, so the Try only
                                    ' needs to throw to mark a failure.
                                    Dim sMessageResult As String = String.Empty
                                    Dim binfo As New CLS_BitacoraMultiempresa_Info.detailsInfo
                                    ' Reset per file so the Catch can tell whether GetXmlFileInfo
                                    ' produced a row. If it did not, a fallback row is built
                                    ' there.
                                    drUUID = Nothing
                                    Try

                                        binfo.Archivo = drLstUuid("File")
                                        binfo.RealizadoPor = gUsuario.Nombre
                                        binfo.FechaCreacion = Date.Now
                                        binfo.RFCEmpresa = eComp.Rfc
                                        binfo.UUID = drLstUuid("UUID")

                                        Dim Cancelado As Boolean
                                        UUID_IsCancelled = drLstUuid("Cancelado").ToString

                                        ' Numeric strings go through Int64 to Boolean, so "0"
                                        ' gives False and any other number, such as "1" or "2",
                                        ' gives True. Other strings rely on VB's implicit
                                        ' String-to-Boolean conversion, such as "True" or "False",
                                        ' which throws on any other text and sends the file to the
                                        ' Catch.
                                        If IsNumeric(UUID_IsCancelled) Then
                                            Cancelado = Convert.ToBoolean(Convert.ToInt64(UUID_IsCancelled))
                                        Else
                                            Cancelado = UUID_IsCancelled
                                        End If

                                        ' Returns a SourceTable row describing the file.
                                        ' ResultMessage is empty when the file passed its checks,
                                        ' and a non-empty message stops the import further down at
                                        ' the parse step.
                                        drUUID = GetXmlFileInfo(objGralConfig.TipoFecha, drLstUuid("File"), ErrorFolderPath, SourceTable, Nothing, Cancelado)

                                        Dim ErrorMess_DRUUID = drUUID("ResultMessage").ToString

                                        ' A comprobante that is neither issued by nor issued to
                                        ' this company gets IsValid 2. Its row is still shown
                                        ' through NEWROW, and then the exception carries the
                                        ' message to the Finally, which adds the file name to
                                        ' XLMErrorImport.
                                        If ErrorMess_DRUUID.Contains("no fue emitido") Or ErrorMess_DRUUID = "Este Comprobante no fue emitido por, ni para esta empresa." Then
                                            drUUID("ResultMessage") = "Este Comprobante no fue emitido por, ni para esta empresa"
                                            drUUID("IsValid") = 2
                                            BitacoraInfo.NumError += 1
                                            drUUID("RFCEmpresa") = eComp.Rfc
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {
                                                .StepCustom = "NEWROW",
                                                .Obj = drUUID
                                            })
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {
                                                .StepCustom = "MESSAGESPLASH",
                                                .MssgGral = String.Format("Importando {0} de {1}", RowCountMoved, DicFiles.Count - errEmptyUUID),
                                                .MssgDet = drLstUuid("UUID")
                                            })
                                            ' The thrown text must keep containing the phrase
                                            ' tested in the Finally, or the file would stop being
                                            ' listed in XLMErrorImport.
                                            Throw New Exception("Este Comprobante no fue emitido por, ni para esta empresa")
                                        Else
                                            ' Origen is normalised to an empty string so later
                                            ' string tests on it do not meet DBNull.
                                            If drUUID("Origen") Is DBNull.Value OrElse String.IsNullOrEmpty(drUUID("Origen")) Then
                                                drUUID("Origen") = String.Empty
                                            End If
                                            drUUID("RFCEmpresa") = eComp.Rfc
                                            ' NEWROW adds the row to the view before any import
                                            ' work. The UPDATEROW sent in the Finally then updates
                                            ' it by position.
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {
                                                .StepCustom = "NEWROW",
                                                .Obj = drUUID
                                            })
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {
                                                .StepCustom = "MESSAGESPLASH",
                                                .MssgGral = String.Format("Importando {0} de {1}", RowCountMoved, DicFiles.Count - errEmptyUUID),
                                                .MssgDet = drLstUuid("UUID")
                                            })
                                        End If

                                        ' The comercio exterior data is passed unchanged to every
                                        ' BuildDataBooksG call for this file.
                                        Dim ListComp = ComplementoComercioExteriorInfoFile

                                        ComprobanteXmlStr = drLstUuid("File")

                                        Dim headerdatatable As DataRow() = Nothing
                                        ' The filter quotes the UUID in a DataTable.Select
                                        ' expression. The lookup only runs when the block query
                                        ' returned rows.
                                        If dtEstatusUUIDs IsNot Nothing AndAlso dtEstatusUUIDs.Rows.Count > 0 Then
                                            headerdatatable = dtEstatusUUIDs.Select(String.Format("UUID='{0}'", drUUID("UUID")))
                                        End If

                                        If headerdatatable IsNot Nothing AndAlso headerdatatable.Count > 0 Then
                                            Dim Cancelado_Estatus = headerdatatable(0)(1).ToString

                                            ' A comprobante stored as not cancelled ("0") whose
                                            ' DicFiles flag is "1" is queued for the status update
                                            ' after all blocks. Either way, a stored comprobante
                                            ' is not imported again.
                                            If headerdatatable(0)(1).ToString = "0" And UUID_IsCancelled = "1" Then
                                                ListComprobantes.Add(headerdatatable(0)(0).ToString.Replace("'", "''"))
                                            End If
                                            drUUID("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", drUUID("Serie"), drUUID("Folio"))
                                            drUUID("IsValid") = 2
                                            BitacoraInfo.NumError += 1
                                            ' "El comprobante ya existe" is what the Finally looks
                                            ' for to add the file to XMLImportados, so an existing
                                            ' comprobante is reported in the return value like an
                                            ' imported one.
                                            Throw New Exception("El comprobante ya existe")
                                        End If

                                        ' Files that fail IsValid throw nothing and leave
                                        ' sMessageResult empty, so the Finally marks them
                                        ' "Importado ok", although no book rows were built for
                                        ' them.
                                        If IsValid(ComprobanteXmlStr) Then

                                            Dim comprobante33 As New Facturak.EntityObjects.cfdv3_3.Comprobante
                                            Dim comprobante32 As New Facturak.EntityObjects.cfdv3_2.Comprobante

                                            ' The object built from the raw XML text is handed to
                                            ' the version-specific builder below as its first
                                            ' argument.
                                            eMaestra.XML = ReadTextFile(ComprobanteXmlStr, Nothing)
                                            Dim ecomprobanteInfo As New CLS_gComprobanteInfo
                                            ecomprobanteInfo = CreategComprobanteObject(Nothing, eMaestra, 0)

                                            Dim version = drUUID("Version").ToString
                                            ' Only "3.3" uses the 3.3 reader. Every other version
                                            ' string is loaded with the 3.2 reader, and ISH tax
                                            ' data is set on the master only in that branch.
                                            If version = "3.3" Then
                                                comprobante33 = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(ComprobanteXmlStr)
                                                eMaestra = CreategMaestraObject(drUUID)
                                                ecomprobanteInfo = CreategComprobanteObject3_3(ecomprobanteInfo, comprobante33, ComprobanteXmlStr)
                                                eMaestra.Descuento = Convert.ToDouble(GetDescuento33(comprobante33))
                                                sUuidComprobante = eMaestra.uuid
                                            Else
                                                comprobante32 = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(ComprobanteXmlStr)
                                                eMaestra = CreategMaestraObject(drUUID)
                                                SetImpuestoISH(eMaestra, comprobante32)
                                                ecomprobanteInfo = CreategComprobanteObject(ecomprobanteInfo, comprobante32, ComprobanteXmlStr)
                                                sUuidComprobante = eMaestra.uuid
                                                eMaestra.Descuento = Convert.ToDouble(GetDescuento32(comprobante32))
                                            End If
                                            ' This is checked only after both objects are built,
                                            ' so a parse failure above still surfaces as an
                                            ' exception in the Catch rather than through this
                                            ' message.
                                            If Not String.IsNullOrEmpty(drUUID("ResultMessage").ToString) Then
                                                Throw New Exception(drUUID("ResultMessage").ToString)
                                            End If

                                            Dim eTrasladosList As List(Of CLS_gTrasladosInfo)
                                            Dim eRetencionesList As List(Of CLS_gRetencionesInfo)
                                            ' Here the test is on "3.2", not "3.3", so a version
                                            ' that is neither reads its taxes from the 3.3 object,
                                            ' which in that case is still the empty instance
                                            ' created above.
                                            If version = "3.2" Then
                                                eTrasladosList = dgMaestra.GetImpuestosTrasladados32G(comprobante32)
                                                eRetencionesList = dgMaestra.GetImpuestosRetenidos32G(comprobante32)
                                            Else
                                                eTrasladosList = dgMaestra.GetImpuestosTrasladados33G(comprobante33)
                                                eRetencionesList = dgMaestra.GetImpuestosRetenidos33G(comprobante33)
                                            End If

                                            Dim ListaPagosInfo As List(Of CLS_Pago)
                                            ' Payment complements are read only for 3.3. For every
                                            ' other version the list stays Nothing, and
                                            ' BuildDataBooksG receives it that way.
                                            If version = "3.3" Then
                                                ListaPagosInfo = dgMaestra.GetPagosG(ComprobanteXmlStr)
                                            Else
                                                ListaPagosInfo = Nothing
                                            End If

                                            ' A version other than "3.2" or "3.3" reaches neither
                                            ' BuildDataBooksG call, so it adds no book rows. The
                                            ' file is still counted as imported if no exception
                                            ' occurs.
                                            If version = "3.2" Then
                                                Dim resInsert = BulkImport.BuildDataBooksG(eMaestra, ecomprobanteInfo, eTrasladosList, eRetencionesList, ListaPagosInfo, ListComp, "", Nothing, Nothing)
                                                If Not String.IsNullOrEmpty(resInsert) Then
                                                    Throw New Exception(resInsert)
                                                End If
                                            End If

                                            If version = "3.3" Then
                                                ' A 3.3 comprobante without payment complements is
                                                ' built once with the empty list.
                                                If ListaPagosInfo.Count = 0 Then
                                                    Dim resInsert = BulkImport.BuildDataBooksG(eMaestra, ecomprobanteInfo, eTrasladosList, eRetencionesList, ListaPagosInfo, ListComp, "", Nothing, Nothing)
                                                    If Not String.IsNullOrEmpty(resInsert) Then
                                                        Throw New Exception(resInsert)
                                                    End If
                                                Else
                                                    ' INICIO. Se puede dar el caso de que el comprobante ya sea un comprobante que en su SAT cuente con mas de un complemento de pago
                                                    Dim UuidAnterior = eMaestra.uuid
                                                    ' Each payment is built as its own set of rows with
                                                    ' a one-item list. From the second payment on, the
                                                    ' UUID gets a suffix, so a UUID U with three
                                                    ' payments gives rows U, U-1 and U-2. eMaestra.uuid
                                                    ' keeps the last suffix after the loop, which the
                                                    ' nomina code below reads.
                                                    For pago = 0 To ListaPagosInfo.Count - 1
                                                        Dim ListPagosTemporales = New List(Of CLS_Pago)
                                                        ListPagosTemporales.Add(ListaPagosInfo.Item(pago))
                                                        If pago > 0 Then
                                                            eMaestra.uuid = $"{UuidAnterior}-{pago.ToString()}"
                                                            ecomprobanteInfo.UUID = $"{UuidAnterior}-{pago.ToString()}"
                                                        End If
                                                        Dim resInsert = BulkImport.BuildDataBooksG(eMaestra, ecomprobanteInfo, eTrasladosList, eRetencionesList, ListPagosTemporales, ListComp, "", Nothing, Nothing)
                                                        If Not String.IsNullOrEmpty(resInsert) Then
                                                            Throw New Exception(resInsert)
                                                        End If
                                                    Next
                                                    ' FIN.
                                                End If
                                            End If

                                            'END SI FUE CORRECTO EL COMPROBANTE
                                            ''CONTENEDOR PARA VALIDAR SI VIENE UN XML COMPLEMENTO PARA RECIBOS DE NÓMINA
                                            Dim objbreciboV32 As New CLS_ReciboBAL()
                                            Dim b32Recibo As Facturak.EntityObjects.cfdv3_2.Comprobante = New Facturak.EntityObjects.cfdv3_2.Comprobante()
                                            Dim listNomina = New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)()
                                            Dim newEntidadNomina As CFDLib.Entities.NominaEntity = New CFDLib.Entities.NominaEntity()
                                            ' The nomina receipt path runs only for comprobantes
                                            ' whose Origen is exactly "Recibos de Nómina". It
                                            ' needs a 3.2-shaped comprobante, because the recibo
                                            ' builders below take a cfdv3_2 object.
                                            If eMaestra.Origen = "Recibos de Nómina" Then
                                                Dim VersionNomina As String = ""
                                                ' The 3.3 comprobante is copied field by field into
                                                ' a 3.2 object. The receptor address is filled with
                                                ' empty strings, and each concept's ClaveUnidad
                                                ' becomes the 3.2 unidad.
                                                If version = "3.3" Then
                                                    b32Recibo.Complemento = New Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento()
                                                    b32Recibo.Complemento.Any = comprobante33.Complemento.Any
                                                    b32Recibo.Emisor = New Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor()
                                                    b32Recibo.Emisor.rfc = comprobante33.Emisor.Rfc
                                                    b32Recibo.Emisor.nombre = comprobante33.Emisor.Nombre
                                                    b32Recibo.Receptor = New Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor()
                                                    b32Recibo.Receptor.rfc = comprobante33.Receptor.Rfc
                                                    b32Recibo.Receptor.nombre = comprobante33.Receptor.Nombre
                                                    b32Recibo.Receptor.Domicilio = New Facturak.EntityObjects.cfdv3_2.t_Ubicacion()
                                                    b32Recibo.Receptor.Domicilio.calle = ""
                                                    b32Recibo.Receptor.Domicilio.noExterior = ""
                                                    b32Recibo.Receptor.Domicilio.noInterior = ""
                                                    b32Recibo.Receptor.Domicilio.referencia = ""
                                                    b32Recibo.Receptor.Domicilio.colonia = ""
                                                    b32Recibo.Receptor.Domicilio.localidad = ""
                                                    b32Recibo.Receptor.Domicilio.municipio = ""
                                                    b32Recibo.Receptor.Domicilio.estado = ""
                                                    b32Recibo.Receptor.Domicilio.pais = ""
                                                    b32Recibo.Receptor.Domicilio.codigoPostal = ""
                                                    b32Recibo.serie = comprobante33.Serie
                                                    b32Recibo.folio = comprobante33.Folio
                                                    b32Recibo.Moneda = comprobante33.Moneda
                                                    b32Recibo.TipoCambio = comprobante33.TipoCambio.ToString
                                                    b32Recibo.metodoDePago = comprobante33.MetodoPago
                                                    b32Recibo.condicionesDePago = comprobante33.CondicionesDePago
                                                    b32Recibo.formaDePago = comprobante33.FormaPago
                                                    b32Recibo.subTotal = comprobante33.SubTotal
                                                    b32Recibo.total = comprobante33.Total
                                                    b32Recibo.Conceptos = New List(Of Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto)
                                                    For Each OConcepto In comprobante33.Conceptos
                                                        Dim tConcepto As New Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto
                                                        tConcepto.cantidad = OConcepto.Cantidad
                                                        tConcepto.descripcion = OConcepto.Descripcion
                                                        tConcepto.importe = OConcepto.Importe
                                                        tConcepto.noIdentificacion = OConcepto.NoIdentificacion
                                                        tConcepto.unidad = OConcepto.ClaveUnidad
                                                        tConcepto.valorUnitario = OConcepto.ValorUnitario
                                                        b32Recibo.Conceptos.Add(tConcepto)
                                                    Next
                                                    ' This needs at least one concept in the 3.3
                                                    ' comprobante, or the indexer throws and the file
                                                    ' goes to the Catch.
                                                    b32Recibo.Conceptos(0).descripcion = comprobante33.Conceptos(0).Descripcion
                                                Else
                                                    ' For 3.2 the same loaded object is used directly,
                                                    ' so nothing is copied.
                                                    b32Recibo = comprobante32
                                                End If

                                                Dim nominaTest As DataSet = New DataSet
                                                ' A parse failure is ignored here. The DataSet then
                                                ' lacks a Nomina table, and the receipt rows below
                                                ' are simply skipped.
                                                Try
                                                    nominaTest.ReadXml(ComprobanteXmlStr)
                                                Catch ex As Exception
                                                End Try

                                                Dim ListDataSetNomina As New List(Of CLS_BookDataset)
                                                Dim VersionNominaXml As String = String.Empty

                                                ' The nomina version is taken from the Version
                                                ' column of the first Nomina row. "1.2" can yield
                                                ' several datasets through
                                                ' GetNomina12BookDataSet_List. Any other value is
                                                ' treated as "1.1" and yields exactly one.
                                                If nominaTest IsNot Nothing AndAlso nominaTest.Tables.Contains("Nomina") AndAlso nominaTest.Tables("Nomina").Rows.Count > 0 Then
                                                    If nominaTest.Tables("Nomina").Columns.Contains("Version") Then
                                                        If nominaTest.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                                                            VersionNominaXml = "1.2"
                                                            ListDataSetNomina = objbreciboV32.GetNomina12BookDataSet_List(ComprobanteXmlStr, b32Recibo, eMaestra.uuid)
                                                        Else
                                                            VersionNominaXml = "1.1"
                                                            Dim dsRecibo As CLS_BookDataset = objbreciboV32.GetNominaBookDataSet(ComprobanteXmlStr, b32Recibo, eMaestra.uuid)
                                                            ListDataSetNomina.Add(dsRecibo)
                                                        End If
                                                    End If
                                                End If

                                                ' ContadorRec numbers the datasets. Dataset 0 reuses
                                                ' the master and comprobante rows already built for
                                                ' this file, and each later one gets cloned rows
                                                ' with a "-n" UUID suffix.
                                                If ListDataSetNomina.Count > 0 Then
                                                    Dim ContadorRec As Integer = 0
                                                    For Each DataSetNomina In ListDataSetNomina
                                                        Dim versionN = VersionNominaXml
                                                        ' These values are read from the first header row of
                                                        ' the dataset and copied onto the master row after
                                                        ' the receipt rows are written.
                                                        Dim ClaveRecibo = If(Not String.IsNullOrEmpty(DataSetNomina.HeaderTable.Rows(0)("ClaveNomina").ToString), DataSetNomina.HeaderTable.Rows(0)("ClaveNomina").ToString, String.Empty)
                                                        If ContadorRec > 0 Then
                                                            ' The dashless UUID inside the key gets the counter
                                                            ' appended. For UUID "AB-CD" and key "N_ABCD",
                                                            ' dataset 1 gives "N_ABCD1". This keeps the keys of
                                                            ' later datasets distinct.
                                                            ClaveRecibo = ClaveRecibo.Replace(eMaestra.uuid.Replace("-", ""), String.Format("{0}{1}", eMaestra.uuid.Replace("-", ""), ContadorRec.ToString))
                                                        End If
                                                        ' FechaPago is reformatted to the "yyyy-MM-dd
                                                        ' H:mm:ss" pattern, with a single-digit hour where
                                                        ' it applies. An empty value stays an empty string.
                                                        Dim FechaPago = If(Not String.IsNullOrEmpty(DataSetNomina.HeaderTable.Rows(0)("FechaPago").ToString), Convert.ToDateTime(DataSetNomina.HeaderTable.Rows(0)("FechaPago")).ToString("yyyy-MM-dd H:mm:ss"), String.Empty)
                                                        Dim PeriodicidadPago = If(Not String.IsNullOrEmpty(DataSetNomina.HeaderTable.Rows(0)("PeriodicidadPago").ToString), DataSetNomina.HeaderTable.Rows(0)("PeriodicidadPago").ToString, String.Empty)
                                                        ' One gRecibos row is built for each header row,
                                                        ' with every optional column copied only when the
                                                        ' source table has it and DBNull used otherwise.
                                                        For Each rowNR As DataRow In DataSetNomina.HeaderTable.Rows
                                                            'INICIO. Se genera el DR desde un inicio para la tabla gRecibo  :d

                                                            Dim newDrRecibo = SchemaRecibo.NewRow()
                                                            ' NUM_DOC takes the current IdRecibo, which is
                                                            ' advanced right after the row is added, so ids stay
                                                            ' consecutive within the block.
                                                            newDrRecibo("NUM_DOC") = BulkImport.IdRecibo
                                                            newDrRecibo("CVE_BLOQ") = 0
                                                            newDrRecibo("FHA_ALTA") = Date.Now.ToString("yyyy-MM-dd H:mm:ss")
                                                            newDrRecibo("USUARIO") = gUsuario.Iniciales
                                                            newDrRecibo("NUMDOCPADRE") = 0
                                                            newDrRecibo("BLQPADRE") = 0
                                                            newDrRecibo("CONT_ENC") = 1

                                                            newDrRecibo("ClaveNomina") = ClaveRecibo
                                                            newDrRecibo("ComprobanteBookId") = 0
                                                            ' IdComprobante is treated as one past the last
                                                            ' comprobante row. If it is 5, dataset 0's receipts
                                                            ' point to row 4, already built for this file.
                                                            ' Dataset 1's receipts point to 5, the row appended
                                                            ' by the clone block below, which runs after this
                                                            ' loop.
                                                            newDrRecibo("ComprobanteId") = BulkImport.IdComprobante - If(ContadorRec = 0, 1, 0)

                                                            ' The Contains test lets 1.1 and 1.2 header tables,
                                                            ' which carry different columns, share one mapping
                                                            ' without throwing on a missing column.
                                                            newDrRecibo("TipoNomina") = If(rowNR.Table.Columns.Contains("TipoNomina"), rowNR("TipoNomina"), DBNull.Value)
                                                            newDrRecibo("EmisorCurp") = If(rowNR.Table.Columns.Contains("EmisorCurp"), rowNR("EmisorCurp"), DBNull.Value)
                                                            newDrRecibo("Sindicalizado") = If(rowNR.Table.Columns.Contains("Sindicalizado"), rowNR("Sindicalizado"), DBNull.Value)
                                                            newDrRecibo("ClaveEntFed") = If(rowNR.Table.Columns.Contains("ClaveEntFed"), rowNR("ClaveEntFed"), DBNull.Value)
                                                            newDrRecibo("SubRFCLabora") = If(rowNR.Table.Columns.Contains("SubRFCLabora"), rowNR("SubRFCLabora"), DBNull.Value)
                                                            newDrRecibo("TipoOtroPago") = If(rowNR.Table.Columns.Contains("TipoOtroPago"), rowNR("TipoOtroPago"), DBNull.Value)
                                                            newDrRecibo("OtroPagoClave") = If(rowNR.Table.Columns.Contains("OtroPagoClave"), rowNR("OtroPagoClave"), DBNull.Value)
                                                            newDrRecibo("Version") = If(rowNR.Table.Columns.Contains("Version"), rowNR("Version"), DBNull.Value)
                                                            newDrRecibo("Series_Folios") = If(rowNR.Table.Columns.Contains("Series_Folios"), rowNR("Series_Folios"), DBNull.Value)
                                                            newDrRecibo("ConceptoPago") = If(rowNR.Table.Columns.Contains("ConceptoPago"), rowNR("ConceptoPago"), DBNull.Value)
                                                            newDrRecibo("FormaPago") = If(rowNR.Table.Columns.Contains("FormaPago"), rowNR("FormaPago"), DBNull.Value)
                                                            newDrRecibo("CondicionesDePago") = If(rowNR.Table.Columns.Contains("CondicionesDePago"), rowNR("CondicionesDePago"), DBNull.Value)
                                                            newDrRecibo("MetodoPago") = If(rowNR.Table.Columns.Contains("MetodoPago"), rowNR("MetodoPago"), DBNull.Value)
                                                            newDrRecibo("ErrorMessage") = If(rowNR.Table.Columns.Contains("ErrorMessage"), rowNR("ErrorMessage"), DBNull.Value)
                                                            newDrRecibo("NoInterior") = If(rowNR.Table.Columns.Contains("NoInterior"), rowNR("NoInterior"), DBNull.Value)
                                                            newDrRecibo("IdOperation") = If(rowNR.Table.Columns.Contains("IdOperation"), rowNR("IdOperation"), DBNull.Value)
                                                            newDrRecibo("Folio") = If(rowNR.Table.Columns.Contains("Folio"), rowNR("Folio"), DBNull.Value)
                                                            newDrRecibo("TipoRegimen") = If(rowNR.Table.Columns.Contains("TipoRegimen"), rowNR("TipoRegimen"), DBNull.Value)
                                                            newDrRecibo("TipoPercepcion_Deduccion") = If(rowNR.Table.Columns.Contains("TipoPercepcion_Deduccion"), rowNR("TipoPercepcion_Deduccion"), DBNull.Value)
                                                            newDrRecibo("TipoMovimiento") = If(rowNR.Table.Columns.Contains("TipoMovimiento"), rowNR("TipoMovimiento"), DBNull.Value)
                                                            newDrRecibo("TipoJornada") = If(rowNR.Table.Columns.Contains("TipoJornada"), rowNR("TipoJornada"), DBNull.Value)
                                                            newDrRecibo("TipoHorasExtra") = If(rowNR.Table.Columns.Contains("TipoHorasExtra"), rowNR("TipoHorasExtra"), DBNull.Value)
                                                            newDrRecibo("TipoContrato") = If(rowNR.Table.Columns.Contains("TipoContrato"), rowNR("TipoContrato"), DBNull.Value)
                                                            newDrRecibo("Sucursal") = If(rowNR.Table.Columns.Contains("Sucursal"), rowNR("Sucursal"), DBNull.Value)
                                                            newDrRecibo("Serie") = If(rowNR.Table.Columns.Contains("Serie"), rowNR("Serie"), DBNull.Value)
                                                            newDrRecibo("RiesgoPuesto") = If(rowNR.Table.Columns.Contains("RiesgoPuesto"), rowNR("RiesgoPuesto"), DBNull.Value)
                                                            newDrRecibo("RFC") = If(rowNR.Table.Columns.Contains("RFC"), rowNR("RFC"), DBNull.Value)
                                                            newDrRecibo("RegistroPatronal") = If(rowNR.Table.Columns.Contains("RegistroPatronal"), rowNR("RegistroPatronal"), DBNull.Value)
                                                            newDrRecibo("RfcPatronOrigen") = If(rowNR.Table.Columns.Contains("RfcPatronOrigen"), rowNR("RfcPatronOrigen"), DBNull.Value)
                                                            newDrRecibo("Referencia") = If(rowNR.Table.Columns.Contains("Referencia"), rowNR("Referencia"), DBNull.Value)
                                                            newDrRecibo("RazonSocial") = If(rowNR.Table.Columns.Contains("RazonSocial"), rowNR("RazonSocial"), DBNull.Value)
                                                            newDrRecibo("Puesto") = If(rowNR.Table.Columns.Contains("Puesto"), rowNR("Puesto"), DBNull.Value)
                                                            newDrRecibo("PeriodicidadPago") = If(rowNR.Table.Columns.Contains("PeriodicidadPago"), rowNR("PeriodicidadPago"), DBNull.Value)
                                                            newDrRecibo("Pais") = If(rowNR.Table.Columns.Contains("Pais"), rowNR("Pais"), DBNull.Value)
                                                            newDrRecibo("NumSeguridadSocial") = If(rowNR.Table.Columns.Contains("NumSeguridadSocial"), rowNR("NumSeguridadSocial"), DBNull.Value)
                                                            newDrRecibo("NumEmpleado") = If(rowNR.Table.Columns.Contains("NumEmpleado"), rowNR("NumEmpleado"), DBNull.Value)
                                                            newDrRecibo("NoExterior") = If(rowNR.Table.Columns.Contains("NoExterior"), rowNR("NoExterior"), DBNull.Value)
                                                            newDrRecibo("NoControl") = If(rowNR.Table.Columns.Contains("NoControl"), rowNR("NoControl"), DBNull.Value)
                                                            newDrRecibo("Municipio") = If(rowNR.Table.Columns.Contains("Municipio"), rowNR("Municipio"), DBNull.Value)
                                                            newDrRecibo("Moneda") = If(rowNR.Table.Columns.Contains("Moneda"), rowNR("Moneda"), DBNull.Value)
                                                            newDrRecibo("Localidad") = If(rowNR.Table.Columns.Contains("Localidad"), rowNR("Localidad"), DBNull.Value)
                                                            newDrRecibo("Estado") = If(rowNR.Table.Columns.Contains("Estado"), rowNR("Estado"), DBNull.Value)
                                                            newDrRecibo("Email") = If(rowNR.Table.Columns.Contains("Email"), rowNR("Email"), DBNull.Value)
                                                            newDrRecibo("Departamento") = If(rowNR.Table.Columns.Contains("Departamento"), rowNR("Departamento"), DBNull.Value)
                                                            newDrRecibo("CURP") = If(rowNR.Table.Columns.Contains("CURP"), rowNR("CURP"), DBNull.Value)
                                                            newDrRecibo("Concepto") = If(rowNR.Table.Columns.Contains("Concepto"), rowNR("Concepto"), DBNull.Value)
                                                            newDrRecibo("Colonia") = If(rowNR.Table.Columns.Contains("Colonia"), rowNR("Colonia"), DBNull.Value)
                                                            newDrRecibo("CodigoPostal") = If(rowNR.Table.Columns.Contains("CodigoPostal"), rowNR("CodigoPostal"), DBNull.Value)
                                                            newDrRecibo("Clave") = If(rowNR.Table.Columns.Contains("Clave"), rowNR("Clave"), DBNull.Value)
                                                            newDrRecibo("CLABE") = If(rowNR.Table.Columns.Contains("CLABE"), rowNR("CLABE"), DBNull.Value)
                                                            newDrRecibo("Calle") = If(rowNR.Table.Columns.Contains("Calle"), rowNR("Calle"), DBNull.Value)
                                                            newDrRecibo("Banco") = If(rowNR.Table.Columns.Contains("Banco"), rowNR("Banco"), DBNull.Value)
                                                            newDrRecibo("CuentaBancaria") = If(rowNR.Table.Columns.Contains("CuentaBancaria"), rowNR("CuentaBancaria"), DBNull.Value)
                                                            newDrRecibo("Antiguedad") = If(rowNR.Table.Columns.Contains("Antiguedad"), rowNR("Antiguedad"), DBNull.Value)
                                                            newDrRecibo("OrigenRecurso") = If(rowNR.Table.Columns.Contains("OrigenRecurso"), rowNR("OrigenRecurso"), DBNull.Value)
                                                            newDrRecibo("OtroPagoConcepto") = If(rowNR.Table.Columns.Contains("OtroPagoConcepto"), rowNR("OtroPagoConcepto"), DBNull.Value)
                                                            newDrRecibo("FechaPago") = If(rowNR.Table.Columns.Contains("FechaPago"), rowNR("FechaPago"), DBNull.Value)
                                                            newDrRecibo("FechaInicioRelLaboral") = If(rowNR.Table.Columns.Contains("FechaInicioRelLaboral"), rowNR("FechaInicioRelLaboral"), DBNull.Value)
                                                            ' The start date is only reformatted when one was
                                                            ' copied. A non-date text here makes ToDateTime
                                                            ' throw and fails the whole file.
                                                            If Not String.IsNullOrEmpty(newDrRecibo("FechaInicioRelLaboral").ToString) Then
                                                                newDrRecibo("FechaInicioRelLaboral") = Convert.ToDateTime(rowNR("FechaInicioRelLaboral")).ToString("yyyy-MM-dd H:mm:ss")
                                                            End If
                                                            newDrRecibo("FechaInicialPago") = If(rowNR.Table.Columns.Contains("FechaInicialPago"), rowNR("FechaInicialPago"), DBNull.Value)
                                                            newDrRecibo("FechaFinalPago") = If(rowNR.Table.Columns.Contains("FechaFinalPago"), rowNR("FechaFinalPago"), DBNull.Value)
                                                            newDrRecibo("IsInGuardata") = If(rowNR.Table.Columns.Contains("IsInGuardata"), rowNR("IsInGuardata"), DBNull.Value)
                                                            newDrRecibo("IsCanceled") = If(rowNR.Table.Columns.Contains("IsCanceled"), rowNR("IsCanceled"), DBNull.Value)
                                                            newDrRecibo("IdBitacora") = If(rowNR.Table.Columns.Contains("IdBitacora"), rowNR("IdBitacora"), DBNull.Value)
                                                            newDrRecibo("Procesado") = If(rowNR.Table.Columns.Contains("Procesado"), rowNR("Procesado"), DBNull.Value)
                                                            newDrRecibo("Total") = If(rowNR.Table.Columns.Contains("Total"), rowNR("Total"), DBNull.Value)
                                                            newDrRecibo("TipoIncapacidad") = If(rowNR.Table.Columns.Contains("TipoIncapacidad"), rowNR("TipoIncapacidad"), DBNull.Value)
                                                            newDrRecibo("TipodeCambio") = If(rowNR.Table.Columns.Contains("TipodeCambio"), rowNR("TipodeCambio"), DBNull.Value)
                                                            newDrRecibo("Subtotal") = If(rowNR.Table.Columns.Contains("Subtotal"), rowNR("Subtotal"), DBNull.Value)
                                                            newDrRecibo("SalarioDiarioIntegrado") = If(rowNR.Table.Columns.Contains("SalarioDiarioIntegrado"), rowNR("SalarioDiarioIntegrado"), DBNull.Value)
                                                            newDrRecibo("SalarioBaseCotApor") = If(rowNR.Table.Columns.Contains("SalarioBaseCotApor"), rowNR("SalarioBaseCotApor"), DBNull.Value)
                                                            newDrRecibo("NumDiasPagados") = If(rowNR.Table.Columns.Contains("NumDiasPagados"), rowNR("NumDiasPagados"), DBNull.Value)
                                                            newDrRecibo("IVAImporte") = If(rowNR.Table.Columns.Contains("IVAImporte"), rowNR("IVAImporte"), DBNull.Value)
                                                            newDrRecibo("ImportePagadoHorasExtra") = If(rowNR.Table.Columns.Contains("ImportePagadoHorasExtra"), rowNR("ImportePagadoHorasExtra"), DBNull.Value)
                                                            newDrRecibo("ImporteGravado") = If(rowNR.Table.Columns.Contains("ImporteGravado"), rowNR("ImporteGravado"), DBNull.Value)
                                                            newDrRecibo("ImporteExento") = If(rowNR.Table.Columns.Contains("ImporteExento"), rowNR("ImporteExento"), DBNull.Value)
                                                            newDrRecibo("HorasExtra") = If(rowNR.Table.Columns.Contains("HorasExtra"), rowNR("HorasExtra"), DBNull.Value)
                                                            newDrRecibo("DiasIncapacidad") = If(rowNR.Table.Columns.Contains("DiasIncapacidad"), rowNR("DiasIncapacidad"), DBNull.Value)
                                                            newDrRecibo("DiasHorasExtra") = If(rowNR.Table.Columns.Contains("DiasHorasExtra"), rowNR("DiasHorasExtra"), DBNull.Value)
                                                            newDrRecibo("DescuentoIncapacidad") = If(rowNR.Table.Columns.Contains("DescuentoIncapacidad"), rowNR("DescuentoIncapacidad"), DBNull.Value)
                                                            newDrRecibo("MontoRecursoPropio") = If(rowNR.Table.Columns.Contains("MontoRecursoPropio"), rowNR("MontoRecursoPropio"), DBNull.Value)
                                                            newDrRecibo("SubPorcentajeTiempo") = If(rowNR.Table.Columns.Contains("SubPorcentajeTiempo"), rowNR("SubPorcentajeTiempo"), DBNull.Value)
                                                            newDrRecibo("AccionValorMercado") = If(rowNR.Table.Columns.Contains("AccionValorMercado"), rowNR("AccionValorMercado"), DBNull.Value)
                                                            newDrRecibo("AccionPrecioAlOtorgarse") = If(rowNR.Table.Columns.Contains("AccionPrecioAlOtorgarse"), rowNR("AccionPrecioAlOtorgarse"), DBNull.Value)
                                                            newDrRecibo("JubTotalPagado") = If(rowNR.Table.Columns.Contains("JubTotalPagado"), rowNR("JubTotalPagado"), DBNull.Value)
                                                            newDrRecibo("JubTotalParcialidad") = If(rowNR.Table.Columns.Contains("JubTotalParcialidad"), rowNR("JubTotalParcialidad"), DBNull.Value)
                                                            newDrRecibo("JubMontoDiario") = If(rowNR.Table.Columns.Contains("JubMontoDiario"), rowNR("JubMontoDiario"), DBNull.Value)
                                                            newDrRecibo("JubIngresoAcumulable") = If(rowNR.Table.Columns.Contains("JubIngresoAcumulable"), rowNR("JubIngresoAcumulable"), DBNull.Value)
                                                            newDrRecibo("JubIngresoNoAcumulable") = If(rowNR.Table.Columns.Contains("JubIngresoNoAcumulable"), rowNR("JubIngresoNoAcumulable"), DBNull.Value)
                                                            newDrRecibo("SepTotalPagado") = If(rowNR.Table.Columns.Contains("SepTotalPagado"), rowNR("SepTotalPagado"), DBNull.Value)
                                                            newDrRecibo("SepNumAniosServicio") = If(rowNR.Table.Columns.Contains("SepNumAniosServicio"), rowNR("SepNumAniosServicio"), DBNull.Value)
                                                            newDrRecibo("SepUltimoSueldoMensOrd") = If(rowNR.Table.Columns.Contains("SepUltimoSueldoMensOrd"), rowNR("SepUltimoSueldoMensOrd"), DBNull.Value)
                                                            newDrRecibo("SepIngresoAcumulable") = If(rowNR.Table.Columns.Contains("SepIngresoAcumulable"), rowNR("SepIngresoAcumulable"), DBNull.Value)
                                                            newDrRecibo("SepIngresoNoAcumulable") = If(rowNR.Table.Columns.Contains("SepIngresoNoAcumulable"), rowNR("SepIngresoNoAcumulable"), DBNull.Value)
                                                            newDrRecibo("OtroPagoImporte") = If(rowNR.Table.Columns.Contains("OtroPagoImporte"), rowNR("OtroPagoImporte"), DBNull.Value)
                                                            newDrRecibo("OtroPagoSubsidioCausado") = If(rowNR.Table.Columns.Contains("OtroPagoSubsidioCausado"), rowNR("OtroPagoSubsidioCausado"), DBNull.Value)
                                                            newDrRecibo("CompensacionSaldoAFavor") = If(rowNR.Table.Columns.Contains("CompensacionSaldoAFavor"), rowNR("CompensacionSaldoAFavor"), DBNull.Value)
                                                            newDrRecibo("CompensacionAnio") = If(rowNR.Table.Columns.Contains("CompensacionAnio"), rowNR("CompensacionAnio"), DBNull.Value)
                                                            newDrRecibo("CompensacionRemanenteSalFav") = If(rowNR.Table.Columns.Contains("CompensacionRemanenteSalFav"), rowNR("CompensacionRemanenteSalFav"), DBNull.Value)
                                                            newDrRecibo("DeduccionImporte") = If(rowNR.Table.Columns.Contains("DeduccionImporte"), rowNR("DeduccionImporte"), DBNull.Value)
                                                            newDrRecibo("ImporteMonetario") = If(rowNR.Table.Columns.Contains("ImporteMonetario"), rowNR("ImporteMonetario"), DBNull.Value)


                                                            ' Rows go straight into SchemaRecibo, the table
                                                            ' handed to AddDTToProcessG for the gRecibos book.
                                                            SchemaRecibo.Rows.Add(newDrRecibo)
                                                            BulkImport.IdRecibo += 1
                                                            'FIN. Se genera el DR desde un inicio para la tabla gRecibo  :d
                                                        Next

                                                        ' For each extra dataset, a master row is appended
                                                        ' through AddGenericRowG from the book table and the
                                                        ' previous id. IdMaestra is then advanced, so
                                                        ' IdMaestra - 1 names the new row below.
                                                        If ContadorRec > 0 Then
                                                            'eMaestra
                                                            BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows.Add(BulkImport.AddGenericRowG(BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent, BulkImport.IdMaestra - 1))
                                                            BulkImport.IdMaestra += 1

                                                            'eComprobante
                                                            BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows.Add(BulkImport.AddGenericRowG(BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent, BulkImport.IdComprobante - 1))
                                                            ' The detail rows of the comprobante row at
                                                            ' IdComprobante - 1 are copied column by column.
                                                            ' Each copy's NUM_DOC is then set to IdComprobante,
                                                            ' the id of the header row just appended.
                                                            Dim drSchem As DataRow() = BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Select(String.Format("NUM_DOC={0}", BulkImport.IdComprobante - 1))
                                                            For Each dr In drSchem
                                                                Dim row As DataRow = BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.NewRow()
                                                                For Each column As DataColumn In BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Columns
                                                                    row(column.ColumnName) = dr(column.ColumnName)
                                                                Next
                                                                BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Add(row)
                                                                BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).BeginEdit()
                                                                BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1)("NUM_DOC") = BulkImport.IdComprobante
                                                                BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).EndEdit()
                                                            Next
                                                            ' Advanced only after the detail copies, so they
                                                            ' carry the pre-increment value as their NUM_DOC.
                                                            BulkImport.IdComprobante += 1

                                                            ''Actualizar ID Maestra
                                                            BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(BulkImport.IdComprobante - 1).BeginEdit()
                                                            BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(BulkImport.IdComprobante - 1)("IdgMaestra") = BulkImport.IdMaestra - 1
                                                            BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(BulkImport.IdComprobante - 1)("UUID") = String.Format("{0}-{1}", eMaestra.uuid, ContadorRec.ToString)
                                                            BulkImport.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(BulkImport.IdComprobante - 1).EndEdit()

                                                        End If

                                                        ' For dataset 0 this edits the master row
                                                        ' BuildDataBooksG built for the file, and for later
                                                        ' datasets the clone. TipoNomina takes the first
                                                        ' concept's description.
                                                        BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows(BulkImport.IdMaestra - 1).BeginEdit()
                                                        BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows(BulkImport.IdMaestra - 1)("ClaveNomina") = ClaveRecibo
                                                        BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows(BulkImport.IdMaestra - 1)("TipoNomina") = b32Recibo.Conceptos(0).descripcion
                                                        BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows(BulkImport.IdMaestra - 1)("FechaPago") = FechaPago
                                                        BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows(BulkImport.IdMaestra - 1)("PeriodicidadPago") = PeriodicidadPago

                                                        ' Only clones get the suffix, so dataset 0 keeps the
                                                        ' UUID of the file, which for a 3.3 file with
                                                        ' payments already carries the last payment suffix.
                                                        If ContadorRec > 0 Then
                                                            BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows(BulkImport.IdMaestra - 1)("UUID") = String.Format("{0}-{1}", eMaestra.uuid, ContadorRec.ToString)
                                                        End If

                                                        BulkImport.BooksList.Find(Function(x) x.BookName = BulkImport.BookName).DataContent.Rows(BulkImport.IdMaestra - 1).EndEdit()

                                                        ContadorRec += 1
                                                    Next
                                                End If
                                            End If

                                            ' ListXMLFile is not cleared between blocks. Once any
                                            ' file is recorded, every later block also runs
                                            ' InsertBooksG.
                                            ListXMLFile.Add(sUuidComprobante)

                                            Dim ObjAdditional As New CLS_AdditionalComponentsBAL
                                            Try
                                                ' Failures while filling the additional books are
                                                ' ignored, so they never turn a successful import
                                                ' into an error.
                                                ObjAdditional.FillAdditionalBooks(eMaestra.Origen, ComprobanteXmlStr, dsClientes, dsProveedores, dsEmpleados, dsProductos, dsUsuarios, dsCfdi_Pagos)
                                            Catch ex As Exception

                                            End Try
                                            ' Successful files are appended as quoted names,
                                            ' separated by commas, to the string this method
                                            ' returns.
                                            If String.IsNullOrEmpty(XMLImportados) Then
                                                XMLImportados += String.Format("'{0}'", drUUID("FileName"))
                                            Else
                                                XMLImportados += String.Format(",'{0}'", drUUID("FileName"))
                                            End If

                                        End If
                                    Catch ex As Exception

                                        ' The message is cut by StringLimit to 100 characters with
                                        ' "..." and then passed through sqlEscape, so the phrase
                                        ' tests in the Finally see the processed text.
                                        sMessageResult = LORVAVEX.EVRERA.Funciones.sqlEscape(LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 100, "..."))
                                        ' When GetXmlFileInfo itself failed there is no row yet. A
                                        ' minimal row with IsValid 2 is built and sent with
                                        ' NEWROW, so the UPDATEROW in the Finally still has a view
                                        ' row to update.
                                        If drUUID Is Nothing Then
                                            drUUID = SourceTable.NewRow
                                            drUUID("FileName") = Path.GetFileName(drLstUuid("File").ToString)
                                            drUUID("FullFileName") = drLstUuid("File")
                                            drUUID("UUID") = drLstUuid("UUID")
                                            drUUID("IsValid") = 2
                                            drUUID("RFCEmpresa") = eComp.Rfc
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {
                                                .StepCustom = "NEWROW",
                                                .Obj = drUUID
                                            })
                                        End If
                                        drUUID("ResultMessage") = sMessageResult

                                    Finally
                                        ' The status starts as ERROR and is changed only when no
                                        ' exception set sMessageResult. A file is OK only if every
                                        ' step above completed.
                                        binfo.Status = "ERROR"
                                        If String.IsNullOrEmpty(sMessageResult) Then
                                            drUUID("ResultMessage") = "Importado ok"
                                            binfo.Status = "OK"
                                            ListXMLImport.Add(drUUID("FileName"))
                                        Else
                                            ' Files rejected for belonging to another company are
                                            ' added, quoted and comma-separated, to
                                            ' XLMErrorImport, which is declared outside this
                                            ' method.
                                            If sMessageResult.Contains("Este Comprobante no fue emitido por, ni para esta empresa") Then
                                                If String.IsNullOrEmpty(XLMErrorImport) Then
                                                    XLMErrorImport += String.Format("'{0}'", drUUID("FileName"))
                                                Else
                                                    XLMErrorImport += String.Format(",'{0}'", drUUID("FileName"))
                                                End If
                                            End If
                                            ' Files that already existed are added to the returned
                                            ' string as if imported, in addition to being counted
                                            ' in ListXMLError.
                                            If sMessageResult.Contains("El comprobante ya existe") Then
                                                If String.IsNullOrEmpty(XMLImportados) Then
                                                    XMLImportados += String.Format("'{0}'", drUUID("FileName"))
                                                Else
                                                    XMLImportados += String.Format(",'{0}'", drUUID("FileName"))
                                                End If
                                            End If

                                            ' All other failures, and the two cases above, are
                                            ' listed in ListXMLError and counted in NumError.
                                            ListXMLError.Add(drUUID("FileName"))
                                            BitacoraInfo.NumError += 1
                                        End If

                                        ' The detail stores the final ResultMessage, so successes
                                        ' record "Importado ok" and failures the processed
                                        ' exception text.
                                        binfo.Mensaje = drUUID("ResultMessage")
                                        BitacoraDetails.Add(binfo)
                                        ' This runs for every file with an Origen, whatever the
                                        ' outcome, passing the six auto-import switches from the
                                        ' general configuration in a fixed order. A failure only
                                        ' overwrites ResultMessage with the full exception text.
                                        If Not IsDBNull(drUUID("Origen")) AndAlso Not String.IsNullOrEmpty(drUUID("Origen")) Then
                                            Try
                                                Dim lstFillAdditionalBooksOptions As New List(Of Boolean)
                                                lstFillAdditionalBooksOptions.Add(objGralConfig.AutoImportClient)
                                                lstFillAdditionalBooksOptions.Add(objGralConfig.AutoImportSupplier)
                                                lstFillAdditionalBooksOptions.Add(objGralConfig.AutoImportTrabajador)
                                                lstFillAdditionalBooksOptions.Add(objGralConfig.AutoImportProducts)
                                                lstFillAdditionalBooksOptions.Add(objGralConfig.AutoImportSupplierProducts)
                                                lstFillAdditionalBooksOptions.Add(objGralConfig.AutoImportTrabajadorProducts)
                                                Dim additional As New CLS_AdditionalComponentsBAL
                                                additional.FillAdditionalBooks(drUUID("Origen"), drUUID("FullFileName"), lstFillAdditionalBooksOptions)
                                            Catch ex As Exception
                                                drUUID("ResultMessage") = ex.ToString
                                            End Try
                                        End If

                                        Try
                                            ' The source file is deleted after every attempt,
                                            ' imported or not. A failed delete is ignored.
                                            File.Delete(drUUID("FullFileName"))
                                        Catch ex As Exception
                                        End Try
                                        'Se manda la INFO para actualizar el View
                                        If ShowAll Then
                                            ' With ShowAll, the index is the zero-based position
                                            ' of this file's row among the rows added so far.
                                            ' Otherwise it is always 0. StrValue carries IsValid
                                            ' and MssgGral the final message.
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {
                                                .StepCustom = "UPDATEROW",
                                                .IntValue = RowCountMoved - 1,
                                                .StrValue = drUUID("IsValid"),
                                                .MssgGral = drUUID("ResultMessage")})
                                        Else
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {
                                                .StepCustom = "UPDATEROW",
                                                .IntValue = 0,
                                                .StrValue = drUUID("IsValid"),
                                                .MssgGral = drUUID("ResultMessage")})
                                        End If
                                    End Try
                                    ' Advanced after the Finally, so the UPDATEROW above used the
                                    ' value for this file.
                                    RowCountMoved += 1
                                Next
#End Region

                                Try
                                    ' The whole block's book rows are written in one call, and an
                                    ' exception is turned into the ErrorMessages text. Status
                                    ' validation runs only when this text is empty.
                                    ErrorMessages = If(ListXMLFile.Count > 0, BulkImport.InsertBooksG(), String.Empty)
                                Catch ex As Exception
                                    ErrorMessages = ex.Message
                                End Try

                                If String.IsNullOrEmpty(ErrorMessages) Then

                                    ' With ValidarEstatusSAT set, ValidarDocumento is called once
                                    ' for each row of SchemaTableGL after a successful insert.
                                    If objGralConfig.ValidarEstatusSAT Then

                                        For Each tipodoc As DataRow In SchemaTableGL.Rows
                                            ValidarDocumento(tipodoc)
                                        Next
                                    End If

                                End If

                                ' The test runs at the end of every block but is only met once all
                                ' entries are accounted for, as described at the While loop.
                                If (DicFiles.Count - errEmptyUUID) = (RowCountMoved - 1) Then
                                    TerminaAllXml = True
                                End If
                            Next

                        End While

                        'Proceso cambio de status
                        'Sección de Actualización de Estatus UUIDs
                        If ListComprobantes.Count > 0 Then
                            ' Joining with "','" and wrapping in quotes turns [a, b] into 'a','b'
                            ' for a single UpdateStatus_UUIDs call covering all blocks.
                            Dim uuls = String.Join("','", ListComprobantes)
                            bMaestra.UpdateStatus_UUIDs("'" & uuls & "'")
                        End If

                        ' XMLImportados is declared outside this method and is appended to rather
                        ' than reset, so the returned list also includes names added before this
                        ' call.
                        Return XMLImportados

                    End If
                End If

            Catch ex As Exception
                ' Any failure outside the per-file Try, including InsertBooksG setup or the status
                ' update, is rethrown with an "ImportarXMLBULK: " prefix. Only the original
                ' message is kept.
                Throw New Exception(String.Format("ImportarXMLBULK: {0}", ex.Message))
            Finally

                'Guardado Bitácora
                If BitacoraInfo IsNot Nothing Then
                    ' This runs even after an exception, so the log always receives the details
                    ' gathered up to that point.
                    BitacoraInfo.details = BitacoraDetails
                    If BitacoraDetails IsNot Nothing AndAlso BitacoraDetails.Count > 0 Then
                        ' Errors are recounted from the details, and imports are derived from
                        ' them. With NumBuscados 10 and 3 ERROR details, NumImportados is 7.
                        ' Entries skipped for an empty or repeated UUID have no detail, so this
                        ' count leaves them out.
                        BitacoraInfo.NumError = BitacoraDetails.FindAll(Function(x) x.Status = "ERROR").Count
                        BitacoraInfo.NumImportados = BitacoraInfo.NumBuscados - BitacoraInfo.NumError
                    End If
                    BitacoraInfo.FechaTerminacion = Date.Now

                    ' Saving is controlled by GuardarBitacora, declared outside this method. When
                    ' it is False, the totals are still computed, but nothing is written.
                    If GuardarBitacora Then
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGESPLASH", .MssgGral = "Por favor espere un momento..", .MssgDet = "Guardado Bitacora"})
                        Dim BitacoraMultiempresaBAL As New CLS_BitacoraMultiempresa_BAL
                        BitacoraMultiempresaBAL.Save(BitacoraInfo)
                    End If
                End If
            End Try
        End Function


    End Class
End Namespace
