' Imports CFDI XML files in batches of 100 into the Facturak books and records the run in a
' multi-company log. For each batch, the UUID of every file is read, files whose UUID is empty or
' already collected are counted as errors, and the database is asked which collected UUIDs already
' exist. A fresh CLS_gMaestraDAL then receives one shared schema DataTable per book. Each file is
' parsed by its CFDI version and its rows are built through BuildDataBooksG; for payroll origin,
' receipt rows are also copied into dtRecibos. InsertBooksG then writes the batch, progress goes
' out through Callback.FireEvent, and the Finally block always saves the log with one detail entry
' per attempted file.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.XPath
Imports LorvavexPdfReader
Imports System.IO
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.Satelites.Facturak.DTO.Enums
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace Business
    Partial Public Class CLS_IoXMLBAL
        ''' <summary>
        ''' Files are processed in list order, in slices of 100 by index. MoveXML only decides
        ''' whether the error and processed folders from the general configuration are used; when it
        ''' is False both paths are empty strings. Any exception that escapes the per-file handling
        ''' is rethrown wrapped in a resource message, and the closing callback and the log save
        ''' still run.
        ''' </summary>
        Public Sub ImportarXMLBULK(Callback As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack, Files As List(Of System.IO.FileInfo), MoveXML As Boolean)
            ' Loaded once from CLS_CompaniaBAL; its RFC is written to the log header and to every
            ' detail entry.
            Dim CompaniaActual As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

            ' Collects the UUID of each file that reached the end of the valid-file path. It is
            ' never cleared, so once any file gets there, every later batch also calls
            ' InsertBooksG.
            Dim ListIdSelected As List(Of String)

            ' The DataRow that GetXmlFileInfo returns for the current file. Its MsgError,
            ' EstatusMsgError, Direccion and ADDCFolder columns carry the file's outcome through
            ' the Catch and Finally blocks to the callback and the log.
            Dim MaestraDt As DataRow

            ' Reused for every file: its XML is filled before the comprobante object is built, and
            ' then it is replaced by the object CreategMaestraObject returns.
            Dim xmlgMaestra As Entity.CLS_gMaestraInfo

            ' Base DAL that supplies the book name, the duplicate lookup, the tax readers and the
            ' payment reader; the rows themselves go into the per-batch DAL.
            Dim bizGMaestrasBase As Data.CLS_gMaestraDAL

            Dim bizgComprobante As Data.CLS_gComprobanteDAL

            Dim mListImportErrorPath As String
            Dim mListImportSuccedPath As String

            Dim dsComprobantes As DataTable
            Dim UrlFile As String
            Dim xmlgComprobante As Entity.CLS_gComprobanteInfo
            Dim xmlgTraslado As Entity.CLS_gTrasladosInfo
            Dim xmlgRetencion As Entity.CLS_gRetencionesInfo
            Dim UUID As String

            Dim dsRetenidos As DataTable
            Dim dsTrasladados As DataTable

            ' Accumulates over all batches rather than per batch, and is compared with idx after
            ' each batch to decide when the import is complete.
            Dim errorCount As Integer = 0

            ' Gathers one sentence per imported file of the current batch; it is sent with the
            ' endCicleGuardata event and then reset.
            Dim bitacora_detalle As String

            Dim dtNomina As DataTable

            Dim dtNominaIds As DataTable

            ' Comma-separated list of every UUID collected so far, each wrapped in two single
            ' quotes per side. It is emptied once before the batches and only grows afterwards, so
            ' repeats are detected across the whole import and GetListaUUIDG receives every UUID
            ' seen up to the current batch.
            Dim strlistId As String

            Dim ctlAuxClienteBook, ctlAuxProveedorBook, ctlAuxProductoBook, ctlAuxServiciosBook, ctlAuxTrabajadorBook, ctlAuxProveedorProdServBook As eBook.BusinessLayer.CLS_BookDataset

            ' Validation table handed to GetXmlFileInfo for every file; the same instance serves
            ' the whole import.
            Dim dtError As DataTable = GetCFDValidateDT()

            ' Header of the multi-company log. NumBuscados, RFC and the dates are set before
            ' processing, NumError after each batch is screened, and the details and NumImportados
            ' in the Finally block.
            Dim BitacoraMultiempresa As New Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info

            ' One entry per attempted file, in processing order, attached to the log header in the
            ' Finally block.
            Dim ListDetailsBitacoraMultiempresa As New List(Of Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo)

            Try
                Dim sourceFile As String = String.Empty
                UrlFile = String.Empty
                Dim ImportComplete As Boolean = False
                xmlgMaestra = New Entity.CLS_gMaestraInfo
                Dim bgMaestra As New CLS_gMaestraBAL
                bizGMaestrasBase = New Data.CLS_gMaestraDAL
                bizgComprobante = New Data.CLS_gComprobanteDAL
                Dim bizCompania As New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                CompaniaActual = New eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                ' The instance created on the previous line is replaced by the one GetCompaniaInfo
                ' returns.
                CompaniaActual = bizCompania.GetCompaniaInfo
                ListIdSelected = New List(Of String)
                ' These schema tables are fetched once and the same DataTable instances are
                ' registered with the new DAL each batch, whose AddDTToProcessG empties them.
                dtNomina = bgMaestra.GetTableSchemaG(bizGMaestrasBase.BookName, Facturak.Constants.OrigenData.Nomina)
                ' dsComprobantes and dtNominaIds are requested with the same book name, so they
                ' share a schema, but they are registered under BookName and BookDetailName when
                ' the batch books are built. The detail copy for extra payroll sets reads each
                ' detail column from comprobante rows, so it depends on this shared schema.
                dsComprobantes = bgMaestra.GetTableSchemaG(bizgComprobante.BookName, Facturak.Constants.OrigenData.Nomina)
                dtNominaIds = bgMaestra.GetTableSchemaG(bizgComprobante.BookName, Facturak.Constants.OrigenData.Nomina)
                dsRetenidos = bgMaestra.GetTableSchemaG(Constants.I_NB_COMPO_TAX, Facturak.Constants.OrigenData.Nomina)
                dsTrasladados = bgMaestra.GetTableSchemaG(Constants.I_NB_COMPO_TAXTRANSFER, Facturak.Constants.OrigenData.Nomina)
                Dim dsMaestra As DataTable = bgMaestra.GetTableSchemaG(bgMaestra.BookName, Facturak.Constants.OrigenData.Nomina)
                Dim dsInfoAdicional As DataTable = bgMaestra.GetTableSchemaG(Constants.I_NB_COMPO_AGREGATION, Facturak.Constants.OrigenData.Nomina)
                Dim dsMaestraP As DataTable = bgMaestra.GetTableSchemaG(Constants.P_NB_COMPO_TAX, Facturak.Constants.OrigenData.Nomina)
                Dim dsPagos As DataTable = bgMaestra.GetTableSchemaG(Constants.P_NB_COMPO_TAXRETENCION, Facturak.Constants.OrigenData.Nomina)
                Dim dsTrasladosP As DataTable = bgMaestra.GetTableSchemaG(Constants.P_NB_COMPO_TAXTRANSFER, Facturak.Constants.OrigenData.Nomina)
                Dim dsPagosDocto As DataTable = bgMaestra.GetTableSchemaG(Constants.P_NB_COMPO_RELATEDDOCUMENT, Facturak.Constants.OrigenData.Nomina)
                Dim dtRecibos As DataTable = bgMaestra.GetTableSchemaG(Constants.RECIBOS, Facturak.Constants.OrigenData.Nomina)
                Dim dtComercioExterior As DataTable = bgMaestra.GetTableSchemaG(Constants.COMERCIOEXTERIOR, Facturak.Constants.OrigenData.Nomina)
                Dim dtComercioExteriorMercancia As DataTable = bgMaestra.GetTableSchemaG(Constants.COMERCIOEXTERIOR_MERCANCIA, Facturak.Constants.OrigenData.Nomina)
                Dim dtComercioExteriorMercanciaDescripcionEspec As DataTable = bgMaestra.GetTableSchemaG(Constants.COMERCIOEXTERIOR_MERCANCIA_DESCRIPCIONESPECIFICA, Facturak.Constants.OrigenData.Nomina)

                Dim dsErrorUUID As DataTable = New DataTable
                ' Per-batch list of the files that passed the UUID screen, one row per file with
                ' its full path and UUID; it is cleared at the start of each batch and drives the
                ' per-file loop.
                Dim lsDtict As DataTable = New DataTable
                lsDtict.Columns.Add("Archivo")
                lsDtict.Columns.Add("UUID")

                ' FechaFin and FechaInicio are both set to the start time here; only
                ' FechaTerminacion is set at the end, in the Finally block.
                BitacoraMultiempresa.FechaEjecucion = DateTime.Now
                BitacoraMultiempresa.NumBuscados = Files.Count
                BitacoraMultiempresa.RFC = CompaniaActual.Rfc
                BitacoraMultiempresa.FechaFin = DateTime.Now
                BitacoraMultiempresa.FechaInicio = DateTime.Now

                ' An empty list skips all processing, so only the closing callback and the log
                ' save run.
                If Not Files Is Nothing AndAlso Files.Count > 0 Then
                    Dim bco As New Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL
                    Dim gc As Entity.CLS_GeneralConfigInfo = bco.GetGeneralConfig
                    ' IIf evaluates both branches, so gc.ImportErrorPath and gc.ImportProcesedPath
                    ' are read whichever way MoveXML points; CStr turns the Object result back
                    ' into a String.
                    mListImportErrorPath = CStr(IIf(MoveXML, gc.ImportErrorPath, String.Empty))
                    mListImportSuccedPath = CStr(IIf(MoveXML, gc.ImportProcesedPath, String.Empty))

                    xmlgTraslado = New Entity.CLS_gTrasladosInfo
                    xmlgRetencion = New Entity.CLS_gRetencionesInfo

                    ' idx numbers the files actually attempted, starting at 1. It is advanced
                    ' after each one whether it succeeded or not, so idx - 1 is the attempted
                    ' count used by the completion check.
                    Dim idx As Integer = 1

                    strlistId = String.Empty

                    ' errorCount, strlistId and bitacora_detalle are reset once here, not per
                    ' batch.
                    errorCount = 0

                    bitacora_detalle = String.Empty

                    If (Files.Count > 0) Then
                        ' Each screened file either raises errorCount or adds one lsDtict row that
                        ' is attempted exactly once. After the last slice, idx - 1 therefore
                        ' equals Files.Count - errorCount, and one pass of the For loop ends the
                        ' While.
                        While Not ImportComplete
                            ' z is the index of the first file in each slice. With 250 files the
                            ' slices start at 0, 100 and 200.
                            For z = 0 To Files.Count - 1 Step 100

                                Dim bizGMaestras As Data.CLS_gMaestraDAL
                                ' GENERA EL LISTADO DE ID QUE SE VAN A BUSCAR EN LA BASE DE DATOS
                                'REALIZA LAS VALIDACIONES
                                lsDtict.Clear()

                                ' LLENA UN DATATABLE CON TODA LA IMFORMACION NECESARIA.
                                ' REALIZA INSERTS A LA BASE DE DATOS DE 100 EN 100 ARCHIVOS
                                For y As Integer = 0 To 99
                                    ' Ends a short final slice. With 250 files the third slice
                                    ' stops when y reaches 50, after files 200 to 249.
                                    If z + y = Files.Count Then
                                        Exit For
                                    End If
                                    Dim file = Files(z + y)
                                    ' GetUUID reads the identifier from the file; inside the
                                    ' per-file loop it is read again, but only for the progress
                                    ' message.
                                    UUID = GetUUID(file.FullName)

                                    ' SI EL UUID ESTA VACIO SE AGREGA AL CONTADOR DE ERRORES
                                    If String.IsNullOrEmpty(UUID) Then
                                        errorCount += 1
                                    Else
                                        ' Wrapping the UUID in the same quotes the list uses makes
                                        ' Contains match a whole entry rather than part of a
                                        ' longer UUID. A file whose UUID was already collected, in
                                        ' this batch or an earlier one, is counted as an error and
                                        ' never parsed.
                                        If Not strlistId.Contains("''" + UUID + "''") Then
                                            Dim drr = lsDtict.NewRow
                                            drr("Archivo") = file.FullName
                                            drr("UUID") = UUID
                                            lsDtict.Rows.Add(drr)
                                            ' For UUIDs A and B the list becomes ''A'',''B'', with
                                            ' no comma before the first entry.
                                            If String.IsNullOrEmpty(strlistId) Then
                                                strlistId = "''" + drr("UUID").ToString + "''"
                                            Else
                                                strlistId = strlistId + "," + "''" + drr("UUID").ToString + "''"
                                            End If
                                        Else
                                            errorCount += 1
                                        End If
                                    End If
                                Next

                                ' NumError counts files with an unreadable UUID or a UUID repeated
                                ' in the import. Files that fail inside the per-file Try block are
                                ' recorded in the details list, not here.
                                BitacoraMultiempresa.NumError = errorCount

                                ' Returns the rows whose UUID is already stored. The per-file loop
                                ' filters this table by UUID to reject files already in the
                                ' database.
                                dsErrorUUID = bizGMaestrasBase.GetListaUUIDG(strlistId)

                                ' A new DAL per batch means BooksList and every id counter start
                                ' from scratch for each slice of 100 files, and InsertBooksG
                                ' writes only this batch's rows.
                                bizGMaestras = New Data.CLS_gMaestraDAL
                                bizGMaestras.BooksList = New List(Of Data.CLS_gMaestraDAL.GuardataBooks)
                                ' Each schema table is paired with its book name. The payroll code
                                ' below finds books by comparing DataContent.TableName with these
                                ' names, so each name has to resolve to the table registered with
                                ' it here.
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dtNomina, bizGMaestrasBase.BookName))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsComprobantes, bizgComprobante.BookName))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dtNominaIds, bizgComprobante.BookDetailName))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsRetenidos, Constants.I_NB_COMPO_TAX))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsTrasladados, Constants.I_NB_COMPO_TAXTRANSFER))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsMaestra, bgMaestra.BookName))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsInfoAdicional, Constants.I_NB_COMPO_AGREGATION))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsMaestraP, Constants.P_NB_COMPO_TAX))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsPagos, Constants.P_NB_COMPO_TAXRETENCION))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsTrasladosP, Constants.P_NB_COMPO_TAXTRANSFER))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dtRecibos, Constants.RECIBOS))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dsPagosDocto, Constants.P_NB_COMPO_RELATEDDOCUMENT))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dtComercioExterior, Constants.COMERCIOEXTERIOR))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dtComercioExteriorMercancia, Constants.COMERCIOEXTERIOR_MERCANCIA))
                                bizGMaestras.BooksList.Add(bizGMaestras.AddDTToProcessG(dtComercioExteriorMercanciaDescripcionEspec, Constants.COMERCIOEXTERIOR_MERCANCIA_DESCRIPCIONESPECIFICA))
                                ' Every id counter starts at 0 for the batch. BuildDataBooksG and
                                ' the payroll code advance them, and the payroll code uses
                                ' IdMaestra - 1 and IdComprobante - 1 as the row positions of the
                                ' most recent rows in their tables.
                                bizGMaestras.IdMaestra = 0
                                bizGMaestras.IdComprobante = 0
                                bizGMaestras.IdImpuestoTras = 0
                                bizGMaestras.IdImpuestoRet = 0
                                bizGMaestras.IdPago = 0
                                bizGMaestras.IdPagoDocto = 0
                                bizGMaestras.IdPagoImpuesto = 0
                                bizGMaestras.IdPagoRet = 0
                                bizGMaestras.IdPagoTras = 0
                                bizGMaestras.IdRecibo = 0
                                bizGMaestras.IdBitacora = 0
                                bizGMaestras.IdComercioExterior = 0
                                bizGMaestras.IdComercioExteriorMercancia = 0
                                bizGMaestras.IdMercanciaDescripcionEspecifica = 0
                                ' Each row here is a file that passed the UUID screen; its outcome
                                ' is decided inside the Try and always reported in the Finally
                                ' block.
                                For Each file As DataRow In lsDtict.Rows

                                    Dim ErrMessage As String = String.Empty
                                    ' One log detail is created per file and added in the Finally
                                    ' block, whatever the outcome.
                                    Dim BitacoraMultiempresa_details = New Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo
                                    Try
                                        ' gc.TipoFecha, the error folder path and the shared
                                        ' validation table are passed in; the returned row holds
                                        ' the file's metadata, with any validation message in
                                        ' MsgError.
                                        MaestraDt = GetXmlFileInfo(gc.TipoFecha, file("Archivo"), mListImportErrorPath, dtError, Nothing)
                                        ' Sends the metadata row to the listener before any
                                        ' checks, so the listener also sees files that fail later.
                                        Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ImportarXmlMaestra", .Obj = MaestraDt})
                                        Dim UUIDX = GetUUID(file("Archivo"))
                                        ' The total shown is Files.Count minus the errors counted
                                        ' so far. With 250 files and 5 bad UUIDs in the first
                                        ' slice, the first message reads 1 of 245; bad UUIDs in
                                        ' later slices lower the total only once those slices are
                                        ' screened.
                                        Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ImportarXmlComprobante", .MssgGral = String.Format("Se esta importando el comprobante {0} de {1}.", idx, (Files.Count - errorCount)), .MssgDet = UUIDX})

                                        ' Read once for this file, so every BuildDataBooksG call
                                        ' below receives the same value.
                                        Dim ComplementoComercioExterior = Me.ComplementoComercioExteriorInfoFile

                                        ' A validation message from GetXmlFileInfo aborts the
                                        ' file; the Catch turns it into ErrMessage, and the log
                                        ' marks the file as an error.
                                        If Not String.IsNullOrEmpty(MaestraDt("MsgError").ToString) Then
                                            Throw New Exception(MaestraDt("MsgError").ToString)
                                        End If

                                        sourceFile = file("Archivo")

                                        ' The filter compares the UUID in MaestraDt with the rows
                                        ' GetListaUUIDG returned. EstatusMsgError 2 travels to the
                                        ' EndFileGuardata event as StrValue, while the Catch
                                        ' replaces MsgError with the text of the exception thrown
                                        ' here.
                                        If dsErrorUUID.Select(String.Format("UUID='{0}'", MaestraDt("UUID"))).Count > 0 Then
                                            MaestraDt("MsgError") = String.Format("El comprobante con serie {0} y Folio {1} ya existe", MaestraDt("Serie"), MaestraDt("Folio"))
                                            MaestraDt("EstatusMsgError") = 2
                                            Throw New Exception("Ya existe el comprobante dentro de la base de datos")
                                        End If

                                        ' Archivo, UUID and the other detail fields are set only
                                        ' from here on. Entries for files rejected above keep
                                        ' whatever defaults detailsInfo has, apart from Status and
                                        ' Mensaje.
                                        BitacoraMultiempresa_details.Archivo = MaestraDt("Direccion")
                                        BitacoraMultiempresa_details.RealizadoPor = PROCNASA.GLOBAL.gUsuario.Nombre
                                        BitacoraMultiempresa_details.FechaCreacion = DateTime.Now
                                        BitacoraMultiempresa_details.RFCEmpresa = CompaniaActual.Rfc
                                        BitacoraMultiempresa_details.UUID = MaestraDt("UUID")
                                        ' A file that fails IsValid skips all parsing and
                                        ' insertion without throwing. ErrMessage stays empty, so
                                        ' the Finally block reports it with the
                                        ' processed-correctly message.
                                        If IsValid(sourceFile) Then
                                            MaestraDt("MsgError") = "Pasó la validación."
                                            Dim xmlGComp As New cfdv3_3.Comprobante
                                            Dim xmlGComp_2_2 As New cfdv3_2.Comprobante
                                            ' At this point xmlgMaestra still holds the object
                                            ' from the previous file, or the one created at the
                                            ' start of the method. Its XML is set so that
                                            ' CreategComprobanteObject can build the comprobante
                                            ' from it, and only then is xmlgMaestra replaced from
                                            ' MaestraDt in the version branch.
                                            xmlgMaestra.XML = Interfaces.CLS_ImportCFDBAL.ReadTextFile(sourceFile, Nothing)
                                            xmlgComprobante = New Entity.CLS_gComprobanteInfo
                                            xmlgComprobante = CreategComprobanteObject(Nothing, xmlgMaestra, Constants.OrigenData.Nomina)
                                            Dim Version As String = MaestraDt("Version")
                                            MaestraDt("MsgError") = "Se creo el objeto gMaestra para insertar en la base de datos."

                                            ' Only a version equal to Version33 is loaded through
                                            ' cfdv3_3; every other value takes the cfdv3_2 path.
                                            ' The Comprobante of the version not loaded stays as
                                            ' the empty instance created above.
                                            If Version = Facturak.Constants.Version33 Then
                                                xmlGComp = cfdv3_3.Comprobante.LoadFromFile(sourceFile)
                                                xmlgMaestra = CreategMaestraObject(MaestraDt)
                                                xmlgComprobante = CreategComprobanteObject3_3(xmlgComprobante, xmlGComp, sourceFile)
                                                xmlgMaestra.Descuento = Convert.ToDouble(getDescuento(xmlGComp))
                                                ' UrlFile keeps the file's UUID from before any
                                                ' payment suffix is applied; it is the value later
                                                ' added to ListIdSelected.
                                                UrlFile = xmlgMaestra.uuid
                                            Else
                                                xmlGComp_2_2 = cfdv3_2.Comprobante.LoadFromFile(sourceFile)
                                                xmlgMaestra = CreategMaestraObject(MaestraDt)
                                                ' The ISH tax is set only on the 3.2 path.
                                                SetImpuestoISH(xmlgMaestra, xmlGComp_2_2)
                                                xmlgComprobante = CreategComprobanteObject(xmlgComprobante, xmlGComp_2_2, sourceFile)
                                                UrlFile = xmlgMaestra.uuid
                                                ' Descuento is read from the loaded comprobante and
                                                ' converted to Double after the maestra object is
                                                ' built, so it replaces any value
                                                ' CreategMaestraObject gave it.
                                                xmlgMaestra.Descuento = Convert.ToDouble(getDescuento(xmlGComp_2_2))
                                            End If
                                            ' Transferred and withheld taxes come from the
                                            ' version-specific readers. Payments are read from the
                                            ' file only for 3.3; for other versions the list is
                                            ' Nothing.
                                            Dim lstTrasladados As List(Of Entity.CLS_gTrasladosInfo) = If(Version = Facturak.Constants.Version32, bizGMaestrasBase.GetImpuestosTrasladados32G(xmlGComp_2_2), bizGMaestrasBase.GetImpuestosTrasladados33G(xmlGComp))
                                            Dim lstRetenidos As List(Of Entity.CLS_gRetencionesInfo) = If(Version = Facturak.Constants.Version32, bizGMaestrasBase.GetImpuestosRetenidos32G(xmlGComp_2_2), bizGMaestrasBase.GetImpuestosRetenidos33G(xmlGComp))
                                            Dim dsPagosLocal As List(Of Complementos.CLS_Pago) = If(Version = Facturak.Constants.Version33, bizGMaestrasBase.GetPagosG(sourceFile), Nothing)
                                            If Version = Facturak.Constants.Version32 Then
                                                ' Version 3.2 produces exactly one BuildDataBooksG
                                                ' call, with Nothing as the payment list.
                                                Dim errMessage1 As String = bizGMaestras.BuildDataBooksG(xmlgMaestra, xmlgComprobante, lstTrasladados, lstRetenidos, dsPagosLocal, ComplementoComercioExterior)
                                                If Not String.IsNullOrEmpty(errMessage1) Then
                                                    Throw New Exception(errMessage1)
                                                End If
                                            End If

                                            If Version = Facturak.Constants.Version33 Then
                                                ' A 3.3 file without payments is built once, with
                                                ' the empty list.
                                                If dsPagosLocal.Count = 0 Then
                                                    Dim errMessage3 As String = bizGMaestras.BuildDataBooksG(xmlgMaestra, xmlgComprobante, lstTrasladados, lstRetenidos, dsPagosLocal, ComplementoComercioExterior)
                                                    If Not String.IsNullOrEmpty(errMessage3) Then
                                                        Throw New Exception(errMessage3)
                                                    End If
                                                Else
                                                    ' With payments, one BuildDataBooksG call is made
                                                    ' per payment. The first keeps the base UUID and
                                                    ' later ones get a numeric suffix, so three payments
                                                    ' on UUID U give U, U_1 and U_2. After the loop,
                                                    ' xmlgMaestra.uuid holds the last suffix, which is
                                                    ' what the payroll steps below read.
                                                    Dim uuidBase = xmlgMaestra.uuid
                                                    For i = 0 To dsPagosLocal.Count - 1
                                                        Dim auxPagoLocal As New List(Of Complementos.CLS_Pago)
                                                        auxPagoLocal.Add(dsPagosLocal(i))
                                                        If i > 0 Then
                                                            xmlgMaestra.uuid = String.Format("{0}_{1}", uuidBase, i.ToString)
                                                            xmlgComprobante.UUID = String.Format("{0}_{1}", uuidBase, i.ToString)
                                                        End If
                                                        ' Each call receives a one-element list, so every
                                                        ' BuildDataBooksG call sees a single payment. The
                                                        ' first failing payment ends the loop and the file
                                                        ' through the Catch below.
                                                        Dim errMessage3 As String = bizGMaestras.BuildDataBooksG(xmlgMaestra, xmlgComprobante, lstTrasladados, lstRetenidos, auxPagoLocal, ComplementoComercioExterior)
                                                        If Not String.IsNullOrEmpty(errMessage3) Then
                                                            Throw New Exception(errMessage3)
                                                        End If
                                                    Next
                                                End If
                                            End If
                                            Dim cfdiNominaBiz = New CLS_ReciboBAL
                                            Dim cfdiNomina As New cfdv3_2.Comprobante
                                            Dim nomina As New CFDLib.Entities.NominaEntity
                                            ' Payroll receipts are processed only when the maestra
                                            ' built from MaestraDt has payroll origin.
                                            If xmlgMaestra.Origen = Constants.OrigenData.Nomina Then
                                                If Version = Facturak.Constants.Version33 Then
                                                    ' The receipt methods take a cfdv3_2.Comprobante, so
                                                    ' a 3.3 document is copied into one. Complement,
                                                    ' issuer, receiver, header amounts and concepts are
                                                    ' mapped, ClaveUnidad becomes unidad, and the
                                                    ' receiver address fields are set to empty strings.
                                                    With cfdiNomina
                                                        .Complemento = New cfdv3_2.ComprobanteComplemento()
                                                        ' The complement elements are carried over as they
                                                        ' are, so the payroll complement reaches the receipt
                                                        ' builders.
                                                        .Complemento.Any = xmlGComp.Complemento.Any
                                                        .Emisor = New cfdv3_2.ComprobanteEmisor()
                                                        .Emisor.rfc = xmlGComp.Emisor.Rfc
                                                        .Emisor.nombre = xmlGComp.Emisor.Nombre
                                                        .Receptor = New cfdv3_2.ComprobanteReceptor()
                                                        .Receptor.rfc = xmlGComp.Receptor.Rfc
                                                        .Receptor.nombre = xmlGComp.Receptor.Nombre
                                                        .Receptor.Domicilio = New cfdv3_2.t_Ubicacion()
                                                        .Receptor.Domicilio.calle = String.Empty
                                                        .Receptor.Domicilio.noExterior = String.Empty
                                                        .Receptor.Domicilio.noInterior = String.Empty
                                                        .Receptor.Domicilio.referencia = String.Empty
                                                        .Receptor.Domicilio.colonia = String.Empty
                                                        .Receptor.Domicilio.localidad = String.Empty
                                                        .Receptor.Domicilio.municipio = String.Empty
                                                        .Receptor.Domicilio.estado = String.Empty
                                                        .Receptor.Domicilio.pais = String.Empty
                                                        .Receptor.Domicilio.codigoPostal = String.Empty
                                                        .serie = xmlGComp.Serie
                                                        .folio = xmlGComp.Folio
                                                        .Moneda = xmlGComp.Moneda
                                                        ' TipoCambio is a string in the 3.2 model, so the
                                                        ' 3.3 value is converted with ToString.
                                                        .TipoCambio = xmlGComp.TipoCambio.ToString()
                                                        .metodoDePago = xmlGComp.MetodoPago
                                                        .condicionesDePago = xmlGComp.CondicionesDePago
                                                        .formaDePago = xmlGComp.FormaPago
                                                        .subTotal = xmlGComp.SubTotal
                                                        .total = xmlGComp.Total
                                                        .Conceptos = New List(Of cfdv3_2.ComprobanteConcepto)

                                                        For Each con As cfdv3_3.ComprobanteConcepto In xmlGComp.Conceptos
                                                            Dim conc32 As New cfdv3_2.ComprobanteConcepto()
                                                            conc32.cantidad = con.Cantidad
                                                            conc32.descripcion = con.Descripcion
                                                            conc32.importe = con.Importe
                                                            conc32.noIdentificacion = con.NoIdentificacion
                                                            conc32.unidad = con.ClaveUnidad
                                                            conc32.valorUnitario = con.ValorUnitario
                                                            .Conceptos.Add(conc32)
                                                        Next

                                                        ' Indexing the first concept requires at least one
                                                        ' concept; the maestra row update further down also
                                                        ' reads Conceptos(0).descripcion.
                                                        .Conceptos(0).descripcion = xmlGComp.Conceptos(0).Descripcion

                                                    End With
                                                Else
                                                    ' For 3.2 the loaded document is used as it is.
                                                    cfdiNomina = xmlGComp_2_2
                                                End If
                                                Dim dsDataSetX As DataSet
                                                dsDataSetX = New DataSet
                                                ' ReadXml infers tables from the XML, so a payroll
                                                ' element becomes a table named Nomina whose
                                                ' attributes are columns. The Version in its first
                                                ' row decides which receipt builder runs.
                                                dsDataSetX.ReadXml(sourceFile)

                                                Dim dsry As List(Of eBook.BusinessLayer.CLS_BookDataset) = New List(Of eBook.BusinessLayer.CLS_BookDataset)
                                                ' Without a Nomina table, a row in it or a Version
                                                ' column, dsry stays empty and no receipt rows are
                                                ' added for this file.
                                                If dsDataSetX IsNot Nothing AndAlso dsDataSetX.Tables.Contains("Nomina") AndAlso dsDataSetX.Tables("Nomina").Rows.Count > 0 Then
                                                    If dsDataSetX.Tables("Nomina").Columns.Contains("Version") Then
                                                        ' A version equal to Version12 can yield several
                                                        ' datasets from one file; any other version yields
                                                        ' exactly one.
                                                        If dsDataSetX.Tables("Nomina").Rows(0)("Version").ToString = Constants.Version12 Then
                                                            dsry = cfdiNominaBiz.GetNomina12BookDataSet_List(sourceFile, cfdiNomina, xmlgMaestra.uuid)
                                                        Else
                                                            Dim ds As eBook.BusinessLayer.CLS_BookDataset = cfdiNominaBiz.GetNominaBookDataSet(sourceFile, cfdiNomina, xmlgMaestra.uuid)
                                                            dsry.Add(ds)
                                                        End If
                                                    End If
                                                End If
                                                ' indi numbers the datasets. Dataset 0 belongs to
                                                ' the rows BuildDataBooksG already created, and each
                                                ' later one gets its own maestra and comprobante
                                                ' rows plus a suffixed UUID.
                                                If dsry.Count > 0 Then
                                                    Dim indi As Integer = 0
                                                    For Each rowx As eBook.BusinessLayer.CLS_BookDataset In dsry
                                                        ' The message is taken from the first header row of
                                                        ' each dataset, even when the dataset has several
                                                        ' header rows.
                                                        Dim MsgErrorNomina As String = If(Not String.IsNullOrEmpty(rowx.HeaderTable.Rows(0)("MsgError").ToString), rowx.HeaderTable.Rows(0)("MsgError").ToString, String.Empty)
                                                        If indi > 0 Then
                                                            ' For later datasets, the UUID inside the message
                                                            ' gets the same suffix as the row's UUID, with any
                                                            ' uuid: prefix removed first. For base U and indi 2,
                                                            ' U in the message becomes U_2.
                                                            MsgErrorNomina = MsgErrorNomina.Replace(xmlgMaestra.uuid.Replace("uuid:", String.Empty), String.Format("{0}_{1}", xmlgMaestra.uuid.Replace("uuid:", String.Empty), indi.ToString))
                                                        End If
                                                        Dim FechaPago As String
                                                        If String.IsNullOrEmpty(rowx.HeaderTable.Rows(0)("FechaPago").ToString) Then
                                                            FechaPago = String.Empty
                                                        Else
                                                            ' A payment date is reformatted as dd/MM/yyyy; a
                                                            ' missing one becomes an empty string.
                                                            FechaPago = Convert.ToDateTime(rowx.HeaderTable.Rows(0)("FechaPago")).ToString("dd/MM/yyyy")
                                                        End If
                                                        Dim mCliente As String = If(Not String.IsNullOrEmpty(rowx.HeaderTable.Rows(0)("mCliente").ToString), rowx.HeaderTable.Rows(0)("mCliente").ToString, String.Empty)

                                                        ' Every header row becomes one receipt row. Columns
                                                        ' the source table lacks are set to DBNull instead
                                                        ' of failing.
                                                        For Each row As DataRow In rowx.HeaderTable.Rows
                                                            Dim rowR As DataRow = dtRecibos.NewRow
                                                            ' IdRecibo comes from the batch counter, which is
                                                            ' advanced after each added row, so receipt ids are
                                                            ' consecutive within the batch.
                                                            rowR("IdRecibo") = bizGMaestras.IdRecibo
                                                            rowR("IdEmpresa") = 0
                                                            rowR("FechaMovimiento") = DateTime.Now.ToString("dd/MM/yyyy")
                                                            rowR("mUsuario") = PROCNASA.GLOBAL.gUsuario.Iniciales
                                                            rowR("mAlta") = 0
                                                            rowR("mVigente") = 0
                                                            rowR("mOrigen") = 1
                                                            rowR("MsgError") = MsgErrorNomina
                                                            rowR("mEstatus") = 0
                                                            ' For the first dataset, the receipt points at
                                                            ' IdComprobante - 1, the most recent comprobante
                                                            ' row. For later datasets it points at
                                                            ' IdComprobante, the position the comprobante row
                                                            ' added below takes. If IdComprobante is 5 when indi
                                                            ' is 1, the receipts get 5, and after the increment
                                                            ' the row at index 5 is the one given UUID U_1.
                                                            rowR("mUUID") = bizGMaestras.IdComprobante - If(indi <> 0, 0, 1)
                                                            rowR("Conceptos") = If(row.Table.Columns.Contains("Conceptos"), row("Conceptos"), DBNull.Value)
                                                            rowR("mMensaje") = If(row.Table.Columns.Contains("mMensaje"), row("mMensaje"), DBNull.Value)
                                                            rowR("RFC") = If(row.Table.Columns.Contains("RFC"), row("RFC"), DBNull.Value)
                                                            rowR("RazonSocial") = If(row.Table.Columns.Contains("RazonSocial"), row("RazonSocial"), DBNull.Value)
                                                            rowR("NumeroCertificado") = If(row.Table.Columns.Contains("NumeroCertificado"), row("NumeroCertificado"), DBNull.Value)
                                                            rowR("ProveedorCertifico") = If(row.Table.Columns.Contains("ProveedorCertifico"), row("ProveedorCertifico"), DBNull.Value)
                                                            rowR("Sello") = If(row.Table.Columns.Contains("Sello"), row("Sello"), DBNull.Value)
                                                            rowR("Version") = If(row.Table.Columns.Contains("Version"), row("Version"), DBNull.Value)
                                                            rowR("SelloSAT") = If(row.Table.Columns.Contains("SelloSAT"), row("SelloSAT"), DBNull.Value)
                                                            rowR("FechaEmision") = If(row.Table.Columns.Contains("FechaEmision"), row("FechaEmision"), DBNull.Value)
                                                            rowR("FechaCertificacion") = If(row.Table.Columns.Contains("FechaCertificacion"), row("FechaCertificacion"), DBNull.Value)
                                                            rowR("Origen") = If(row.Table.Columns.Contains("Origen"), row("Origen"), DBNull.Value)
                                                            rowR("mOrigenData") = If(row.Table.Columns.Contains("mOrigenData"), row("mOrigenData"), DBNull.Value)
                                                            rowR("tipoDeComprobante") = If(row.Table.Columns.Contains("tipoDeComprobante"), row("tipoDeComprobante"), DBNull.Value)
                                                            rowR("Descuentos") = If(row.Table.Columns.Contains("Descuentos"), row("Descuentos"), DBNull.Value)
                                                            rowR("Moneda") = If(row.Table.Columns.Contains("Moneda"), row("Moneda"), DBNull.Value)
                                                            rowR("Folio") = If(row.Table.Columns.Contains("Folio"), row("Folio"), DBNull.Value)
                                                            rowR("TipoCambio") = If(row.Table.Columns.Contains("TipoCambio"), row("TipoCambio"), DBNull.Value)
                                                            rowR("MetodoPago") = If(row.Table.Columns.Contains("MetodoPago"), row("MetodoPago"), DBNull.Value)
                                                            rowR("CondicionesDePago") = If(row.Table.Columns.Contains("CondicionesDePago"), row("CondicionesDePago"), DBNull.Value)
                                                            rowR("LugarExpedicion") = If(row.Table.Columns.Contains("LugarExpedicion"), row("LugarExpedicion"), DBNull.Value)
                                                            rowR("Confirmacion") = If(row.Table.Columns.Contains("Confirmacion"), row("Confirmacion"), DBNull.Value)
                                                            rowR("FormaPago") = If(row.Table.Columns.Contains("FormaPago"), row("FormaPago"), DBNull.Value)
                                                            rowR("SubTotal") = If(row.Table.Columns.Contains("SubTotal"), row("SubTotal"), DBNull.Value)
                                                            rowR("Serie") = If(row.Table.Columns.Contains("Serie"), row("Serie"), DBNull.Value)
                                                            rowR("TotalImpuestosTrasladados") = If(row.Table.Columns.Contains("TotalImpuestosTrasladados"), row("TotalImpuestosTrasladados"), DBNull.Value)
                                                            rowR("TotalImpuestosRetenidos") = If(row.Table.Columns.Contains("TotalImpuestosRetenidos"), row("TotalImpuestosRetenidos"), DBNull.Value)
                                                            rowR("Total") = If(row.Table.Columns.Contains("Total"), row("Total"), DBNull.Value)
                                                            rowR("ClaveRFC") = If(row.Table.Columns.Contains("ClaveRFC"), row("ClaveRFC"), DBNull.Value)
                                                            rowR("NumCuenta") = If(row.Table.Columns.Contains("NumCuenta"), row("NumCuenta"), DBNull.Value)
                                                            rowR("FechaDocumento") = If(row.Table.Columns.Contains("FechaDocumento"), row("FechaDocumento"), DBNull.Value)
                                                            rowR("Tipo") = If(row.Table.Columns.Contains("Tipo"), row("Tipo"), DBNull.Value)
                                                            rowR("mCliente") = If(row.Table.Columns.Contains("mCliente"), row("mCliente"), DBNull.Value)
                                                            rowR("EmpleadoClaveRFC") = If(row.Table.Columns.Contains("EmpleadoClaveRFC"), row("EmpleadoClaveRFC"), DBNull.Value)
                                                            rowR("EmpleadoRazonSocial") = If(row.Table.Columns.Contains("EmpleadoRazonSocial"), row("EmpleadoRazonSocial"), DBNull.Value)
                                                            rowR("EmpleadoNumCuenta") = If(row.Table.Columns.Contains("EmpleadoNumCuenta"), row("EmpleadoNumCuenta"), DBNull.Value)
                                                            rowR("UnidadTotal") = If(row.Table.Columns.Contains("UnidadTotal"), row("UnidadTotal"), DBNull.Value)
                                                            rowR("mTituloProceso") = If(row.Table.Columns.Contains("mTituloProceso"), row("mTituloProceso"), DBNull.Value)
                                                            rowR("NumImportados") = If(row.Table.Columns.Contains("NumImportados"), row("NumImportados"), DBNull.Value)
                                                            rowR("NumErrores") = If(row.Table.Columns.Contains("NumErrores"), row("NumErrores"), DBNull.Value)
                                                            rowR("NumBuscados") = If(row.Table.Columns.Contains("NumBuscados"), row("NumBuscados"), DBNull.Value)
                                                            rowR("NumExportados") = If(row.Table.Columns.Contains("NumExportados"), row("NumExportados"), DBNull.Value)
                                                            rowR("NumCancelados") = If(row.Table.Columns.Contains("NumCancelados"), row("NumCancelados"), DBNull.Value)
                                                            rowR("Accion") = If(row.Table.Columns.Contains("Accion"), row("Accion"), DBNull.Value)
                                                            rowR("RegFiscal") = If(row.Table.Columns.Contains("RegFiscal"), row("RegFiscal"), DBNull.Value)
                                                            rowR("Correo") = If(row.Table.Columns.Contains("Correo"), row("Correo"), DBNull.Value)
                                                            rowR("ExportadoPor") = If(row.Table.Columns.Contains("ExportadoPor"), row("ExportadoPor"), DBNull.Value)
                                                            rowR("FechaExportacion") = If(row.Table.Columns.Contains("FechaExportacion"), row("FechaExportacion"), DBNull.Value)
                                                            rowR("TipoFecha") = If(row.Table.Columns.Contains("TipoFecha"), row("TipoFecha"), DBNull.Value)
                                                            rowR("Tasa") = If(row.Table.Columns.Contains("Tasa"), row("Tasa"), DBNull.Value)
                                                            rowR("Tasa_CP") = If(row.Table.Columns.Contains("Tasa_CP"), row("Tasa_CP"), DBNull.Value)
                                                            rowR("Tasa_GH") = If(row.Table.Columns.Contains("Tasa_GH"), row("Tasa_GH"), DBNull.Value)
                                                            rowR("TVigencia") = If(row.Table.Columns.Contains("TVigencia"), row("TVigencia"), DBNull.Value)
                                                            rowR("ProveedorRecibo") = If(row.Table.Columns.Contains("ProveedorRecibo"), row("ProveedorRecibo"), DBNull.Value)
                                                            rowR("Imp_CP") = If(row.Table.Columns.Contains("Imp_CP"), row("Imp_CP"), DBNull.Value)
                                                            rowR("Imp_GH") = If(row.Table.Columns.Contains("Imp_GH"), row("Imp_GH"), DBNull.Value)
                                                            rowR("FechaPago") = If(row.Table.Columns.Contains("FechaPago"), row("FechaPago"), DBNull.Value)
                                                            rowR("mFechaTimbrado") = If(row.Table.Columns.Contains("mFechaTimbrado"), row("mFechaTimbrado"), DBNull.Value)

                                                            ' When a stamping date was copied, it is reformatted
                                                            ' as dd/MM/yyyy from the source row.
                                                            If Not String.IsNullOrEmpty(rowR("mFechaTimbrado").ToString) Then
                                                                rowR("mFechaTimbrado") = Convert.ToDateTime(row("mFechaTimbrado")).ToString("dd/MM/yyyy")
                                                            End If

                                                            rowR("SubTotal_0") = If(row.Table.Columns.Contains("SubTotal_0"), row("SubTotal_0"), DBNull.Value)
                                                            rowR("SubTotal_16") = If(row.Table.Columns.Contains("SubTotal_16"), row("SubTotal_16"), DBNull.Value)
                                                            rowR("SubTotal_20") = If(row.Table.Columns.Contains("SubTotal_20"), row("SubTotal_20"), DBNull.Value)
                                                            rowR("ISH") = If(row.Table.Columns.Contains("ISH"), row("ISH"), DBNull.Value)
                                                            rowR("Clasificacion") = If(row.Table.Columns.Contains("Clasificacion"), row("Clasificacion"), DBNull.Value)
                                                            rowR("Periodicidad") = If(row.Table.Columns.Contains("Periodicidad"), row("Periodicidad"), DBNull.Value)
                                                            rowR("UPeriodicidad") = If(row.Table.Columns.Contains("UPeriodicidad"), row("UPeriodicidad"), DBNull.Value)
                                                            rowR("Leyenda") = If(row.Table.Columns.Contains("Leyenda"), row("Leyenda"), DBNull.Value)
                                                            rowR("NumTotalConceptos") = If(row.Table.Columns.Contains("NumTotalConceptos"), row("NumTotalConceptos"), DBNull.Value)
                                                            rowR("NumTotalImpuestos") = If(row.Table.Columns.Contains("NumTotalImpuestos"), row("NumTotalImpuestos"), DBNull.Value)
                                                            rowR("NumTotalPagos") = If(row.Table.Columns.Contains("NumTotalPagos"), row("NumTotalPagos"), DBNull.Value)
                                                            rowR("NumTotalComprobantesRelacionados") = If(row.Table.Columns.Contains("NumTotalComprobantesRelacionados"), row("NumTotalComprobantesRelacionados"), DBNull.Value)
                                                            rowR("Adicional1") = If(row.Table.Columns.Contains("Adicional1"), row("Adicional1"), DBNull.Value)
                                                            rowR("Adicional2") = If(row.Table.Columns.Contains("Adicional2"), row("Adicional2"), DBNull.Value)
                                                            rowR("Adicional3") = If(row.Table.Columns.Contains("Adicional3"), row("Adicional3"), DBNull.Value)
                                                            rowR("Adicional4") = If(row.Table.Columns.Contains("Adicional4"), row("Adicional4"), DBNull.Value)
                                                            rowR("Adicional5") = If(row.Table.Columns.Contains("Adicional5"), row("Adicional5"), DBNull.Value)
                                                            rowR("Adicional6") = If(row.Table.Columns.Contains("Adicional6"), row("Adicional6"), DBNull.Value)
                                                            rowR("Adicional7") = If(row.Table.Columns.Contains("Adicional7"), row("Adicional7"), DBNull.Value)
                                                            rowR("Adicional8") = If(row.Table.Columns.Contains("Adicional8"), row("Adicional8"), DBNull.Value)
                                                            rowR("Adicional9") = If(row.Table.Columns.Contains("Adicional9"), row("Adicional9"), DBNull.Value)
                                                            rowR("Adicional10") = If(row.Table.Columns.Contains("Adicional10"), row("Adicional10"), DBNull.Value)
                                                            rowR("Adicional11") = If(row.Table.Columns.Contains("Adicional11"), row("Adicional11"), DBNull.Value)
                                                            rowR("Adicional12") = If(row.Table.Columns.Contains("Adicional12"), row("Adicional12"), DBNull.Value)
                                                            rowR("Adicional13") = If(row.Table.Columns.Contains("Adicional13"), row("Adicional13"), DBNull.Value)
                                                            rowR("Adicional14") = If(row.Table.Columns.Contains("Adicional14"), row("Adicional14"), DBNull.Value)
                                                            rowR("Adicional15") = If(row.Table.Columns.Contains("Adicional15"), row("Adicional15"), DBNull.Value)
                                                            rowR("Adicional16") = If(row.Table.Columns.Contains("Adicional16"), row("Adicional16"), DBNull.Value)
                                                            rowR("Adicional17") = If(row.Table.Columns.Contains("Adicional17"), row("Adicional17"), DBNull.Value)
                                                            rowR("Adicional18") = If(row.Table.Columns.Contains("Adicional18"), row("Adicional18"), DBNull.Value)
                                                            rowR("Adicional19") = If(row.Table.Columns.Contains("Adicional19"), row("Adicional19"), DBNull.Value)
                                                            rowR("Adicional20") = If(row.Table.Columns.Contains("Adicional20"), row("Adicional20"), DBNull.Value)
                                                            rowR("Adicional21") = If(row.Table.Columns.Contains("Adicional21"), row("Adicional21"), DBNull.Value)
                                                            rowR("Adicional22") = If(row.Table.Columns.Contains("Adicional22"), row("Adicional22"), DBNull.Value)
                                                            rowR("Adicional23") = If(row.Table.Columns.Contains("Adicional23"), row("Adicional23"), DBNull.Value)
                                                            rowR("Adicional24") = If(row.Table.Columns.Contains("Adicional24"), row("Adicional24"), DBNull.Value)
                                                            rowR("Adicional25") = If(row.Table.Columns.Contains("Adicional25"), row("Adicional25"), DBNull.Value)
                                                            rowR("Adicional26") = If(row.Table.Columns.Contains("Adicional26"), row("Adicional26"), DBNull.Value)
                                                            rowR("Adicional27") = If(row.Table.Columns.Contains("Adicional27"), row("Adicional27"), DBNull.Value)
                                                            rowR("Adicional28") = If(row.Table.Columns.Contains("Adicional28"), row("Adicional28"), DBNull.Value)
                                                            rowR("Adicional29") = If(row.Table.Columns.Contains("Adicional29"), row("Adicional29"), DBNull.Value)
                                                            rowR("Adicional30") = If(row.Table.Columns.Contains("Adicional30"), row("Adicional30"), DBNull.Value)

                                                            dtRecibos.Rows.Add(rowR)
                                                            bizGMaestras.IdRecibo += 1
                                                        Next

                                                        If indi > 0 Then
                                                            ' For each extra dataset, a new maestra row is added
                                                            ' through AddGenericRowG with IdMaestra - 1. The
                                                            ' counter is then advanced, so IdMaestra - 1
                                                            ' addresses this new row in the updates below.
                                                            bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows.Add(
                                                                bizGMaestras.AddGenericRowG(bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizGMaestras.BookName).DataContent, bizGMaestras.IdMaestra - 1))
                                                            bizGMaestras.IdMaestra += 1
                                                            bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizgComprobante.BookName).DataContent.Rows.Add(
                                                                bizGMaestras.AddGenericRowG(bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookName).DataContent, bizGMaestras.IdComprobante - 1))

                                                            ' The rows of the comprobante identified by
                                                            ' IdComprobante - 1 are copied column by column into
                                                            ' new detail rows, each pointing at IdComprobante
                                                            ' through IdRecibo. Every detail column must also
                                                            ' exist in the comprobante table, or the copy
                                                            ' throws.
                                                            Dim rows As DataRow() = bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookName).DataContent.Select($"IdComprobante='{bizGMaestras.IdComprobante - 1}'")
                                                            For index = 0 To rows.Length - 1
                                                                Dim driw As DataRow = bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.NewRow
                                                                For Each col As DataColumn In bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Columns
                                                                    driw(col.ColumnName) = rows(index)(col.ColumnName)
                                                                Next
                                                                bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Rows.Add(driw)
                                                                ' The row at Rows.Count - 1 is the detail row just
                                                                ' added; BeginEdit and EndEdit wrap the single
                                                                ' IdRecibo change.
                                                                bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Rows(bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Rows.Count - 1).BeginEdit()
                                                                bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Rows(bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Rows.Count - 1)("IdRecibo") = bizGMaestras.IdComprobante
                                                                bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Rows(bizGMaestras.BooksList.Find(Function(x) x.DataContent.TableName = bizgComprobante.BookDetailName).DataContent.Rows.Count - 1).EndEdit()
                                                            Next
                                                            ' After the increment, index IdComprobante - 1 is
                                                            ' the row added above. It receives the new maestra
                                                            ' id and the suffixed UUID.
                                                            bizGMaestras.IdComprobante += 1
                                                            bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizgComprobante.BookName).DataContent.Rows(bizGMaestras.IdComprobante - 1).BeginEdit()
                                                            bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizgComprobante.BookName).DataContent.Rows(bizGMaestras.IdComprobante - 1)("IdMaestra") = bizGMaestras.IdMaestra - 1
                                                            bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizgComprobante.BookName).DataContent.Rows(bizGMaestras.IdComprobante - 1)("UUID") = String.Format("{0}_{1}", xmlgMaestra.uuid, indi.ToString)
                                                            bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizgComprobante.BookName).DataContent.Rows(bizGMaestras.IdComprobante - 1).EndEdit()
                                                        End If

                                                        ' IdMaestra - 1 is the latest maestra row: the one
                                                        ' BuildDataBooksG made for the first dataset, or the
                                                        ' one added above for later datasets. It receives
                                                        ' the payroll message, the first concept, the
                                                        ' payment date and the client.
                                                        bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows(bizGMaestras.IdMaestra - 1).BeginEdit()
                                                        bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows(bizGMaestras.IdMaestra - 1)("MsgError") = MsgErrorNomina
                                                        bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows(bizGMaestras.IdMaestra - 1)("Conceptos") = cfdiNomina.Conceptos(0).descripcion
                                                        bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows(bizGMaestras.IdMaestra - 1)("FechaPago") = FechaPago
                                                        bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows(bizGMaestras.IdMaestra - 1)("mCliente") = mCliente
                                                        If indi > 0 Then
                                                            bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows(bizGMaestras.IdMaestra - 1)("UUID") = String.Format("{0}_{1}", xmlgMaestra.uuid, indi.ToString)
                                                        End If
                                                        bizGMaestras.BooksList.Find(Function(y) y.DataContent.TableName = bizGMaestras.BookName).DataContent.Rows(bizGMaestras.IdMaestra - 1).EndEdit()
                                                        ' Moves on to the next dataset of the same file.
                                                        indi += 1
                                                    Next
                                                End If
                                            End If
                                            ' Only files that got this far are listed, and the
                                            ' list decides whether InsertBooksG runs for the
                                            ' batch.
                                            ListIdSelected.Add(UrlFile)
                                            Dim srvComponents = New CLS_AdditionalComponentsBAL()
                                            ' Failures in the auxiliary books are swallowed, so
                                            ' they never mark the file as failed.
                                            Try
                                                srvComponents.FillAdditionalBooks(xmlgMaestra.Origen, sourceFile, ctlAuxClienteBook, ctlAuxProveedorBook, ctlAuxProductoBook, ctlAuxServiciosBook, ctlAuxProveedorProdServBook, ctlAuxTrabajadorBook)
                                            Catch
                                            End Try
                                            ' Entries after the first are joined by a period and a
                                            ' line break. For files A and B, the text is "Se
                                            ' importó el comprobante A." followed by a new line
                                            ' and " Se importó el comprobante B".
                                            If String.IsNullOrEmpty(bitacora_detalle) Then
                                                bitacora_detalle = bitacora_detalle & String.Format("Se importó el comprobante {0}", MaestraDt("File"))
                                            Else
                                                bitacora_detalle = bitacora_detalle & String.Format("." & vbCrLf & " Se importó el comprobante {0}", MaestraDt("File"))
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' The exception text is limited by StringLimit with 100
                                        ' and a space, then passed through sqlEscape, before it
                                        ' becomes MsgError and the log message.
                                        ErrMessage = LORVAVEX.EVRERA.Funciones.sqlEscape(LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 100, " "))
                                        MaestraDt("MsgError") = ErrMessage
                                    Finally
                                        ' Status starts as ERROR and becomes SUCCESS only when the
                                        ' Catch set no message, so any exception marks the file as
                                        ' failed.
                                        BitacoraMultiempresa_details.Status = PROCNASA.DTO.Enums.Enums.BitacoraStatus.ERROR
                                        If String.IsNullOrEmpty(ErrMessage) Then
                                            MaestraDt("MsgError") = My.Resources.File_ProcessCorrectly
                                            BitacoraMultiempresa_details.Status = PROCNASA.DTO.Enums.Enums.BitacoraStatus.SUCCESS
                                        End If
                                        ' Mensaje is captured here, before the auxiliary import
                                        ' below can overwrite MsgError. A later error there
                                        ' reaches the callback but not this detail entry.
                                        BitacoraMultiempresa_details.Mensaje = MaestraDt("MsgError")
                                        ListDetailsBitacoraMultiempresa.Add(BitacoraMultiempresa_details)
                                        ' The auxiliary import runs for failed files too, whenever
                                        ' GetXmlFileInfo reported a folder. The flags go in a
                                        ' fixed order (client, supplier, worker, products,
                                        ' supplier products, worker products), which the
                                        ' FillAdditionalBooks overload receives by position.
                                        If Not IsDBNull(MaestraDt("ADDCFolder")) AndAlso Not String.IsNullOrEmpty(MaestraDt("ADDCFolder")) Then
                                            Try
                                                Dim ImportAdditionalRows As New List(Of Boolean)
                                                ImportAdditionalRows.Add(gc.AutoImportClient)
                                                ImportAdditionalRows.Add(gc.AutoImportSupplier)
                                                ImportAdditionalRows.Add(gc.AutoImportTrabajador)
                                                ImportAdditionalRows.Add(gc.AutoImportProducts)
                                                ImportAdditionalRows.Add(gc.AutoImportSupplierProducts)
                                                ImportAdditionalRows.Add(gc.AutoImportTrabajadorProducts)
                                                Dim srvComponents As CLS_AdditionalComponentsBAL = New CLS_AdditionalComponentsBAL()
                                                srvComponents.FillAdditionalBooks(MaestraDt("ADDCFolder"), MaestraDt("Direccion"), ImportAdditionalRows)
                                            Catch ex As Exception
                                                MaestraDt("MsgError") = ex.ToString
                                            End Try
                                        End If
                                        Try
                                            ' The file at Direccion is deleted after every
                                            ' attempt, whether it succeeded or not. A failed
                                            ' delete is ignored, so the loop continues.
                                            IO.File.Delete(MaestraDt("Direccion"))
                                        Catch
                                        End Try

                                        ' The last per-file event carries EstatusMsgError as
                                        ' StrValue and the final MsgError, including any overwrite
                                        ' from the auxiliary import.
                                        Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "EndFileGuardata", .IntValue = Nothing, .StrValue = MaestraDt("EstatusMsgError"), .MssgGral = MaestraDt("MsgError")})
                                    End Try
                                    ' Advanced for every attempted file, so idx - 1 stays equal to
                                    ' the number of lsDtict rows processed.
                                    idx += 1
                                Next

                                ' InsertBooksG returns an error text, which is empty on success.
                                ' When ListIdSelected is empty, no insert is made and the empty
                                ' string still lets the batch summary go out. When the insert
                                ' reports an error, neither the summary nor the SAT status step
                                ' runs, and bitacora_detalle carries over into the next batch.
                                If String.IsNullOrEmpty(If(ListIdSelected.Count > 0, bizGMaestras.InsertBooksG(), String.Empty)) Then
                                    Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "endCicleGuardata", .MssgGral = bitacora_detalle})
                                    Console.WriteLine(bitacora_detalle)
                                    bitacora_detalle = String.Empty
                                    ' The SAT status update runs only after a successful insert,
                                    ' and only when the configuration enables it.
                                    If gc.ValidarEstatusSAT Then
                                        ' This walks every row in dtNomina, which holds only the
                                        ' rows of this batch.
                                        For Each r1 As DataRow In dtNomina.Rows
                                            Me.CambiarEstatusAnteriorSAT(r1)
                                        Next
                                    End If
                                End If

                                ' Every file with a readable, unrepeated UUID has been attempted
                                ' once idx - 1 equals their count. For example, 250 files with 5
                                ' unreadable finish when idx - 1 reaches 245.
                                If Files.Count - errorCount = (idx - 1) Then
                                    ImportComplete = True
                                End If

                            Next
                        End While
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format(My.Resources.CLS_GMaestraBAL_ImportMultigMaestraError, ex.Message))
            Finally
                ' This closing event is sent whether the import finished or failed.
                Callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ImportarXmlComprobante", .MssgGral = "Importación finalizada completamente.", .MssgDet = "Si desea conocer la razon por la cual un comprobante no fue importado, puede descargar el archivo editable con los errores."})

                Dim bizbitacora As New CLS_BitacoraMultiempresa_BAL
                ' Every attempted file has one detail entry, including the ones that failed.
                BitacoraMultiempresa.details = ListDetailsBitacoraMultiempresa
                ' The imported count subtracts only unreadable and repeated UUIDs. Files that
                ' failed later are still counted here, and their status is in the details.
                BitacoraMultiempresa.NumImportados = Files.Count - BitacoraMultiempresa.NumError
                BitacoraMultiempresa.FechaTerminacion = DateTime.Now

                ' The log is saved even after an exception, with the counts reached at that point.
                bizbitacora.Save(BitacoraMultiempresa)
            End Try
        End Sub

    End Class


End Namespace
