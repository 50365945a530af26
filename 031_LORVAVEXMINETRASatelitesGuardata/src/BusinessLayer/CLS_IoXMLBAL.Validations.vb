' Imports comprobante XML files, each paired with a cancel flag, into the gMaestra, gComprobante
' and related books through a CLS_gMaestraDAL, and reports each step to the caller through
' Callback events. ImportarXMLBULKAndStatus works in batches of up to 1000 files. For each batch
' it reads every file's UUID, asks which UUIDs are already stored, turns each new file into book
' rows and then runs one bulk insert. 3.3 payment complements and nómina receipts are split into
' extra documents along the way. Each file's outcome is written to the row GetXmlFileInfo returns,
' to the lists XMLImportados, XLMErrorImport, ListXMLImport and ListXMLError, and to
' BitacoraDetails, and the source file is deleted. After all batches, stored UUIDs whose incoming
' flag is "1" get a status update, and the BitacoraInfo log is totalled, and saved if
' GuardarBitacora is set, whatever the outcome.
Imports System.Xml
Imports System.Xml.Linq
Imports System.Linq
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace BusinessLayer


    Partial Public Class CLS_IoXMLBAL


        ''' <summary>
        ''' Imports the files in DicFiles, each paired with its cancel flag. It returns the quoted
        ''' list of file names stored or already present, and returns Nothing when DicFiles is
        ''' empty.
        ''' </summary>
        Public Function ImportarXMLBULKAndStatus(Callback As CLS_BackgroundCallBack, DicFiles As Dictionary(Of IO.FileInfo, String), MoveXML As Boolean, Optional ShowAll As Boolean = True) As String

            ' Handed to every GetXmlFileInfo call. The row that call returns is where this method
            ' reads FileName, FullFileName, UUID, Serie, Folio, Version, Origen, IsValid and
            ' ResultMessage, and where it writes each file's outcome.
            Dim dtFiles As DataTable = CreateSourceTableAndStatus()
            ' Declared outside all loops, so it holds the result row of the file being processed
            ' and is reassigned for the next one. The Catch and Finally blocks of each file write
            ' to whatever row it holds at that moment.
            Dim dr As DataRow
            ' Nothing in this method assigns these six. They are only handed, as they stand, to
            ' FillAdditionalBooks for each imported file.
            Dim dtgCompanero, dtgDomicilio, dtgAddendaEnc, dtgAddendaDet, dtgterceros, dtgInfoAduanera As CLS_BookDataset

            Try
                Dim xmlFilePath As String = String.Empty
                Dim uuidResult As String = String.Empty
                Dim correctFiles As Boolean = False
                Dim isInsertFilesOk As Boolean = False
                Dim estatus As Boolean = False
                Dim isEmitidor As Boolean = False
                Dim isRecor As Boolean = False
                Dim isReceptor As Boolean = False
                Dim isValidResult As Boolean = False

                ' One object is kept across files. Its XML property is set from the file text
                ' before the blank comprobante is built, and the variable is then reassigned from
                ' CreategMaestraObject for that file.
                Dim gMaestraInfoObj As New CLS_gMaestraInfo()
                Dim gMaestraBalObj As New CLS_gMaestraBAL()
                Dim gMaestraDalObj As New CLS_gMaestraDAL()
                Dim gComprobanteDalObj As New CLS_gComprobanteDAL()
                Dim companiaBalObj As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                Dim companiaInfoObj As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo()

                ' The instance created above is replaced by this result. Its Rfc stamps the log
                ' header, every log detail and the RFCEmpresa column of each result row.
                companiaInfoObj = companiaBalObj.GetCompaniaInfo()

                ' Receives the UUID of every file that gets through the build steps. Only its
                ' count is read, to decide whether a batch runs the bulk insert, and it is never
                ' cleared during the call.
                Dim listUUIDs As New List(Of String)

                ' Schema tables are fetched once and reused for every batch.
                Dim dtgMaestra As DataTable = gMaestraBalObj.GetTableSchemaG(gMaestraDalObj.BookName, "1")
                ' The second argument selects a table within a book. Tables "1" and "2" of
                ' gComprobanteDalObj.BookName are registered below under BookName and
                ' BookDetailName, and ValesDeDespensa follows the same pattern.
                Dim dtgComprobante As DataTable = gMaestraBalObj.GetTableSchemaG(gComprobanteDalObj.BookName, "1")
                Dim dtgComprobanteDetalle As DataTable = gMaestraBalObj.GetTableSchemaG(gComprobanteDalObj.BookName, "2")
                Dim dtTraslados As DataTable = gMaestraBalObj.GetTableSchemaG("gTraslados", "1")
                Dim dtRetenciones As DataTable = gMaestraBalObj.GetTableSchemaG("gRetenciones", "1")
                Dim dtPagos As DataTable = gMaestraBalObj.GetTableSchemaG("ComplementosPagosPago", "1")
                Dim dtDoctosRelacionado As DataTable = gMaestraBalObj.GetTableSchemaG("ComplementosPagosDoctoRelacionado", "1")
                Dim dtPagosImpuestos As DataTable = gMaestraBalObj.GetTableSchemaG("ComplementosPagosImpuestos", "1")
                Dim dtPagosTraslado As DataTable = gMaestraBalObj.GetTableSchemaG("ComplementosPagosTraslado", "1")
                Dim dtPagosRetencion As DataTable = gMaestraBalObj.GetTableSchemaG("ComplementosPagosRetencion", "1")
                Dim dtBitacora As DataTable = gMaestraBalObj.GetTableSchemaG("gBitacora", "1")

                Dim dtgRecibos As DataTable = gMaestraBalObj.GetTableSchemaG("gRecibos", "1")
                Dim dtgImpuestoProducto As DataTable = gMaestraBalObj.GetTableSchemaG("gImpuestoProducto", "1")
                Dim dtgComercioExterior As DataTable = gMaestraBalObj.GetTableSchemaG("gComercioExterior", "1")
                Dim dtgComercioExteriorMercancia As DataTable = gMaestraBalObj.GetTableSchemaG("gComercioExteriorMercancia", "1")
                Dim dtMercanciaDescripcionEspecifica As DataTable = gMaestraBalObj.GetTableSchemaG("gMercanciaDescripcionEspecifica", "1")
                Dim dtgAddendaNumOrden As DataTable = Nothing
                Dim dtgAddendaValesDespensa As DataTable = Nothing
                Dim dtgAddendaValesDespensaDET As DataTable = Nothing
                ' The addenda books are only loaded for this license value. Otherwise the three
                ' tables stay Nothing.
                If [GLOBAL].CONFIG.CONN_STRING_LICENSE = "PACC-AR00-0000-0001" Then
                    dtgAddendaNumOrden = gMaestraBalObj.GetTableSchemaG("AddendaNumOrden", "1")
                    dtgAddendaValesDespensa = gMaestraBalObj.GetTableSchemaG("ValesDeDespensa", "1")
                    dtgAddendaValesDespensaDET = gMaestraBalObj.GetTableSchemaG("ValesDeDespensa", "2")
                End If

                Dim dtsgFileAttach As DataTable = gMaestraBalObj.GetTableSchemaG("dbFILESATTACH", "3")

                ' Replaced after each batch by the lookup result. DataTable.Select on it is the
                ' only check a file gets against what is already stored.
                Dim existsUUIDs As DataTable = New DataTable
                Dim errorInsertBulk As String = String.Empty

                ' Gathers, across all batches, stored UUIDs whose stored flag is "0" and whose
                ' incoming cancel flag is "1". They are sent in a single update once the Do loop
                ' ends.
                Dim listExistsUUID As New List(Of String)

                ' Holds the current batch only, up to 1000 rows, and is cleared at each batch.
                Dim dtStatus As New DataTable()
                ' Columns.Add with only a name creates string columns, so Cancelado comes back as
                ' text and is converted per file further down.
                dtStatus.Columns.Add("File")
                dtStatus.Columns.Add("UUID")
                dtStatus.Columns.Add("Cancelado")

                ' The run dates are set only when the log object is created here. A log passed in
                ' keeps its own dates.
                If BitacoraInfo Is Nothing Then
                    BitacoraInfo = New Facturak.Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info
                    BitacoraInfo.FechaEjecucion = Date.Now
                    BitacoraInfo.FechaInicio = Date.Now
                    BitacoraInfo.FechaFin = Date.Now
                End If
                ' Overwritten on every call, while the run dates above are kept from whenever the
                ' log object was first created.
                BitacoraInfo.RFC = companiaInfoObj.Rfc
                ' DicFiles must not be Nothing because Count is read here before the check at 103.
                ' BitacoraInfo can carry over between calls, so NumBuscados accumulates.
                BitacoraInfo.NumBuscados += DicFiles.Count

                ' The list is created only when missing and is never cleared here. Details from an
                ' earlier call stay in it and are counted again by the totals in the closing
                ' Finally.
                If BitacoraDetails Is Nothing Then
                    BitacoraDetails = New List(Of Facturak.Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo)
                End If

                ' An empty dictionary skips the whole import. The closing Finally still stamps
                ' FechaTerminacion and may save the log, and the method returns Nothing because no
                ' Return is reached.
                If (DicFiles IsNot Nothing AndAlso DicFiles.Count > 0) Then

                    ' The general configuration supplies the date type and error folder passed to
                    ' GetXmlFileInfo, the switch for the status check after each insert, and the
                    ' six auto-import switches applied to every file.
                    Dim generalConfigBalObj As New CLS_GeneralConfigBAL()
                    Dim generalConfigInfo As Facturak.Entity.CLS_GeneralConfigInfo = generalConfigBalObj.GetGeneralConfig()
                    ' IIf evaluates both branches, so generalConfigInfo must exist even when
                    ' MoveXML is False. The result is converted back from Object to String.
                    Dim pathErrorFile As String = IIf(MoveXML, generalConfigInfo.ImportErrorPath, String.Empty)
                    Dim pathFileImportOK As String = IIf(MoveXML, generalConfigInfo.ImportProcesedPath, String.Empty)

                    Dim trasladoInfoObj As New CLS_gTrasladosInfo()
                    Dim retencionesInfoObj As New CLS_gRetencionesInfo()

                    ' cont starts at 1 and rises once per status row, whatever that row's outcome.
                    ' So cont - 1 is the number of files handled so far across all batches. It
                    ' numbers the progress messages and the grid row that UPDATEROW targets.
                    Dim cont As Integer = 1
                    ' Serves both as the duplicate guard for this call and as the argument of the
                    ' existence query. It only grows, so by the end it holds every accepted UUID
                    ' of the call.
                    Dim strUUIDs As String = String.Empty
                    Dim idx As Integer = 1
                    Dim uuidFile As String
                    ' Counts, over the whole call, the files dropped before processing for having
                    ' no UUID or a repeated one.
                    Dim errorCont As Integer = 0
                    ' Path of the file being processed. It is reset before each batch and set
                    ' again for every file.
                    Dim noFile As String = String.Empty
                    Dim cancelado As String

                    If DicFiles.Count > 0 Then
                        ' Whole passes over DicFiles repeat until the rows handled (cont - 1)
                        ' equal the files with a new UUID (DicFiles.Count - errorCont).
                        Do While Not isValidResult
                            ' Files go in batches of up to 1000, with one existence lookup and one
                            ' bulk insert per batch. For example, 2500 files give batches starting
                            ' at 0, 1000 and 2000, and the last one stops at j = 500.
                            For iFile As Integer = 0 To DicFiles.Count - 1 Step 1000
                                ' A new CLS_gMaestraDAL per batch holds that batch's book list and
                                ' id counters, and its InsertBooksG writes the batch.
                                Dim gm As CLS_gMaestraDAL
                                dtStatus.Clear()

                                ' j restarts each batch, so the number shown counts within the
                                ' batch while the total covers all files.
                                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "MESSAGESPLASH", .MssgGral = "Espere un momento", .MssgDet = "Verificando XML"})

                                ' j stops at 999, so a batch holds at most 1000 files, matching
                                ' the Step of the loop above. Changing one bound without the other
                                ' would skip or repeat files.
                                For j As Integer = 0 To 999
                                    ' This message goes out before the end check. On a partial
                                    ' last batch one extra message appears: with 2500 files it
                                    ' reads "501 de 2500" just before the loop exits.
                                    Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "MESSAGESPLASH", .MssgGral = "Espere un momento", .MssgDet = $"Verificando XML {j + 1} de {DicFiles.Count}"})
                                    ' This check comes before the indexed read, so a partial last
                                    ' batch never reads past the end of DicFiles.
                                    If iFile + j = DicFiles.Count Then Exit For
                                    ' Keys and Values of a Dictionary enumerate in the same order,
                                    ' so the same index pairs a file with its cancel flag.
                                    Dim fileInfo As IO.FileInfo = DicFiles.Keys(iFile + j)
                                    uuidFile = GetUUID(fileInfo.FullName)
                                    cancelado = DicFiles.Values(iFile + j)

                                    ' A file without a UUID, or with one already taken in this
                                    ' import, gets no status row and no log detail. It is only
                                    ' counted in errorCont, which is taken off the totals shown and
                                    ' the end-of-loop check.
                                    If String.IsNullOrEmpty(uuidFile) OrElse strUUIDs.Contains("'" & Funciones.sqlEscape(uuidFile) & "'") Then
                                        ' The test looks for the quoted token, so only whole
                                        ' values match. For example, 'AB' is not found in 'XAB'.
                                        ' No row, detail or grid update is made for a skipped
                                        ' file, so grid numbering through cont ignores it.
                                        errorCont += 1
                                        Continue For
                                    End If

                                    ' Accepted files get a status row with the path, the UUID and
                                    ' the raw cancel flag. Only these rows are processed after the
                                    ' lookup.
                                    Dim drStatus As DataRow = dtStatus.NewRow()
                                    drStatus("File") = fileInfo.FullName
                                    drStatus("UUID") = uuidFile
                                    drStatus("Cancelado") = cancelado
                                    dtStatus.Rows.Add(drStatus)

                                    ' Builds a quoted, escaped list such as 'a','b' for the
                                    ' existence query. strUUIDs is not reset between batches, so
                                    ' each lookup also includes the UUIDs of earlier batches.
                                    If String.IsNullOrEmpty(strUUIDs) Then
                                        strUUIDs = "'" & Funciones.sqlEscape(drStatus("UUID").ToString) & "'"
                                    Else
                                        strUUIDs += ",'" & Funciones.sqlEscape(drStatus("UUID").ToString) & "'"
                                    End If
                                Next

                                ' Reset to the running skip count after each batch. The per-file
                                ' increments made while processing add on top of it until the next
                                ' batch resets it to errorCont again.
                                BitacoraInfo.NumError = errorCont

                                ' Column 0 of the result is the UUID and column 1 is the stored
                                ' flag compared at 261.
                                existsUUIDs = gMaestraDalObj.GetListaUUIDGStatus(strUUIDs)

                                ' Cleared so the last path of the previous batch is not carried
                                ' into this one before its first file sets it.
                                noFile = String.Empty

                                ' A new gm is built each batch with the same shared tables.
                                gm = New CLS_gMaestraDAL


                                gm.BooksList = New List(Of CLS_gMaestraDAL.GuardataBooks)
                                ' The nómina code below finds entries by BookName, using
                                ' gm.BookName, "gComprobanteENC" and "gComprobanteDET". List.Find
                                ' returns Nothing for a name not registered here, and the
                                ' DataContent read that follows would then throw.
                                gm.BooksList.Add(gm.AddDTToProcessG(dtgMaestra, gMaestraDalObj.BookName))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtgComprobante, gComprobanteDalObj.BookName))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtgComprobanteDetalle, gComprobanteDalObj.BookDetailName))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtTraslados, "gTraslados"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtRetenciones, "gRetenciones"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtPagos, "ComplementosPagosPago"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtDoctosRelacionado, "ComplementosPagosDoctoRelacionado"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtPagosImpuestos, "ComplementosPagosImpuestos"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtPagosTraslado, "ComplementosPagosTraslado"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtPagosRetencion, "ComplementosPagosRetencion"))

                                gm.BooksList.Add(gm.AddDTToProcessG(dtgRecibos, "gRecibos"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtBitacora, "gBitacora"))

                                gm.BooksList.Add(gm.AddDTToProcessG(dtgImpuestoProducto, "gImpuestoProducto"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtgComercioExterior, "gComercioExterior"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtgComercioExteriorMercancia, "gComercioExteriorMercancia"))
                                gm.BooksList.Add(gm.AddDTToProcessG(dtMercanciaDescripcionEspecifica, "gMercanciaDescripcionEspecifica"))
                                ' This must match the check at 72. Under any other license these
                                ' tables are Nothing.
                                If [GLOBAL].CONFIG.CONN_STRING_LICENSE = "PACC-AR00-0000-0001" Then
                                    gm.BooksList.Add(gm.AddDTToProcessG(dtgAddendaNumOrden, "AddendaNumOrden"))
                                    gm.BooksList.Add(gm.AddDTToProcessG(dtgAddendaValesDespensa, "ValesDeDespensa"))
                                    gm.BooksList.Add(gm.AddDTToProcessG(dtgAddendaValesDespensaDET, "ValesDeDespensaDET"))
                                End If

                                gm.BooksList.Add(gm.AddDTToProcessG(dtsgFileAttach, "dbFILESATTACH"))

                                ' The counters restart for every batch. The nómina code below
                                ' reads IdMaestra - 1 and IdComprobante - 1 as the rows added
                                ' last.
                                gm.IdMaestra = 0
                                gm.IdComprobante = 0
                                gm.IdImpuestoTras = 0
                                gm.IdImpuestoRet = 0
                                gm.IdPago = 0
                                gm.IdPagoDocto = 0
                                gm.IdPagoImpuesto = 0
                                gm.IdPagoRet = 0
                                gm.IdPagoTras = 0
                                ' IdRecibo numbers gRecibos rows directly in this method
                                ' (NUM_DOC), so those numbers also restart at 0 for every batch.
                                gm.IdRecibo = 0
                                gm.IdBitacora = 0
                                gm.IdComercioExterior = 0
                                gm.IdComercioExteriorMercancia = 0
                                gm.IdMercanciaDescripcionEspecifica = 0

                                ' Each accepted file runs through one Try block. Any exception
                                ' becomes that file's error, so one bad file does not stop the
                                ' batch. The Finally always records a log detail, may run the
                                ' auto-import, deletes the source file and updates the grid.
                                For Each drRow As DataRow In dtStatus.Rows

                                    Dim msgError As String = String.Empty
                                    Dim iImport As New Facturak.Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo
                                    Try


                                        With iImport
                                            .Archivo = drRow("File")
                                            .RealizadoPor = [GLOBAL].gUsuario.Nombre
                                            .FechaCreacion = Date.Now
                                            .RFCEmpresa = companiaInfoObj.Rfc
                                            .UUID = drRow("UUID")
                                        End With


                                        ' The Boolean form goes to GetXmlFileInfo, while the raw
                                        ' text in cancelado is what the existence check compares
                                        ' with "1".
                                        Dim esCancelado As Boolean

                                        ' Cancelado may be numeric text, where any nonzero value
                                        ' means true ("2" gives True), or Boolean text such as
                                        ' "True". Any other text fails the implicit conversion,
                                        ' and the catch below records that as this file's error.
                                        cancelado = drRow("Cancelado").ToString()
                                        If IsNumeric(cancelado) Then
                                            ' IsNumeric also accepts text such as "1.5", which
                                            ' Convert.ToInt64 rejects with a FormatException, so
                                            ' that file fails like any other bad flag. "0" gives
                                            ' False and "1" gives True.
                                            esCancelado = Convert.ToBoolean(Convert.ToInt64(cancelado))
                                        Else
                                            esCancelado = cancelado
                                        End If

                                        ' Receives the date type, the error folder (empty unless
                                        ' MoveXML), dtFiles and the Boolean cancel flag. Problems
                                        ' it finds come back in ResultMessage rather than as
                                        ' exceptions, and that text is checked again after the
                                        ' document models are built.
                                        dr = GetXmlFileInfo(generalConfigInfo.TipoFecha, drRow("File"), pathErrorFile, dtFiles, Nothing, esCancelado)
                                        ' Read once here for the rejection test. If the file
                                        ' reaches the build steps, any other text left in
                                        ' ResultMessage by GetXmlFileInfo still fails the file
                                        ' there.
                                        Dim resultMsg As String = dr("ResultMessage").ToString()
                                        ' Both the partial text and the exact sentence are treated
                                        ' as a file not issued by or for the company.
                                        If resultMsg.Contains("no fue emitido") Or resultMsg = "Este Comprobante no fue emitido por, ni para esta empresa." Then
                                            ' The stored text drops the final period. The thrown
                                            ' message is the same text and stays under 100
                                            ' characters, so the Catch writes it back unchanged,
                                            ' and the Finally finds it with Contains and lists the
                                            ' file in XLMErrorImport.
                                            dr("ResultMessage") = "Este Comprobante no fue emitido por, ni para esta empresa"
                                            ' Same IsValid value as the one set for duplicates
                                            ' below.
                                            dr("IsValid") = 2
                                            ' NumError is also raised at 156 and 638. When any
                                            ' details exist, the Finally block of the method
                                            ' recomputes it from the ERROR entries, so these
                                            ' increments only last if there are none.
                                            BitacoraInfo.NumError += 1
                                            dr("RFCEmpresa") = companiaInfoObj.Rfc
                                            ' Rejected files throw before the NEWROW event further
                                            ' down, so each file is added to the grid only once.
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "NEWROW", .Obj = dr})

                                            ' The progress message is sent before throwing, so the
                                            ' UI shows this file before it is skipped.
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "MESSAGESPLASH", .MssgGral = $"Importando {cont} de {DicFiles.Count - errorCont}", .MssgDet = drRow("UUID")})
                                            Throw New Exception("Este Comprobante no fue emitido por, ni para esta empresa")
                                        End If

                                        ' DBNull becomes an empty string. CStr on DBNull throws,
                                        ' and the empty value makes the auto-import at 645 skip
                                        ' this row.
                                        If (dr("Origen") Is DBNull.Value OrElse String.IsNullOrEmpty(CStr(dr("Origen")))) Then
                                            dr("Origen") = String.Empty
                                        End If

                                        dr("RFCEmpresa") = companiaInfoObj.Rfc

                                        ' NEWROW adds the result row to the grid. When ShowAll is
                                        ' on, the UPDATEROW event in the Finally later addresses
                                        ' it by position cont - 1.
                                        Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "NEWROW", .Obj = dr})
                                        Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "MESSAGESPLASH", .MssgGral = $"Importando {cont} de {DicFiles.Count - errorCont}", .MssgDet = drRow("UUID")})

                                        ' Read once per file and passed to every BuildDataBooksG
                                        ' call for it.
                                        Dim complementos As List(Of Facturak.Entity.CLS_ComercioExteriorInfo) = ComplementoComercioExteriorInfoFile

                                        ' noFile is the path used for this file by IsValid,
                                        ' ReadTextFile, both LoadFromFile calls, GetPagosG, the
                                        ' nómina readers and FillAdditionalBooks.
                                        noFile = drRow("File")
                                        Dim rowExist() As DataRow
                                        ' DataTable.Select needs single quotes doubled inside its
                                        ' literal. For example, O'X is written as 'O''X'.
                                        rowExist = existsUUIDs.Select(String.Format("UUID='{0}'", dr("UUID").ToString().Replace("'", "''")))
                                        If rowExist.Count > 0 Then
                                            Dim isImported As String = rowExist(0)(1).ToString()
                                            ' Only a stored flag of "0" with an incoming cancel
                                            ' flag of "1" queues the UUID. The whole queue is
                                            ' updated once after all batches, at 701.
                                            If rowExist(0)(1).ToString() = "0" And cancelado = "1" Then
                                                ' rowExist(0)(0) is the stored UUID, so the queued
                                                ' value is taken from the lookup result. An incoming
                                                ' flag of "True" is not queued even though
                                                ' esCancelado is True, because this test compares
                                                ' the text with "1".
                                                listExistsUUID.Add(rowExist(0)(0).ToString())
                                            End If
                                            ' The catch below replaces ResultMessage with the
                                            ' thrown text. That text must stay exactly "El
                                            ' comprobante ya existe" because the Finally block
                                            ' matches it to list duplicates in XMLImportados.
                                            dr("ResultMessage") = $"Ya existe el comprobante {dr("Serie")}-{dr("Folio")}"
                                            dr("IsValid") = 2
                                            BitacoraInfo.NumError += 1
                                            Throw New Exception("El comprobante ya existe")
                                        End If

                                        ' When IsValid rejects the file, nothing is built and no
                                        ' exception is raised. msgError then stays empty and the
                                        ' Finally block below reports "Importado ok".
                                        If IsValid(noFile) Then

                                            ' Both models start as empty instances. Only the one
                                            ' matching Version is loaded from the file, and the
                                            ' other stays empty for the rest of this file.
                                            Dim cfdi3_3xml As New Facturak.EntityObjects.cfdv3_3.Comprobante()
                                            Dim cfdi3_2xml As New Facturak.EntityObjects.cfdv3_2.Comprobante()
                                            ' The file text is set on gMaestraInfoObj before that
                                            ' object is passed to CreategComprobanteObject. Both
                                            ' branches below then reassign the variable from
                                            ' CreategMaestraObject(dr), so this call must come
                                            ' first.
                                            gMaestraInfoObj.XML = ReadTextFile(noFile, Nothing)
                                            Dim gComprobanteInfoObj As New CLS_gComprobanteInfo()
                                            ' A blank comprobante is built first, then filled by
                                            ' the version-specific builder.
                                            gComprobanteInfoObj = CreategComprobanteObject(Nothing, gMaestraInfoObj, 0)

                                            ' Any version other than "3.3" is read with the 3.2
                                            ' model.
                                            Dim VERSION As String = dr("Version")
                                            If VERSION = "3.3" Then
                                                ' LoadFromFile parses the file into the 3.3 model. A
                                                ' parse exception fails the file before the
                                                ' ResultMessage check below.
                                                cfdi3_3xml = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(noFile)
                                                ' In both branches the gMaestra object is built from
                                                ' the GetXmlFileInfo result row rather than from the
                                                ' loaded model.
                                                gMaestraInfoObj = CreategMaestraObject(dr)
                                                gComprobanteInfoObj = Me.CreategComprobanteObject3_3(gComprobanteInfoObj, cfdi3_3xml, noFile)
                                                gMaestraInfoObj.Descuento = Convert.ToDouble(GetDescuento33(cfdi3_3xml))
                                                ' uuidResult is taken here, before any payment
                                                ' suffix is applied further down.
                                                uuidResult = gMaestraInfoObj.uuid
                                            Else
                                                cfdi3_2xml = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(noFile)
                                                gMaestraInfoObj = CreategMaestraObject(dr)
                                                ' Only 3.2 documents go through SetImpuestoISH, and
                                                ' it runs before the comprobante builder.
                                                Me.SetImpuestoISH(gMaestraInfoObj, cfdi3_2xml)

                                                gComprobanteInfoObj = CreategComprobanteObject(gComprobanteInfoObj, cfdi3_2xml, noFile)

                                                uuidResult = gMaestraInfoObj.uuid
                                                gMaestraInfoObj.Descuento = Convert.ToDouble(GetDescuento32(cfdi3_2xml))
                                            End If

                                            ' GetXmlFileInfo reports parse problems through
                                            ' ResultMessage. Any text there aborts this file.
                                            If Not String.IsNullOrEmpty(dr("ResultMessage").ToString()) Then
                                                Throw New Exception(dr("ResultMessage").ToString())
                                            End If

                                            ' The If operator evaluates only the chosen branch,
                                            ' unlike IIf, so the empty model of the other version
                                            ' is never read.
                                            Dim trasladosList As List(Of CLS_gTrasladosInfo) = If(VERSION = "3.3", gMaestraDalObj.GetImpuestosTrasladados33G(cfdi3_3xml), gMaestraDalObj.GetImpuestosTrasladados32G(cfdi3_2xml))
                                            Dim retencionesList As List(Of CLS_gRetencionesInfo) = If(VERSION = "3.3", gMaestraDalObj.GetImpuestosRetenidos33G(cfdi3_3xml), gMaestraDalObj.GetImpuestosRetenidos32G(cfdi3_2xml))
                                            ' Payments are only read for 3.3 documents. The 3.2
                                            ' branch passes Nothing.
                                            Dim pagosList As List(Of Facturak.EntityObjects.Complementos.CLS_Pago) = If(VERSION = "3.3", gMaestraDalObj.GetPagosG(noFile), Nothing)

                                            If VERSION <> "3.3" Then
                                                ' BuildDataBooksG reports failure by returning text
                                                ' rather than throwing. Any non-empty text is thrown
                                                ' so the file is recorded as an error.
                                                Dim msgError2 As String = gm.BuildDataBooksG(gMaestraInfoObj, gComprobanteInfoObj, trasladosList, retencionesList, pagosList, complementos, "", Nothing, Nothing)
                                                If (Not String.IsNullOrEmpty(msgError2)) Then
                                                    Throw New Exception(msgError2)
                                                End If
                                            ElseIf VERSION = "3.3" Then
                                                ' pagosList.Count is read directly, so for 3.3
                                                ' GetPagosG has to return a list, possibly empty.
                                                ' With no payments the document is built once, the
                                                ' same way a 3.2 one is.
                                                If pagosList.Count = 0 Then
                                                    Dim msgError2 As String = gm.BuildDataBooksG(gMaestraInfoObj, gComprobanteInfoObj, trasladosList, retencionesList, pagosList, complementos, "", Nothing, Nothing)
                                                    If (Not String.IsNullOrEmpty(msgError2)) Then
                                                        Throw New Exception(msgError2)
                                                    End If
                                                Else
                                                    ' Each payment is stored as its own document. The
                                                    ' first keeps the UUID and later ones get an index
                                                    ' suffix. For example, UUID U with three payments
                                                    ' gives U, U-1 and U-2. uuidResult was read before
                                                    ' this loop, so listUUIDs keeps the plain U even
                                                    ' though gMaestraInfoObj.uuid ends on the last
                                                    ' suffix.
                                                    Dim uuidP As String = gMaestraInfoObj.uuid
                                                    For idxPago As Integer = 0 To pagosList.Count - 1 Step 1
                                                        Dim pagosListSend As New List(Of Facturak.EntityObjects.Complementos.CLS_Pago)
                                                        ' Each call gets a one-element list, so every split
                                                        ' document carries exactly one payment, while the
                                                        ' same tax lists and complements go to each of them.
                                                        pagosListSend.Add(pagosList(idxPago))
                                                        If idxPago > 0 Then
                                                            gMaestraInfoObj.uuid = $"{uuidP}-{idxPago.ToString()}"
                                                            gComprobanteInfoObj.UUID = $"{uuidP}-{idxPago.ToString()}"
                                                        End If
                                                        Dim msgError3 As String = gm.BuildDataBooksG(gMaestraInfoObj, gComprobanteInfoObj, trasladosList, retencionesList, pagosListSend, complementos, "", Nothing, Nothing)
                                                        If (Not String.IsNullOrEmpty(msgError3)) Then
                                                            Throw New Exception(msgError3)
                                                        End If
                                                    Next
                                                End If
                                            End If

                                            Dim reciboBalObj As New CLS_ReciboBAL()
                                            ' Starts as an empty 3.2 model. The branch below
                                            ' either fills it from the 3.3 document or assigns the
                                            ' loaded 3.2 model before the nómina readers receive
                                            ' it.
                                            Dim cfdiComprobante As New Facturak.EntityObjects.cfdv3_2.Comprobante()
                                            Dim nominaList As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
                                            Dim nominaEntityObj As CFDLib.Entities.NominaEntity = New CFDLib.Entities.NominaEntity

                                            ' Only files whose Origen is exactly this text get
                                            ' receipts. Every other file skips to the success
                                            ' steps after the build.
                                            If gMaestraInfoObj.Origen = "Recibos de Nómina" Then
                                                'DE 3.3 a 3.2
                                                Dim tipoNomina As String = ""
                                                ' The nómina readers take a 3.2 Comprobante, so the
                                                ' needed 3.3 fields are copied across. No address is
                                                ' read from the 3.3 document, so the receptor
                                                ' address is empty text.
                                                If VERSION = "3.3" Then

                                                    cfdiComprobante.Complemento = New Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento()
                                                    cfdiComprobante.Complemento.Any = cfdi3_3xml.Complemento.Any
                                                    cfdiComprobante.Emisor = New Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor()
                                                    cfdiComprobante.Emisor.rfc = cfdi3_3xml.Emisor.Rfc
                                                    cfdiComprobante.Emisor.nombre = cfdi3_3xml.Emisor.Nombre
                                                    cfdiComprobante.Receptor = New Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor()
                                                    cfdiComprobante.Receptor.rfc = cfdi3_3xml.Receptor.Rfc
                                                    cfdiComprobante.Receptor.nombre = cfdi3_3xml.Receptor.Nombre
                                                    cfdiComprobante.Receptor.Domicilio = New Facturak.EntityObjects.cfdv3_2.t_Ubicacion()
                                                    cfdiComprobante.Receptor.Domicilio.calle = ""
                                                    cfdiComprobante.Receptor.Domicilio.noExterior = ""
                                                    cfdiComprobante.Receptor.Domicilio.noInterior = ""
                                                    cfdiComprobante.Receptor.Domicilio.referencia = ""
                                                    cfdiComprobante.Receptor.Domicilio.colonia = ""
                                                    cfdiComprobante.Receptor.Domicilio.localidad = ""
                                                    cfdiComprobante.Receptor.Domicilio.municipio = ""
                                                    cfdiComprobante.Receptor.Domicilio.estado = ""
                                                    cfdiComprobante.Receptor.Domicilio.pais = ""
                                                    cfdiComprobante.Receptor.Domicilio.codigoPostal = ""
                                                    cfdiComprobante.serie = cfdi3_3xml.Serie
                                                    cfdiComprobante.folio = cfdi3_3xml.Folio
                                                    cfdiComprobante.Moneda = cfdi3_3xml.Moneda
                                                    cfdiComprobante.TipoCambio = cfdi3_3xml.TipoCambio.ToString()
                                                    cfdiComprobante.metodoDePago = cfdi3_3xml.MetodoPago
                                                    cfdiComprobante.condicionesDePago = cfdi3_3xml.CondicionesDePago
                                                    cfdiComprobante.formaDePago = cfdi3_3xml.FormaPago
                                                    cfdiComprobante.subTotal = cfdi3_3xml.SubTotal
                                                    cfdiComprobante.total = cfdi3_3xml.Total
                                                    cfdiComprobante.Conceptos = New List(Of Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto)
                                                    ' Each 3.3 concept becomes one 3.2 concept in the
                                                    ' same order, with unidad taken from ClaveUnidad.
                                                    For Each c In cfdi3_3xml.Conceptos
                                                        Dim nc As New Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto()
                                                        nc.cantidad = c.Cantidad
                                                        nc.descripcion = c.Descripcion
                                                        nc.importe = c.Importe
                                                        nc.noIdentificacion = c.NoIdentificacion
                                                        nc.unidad = c.ClaveUnidad
                                                        nc.valorUnitario = c.ValorUnitario
                                                        cfdiComprobante.Conceptos.Add(nc)
                                                    Next
                                                    ' Conceptos(0) here and at 566 require at least one
                                                    ' concept. An empty list throws, and that becomes
                                                    ' this file's error.
                                                    cfdiComprobante.Conceptos(0).descripcion = cfdi3_3xml.Conceptos(0).Descripcion
                                                Else
                                                    cfdiComprobante = cfdi3_2xml
                                                End If

                                                ' A parse failure is swallowed, and the dataset then
                                                ' has no "Nomina" table, so no receipts are built.
                                                Dim dataset As New DataSet
                                                Try
                                                    ' ReadXml infers tables from element names, so a
                                                    ' nómina complement in the file appears as a table
                                                    ' named "Nomina" with its attributes as columns. The
                                                    ' checks below rely on that.
                                                    dataset.ReadXml(noFile)
                                                Catch ex As Exception
                                                End Try
                                                Dim datasetsns As New List(Of CLS_BookDataset)
                                                Dim versionNom As String = String.Empty

                                                ' With no Version column no receipt is built.
                                                ' Version 1.2 can give several datasets, and any
                                                ' other version gives one.
                                                If dataset IsNot Nothing AndAlso dataset.Tables.Contains("Nomina") AndAlso dataset.Tables("Nomina").Rows.Count > 0 Then
                                                    If dataset.Tables("Nomina").Columns.Contains("Version") Then
                                                        If (dataset.Tables("Nomina").Rows(0)("Version").ToString = "1.2") Then
                                                            versionNom = "1.2"
                                                            ' For 1.2 the list variant is used, which can return
                                                            ' several datasets. Each one is processed as its own
                                                            ' receipt below.
                                                            datasetsns = reciboBalObj.GetNomina12BookDataSet_List(noFile, cfdiComprobante, gMaestraInfoObj.uuid)
                                                        Else
                                                            versionNom = "1.1"
                                                            ' Any Version text other than "1.2" takes this path,
                                                            ' so it is labelled "1.1" whatever the text actually
                                                            ' is.
                                                            Dim datasetn As CLS_BookDataset = reciboBalObj.GetNominaBookDataSet(noFile, cfdiComprobante, gMaestraInfoObj.uuid)
                                                            datasetsns.Add(datasetn)
                                                        End If
                                                    End If
                                                End If

                                                ' With no datasets the receipts block is skipped and
                                                ' the file finishes as an ordinary document.
                                                If datasetsns.Count > 0 Then
                                                    ' contRecibo counts datasets, not header rows. 0
                                                    ' marks the receipt that reuses the document
                                                    ' BuildDataBooksG made, and each higher value makes
                                                    ' a copy with that number as its UUID suffix.
                                                    Dim contRecibo As Integer = 0
                                                    For Each ds In datasetsns
                                                        Dim VersionNomina As String = versionNom
                                                        ' Receipts after the first get the UUID without
                                                        ' hyphens followed by their index inside
                                                        ' ClaveNomina. For example, with uuid "AB-CD", a key
                                                        ' containing "ABCD" becomes "ABCD1" for the second
                                                        ' receipt.
                                                        Dim ClaveNomina As String = If((Not String.IsNullOrEmpty(ds.HeaderTable.Rows(0)("ClaveNomina").ToString)), ds.HeaderTable.Rows(0)("ClaveNomina").ToString(), String.Empty)
                                                        If contRecibo > 0 Then
                                                            ClaveNomina = ClaveNomina.Replace(gMaestraInfoObj.uuid.Replace("-", ""), $"{gMaestraInfoObj.uuid.Replace("-", "")}{contRecibo.ToString()}")
                                                        End If
                                                        ' The format gives a 24-hour hour without padding,
                                                        ' for example "2020-01-05 9:07:00".
                                                        Dim FechaInicialPago As String = If((Not String.IsNullOrEmpty(ds.HeaderTable.Rows(0)("FechaPago").ToString)), Convert.ToDateTime(ds.HeaderTable.Rows(0)("FechaPago")).ToString("yyyy-MM-dd H:mm:ss"), String.Empty)
                                                        Dim periodicidad As String = If((Not String.IsNullOrEmpty(ds.HeaderTable.Rows(0)("PeriodicidadPago").ToString)), ds.HeaderTable.Rows(0)("PeriodicidadPago").ToString(), String.Empty)

                                                        ' Each header row becomes one gRecibos row, numbered
                                                        ' from the running IdRecibo.
                                                        For Each drh As DataRow In ds.HeaderTable.Rows
                                                            Dim dr1 As DataRow = dtgRecibos.NewRow()
                                                            dr1("NUM_DOC") = gm.IdRecibo
                                                            dr1("CVE_BLOQ") = 0
                                                            ' FHA_ALTA records when each row is built, as text
                                                            ' in the same format used for the dates below.
                                                            dr1("FHA_ALTA") = Date.Now.ToString("yyyy-MM-dd H:mm:ss")
                                                            dr1("USUARIO") = [GLOBAL].gUsuario.Iniciales
                                                            dr1("NUMDOCPADRE") = 0
                                                            dr1("BLQPADRE") = 0
                                                            dr1("CONT_ENC") = 1
                                                            dr1("ClaveNomina") = ClaveNomina
                                                            dr1("ComprobanteBookId") = 0
                                                            ' The first receipt links to the comprobante
                                                            ' BuildDataBooksG just added, which is IdComprobante
                                                            ' - 1. For later receipts the counter already names
                                                            ' the copy made further down (it takes the current
                                                            ' IdComprobante before the increment), so no offset
                                                            ' is applied.
                                                            dr1("ComprobanteId") = gm.IdComprobante - If(contRecibo = 0, 1, 0)
                                                            ' Each column is copied only when the header table
                                                            ' has it, and DBNull is written otherwise. Every
                                                            ' column named here must therefore exist in
                                                            ' dtgRecibos, or the assignment throws and the file
                                                            ' fails.
                                                            dr1("TipoNomina") = If(drh.Table.Columns.Contains("TipoNomina"), drh("TipoNomina"), DBNull.Value)
                                                            dr1("EmisorCurp") = If(drh.Table.Columns.Contains("EmisorCurp"), drh("EmisorCurp"), DBNull.Value)
                                                            dr1("Sindicalizado") = If(drh.Table.Columns.Contains("Sindicalizado"), drh("Sindicalizado"), DBNull.Value)
                                                            dr1("ClaveEntFed") = If(drh.Table.Columns.Contains("ClaveEntFed"), drh("ClaveEntFed"), DBNull.Value)
                                                            dr1("SubRFCLabora") = If(drh.Table.Columns.Contains("SubRFCLabora"), drh("SubRFCLabora"), DBNull.Value)
                                                            dr1("TipoOtroPago") = If(drh.Table.Columns.Contains("TipoOtroPago"), drh("TipoOtroPago"), DBNull.Value)
                                                            dr1("OtroPagoClave") = If(drh.Table.Columns.Contains("OtroPagoClave"), drh("OtroPagoClave"), DBNull.Value)
                                                            dr1("Version") = If(drh.Table.Columns.Contains("Version"), drh("Version"), DBNull.Value)
                                                            dr1("Series_Folios") = If(drh.Table.Columns.Contains("Series_Folios"), drh("Series_Folios"), DBNull.Value)
                                                            dr1("ConceptoPago") = If(drh.Table.Columns.Contains("ConceptoPago"), drh("ConceptoPago"), DBNull.Value)
                                                            dr1("FormaPago") = If(drh.Table.Columns.Contains("FormaPago"), drh("FormaPago"), DBNull.Value)
                                                            dr1("CondicionesDePago") = If(drh.Table.Columns.Contains("CondicionesDePago"), drh("CondicionesDePago"), DBNull.Value)
                                                            dr1("MetodoPago") = If(drh.Table.Columns.Contains("MetodoPago"), drh("MetodoPago"), DBNull.Value)
                                                            dr1("ErrorMessage") = If(drh.Table.Columns.Contains("ErrorMessage"), drh("ErrorMessage"), DBNull.Value)
                                                            dr1("NoInterior") = If(drh.Table.Columns.Contains("NoInterior"), drh("NoInterior"), DBNull.Value)
                                                            dr1("IdOperation") = If(drh.Table.Columns.Contains("IdOperation"), drh("IdOperation"), DBNull.Value)
                                                            dr1("Folio") = If(drh.Table.Columns.Contains("Folio"), drh("Folio"), DBNull.Value)
                                                            dr1("TipoRegimen") = If(drh.Table.Columns.Contains("TipoRegimen"), drh("TipoRegimen"), DBNull.Value)
                                                            dr1("TipoPercepcion_Deduccion") = If(drh.Table.Columns.Contains("TipoPercepcion_Deduccion"), drh("TipoPercepcion_Deduccion"), DBNull.Value)
                                                            dr1("TipoMovimiento") = If(drh.Table.Columns.Contains("TipoMovimiento"), drh("TipoMovimiento"), DBNull.Value)
                                                            dr1("TipoJornada") = If(drh.Table.Columns.Contains("TipoJornada"), drh("TipoJornada"), DBNull.Value)
                                                            dr1("TipoHorasExtra") = If(drh.Table.Columns.Contains("TipoHorasExtra"), drh("TipoHorasExtra"), DBNull.Value)
                                                            dr1("TipoContrato") = If(drh.Table.Columns.Contains("TipoContrato"), drh("TipoContrato"), DBNull.Value)
                                                            dr1("Sucursal") = If(drh.Table.Columns.Contains("Sucursal"), drh("Sucursal"), DBNull.Value)
                                                            dr1("Serie") = If(drh.Table.Columns.Contains("Serie"), drh("Serie"), DBNull.Value)
                                                            dr1("RiesgoPuesto") = If(drh.Table.Columns.Contains("RiesgoPuesto"), drh("RiesgoPuesto"), DBNull.Value)
                                                            dr1("RFC") = If(drh.Table.Columns.Contains("RFC"), drh("RFC"), DBNull.Value)
                                                            dr1("RegistroPatronal") = If(drh.Table.Columns.Contains("RegistroPatronal"), drh("RegistroPatronal"), DBNull.Value)
                                                            dr1("RfcPatronOrigen") = If(drh.Table.Columns.Contains("RfcPatronOrigen"), drh("RfcPatronOrigen"), DBNull.Value)
                                                            dr1("Referencia") = If(drh.Table.Columns.Contains("Referencia"), drh("Referencia"), DBNull.Value)
                                                            dr1("RazonSocial") = If(drh.Table.Columns.Contains("RazonSocial"), drh("RazonSocial"), DBNull.Value)
                                                            dr1("Puesto") = If(drh.Table.Columns.Contains("Puesto"), drh("Puesto"), DBNull.Value)
                                                            dr1("PeriodicidadPago") = If(drh.Table.Columns.Contains("PeriodicidadPago"), drh("PeriodicidadPago"), DBNull.Value)
                                                            dr1("Pais") = If(drh.Table.Columns.Contains("Pais"), drh("Pais"), DBNull.Value)
                                                            dr1("NumSeguridadSocial") = If(drh.Table.Columns.Contains("NumSeguridadSocial"), drh("NumSeguridadSocial"), DBNull.Value)
                                                            dr1("NumEmpleado") = If(drh.Table.Columns.Contains("NumEmpleado"), drh("NumEmpleado"), DBNull.Value)
                                                            dr1("NoExterior") = If(drh.Table.Columns.Contains("NoExterior"), drh("NoExterior"), DBNull.Value)
                                                            dr1("NoControl") = If(drh.Table.Columns.Contains("NoControl"), drh("NoControl"), DBNull.Value)
                                                            dr1("Municipio") = If(drh.Table.Columns.Contains("Municipio"), drh("Municipio"), DBNull.Value)
                                                            dr1("Moneda") = If(drh.Table.Columns.Contains("Moneda"), drh("Moneda"), DBNull.Value)
                                                            dr1("Localidad") = If(drh.Table.Columns.Contains("Localidad"), drh("Localidad"), DBNull.Value)
                                                            dr1("Estado") = If(drh.Table.Columns.Contains("Estado"), drh("Estado"), DBNull.Value)
                                                            dr1("Email") = If(drh.Table.Columns.Contains("Email"), drh("Email"), DBNull.Value)
                                                            dr1("Departamento") = If(drh.Table.Columns.Contains("Departamento"), drh("Departamento"), DBNull.Value)
                                                            dr1("CURP") = If(drh.Table.Columns.Contains("CURP"), drh("CURP"), DBNull.Value)
                                                            dr1("Concepto") = If(drh.Table.Columns.Contains("Concepto"), drh("Concepto"), DBNull.Value)
                                                            dr1("Colonia") = If(drh.Table.Columns.Contains("Colonia"), drh("Colonia"), DBNull.Value)
                                                            dr1("CodigoPostal") = If(drh.Table.Columns.Contains("CodigoPostal"), drh("CodigoPostal"), DBNull.Value)
                                                            dr1("Clave") = If(drh.Table.Columns.Contains("Clave"), drh("Clave"), DBNull.Value)
                                                            dr1("CLABE") = If(drh.Table.Columns.Contains("CLABE"), drh("CLABE"), DBNull.Value)
                                                            dr1("Calle") = If(drh.Table.Columns.Contains("Calle"), drh("Calle"), DBNull.Value)
                                                            dr1("Banco") = If(drh.Table.Columns.Contains("Banco"), drh("Banco"), DBNull.Value)
                                                            dr1("CuentaBancaria") = If(drh.Table.Columns.Contains("CuentaBancaria"), drh("CuentaBancaria"), DBNull.Value)
                                                            dr1("Antiguedad") = If(drh.Table.Columns.Contains("Antiguedad"), drh("Antiguedad"), DBNull.Value)
                                                            dr1("OrigenRecurso") = If(drh.Table.Columns.Contains("OrigenRecurso"), drh("OrigenRecurso"), DBNull.Value)
                                                            dr1("OtroPagoConcepto") = If(drh.Table.Columns.Contains("OtroPagoConcepto"), drh("OtroPagoConcepto"), DBNull.Value)
                                                            dr1("FechaPago") = If(drh.Table.Columns.Contains("FechaPago"), drh("FechaPago"), DBNull.Value)
                                                            dr1("FechaInicioRelLaboral") = If(drh.Table.Columns.Contains("FechaInicioRelLaboral"), drh("FechaInicioRelLaboral"), DBNull.Value)
                                                            ' The date is reformatted only when the column was
                                                            ' present and not empty.
                                                            If Not String.IsNullOrEmpty(dr1("FechaInicioRelLaboral").ToString) Then
                                                                dr1("FechaInicioRelLaboral") = Convert.ToDateTime(drh("FechaInicioRelLaboral")).ToString("yyyy-MM-dd H:mm:ss")
                                                            End If
                                                            ' FechaInicialPago and FechaFinalPago are copied as
                                                            ' read, without the reformatting applied to
                                                            ' FechaInicioRelLaboral.
                                                            dr1("FechaInicialPago") = If(drh.Table.Columns.Contains("FechaInicialPago"), drh("FechaInicialPago"), DBNull.Value)
                                                            dr1("FechaFinalPago") = If(drh.Table.Columns.Contains("FechaFinalPago"), drh("FechaFinalPago"), DBNull.Value)
                                                            dr1("IsInGuardata") = If(drh.Table.Columns.Contains("IsInGuardata"), drh("IsInGuardata"), DBNull.Value)
                                                            dr1("IsCanceled") = If(drh.Table.Columns.Contains("IsCanceled"), drh("IsCanceled"), DBNull.Value)
                                                            dr1("IdBitacora") = If(drh.Table.Columns.Contains("IdBitacora"), drh("IdBitacora"), DBNull.Value)
                                                            dr1("Procesado") = If(drh.Table.Columns.Contains("Procesado"), drh("Procesado"), DBNull.Value)
                                                            dr1("Total") = If(drh.Table.Columns.Contains("Total"), drh("Total"), DBNull.Value)
                                                            dr1("TipoIncapacidad") = If(drh.Table.Columns.Contains("TipoIncapacidad"), drh("TipoIncapacidad"), DBNull.Value)
                                                            dr1("TipodeCambio") = If(drh.Table.Columns.Contains("TipodeCambio"), drh("TipodeCambio"), DBNull.Value)
                                                            dr1("Subtotal") = If(drh.Table.Columns.Contains("Subtotal"), drh("Subtotal"), DBNull.Value)
                                                            dr1("SalarioDiarioIntegrado") = If(drh.Table.Columns.Contains("SalarioDiarioIntegrado"), drh("SalarioDiarioIntegrado"), DBNull.Value)
                                                            dr1("SalarioBaseCotApor") = If(drh.Table.Columns.Contains("SalarioBaseCotApor"), drh("SalarioBaseCotApor"), DBNull.Value)
                                                            dr1("NumDiasPagados") = If(drh.Table.Columns.Contains("NumDiasPagados"), drh("NumDiasPagados"), DBNull.Value)
                                                            dr1("IVAImporte") = If(drh.Table.Columns.Contains("IVAImporte"), drh("IVAImporte"), DBNull.Value)
                                                            dr1("ImportePagadoHorasExtra") = If(drh.Table.Columns.Contains("ImportePagadoHorasExtra"), drh("ImportePagadoHorasExtra"), DBNull.Value)
                                                            dr1("ImporteGravado") = If(drh.Table.Columns.Contains("ImporteGravado"), drh("ImporteGravado"), DBNull.Value)
                                                            dr1("ImporteExento") = If(drh.Table.Columns.Contains("ImporteExento"), drh("ImporteExento"), DBNull.Value)
                                                            dr1("HorasExtra") = If(drh.Table.Columns.Contains("HorasExtra"), drh("HorasExtra"), DBNull.Value)
                                                            dr1("DiasIncapacidad") = If(drh.Table.Columns.Contains("DiasIncapacidad"), drh("DiasIncapacidad"), DBNull.Value)
                                                            dr1("DiasHorasExtra") = If(drh.Table.Columns.Contains("DiasHorasExtra"), drh("DiasHorasExtra"), DBNull.Value)
                                                            dr1("DescuentoIncapacidad") = If(drh.Table.Columns.Contains("DescuentoIncapacidad"), drh("DescuentoIncapacidad"), DBNull.Value)
                                                            dr1("MontoRecursoPropio") = If(drh.Table.Columns.Contains("MontoRecursoPropio"), drh("MontoRecursoPropio"), DBNull.Value)
                                                            dr1("SubPorcentajeTiempo") = If(drh.Table.Columns.Contains("SubPorcentajeTiempo"), drh("SubPorcentajeTiempo"), DBNull.Value)
                                                            dr1("AccionValorMercado") = If(drh.Table.Columns.Contains("AccionValorMercado"), drh("AccionValorMercado"), DBNull.Value)
                                                            dr1("AccionPrecioAlOtorgarse") = If(drh.Table.Columns.Contains("AccionPrecioAlOtorgarse"), drh("AccionPrecioAlOtorgarse"), DBNull.Value)
                                                            dr1("JubTotalPagado") = If(drh.Table.Columns.Contains("JubTotalPagado"), drh("JubTotalPagado"), DBNull.Value)
                                                            dr1("JubTotalParcialidad") = If(drh.Table.Columns.Contains("JubTotalParcialidad"), drh("JubTotalParcialidad"), DBNull.Value)
                                                            dr1("JubMontoDiario") = If(drh.Table.Columns.Contains("JubMontoDiario"), drh("JubMontoDiario"), DBNull.Value)
                                                            dr1("JubIngresoAcumulable") = If(drh.Table.Columns.Contains("JubIngresoAcumulable"), drh("JubIngresoAcumulable"), DBNull.Value)
                                                            dr1("JubIngresoNoAcumulable") = If(drh.Table.Columns.Contains("JubIngresoNoAcumulable"), drh("JubIngresoNoAcumulable"), DBNull.Value)
                                                            dr1("SepTotalPagado") = If(drh.Table.Columns.Contains("SepTotalPagado"), drh("SepTotalPagado"), DBNull.Value)
                                                            dr1("SepNumAniosServicio") = If(drh.Table.Columns.Contains("SepNumAniosServicio"), drh("SepNumAniosServicio"), DBNull.Value)
                                                            dr1("SepUltimoSueldoMensOrd") = If(drh.Table.Columns.Contains("SepUltimoSueldoMensOrd"), drh("SepUltimoSueldoMensOrd"), DBNull.Value)
                                                            dr1("SepIngresoAcumulable") = If(drh.Table.Columns.Contains("SepIngresoAcumulable"), drh("SepIngresoAcumulable"), DBNull.Value)
                                                            dr1("SepIngresoNoAcumulable") = If(drh.Table.Columns.Contains("SepIngresoNoAcumulable"), drh("SepIngresoNoAcumulable"), DBNull.Value)
                                                            dr1("OtroPagoImporte") = If(drh.Table.Columns.Contains("OtroPagoImporte"), drh("OtroPagoImporte"), DBNull.Value)
                                                            dr1("OtroPagoSubsidioCausado") = If(drh.Table.Columns.Contains("OtroPagoSubsidioCausado"), drh("OtroPagoSubsidioCausado"), DBNull.Value)
                                                            dr1("CompensacionSaldoAFavor") = If(drh.Table.Columns.Contains("CompensacionSaldoAFavor"), drh("CompensacionSaldoAFavor"), DBNull.Value)
                                                            dr1("CompensacionAnio") = If(drh.Table.Columns.Contains("CompensacionAnio"), drh("CompensacionAnio"), DBNull.Value)
                                                            dr1("CompensacionRemanenteSalFav") = If(drh.Table.Columns.Contains("CompensacionRemanenteSalFav"), drh("CompensacionRemanenteSalFav"), DBNull.Value)
                                                            dr1("DeduccionImporte") = If(drh.Table.Columns.Contains("DeduccionImporte"), drh("DeduccionImporte"), DBNull.Value)
                                                            dr1("ImporteMonetario") = If(drh.Table.Columns.Contains("ImporteMonetario"), drh("ImporteMonetario"), DBNull.Value)
                                                            dtgRecibos.Rows.Add(dr1)
                                                            ' IdRecibo rises once per header row, so a dataset
                                                            ' with two header rows makes two gRecibos rows that
                                                            ' share one ComprobanteId.
                                                            gm.IdRecibo += 1
                                                        Next


                                                        ''gComprobanteDET
                                                        If contRecibo > 0 Then
                                                            ' Each receipt after the first gets its own
                                                            ' document. The last gMaestra row is copied and then
                                                            ' the last gComprobanteENC row. This relies on a
                                                            ' book's row position matching its id counter, so
                                                            ' Rows(IdMaestra - 1) and Rows(IdComprobante - 1)
                                                            ' must be the rows added last.
                                                            gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows.Add(gm.AddGenericRowG(gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent, gm.IdMaestra - 1))
                                                            ' Example: if BuildDataBooksG left IdMaestra and
                                                            ' IdComprobante at 5, the second receipt copies
                                                            ' gMaestra row 4 into row 5 and IdMaestra becomes 6.
                                                            ' Its gRecibos rows already took ComprobanteId 5,
                                                            ' which is the id the comprobante copy gets next.
                                                            gm.IdMaestra += 1
                                                            ' The header copy is taken before IdComprobante is
                                                            ' raised, so IdComprobante - 1 still names the
                                                            ' source row. For the third receipt the source is
                                                            ' the copy made for the second one.
                                                            gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteENC").DataContent.Rows.Add(gm.AddGenericRowG(gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteENC").DataContent, gm.IdComprobante - 1))

                                                            ' DataTable.Select returns an array taken before the
                                                            ' loop, so the detail rows appended inside the loop
                                                            ' are not visited again. Each copy keeps every
                                                            ' column of the source detail row except NUM_DOC,
                                                            ' which is repointed at the comprobante copy made
                                                            ' just above.
                                                            Dim dtgDetArrRecibo() As DataRow = gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Select(String.Format("NUM_DOC={0}", gm.IdComprobante - 1))
                                                            For Each rowDetN As DataRow In dtgDetArrRecibo
                                                                Dim rowcDet As DataRow = gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.NewRow()
                                                                For Each igc3 As DataColumn In gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Columns
                                                                    rowcDet(igc3.ColumnName) = rowDetN(igc3.ColumnName)
                                                                Next
                                                                gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Rows.Add(rowcDet)
                                                                ' The new detail row is the last one in DataContent,
                                                                ' so Rows.Count - 1 addresses it. Its NUM_DOC takes
                                                                ' the not yet raised IdComprobante, which is the id
                                                                ' of the header copy.
                                                                gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Rows(gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).BeginEdit()
                                                                gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Rows(gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1)("NUM_DOC") = gm.IdComprobante
                                                                gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Rows(gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).EndEdit()
                                                            Next

                                                            ' Raising the counter makes IdComprobante - 1 the
                                                            ' copied header row edited just below. In the
                                                            ' example, the details of comprobante 4 were copied
                                                            ' with NUM_DOC 5, and IdComprobante is now 6.
                                                            gm.IdComprobante += 1

                                                            gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteENC").DataContent.Rows(gm.IdComprobante - 1).BeginEdit()
                                                            ' Links the copied comprobante to the copied
                                                            ' gMaestra row and gives it a suffixed UUID. For
                                                            ' example, with uuid U, receipt 1 becomes U-1 and
                                                            ' receipt 2 becomes U-2.
                                                            gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteENC").DataContent.Rows(gm.IdComprobante - 1)("IdgMaestra") = gm.IdMaestra - 1
                                                            gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteENC").DataContent.Rows(gm.IdComprobante - 1)("UUID") = $"{gMaestraInfoObj.uuid}-{contRecibo.ToString()}"
                                                            gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gComprobanteENC").DataContent.Rows(gm.IdComprobante - 1).EndEdit()
                                                        End If

                                                        ' Writes the nómina fields into the gMaestra row
                                                        ' added last. For the first receipt that is
                                                        ' BuildDataBooksG's row; for later ones it is the
                                                        ' copy from above.
                                                        gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows(gm.IdMaestra - 1).BeginEdit()
                                                        gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows(gm.IdMaestra - 1)("ClaveNomina") = ClaveNomina
                                                        ' TipoNomina is taken from the description of the
                                                        ' first concept.
                                                        gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows(gm.IdMaestra - 1)("TipoNomina") = cfdiComprobante.Conceptos(0).descripcion
                                                        ' The payment date formatted above goes into
                                                        ' FechaPago. PeriodicidadPago comes from the first
                                                        ' header row of this dataset.
                                                        gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows(gm.IdMaestra - 1)("FechaPago") = FechaInicialPago
                                                        gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows(gm.IdMaestra - 1)("PeriodicidadPago") = periodicidad
                                                        ' Only copies get the suffixed UUID. The first
                                                        ' receipt keeps the plain UUID on the row
                                                        ' BuildDataBooksG added.
                                                        If contRecibo > 0 Then
                                                            gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows(gm.IdMaestra - 1)("UUID") = $"{gMaestraInfoObj.uuid}-{contRecibo.ToString()}"
                                                        End If
                                                        gm.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = gm.BookName).DataContent.Rows(gm.IdMaestra - 1).EndEdit()

                                                        ' Counts datasets handled for this file and starts
                                                        ' again at 0 for the next file.
                                                        contRecibo += 1
                                                    Next
                                                    'Fin ciclo datasets
                                                End If
                                                'Fin bloque recibos
                                            End If

                                            ' Only files that reach this point enable the bulk
                                            ' insert at 684. listUUIDs is not cleared between
                                            ' batches.
                                            listUUIDs.Add(uuidResult)

                                            ''si hay otros complementos se llena aqui
                                            Dim additionalDal As New CLS_AdditionalComponentsBAL()
                                            ' Errors in the additional books are swallowed so they
                                            ' do not fail the import.
                                            Try
                                                ' Runs with this file's Origen and the six datasets
                                                ' as they stand. It is separate from the auto-import
                                                ' in the Finally, which uses the result row's Origen
                                                ' and the configuration switches.
                                                additionalDal.FillAdditionalBooks(gMaestraInfoObj.Origen, noFile,
                                                                              dtgCompanero,
                                                                              dtgDomicilio,
                                                                              dtgAddendaEnc,
                                                                              dtgAddendaDet,
                                                                              dtgInfoAduanera,
                                                                              dtgterceros)
                                            Catch ex As Exception

                                            End Try


                                            ' Builds a quoted list such as 'a.xml','b.xml'.
                                            If String.IsNullOrEmpty(XMLImportados) Then
                                                XMLImportados += String.Format("'{0}'", dr("FileName"))
                                            Else
                                                XMLImportados += String.Format(",'{0}'", dr("FileName"))
                                            End If

                                        End If

                                    Catch ex As Exception
                                        ' The message is cut to 100 characters with "..." before
                                        ' it is stored in the row and the log.
                                        msgError = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 100, "..."))
                                        ' Every error path ends here, including the deliberate
                                        ' throws for rejected and duplicate files. For a failed
                                        ' file, ResultMessage therefore holds the thrown text
                                        ' after sqlEscape and StringLimit.
                                        dr("ResultMessage") = msgError

                                    Finally

                                        ' The status starts as ERROR and becomes OK only when no
                                        ' exception message was captured.
                                        iImport.Status = "ERROR"

                                        ' Files that IsValid turned away also arrive here with no
                                        ' message. They count as OK and are listed in
                                        ' ListXMLImport, but they never reached XMLImportados.
                                        If String.IsNullOrEmpty(msgError) Then
                                            dr("ResultMessage") = "Importado ok"
                                            iImport.Status = "OK"
                                            ' Added to the success list only when no error message
                                            ' was captured.
                                            ListXMLImport.Add(CStr(dr("FileName")))
                                        Else
                                            ' Contains runs on the escaped and shortened message,
                                            ' so the rejection text is only found while it stays
                                            ' under 100 characters.
                                            If msgError.Contains("Este Comprobante no fue emitido por, ni para esta empresa") Then

                                                If String.IsNullOrEmpty(XLMErrorImport) Then
                                                    XLMErrorImport += String.Format("'{0}'", dr("FileName"))
                                                Else
                                                    XLMErrorImport += String.Format(",'{0}'", dr("FileName"))
                                                End If

                                            End If

                                            ' Duplicates are added to the returned list as if
                                            ' imported.
                                            If msgError.Contains("El comprobante ya existe") Then
                                                If String.IsNullOrEmpty(XMLImportados) Then
                                                    XMLImportados += String.Format("'{0}'", dr("FileName"))
                                                Else
                                                    XMLImportados += String.Format(",'{0}'", dr("FileName"))
                                                End If
                                            End If

                                            ' Every failed file, rejected and duplicate ones
                                            ' included, is listed in ListXMLError.
                                            ListXMLError.Add(CStr(dr("FileName")))
                                            ' Rejected and duplicate files were already counted
                                            ' once before throwing, so each adds a second count
                                            ' here. Example: one duplicate raises NumError by 2
                                            ' until the closing totals recount it.
                                            BitacoraInfo.NumError += 1
                                        End If

                                        ' The detail copies ResultMessage at this point, so the
                                        ' auto-import error text written further down never
                                        ' reaches the log.
                                        iImport.Mensaje = dr("ResultMessage")
                                        BitacoraDetails.Add(iImport)

                                        'If the XML is processed, the configured automatic imports of its additional information are run
                                        If Not IsDBNull(dr("Origen")) AndAlso (Not String.IsNullOrEmpty(CStr(dr("Origen")))) Then
                                            ' Rejected files throw before Origen is normalized, so
                                            ' DBNull can still arrive here. IsDBNull comes first
                                            ' because CStr on DBNull throws, and AndAlso stops
                                            ' before that. The auto-import runs for any row with
                                            ' an Origen, failed ones such as duplicates included.
                                            Try

                                                ' The list is positional with no names. Its order
                                                ' must match what FillAdditionalBooks reads.
                                                Dim autoImport As New List(Of Boolean)
                                                autoImport.Add(generalConfigInfo.AutoImportClient)
                                                autoImport.Add(generalConfigInfo.AutoImportSupplier)
                                                autoImport.Add(generalConfigInfo.AutoImportTrabajador)
                                                autoImport.Add(generalConfigInfo.AutoImportProducts)
                                                autoImport.Add(generalConfigInfo.AutoImportSupplierProducts)
                                                autoImport.Add(generalConfigInfo.AutoImportTrabajadorProducts)


                                                Dim companeroBalObj As New CLS_AdditionalComponentsBAL()
                                                ' This runs before the source file is deleted below.
                                                companeroBalObj.FillAdditionalBooks(CStr(dr("Origen")), CStr(dr("FullFileName")), autoImport)
                                            Catch ex As Exception
                                                ' This replaces the message shown in the grid only.
                                                ' The log detail already copied ResultMessage at
                                                ' 641.
                                                dr("ResultMessage") = ex.ToString()
                                            End Try
                                        End If

                                        Try
                                            ' The source file is deleted whatever the outcome,
                                            ' including rejected and duplicate files. Delete
                                            ' errors are ignored.
                                            IO.File.Delete(CStr(dr("FullFileName")))
                                        Catch ex As Exception
                                        End Try


                                        ' With ShowAll off, every update goes to grid row 0.
                                        ' Otherwise cont - 1 is the zero-based row across all
                                        ' batches.
                                        If ShowAll Then
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = cont - 1, .StrValue = CStr(dr("IsValid")), .MssgGral = CStr(dr("ResultMessage"))})
                                        Else
                                            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = 0, .StrValue = CStr(dr("IsValid")), .MssgGral = CStr(dr("ResultMessage"))})
                                        End If

                                    End Try


                                    ' Outside the Try, so it runs for every status row. The
                                    ' end-of-pass test depends on it to compare handled rows with
                                    ' accepted files.
                                    cont += 1


                                Next

                                ' One bulk insert per batch runs, skipped until some file has
                                ' reached listUUIDs.
                                errorInsertBulk = If(listUUIDs.Count > 0, gm.InsertBooksG(), String.Empty)

                                ' A non-empty text from InsertBooksG is thrown and leaves through
                                ' the method's Catch. Later batches are then not processed and the
                                ' queued status updates are not sent, but the closing Finally
                                ' still totals and may save the log.
                                If String.IsNullOrEmpty(errorInsertBulk) Then
                                    ' Status with the tax authority is checked only after a clean
                                    ' insert, and for every row in dtgMaestra.
                                    If generalConfigInfo.ValidarEstatusSAT Then
                                        For Each dr1 As DataRow In dtgMaestra.Rows
                                            ' ValidarDocumento receives each row of the dtgMaestra
                                            ' schema table fetched at the start, which is the
                                            ' table registered as the gMaestra book of every
                                            ' batch.
                                            ValidarDocumento(dr1)
                                        Next
                                    End If
                                Else
                                    Throw New Exception(errorInsertBulk)
                                End If

                                ' Example: 10 files with 2 lacking a UUID end the loop once 8 rows
                                ' have been handled.
                                If DicFiles.Count - errorCont = cont - 1 Then
                                    ' isValidResult only stops the Do loop. The For over batches
                                    ' still runs to its own end.
                                    isValidResult = True
                                End If
                            Next

                        Loop

                        ' Joining with "','" and wrapping in quotes gives 'a','b'.
                        If listExistsUUID.Count > 0 Then
                            Dim uuidsUpdate As String = String.Join("','", listExistsUUID.Select(Function(u) Funciones.sqlEscape(u)))
                            gMaestraBalObj.UpdateStatus_UUIDs("'" & uuidsUpdate & "'")
                        End If

                        Return XMLImportados
                    End If

                End If

            Catch ex As Exception
                ' Only the message is carried, prefixed with "ImportarXMLBULK:". The original
                ' exception is not attached.
                Throw New Exception($"ImportarXMLBULK: {ex.Message}")
            Finally
                ' This runs on return and on error. The counts come from the details: for example,
                ' 10 searched with 3 ERROR details gives 7 imported, and files skipped for lacking
                ' a UUID have no detail.
                If BitacoraInfo IsNot Nothing Then
                    ' details takes the list object itself, so it also holds any entries left from
                    ' earlier calls.
                    BitacoraInfo.details = BitacoraDetails
                    If BitacoraDetails IsNot Nothing AndAlso BitacoraDetails.Count > 0 Then
                        ' Whenever there are details, NumError is recounted from them, replacing
                        ' the running value built up during the batches.
                        BitacoraInfo.NumError = BitacoraDetails.FindAll(Function(x) x.Status = "ERROR").Count
                        ' Files skipped for lacking a UUID have no detail, so they count as
                        ' imported here. With 10 searched, 2 skipped and 3 errors, NumImportados
                        ' is 7, though only 5 were accepted without error.
                        BitacoraInfo.NumImportados = BitacoraInfo.NumBuscados - BitacoraInfo.NumError
                    End If

                    ' Stamped on every call, including calls that end in an exception or have an
                    ' empty DicFiles.
                    BitacoraInfo.FechaTerminacion = Date.Now

                    ' Saving happens inside the Finally, so the log is saved even after an error.
                    ' An exception from Save replaces any exception already leaving the Try.
                    If GuardarBitacora Then
                        Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "MESSAGESPLASH", .MssgGral = "Por favor espere un momento..", .MssgDet = "Guardado Bitacora"})
                        Dim bitacoraMultiempresaBal As New Multiempresa.CLS_BitacoraMultiempresa_BAL()
                        bitacoraMultiempresaBal.Save(BitacoraInfo)
                    End If

                End If
            End Try
        End Function

    End Class
End Namespace
